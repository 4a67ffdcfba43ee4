<TestFixture>
Public Class ContactTests
    Private Const Config As String = "<Equipment>equDemo</Equipment><Device>201</Device>"
    Private Const DeviceAb As String = "<Text Key=""DeviceAb"">1</Text>"
    Private ReadOnly sFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Contacts.dat")
    Private t As TestDevice
    Private oMigration As Object

    ' A device on extension 201 loaded to READY.
    Private Sub Ready(Optional sBranding As String = "")
        t = New TestDevice(Config, sBranding)
        t.LoadReady()
    End Sub

    <SetUp>
    Public Sub NoContacts()
        IO.File.Delete(sFile)
        oMigration = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "Migration", Nothing)
    End Sub

    ' Unloads, and leaves no Contacts.dat and Migration as it was.
    <TearDown>
    Public Sub Unload()
        If t IsNot Nothing Then t.Device.Unload()
        t = Nothing
        IO.File.Delete(sFile)
        If oMigration Is Nothing Then
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\UC").DeleteValue("Migration", False)
        Else
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "Migration", oMigration)
        End If
    End Sub

    ' Saves a new local contact; gives its id.
    Private Function Save(sName As String, sCompany As String, sTel As String, Optional sTown As String = "") As String
        Dim x As New dbPacket("Values")
        x.Value("Contact") = sName
        x.Value("Company") = sCompany
        x.Value("Telephone\Phone1") = sTel
        x.Value("Address\Main\Town") = sTown
        Dim r As dbResult = t.Device.Save("Contact", "", x)
        Assert.IsTrue(r.Success, r.ErrorCode)
        Return r.Value("Id")
    End Function

    ' Two contacts saved; a word and a number search each find the right one; GetContactData reads
    ' it; Delete removes it (CONTACTREMOVE names it) and no search finds it any more.
    <Test>
    Public Sub LocalContacts()
        Ready()
        Dim sAnn As String = Save("Ann Smith", "Acme", "0123 456789", "Leeds")
        Save("Bob Jones", "Widgets", "555-1234")
        Assert.AreEqual("Ann Smith", t.Found("<Who>smith</Who>"))
        Assert.AreEqual("Bob Jones", t.Found("<Telephone>5551234</Telephone>"))
        Assert.AreEqual("Ann Smith", t.Device.GetContactData("Contact", sAnn).Value("Contact"))
        Assert.IsTrue(t.Device.Delete("Contact", sAnn).Success)
        Assert.AreEqual(sAnn, t.LastEvent("CONTACTREMOVE").Value("Id"))
        Assert.AreEqual("NODATA", t.Found("<Who>smith</Who>"))
        Assert.AreEqual("Bob Jones", t.Found(""))
        Assert.AreEqual("NODATA", t.Device.GetContactData("Contact", sAnn).ErrorCode)
    End Sub

    ' Search: a number matches only whole; every one of Who, Where and What must match, in any case.
    <Test>
    Public Sub SearchMatchesWholeNumbersAndEveryWord()
        Ready()
        Save("Ann Smith", "Acme", "0123 456789", "Leeds")
        Save("Ann Brown", "Widgets", "0207 111222", "London")
        Assert.AreEqual("Ann Smith", t.Found("<Telephone>0123456789</Telephone>"))
        Assert.AreEqual("NODATA", t.Found("<Telephone>456789</Telephone>"))
        Assert.AreEqual("Ann Brown;Ann Smith", t.Found("<Who>ANN</Who>"))
        Assert.AreEqual("Ann Smith", t.Found("<Who>ann</Who><Where>leeds</Where>"))
        Assert.AreEqual("NODATA", t.Found("<Who>Smith</Who><What>Widgets</What>"))
    End Sub

    ' Save takes only contacts: another type answers WRONGTYPE and writes nothing.
    <Test>
    Public Sub SaveOfAnotherTypeIsRefused()
        Ready()
        Dim r As dbResult = t.Device.Save("Company", "", New dbPacket("Values", "Contact=Acme"))
        Assert.AreEqual("WRONGTYPE", r.ErrorCode)
        Assert.AreEqual("NODATA", t.Found(""))
    End Sub

    ' Runs the steps in turn on a timer (so also inside a modal dialog); each is retried until it is done.
    Private Function Later(ParamArray steps() As Func(Of Boolean)) As Timer
        Dim q As New Queue(Of Func(Of Boolean))(steps)
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                If q.Count = 0 Then
                                    tm.Dispose()
                                ElseIf q.Peek()() Then
                                    q.Dequeue()
                                End If
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y As Control In All(x)
                Yield y
            Next
        Next
    End Function

    ' A step that clicks the button named so (in a message box: with that text) in an open form, once
    ' the form's control sWhen, if given, shows a text.
    Private Function Press(sButton As String, Optional sWhen As String = "") As Func(Of Boolean)
        Return Function()
                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                       If sWhen <> "" AndAlso Not All(f).Any(Function(c) c.Name = sWhen AndAlso c.Text <> "") Then Continue For
                       Dim b As Button = All(f).OfType(Of Button).FirstOrDefault(Function(c) c.Name = sButton OrElse c.Text.Replace("&", "") = sButton)
                       If b IsNot Nothing Then b.PerformClick() : Return True
                   Next
                   Return False
               End Function
    End Function

    ' The open contact screen.
    Private Function Screen() As Form
        Return Application.OpenForms.OfType(Of devEquipment.frmContact).Single()
    End Function

    ' SHOWCONTACT shows a saved contact; Dial calls its number, and while that call is up sets up a
    ' transfer to it; an edit is saved; Delete, once confirmed, removes it. CREATECONTACT prefills the number.
    <Test>
    Public Sub ContactScreen()
        Ready()
        Dim sId As String = Save("Ann Smith", "Acme", "0123 456789")
        Assert.IsTrue(t.Device.DoAction("SHOWCONTACT", sId).Success)
        Dim f As Form = Screen()
        Assert.AreEqual("Ann Smith", Ctl(f, "txtName").Text)
        CType(Ctl(f, "btnDial1"), Button).PerformClick()
        Assert.AreEqual("0123456789", t.WaitEvent(Function(x) x.Value("State") = "CONNECTED").Value("CalledTel"))
        CType(Ctl(f, "btnDial1"), Button).PerformClick()
        Assert.IsNotNull(t.WaitEvent(Function(x) x.Value("State") = "HELDXFER"))
        Ctl(f, "txtName").Text = "Ann Jones"
        CType(Ctl(f, "btnSave"), Button).PerformClick()
        Assert.IsTrue(f.IsDisposed)
        Assert.AreEqual("Ann Jones", t.Device.GetContactData("Contact", sId).Value("Contact"))

        t.Device.DoAction("SHOWCONTACT", sId)
        Later(Press("Yes"))
        CType(Ctl(Screen(), "btnDelete"), Button).PerformClick()
        Assert.AreEqual("NODATA", t.Device.GetContactData("Contact", sId).ErrorCode)

        t.Device.DoAction("CREATECONTACT", "", New dbPacket("Values", "Tel=01134960000"))
        f = Screen()
        Assert.AreEqual("01134960000", Ctl(f, "txtPhone1").Text)
        f.Close()
    End Sub

    ' Loads a device with DeviceAb as the start does (its dialog form set), answering frmMigrate, if it
    ' is shown at READY, by the steps.
    Private Sub LoadAnswering(ParamArray steps() As Func(Of Boolean))
        Dim oDial As Form = UCClientUi.gfrmDial
        Dim tm As Timer = Later(steps)
        Try
            UCClientUi.gfrmDial = New Form
            Dim h As IntPtr = UCClientUi.gfrmDial.Handle
            Ready(DeviceAb)
        Finally
            tm.Dispose()
            UCClientUi.gfrmDial.Dispose()
            UCClientUi.gfrmDial = oDial
        End Try
    End Sub

    Private Function Migration() As String
        Return If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "Migration", "none"), "none")
    End Function

    ' Two local contacts, saved by a device without DeviceAb; Migration not yet answered.
    Private Sub LocalBook()
        Ready()
        Save("Ann Smith", "Acme", "0123 456789")
        Save("Bob Jones", "", "555-1234")
        t.Device.Unload()
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\UC").DeleteValue("Migration", False)
    End Sub

    ' At READY, with DeviceAb and local contacts, Yes saves each into the equipment (the company
    ' folded into the name) and leaves none in Contacts.dat; Close writes Migration 1.
    <Test>
    Public Sub MigrateContacts()
        LocalBook()
        LoadAnswering(Press("btnYes"), Press("btnClose", "lResult"))
        Assert.AreEqual("Ann Smith, Acme;Bob Jones", t.Found(""))
        Assert.AreEqual(0, UCDatabase.StringToPacket(IO.File.ReadAllText(sFile)).Count)
        Assert.AreEqual("1", Migration())
    End Sub

    ' frmMigrate is asked while Migration is missing or "" (Ask later), not after No (-1); neither moves
    ' a contact.
    <Test>
    Public Sub MigrationAskedUntilDeclined()
        LocalBook()
        LoadAnswering(Press("btnLater"))
        Assert.AreEqual("", Migration())
        t.Device.Unload()
        LoadAnswering(Press("btnNo"))
        Assert.AreEqual("-1", Migration())
        t.Device.Unload()
        LoadAnswering(Press("btnLater"))
        Assert.AreEqual("-1", Migration())
        Assert.AreEqual("NODATA", t.Found(""))
        Assert.AreEqual(2, UCDatabase.StringToPacket(IO.File.ReadAllText(sFile)).Count)
    End Sub
End Class
