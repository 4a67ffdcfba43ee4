-- The empty call-history database (DeviceData.mdb) that UCClientUi.Resources.GetFile("ContactCache") returns:
-- stands in for the host's embedded template. Made into SQLite by the build and embedded as resource "ContactCache".
CREATE TABLE Calls (Start DATETIME NOT NULL, Duration INTEGER NOT NULL DEFAULT 0, CallerTel TEXT NOT NULL DEFAULT '',
  CalledTel TEXT NOT NULL DEFAULT '', Direction TEXT NOT NULL DEFAULT '', Missed BIT NOT NULL DEFAULT 0, Recorded BIT NOT NULL DEFAULT 0);
