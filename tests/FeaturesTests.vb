Imports Microsoft.Win32

<TestFixture>
Public Class FeaturesTests
    Private t As TestDevice
    Private s As TestServer

    ' The stand-in server for alice/secret, and a device on 201 loaded to READY whose configuration points
    ' Xsi at it and holds the password as the configuration controls store it (EncodeText).
    Private Sub Ready(sBranding As String, Optional sConfig As String = "")
        s = New TestServer("alice secret")
        t = New TestDevice("<Equipment>equDemo</Equipment><Device>201</Device><User>alice</User><Password>" & EncodeText("secret") & "</Password><Xsi>" & s.Url & "</Xsi>" & sConfig, sBranding)
        t.LoadReady()
    End Sub

    <TearDown>
    Public Sub Unload()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Name = "frmFeatures").ToList()
            f.Close()
        Next
        If t IsNot Nothing Then t.Device.Unload()
        If s IsNot Nothing Then s.Dispose()
        t = Nothing
        s = Nothing
    End Sub

    ' Opens the call settings dialog and gives it once all the server's answers are in.
    Private Function Open() As Form
        Assert.IsTrue(t.Device.Feature("CALLSETTINGS", "").Success)
        Dim f As Form = Application.OpenForms.Cast(Of Form).Single(Function(x) x.Name = "frmFeatures")
        Assert.IsTrue(t.WaitFor(Function() Ctl(f, "Tabs").Enabled))
        Threading.Thread.Sleep(300)
        Application.DoEvents()
        Return f
    End Function

    ' The requests the server answered after the first n, with the status each got.
    Private Function Since(n As Integer) As String
        Return String.Join(";", s.Requests().Skip(n).Select(Function(x) x.Substring(x.LastIndexOf("/") + 1)))
    End Function

    ' The dialog opens with the password as stored (every request passes the server's Basic check)
    ' and the tabs the answers enable; for PartnerId GAMMA the Anywhere grid hides its three option columns.
    ' A forwarding, a DND, a Busy and an Unavailable change with OK is PUT (the flags as schema booleans)
    ' and reads back next time; Cancel sends nothing.
    <Test>
    Public Sub CallSettingsArePutAndReadBack()
        Ready("<Text Key=""PartnerId"">GAMMA</Text>")
        Dim f As Form = Open()
        Assert.AreEqual(13, s.Requests().Count)
        Assert.IsTrue(s.Requests().All(Function(x) x.EndsWith(" 200")), String.Join(";", s.Requests()))
        Assert.IsTrue(Ctl(f, "Tabs").TabPages.ContainsKey("TabPage2"))
        Assert.IsTrue(Ctl(f, "Tabs").TabPages.ContainsKey("TabPage4"))
        Dim sColumns As String = ""
        For Each c As DataGridViewColumn In Ctl(f, "grdAnywhere").Columns
            If c.Visible Then sColumns &= c.HeaderText & ";"
        Next
        Assert.AreEqual("Number;Enable service;Description;", sColumns)

        Ctl(f, "chkForwardAll").Checked = True
        Ctl(f, "txtForwardAll").Text = "5550001"
        Ctl(f, "chkDnd").Checked = True
        Ctl(f, "txtBusyExclude1").Text = "5550009"
        Ctl(f, "txtUnavailExclude1").Text = "5550008"
        Ctl(f, "OK").PerformClick()
        Assert.IsTrue(f.IsDisposed)
        Assert.AreEqual("CallForwardingAlways 200;CallForwardingBusy 200;CallForwardingNoAnswer 200;CallForwardingNotReachable 200;DoNotDisturb 200;CallingLineIDDeliveryBlocking 200;busy 200;unavailable 200", Since(13))

        f = Open()
        Assert.IsTrue(Ctl(f, "chkForwardAll").Checked)
        Assert.AreEqual("5550001", Ctl(f, "txtForwardAll").Text)
        Assert.IsFalse(Ctl(f, "chkForwardBusy").Checked)
        Assert.IsTrue(Ctl(f, "chkDnd").Checked)
        Assert.AreEqual("5550009|5550008", Ctl(f, "txtBusyExclude1").Text & "|" & Ctl(f, "txtUnavailExclude1").Text)
        Dim n As Integer = s.Requests().Count
        Ctl(f, "chkDnd").Checked = False
        Ctl(f, "Cancel").PerformClick()
        Assert.IsTrue(f.IsDisposed)
        Threading.Thread.Sleep(500)
        Assert.AreEqual(n, s.Requests().Count)
    End Sub

    ' The server address as configured: a trailing slash joins the actions path with one slash; with no
    ' scheme, the password is not sent in plain HTTP.
    <Test>
    Public Sub ServerAddressFormsKeepPathAndCredential()
        Ready("")
        t.Device.GetProperty("CONFIGURATION").Value("Xsi") = s.Url & "/"
        Ctl(Open(), "Cancel").PerformClick()
        Assert.AreEqual(13, s.Requests().Count)
        Assert.IsTrue(s.Requests().All(Function(x) x.StartsWith("GET /com.broadsoft.xsi-actions/v2.0/user/alice/")), String.Join(";", s.Requests()))
        t.Device.GetProperty("CONFIGURATION").Value("Xsi") = Mid(s.Url, Len("http://") + 1)
        Ctl(Open(), "Cancel").PerformClick()
        Assert.AreEqual(13, s.Requests().Count)
    End Sub

    ' Sets the password tab and presses OK.
    Private Sub ChangePassword(f As Form, sOld As String, sNew As String)
        Ctl(f, "txtOldPassword").Text = sOld
        Ctl(f, "txtNewPassword").Text = sNew
        Ctl(f, "txtNewPassword2").Text = sNew
        Ctl(f, "OK").PerformClick()
    End Sub

    ' Password change: a wrong old password shows the server's error once and keeps the stored
    ' password; the right one changes it at the server, stores the new one as the configuration controls
    ' do and raises NewPassword; the next opening signs in with it.
    <Test>
    Public Sub PasswordChangeIsStoredEncodedAndUsedNextTime()
        Ready("<Text Key=""FeatureChangePassword"">1</Text>")
        ChangePassword(Open(), "wrong", "n3wpass")
        Dim Shown = Function() t.Events.ToArray().Count(Function(x) x.Value("Event") = "ERROR" AndAlso x.Value("Text") = "The old password is wrong")
        Assert.IsTrue(t.WaitFor(Function() Shown() > 0))
        Assert.AreEqual(1, Shown())
        Assert.AreEqual(EncodeText("secret"), t.Device.GetProperty("CONFIGURATION").Value("Password"))

        ChangePassword(Open(), "secret", "n3wpass")
        Assert.AreEqual("n3wpass", t.LastEvent("NewPassword").Value("Password"))
        Assert.AreEqual(EncodeText("n3wpass"), t.Device.GetProperty("CONFIGURATION").Value("Password"))

        Dim n As Integer = s.Requests().Count
        Ctl(Open(), "Cancel").PerformClick()
        Assert.AreEqual(13, s.Requests().Count - n)
        Assert.IsTrue(s.Requests().Skip(n).All(Function(x) x.EndsWith(" 200")))
    End Sub

    ' LOCATIONCHECK runs at READY, on its own and after the dialog's OK on the Outgoing tab without an
    ' error; without the CRM licence MakeCall dials from the device's own number, choosing no identity.
    <Test>
    Public Sub LocationCheckAndOutgoingIdentity()
        Dim oOutgoing As Object = Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", Nothing)
        Dim oError As IO.TextWriter = Console.Error
        Dim w As New IO.StringWriter
        Try
            Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", "<Packet><Enabled>True</Enabled><Show>True</Show><Match>Exact</Match><NoMatchId>Sales</NoMatchId></Packet>")
            Console.SetError(w)
            Ready("<Text Key=""OutgoingAs"">1</Text><Text Key=""Acd"">1</Text>", "<Outgoings><O1><phoneNumber>02071234567</phoneNumber><Name>Sales</Name></O1></Outgoings>")
            Assert.IsNull(t.Device.Feature("LOCATIONCHECK", ""))
            Assert.IsTrue(t.Device.MakeCall("5551234").Success)
            Assert.AreEqual("201", t.LastEvent("CONNECTIONUPDATE").Value("CallerTel"))
            Assert.IsFalse(t.Events.ToArray().Any(Function(x) InStr(x.Value("Text"), "Outgoing as") > 0))

            Dim f As Form = Open()
            Assert.IsTrue(Ctl(f, "Tabs").TabPages.ContainsKey("TabPage2a"))
            Ctl(f, "radOutgoingMatch2").Checked = True
            Ctl(f, "OK").PerformClick()
            Assert.IsTrue(f.IsDisposed)
            StringAssert.Contains("<Match>Nearest</Match>", CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", "")))
            StringAssert.DoesNotContain("Feature(", w.ToString())
            StringAssert.DoesNotContain("frmFeatures", w.ToString())
        Finally
            Console.SetError(oError)
            If oOutgoing Is Nothing Then
                Registry.CurrentUser.CreateSubKey("Software\UC").DeleteValue("OutgoingAs", False)
            Else
                Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", oOutgoing)
            End If
        End Try
    End Sub
End Class
