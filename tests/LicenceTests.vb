Imports UCClient.Interfaces

<TestFixture>
Public Class LicenceTests
    Const sConfig As String = "<Equipment>equDemo</Equipment><Device>201</Device><User>201</User>"
    Const sName As String = "<Text Key=""ApplicationDisplayName"">Demo</Text>"
    Const sTrialKey As String = "HKEY_CURRENT_USER\Software\Classes\SetupSensor.2"
    Private ReadOnly m_Boxes As New List(Of String)

    ' Offline, WebValidate gets no answer and Load goes on; with no serial the trial runs and READY comes.
    <Test>
    Public Sub LoadGoesOnOfflineAndReadyComesWithTheTrial()
        Dim t As New TestDevice(sConfig, sName)
        Assert.IsTrue(t.Device.Load().Pending)
        Assert.IsNotNull(t.LastEvent("READY"))
        Assert.AreEqual("Trial running until: " & Today.AddDays(30).ToShortDateString(), t.LastEvent("ERROR").Value("Text"))
        t.Device.Unload()
    End Sub

    ' At READY: a trial started 31 days ago gives NOLICENSE, no READY, and the equipment is disconnected.
    <Test>
    Public Sub ExpiredTrialGivesNoLicenceAndDisconnects()
        Dim sOld As String = My.Computer.Registry.GetValue(sTrialKey, "", "")
        Try
            My.Computer.Registry.SetValue(sTrialKey, "", "g" & LCase(Right("0000" & Hex(DateDiff(DateInterval.Day, #1/1/1970#, Today) - 31), 5)))
            Dim t As New TestDevice(sConfig, sName)
            t.Device.Load()
            Assert.IsNotNull(t.WaitEvent(Function(p) p.Value("Text") = "The trial has expired. Please obtain a license for continued use."))
            Assert.IsTrue(t.Events.Exists(Function(p) p.Value("State") = "NOLICENSE"))
            Assert.IsNull(t.Events.Find(Function(p) p.Value("Event") = "READY"))
            Dim i As Integer = 0
            While t.Device.MakeCall("").ErrorCode <> "NOSESSION" And i < 50
                Threading.Thread.Sleep(100)
                i += 1
            End While
            Assert.Less(i, 50)
            t.Device.Unload()
        Finally
            If Len(sOld) > 0 Then
                My.Computer.Registry.SetValue(sTrialKey, "", sOld)
            Else
                My.Computer.Registry.CurrentUser.OpenSubKey("Software\Classes\SetupSensor.2", True).DeleteValue("", False)
            End If
        End Try
    End Sub

    ' At READY with a serial: ConfigControl2 stores the branding's serial (Licensing SERVICECHECK), so
    ' ServiceCheck runs, gets no answer, NOLICENSE is posted and READY never comes. The serial goes after.
    <Test>
    Public Sub StoredSerialWithNoServiceAnswerKeepsReadyAway()
        Dim t As New TestDevice(sConfig, sName & "<Text Key=""Licensing"">SERVICECHECK</Text><Text Key=""Serial"">ABCD1234</Text>")
        Try
            Using f As New Host.HostDialog(t.Device.GetProperty("CONFIGURATIONCONTROL"), t.Device)
                CObj(f.Control).GetValues()
            End Using
            Assert.AreEqual("ABCD1234", My.Computer.Registry.GetValue(t.Device.RegistryKey(), "Serial", ""))
            t.Device.Load()
            Assert.IsNotNull(t.WaitEvent(Function(p) p.Value("State") = "NOLICENSE"))
            Assert.IsNull(t.Events.Find(Function(p) p.Value("Event") = "READY"))
            t.Device.Unload()
        Finally
            My.Computer.Registry.SetValue(t.Device.RegistryKey(), "Serial", "")
        End Try
    End Sub

    ' In Load: the driver is created before the licence gate, so a missing one stops Load first. A driver
    ' made by an earlier Load is reused, so reconfiguring to another equipment before READY (held here in the
    ' branding the CONNECTED update reads) reaches the gate: WebLicenseCheck gets no answer and Load refuses
    ' with the text naming user and application.
    <Test>
    Public Sub WebLicenseCheckRefusesOtherEquipment()
        Const sOther As String = "<Equipment>equNone</Equipment><Device>201</Device><User>201</User>"
        Dim t As New TestDevice(sOther, sName & "<Text Key=""Licensing"">WEBSERVICE</Text>")
        Assert.AreEqual("NOSESSION", t.Device.Load().ErrorCode)
        Assert.AreEqual("Could not create equipment: equNone", t.LastEvent("ERROR").Value("Text"))

        Dim b As New HeldBranding
        t = New TestDevice(sConfig, "")
        t.Device.SetProperty("BRANDING2", b)
        Assert.IsTrue(t.Device.Load().Pending)
        CType(t.Device, IDeviceAll).InitializeBase(UCDatabase.StringToPacket("<Configuration>" & sOther & "</Configuration>"))
        Dim r As dbResult = t.Device.Load()
        b.Gate.Set()
        Assert.AreEqual("NOPERMISSION", r.ErrorCode)
        Assert.AreEqual("The user '201' does not have a license for 'Demo'", r.ErrorText)
        t.Device.Unload()
    End Sub

    Private Class HeldBranding
        Implements IBranding
        Public ReadOnly Gate As New Threading.ManualResetEvent(False)

        Public ReadOnly Property Id As String Implements IBranding.Id
            Get
                Return "TEST"
            End Get
        End Property

        Public Function GetText(sKey As String, Optional sDefault As String = "") As String Implements IBranding.GetText
            If sKey = "CanAnswer" Then Gate.WaitOne()
            Return If(sKey = "Licensing", "WEBSERVICE", If(sKey = "ApplicationDisplayName", "Demo", sDefault))
        End Function

        Public Function GetInteger(sKey As String, iDefault As Integer) As Integer Implements IBranding.GetInteger
            Return iDefault
        End Function
    End Class

    ' The licence panel in the host's dialog: checksum mark, Register refused, the parent's cmbmode
    ' filled from the licence names; with a serial stored (as ConfigControl2 stores the branding's),
    ' Release confirmed and refused.
    <Test>
    Public Sub PanelRegistersAndReleasesThroughTheService()
        Dim t As New TestDevice(sConfig, sName)
        Dim f As New Host.HostDialog(New devEquipment.ConfigControl, t.Device)
        f.Show()
        Dim lic As TextBox = Ctl(f.Control, "licSerial")
        Dim pic As Label = Ctl(f.Control, "picSerialValid")
        Dim btn As Button = Ctl(f.Control, "licSetRelease")
        Assert.AreEqual("&Set", btn.Text)
        Assert.IsTrue(lic.Enabled)
        lic.Text = "1111111"
        Assert.IsNull(pic.Image)
        lic.Text = "1111111E"
        Assert.IsNotNull(pic.Image)

        Answer("OK")
        btn.PerformClick()
        Assert.AreEqual({"Error: Error: NameResolutionFailure"}, m_Boxes)
        Assert.AreEqual("", My.Computer.Registry.GetValue(t.Device.RegistryKey(), "Serial", ""))
        Assert.AreEqual("REGISTER", btn.Tag)
        Assert.AreEqual(1, f.cmbmode.Items.Count)
        Assert.AreEqual("NONE", CType(f.cmbmode.SelectedItem, dbPacket).Value("Id"))
        Assert.IsFalse(f.cmbmode.Enabled)
        f.Close()

        Try
            Dim t2 As New TestDevice(sConfig, sName & "<Text Key=""Licensing"">SERVICECHECK</Text><Text Key=""Serial"">ABCD123Z</Text>")
            CObj(New Host.HostDialog(t2.Device.GetProperty("CONFIGURATIONCONTROL"), t2.Device).Control).GetValues()
            f = New Host.HostDialog(New devEquipment.ConfigControl, t.Device)
            f.Show()
            btn = Ctl(f.Control, "licSetRelease")
            Assert.IsFalse(CType(Ctl(f.Control, "licSerial"), TextBox).Enabled)
            Assert.IsTrue(btn.Enabled)
            m_Boxes.Clear()
            Answer("Cancel")
            btn.PerformClick()
            Assert.AreEqual(1, m_Boxes.Count)
            Answer("OK", "OK")
            btn.PerformClick()
            StringAssert.StartsWith("Registration: Are you sure", m_Boxes(1))
            Assert.AreEqual("Error: Error: NameResolutionFailure", m_Boxes(2))
            f.Close()
        Finally
            My.Computer.Registry.SetValue(t.Device.RegistryKey(), "Serial", "")
        End Try
    End Sub

    ' LICENSE answers the stored mode (Load resets it; WebValidate offline stores none); SOFTPHONELICENSE
    ' answers ServiceCheck's refusal for SERVICECHECK, the equipment's for SERVICEPACK, its own otherwise.
    <Test>
    Public Sub LicenceQueriesAnswerRefusals()
        Dim t As New TestDevice(sConfig & "<LicenseRequired>CRM</LicenseRequired>", sName)
        t.Device.Load()
        Assert.AreEqual("", t.Device.GetProperty("LICENSE"))
        Dim r As dbResult = t.Device.GetProperty("SOFTPHONELICENSE")
        Assert.AreEqual("TIMEOUT", r.ErrorCode)
        Assert.AreEqual("CRM", t.Device.GetProperty("CONFIGURATION").Value("LicenseRequired"))
        t.Device.Unload()

        t = New TestDevice(sConfig, sName & "<Text Key=""Licensing"">SERVICEPACK</Text>")
        t.Device.Load()
        r = t.Device.GetProperty("SOFTPHONELICENSE")
        Assert.AreEqual("NOPERMISSION", r.ErrorCode)
        t.Device.Unload()

        t = New TestDevice(sConfig, sName & "<Text Key=""Licensing"">DUBBER</Text>")
        r = t.Device.GetProperty("SOFTPHONELICENSE")
        Assert.AreEqual("The 'Softphone' license is required for this feature.", r.ErrorText)
    End Sub

    ' Answers the next message boxes (Mono's MessageBoxForm), one button each, keeping "title: text".
    Private Sub Answer(ParamArray sButtons() As String)
        Dim q As New Queue(Of String)(sButtons)
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each b As Form In Application.OpenForms
                                    If b.GetType().Name <> "MessageBoxForm" OrElse Not b.Visible Then Continue For
                                    m_Boxes.Add(b.Text & ": " & b.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(b))
                                    Dim s As String = q.Dequeue()
                                    If q.Count = 0 Then tm.Stop()
                                    For Each c As Control In b.Controls
                                        If c.Text = s Then CType(c, Button).PerformClick()
                                    Next
                                    Exit For
                                Next
                            End Sub
        tm.Start()
    End Sub
End Class
