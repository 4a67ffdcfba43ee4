<TestFixture>
Public Class CloudTests
    Private t As TestDevice
    Private s As TestServer

    ' The stand-in server holding key KEY1 (started once per test), and a device on 201 loaded to READY
    ' whose branding gives the cloud key and points the cloud address at that server.
    Private Sub Ready(sKey As String)
        If s Is Nothing Then s = New TestServer("alice secret KEY1")
        t = New TestDevice("<Equipment>equDemo</Equipment><Device>201</Device>", "<Text Key=""CloudContacts"">" & sKey & "</Text><Text Key=""CloudContactsUrl"">" & s.Url & "/cloudcontacts/api/v1/</Text>")
        t.LoadReady()
    End Sub

    <TearDown>
    Public Sub Unload()
        If t IsNot Nothing Then t.Device.Unload()
        If s IsNot Nothing Then s.Dispose()
        t = Nothing
        s = Nothing
    End Sub

    ' Saves a contact under that id ("" for a new one); gives the result.
    Private Function Save(sId As String, sName As String, sTel As String) As dbResult
        Dim x As New dbPacket("Values")
        x.Value("Contact") = sName
        x.Value("Telephone\Phone1") = sTel
        Return t.Device.Save("Contact", sId, x)
    End Function

    ' On the cloud: two contacts saved to the server (CONTACTUPDATE), each found by word and by number,
    ' one changed and read back; the other deleted (CONTACTREMOVE names it) is found no more.
    <Test>
    Public Sub CloudContacts()
        Ready("KEY1")
        Dim sAnn As String = Save("", "Ann Smith", "0123 456789").Value("Id")
        Assert.AreEqual(sAnn, t.LastEvent("CONTACTUPDATE").Value("Id"))
        Dim sBob As String = Save("", "Bob Jones", "555-1234").Value("Id")
        Assert.AreEqual("Ann Smith", t.Found("<Who>smith</Who>"))
        Assert.AreEqual("Ann Smith", t.Found("<Telephone>0123456789</Telephone>"))
        Assert.AreEqual("Bob Jones", t.Found("<Who>JONES</Who>"))
        Assert.AreEqual("Bob Jones", t.Found("<Telephone>5551234</Telephone>"))
        Assert.IsTrue(Save(sBob, "Bob Brown", "555-1234").Success)
        Assert.AreEqual("Bob Brown", t.Device.GetContactData("Contact", sBob).Value("Contact"))
        Assert.IsTrue(t.Device.Delete("Contact", sAnn).Success)
        Assert.AreEqual(sAnn, t.LastEvent("CONTACTREMOVE").Value("Id"))
        Assert.AreEqual("NODATA", t.Found("<Who>smith</Who>"))
        Assert.AreEqual("Bob Brown", t.Found(""))
    End Sub

    ' A key the server does not hold, and then a stopped server: every contact request answers a FAILURE and
    ' posts nothing, and the device goes on dialling.
    <Test>
    Public Sub CloudFailures()
        Ready("NOKEY")
        Assert.IsFalse(Save("", "Ann Smith", "0123 456789").Success)
        Assert.AreEqual("FAILURE", Result(t.Device.Search("Contact", New dbPacket("Filter", "Who=ann"))))
        t.Device.Unload()

        Ready("KEY1")
        Dim sAnn As String = Save("", "Ann Smith", "0123 456789").Value("Id")
        s.Dispose()
        Assert.AreEqual("FAILURE", Result(t.Device.Search("Contact", New dbPacket("Filter", "Who=ann"))))
        Assert.AreEqual("FAILURE", Result(t.Device.GetContactData("Contact", sAnn)))
        Assert.AreEqual("FAILURE", Result(t.Device.Delete("Contact", sAnn)))
        Assert.IsFalse(Save(sAnn, "Ann Jones", "").Success)
        Assert.AreEqual(1, t.Events.ToArray().Count(Function(x) x.Value("Event") Like "CONTACT*"))
        Assert.IsTrue(t.Device.MakeCall("202").Success)
    End Sub

    ' On the cloud: CREATECONTACT opens frmCloudContact with the number; Save stores it at the server
    ' and closes; SHOWCONTACT shows it; Delete, once confirmed, removes it.
    <Test>
    Public Sub CloudContactScreen()
        Ready("KEY1")
        Assert.IsTrue(t.Device.DoAction("CREATECONTACT", "", New dbPacket("Values", "Tel=01134960000")).Success)
        Dim f As Form = Screen()
        Assert.AreEqual("01134960000", Ctl(f, "txtPhone1").Text)
        Ctl(f, "txtName").Text = "Ann Smith"
        CType(Ctl(f, "btnSave"), Button).PerformClick()
        Assert.IsTrue(f.IsDisposed)
        Assert.AreEqual("Ann Smith", t.Found("<Telephone>01134960000</Telephone>"))

        t.Device.DoAction("SHOWCONTACT", t.LastEvent("CONTACTUPDATE").Value("Id"))
        f = Screen()
        Assert.AreEqual("Ann Smith", Ctl(f, "txtName").Text)
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each b As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                    For Each c As Button In b.Controls.OfType(Of Button).Where(Function(x) x.Text.Replace("&", "") = "Yes")
                                        tm.Dispose()
                                        c.PerformClick()
                                    Next
                                Next
                            End Sub
        tm.Start()
        CType(Ctl(f, "btnDelete"), Button).PerformClick()
        Assert.IsTrue(f.IsDisposed)
        Assert.AreEqual("NODATA", t.Found(""))
    End Sub

    Private Function Screen() As Form
        Return Application.OpenForms.OfType(Of devEquipment.frmCloudContact).Single()
    End Function

    Private Function Result(r As dbResult) As String
        Return If(r.Success, "SUCCESS", If(r.Pending, "PENDING", "FAILURE"))
    End Function
End Class
