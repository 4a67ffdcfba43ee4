-- Country and area dialling data, made into Areas.lib (SQLite) beside devEquipment.dll by the build.
-- Country: Code = country calling code, CountryCode = web domain, InternationalAccess / StdAccess =
-- international and national (trunk) prefixes (none for the US and Russia: their ExternalNo rules add
-- "1" / "8"). Area: Code = country code + area code (Italy keeps its 0);
-- DialingRule: 1st character for the home area code, 2nd for overlay codes ("7" 7 digits, "D" 10 digits,
-- else "1" + 10 digits); OverlayCode: comma list of area codes; LocalAreas: of number starts dialled locally.
CREATE TABLE Country (Id INTEGER PRIMARY KEY, Code TEXT NOT NULL, Name TEXT NOT NULL, CountryCode TEXT NOT NULL DEFAULT '',
  LanguageCode TEXT NOT NULL DEFAULT '', InternationalAccess TEXT NOT NULL DEFAULT '', StdAccess TEXT NOT NULL DEFAULT '');
CREATE TABLE Area (Id INTEGER PRIMARY KEY, Code TEXT NOT NULL, Name TEXT NOT NULL, CountryId INTEGER NOT NULL,
  NonGeographic BIT NOT NULL DEFAULT 0, DialingRule TEXT NOT NULL DEFAULT '', OverlayCode TEXT NOT NULL DEFAULT '',
  LocalAreas TEXT NOT NULL DEFAULT '', Longitude DOUBLE NOT NULL DEFAULT 0, Latitude DOUBLE NOT NULL DEFAULT 0);
INSERT INTO Country (Id, Code, Name, CountryCode, LanguageCode, InternationalAccess, StdAccess) VALUES
  (73, '33', 'France', 'fr', 'fr', '00', '0'),
  (80, '49', 'Germany', 'de', 'de', '00', '0'),
  (106, '39', 'Italy', 'it', 'it', '00', ''),
  (176, '7', 'Russia', 'ru', 'ru', '810', ''),
  (220, '44', 'United Kingdom', 'uk', 'en', '00', '0'),
  (221, '1', 'United States', 'us', 'en', '011', '');
INSERT INTO Area (Id, Code, Name, CountryId, NonGeographic, DialingRule, OverlayCode, Longitude, Latitude) VALUES
  (1, '1212', 'New York', 221, 0, 'DD', '646,332,917', -74.006, 40.7128),
  (2, '1646', 'New York', 221, 0, 'DD', '212,332,917', -74.006, 40.7128),
  (3, '1213', 'Los Angeles', 221, 0, 'DD', '323', -118.2437, 34.0522),
  (4, '1312', 'Chicago', 221, 0, 'DD', '872', -87.6298, 41.8781),
  (5, '1907', 'Alaska', 221, 0, '7', '', -149.9003, 61.2181),
  (6, '1800', 'Toll free', 221, 1, '', '', 0, 0),
  (20, '4420', 'London', 220, 0, '', '', -0.1276, 51.5072),
  (21, '44121', 'Birmingham', 220, 0, '', '', -1.8904, 52.4862),
  (22, '44161', 'Manchester', 220, 0, '', '', -2.2426, 53.4808),
  (23, '44131', 'Edinburgh', 220, 0, '', '', -3.1883, 55.9533),
  (24, '447', 'Mobile', 220, 1, '', '', 0, 0),
  (25, '44800', 'Freephone', 220, 1, '', '', 0, 0),
  (30, '4930', 'Berlin', 80, 0, '', '', 13.405, 52.52),
  (31, '4989', 'Munich', 80, 0, '', '', 11.582, 48.1351),
  (32, '4940', 'Hamburg', 80, 0, '', '', 9.9937, 53.5511),
  (33, '4969', 'Frankfurt am Main', 80, 0, '', '', 8.6821, 50.1109),
  (34, '49800', 'Freecall', 80, 1, '', '', 0, 0),
  (40, '331', 'Paris', 73, 0, '', '', 2.3522, 48.8566),
  (41, '334', 'Marseille', 73, 0, '', '', 5.3698, 43.2965),
  (42, '336', 'Mobile', 73, 1, '', '', 0, 0),
  (50, '3906', 'Rome', 106, 0, '', '', 12.4964, 41.9028),
  (51, '3902', 'Milan', 106, 0, '', '', 9.19, 45.4642),
  (52, '39800', 'Toll free', 106, 1, '', '', 0, 0),
  (60, '7495', 'Moscow', 176, 0, '', '', 37.6173, 55.7558),
  (61, '7812', 'Saint Petersburg', 176, 0, '', '', 30.3351, 59.9343),
  (62, '7800', 'Free call', 176, 1, '', '', 0, 0);
UPDATE Area SET LocalAreas = '907,2065' WHERE Id = 5;
