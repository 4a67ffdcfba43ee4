Imports Microsoft.Win32

<TestFixture>
Public Class ConfigTests
    Const sName As String = "<Text Key=""ApplicationDisplayName"">Config Test</Text>"
    Const sCC2 As String = sName & "<Text Key=""Licensing"">SERVICECHECK</Text><Text Key=""EWS"">Main=ews1.example.net;Backup=ews2.example.net</Text>" &
        "<Text Key=""XSI"">xsi1.example.net;xsi2.example.net</Text><Text Key=""XSIPORT"">8443</Text><Text Key=""EWS-acme.example"">ews.acme.example</Text>" &
        "<Text Key=""LAB-EWS"">ews.lab.example</Text><Text Key=""LAB-XSI"">xsi.lab.example</Text><Text Key=""ForgotPasswordUrl"">http://127.0.0.1:9/forgot</Text><Text Key=""Country"">44,49</Text>"
    ' Registry values the controls write (serial migration, PasswordFail): put back after each test.
    ReadOnly m_Kept() As String = {"Software\ConfigTest|Serial", "Software\ConfigTest|Data", "Software\UnifiedCommunications|Serial", "Software\UnifiedCommunications|Data", "Software\UC|PasswordFail"}
    Dim m_Saved() As Object

    <SetUp>
    Public Sub Keep()
        ' Each entry is "subkey|value name". The ?. operator gives Nothing when the subkey is
        ' absent, so m_Saved holds one slot per m_Kept entry, in the same order, with Nothing for
        ' anything that did not exist before the test.
        m_Saved = m_Kept.Select(Function(s) Registry.CurrentUser.OpenSubKey(Split(s, "|")(0))?.GetValue(Split(s, "|")(1))).ToArray()
    End Sub

    <TearDown>
    Public Sub Restore()
        ' Puts back every kept value by index. A value that was missing before the test is
        ' deleted, so values the controls wrote during the test do not leak into the next one.
        For i As Integer = 0 To m_Kept.Length - 1
            Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(Split(m_Kept(i), "|")(0), True)
                ' A subkey that still does not exist was never written, so there is nothing to
                ' restore.
                If k Is Nothing Then Continue For
                ' DeleteValue with False does not throw when the value is already gone.
                If m_Saved(i) Is Nothing Then k.DeleteValue(Split(m_Kept(i), "|")(1), False) Else k.SetValue(Split(m_Kept(i), "|")(1), m_Saved(i))
            End Using
        Next
    End Sub

    ' ConfigControl: filled from the configuration (methods from branding Equipment, areas of the saved
    ' country); a new country reloads the areas; GetValues gives back the fields, LicenseRequired from cmbmode.
    <Test>
    Public Sub ConfigControlFillsFromConfigAndGivesBackItsFields()
        ' The saved Method EQUBROADSOFT3 must be among the branding Equipment list for cmbMethod
        ' to select it. The password is stored through EncodeText and is expected back as plain
        ' text in txtPassword.
        Dim t As New TestDevice("<Method>EQUBROADSOFT3</Method><IP>xsp.example.net</IP><User>alice@example.net</User><Password>" & EncodeText("secret") & "</Password>" &
            "<LocationCountryId>220</LocationCountryId><LocationAreaId>21</LocationAreaId><DirectoryMode>Enterprise</DirectoryMode>",
            sName & "<Text Key=""Equipment"">EQUBROADSOFT2,EQUBROADSOFT3,EQUTELENCY</Text><Text Key=""Softphone"">1</Text>")
        ' Open shows the dialog without blocking, so the test can read and drive the controls;
        ' Using closes it at the end.
        Using f As Host.HostDialog = Open(t, "CONFIGURATIONCONTROL")
            Dim c As Control = f.Control
            Assert.IsInstanceOf(Of devEquipment.ConfigControl)(c)
            Assert.AreEqual("CTI protocol|HTTP(S) protocol|REST API", Items(c, "cmbMethod"))
            ' The area list fills only after the dialog is shown, so the texts are read once the
            ' saved area appears.
            Assert.IsTrue(t.WaitFor(Function() Ctl(c, "locArea").Text = "0121 - Birmingham"))
            Assert.AreEqual("HTTP(S) protocol|xsp.example.net|alice@example.net|secret|Enterprise|44 - United Kingdom", Texts(c, "cmbMethod", "txtServer", "txtDevice", "txtPassword", "cmbDirectoryMode", "locCountry"))
            Ctl(c, "txtServer").Text = "xsp2.example.net"
            Ctl(c, "txtDevice").Text = "bob@example.net"
            Ctl(c, "txtPassword").Text = "pw2"
            SetComboId(Ctl(c, "cmbDirectoryMode"), "Auto")
            ' Ticking Softphone must make the host dialog show its audio part.
            Ctl(c, "chkSoftphone").Checked = True
            Assert.IsTrue(f.AudioShown)
            ' Choosing another country reloads the areas; country 73 has two of them.
            SetComboId(Ctl(c, "locCountry"), 73)
            Assert.IsTrue(t.WaitFor(Function() Ctl(c, "locArea").Items.Count = 2))
            SetComboId(Ctl(c, "locArea"), 41)
            ' The host dialog's cmbmode is outside the control, and GetValues reads its selected
            ' Id as LicenseRequired, here CRM.
            f.cmbmode.Items.Add(New dbPacket("Mode", "Id=CRM"))
            f.cmbmode.SelectedIndex = f.cmbmode.Items.Count - 1
            ' Worked values: country 73 gives LocationCountry 33 and area 41 gives LocationArea
            ' and Location 04 (as in the ConfigControl3 test). Equipment copies Method, Device
            ' comes back empty because the user went into User, and the password is returned
            ' encoded.
            Assert.AreEqual("xsp2.example.net|bob@example.net||" & EncodeText("pw2") & "|EQUBROADSOFT3|EQUBROADSOFT3|73|33|00|0|41|04|04|Auto|CRM|1|devSip.Device",
                            Values(CObj(c).GetValues(), "IP", "User", "Device", "Password", "Method", "Equipment", "LocationCountryId", "LocationCountry", "InternationalAccess", "StdAccess", "LocationAreaId", "LocationArea", "Location", "DirectoryMode", "LicenseRequired", "Softphone", "ShortName"))
        End Using
    End Sub

    ' ConfigControl rules: without any Equipment the Broadsoft list shows, less OCI and UC One for an operator,
    ' and a saved method not in it is kept; a branding EWS replaces and locks the server; DeviceLocation hides the location.
    <Test>
    Public Sub ConfigControlMethodListServerAndLocationFollowConfigAndBranding()
        ' The configuration has no Equipment, is an operator's, and saves a method (EQUOTHER) that
        ' the list does not offer. The branding gives one EWS server and DeviceLocation.
        Dim t As New TestDevice("<Operator>1</Operator><Method>EQUOTHER</Method><IP>old.example.net</IP><Device>300</Device>", sName & "<Text Key=""EWS"">ews.example.net</Text><Text Key=""DeviceLocation"">1</Text>")
        Using f As Host.HostDialog = Open(t, "CONFIGURATION1")
            Dim c As Control = f.Control
            ' The operator list lacks the entries that the first test shows for a non-operator.
            ' The saved EQUOTHER is appended last, so it stays selectable.
            Assert.AreEqual("CTI protocol|CTI-TLS protocol|HTTP(S) protocol|EQUOTHER", Items(c, "cmbMethod"))
            ' The branding EWS replaces the saved old.example.net and disables the field;
            ' DeviceLocation hides pnlLocation.
            Assert.AreEqual("EQUOTHER|ews.example.net|False|False", Texts(c, "cmbMethod", "txtServer") & "|" & Ctl(c, "txtServer").Enabled & "|" & Ctl(c, "pnlLocation").Visible)
            ' GetValues also reports the branding server as IP, not the saved one, and keeps
            ' Device 300.
            Assert.AreEqual("EQUOTHER|ews.example.net|300", Values(CObj(c).GetValues(), "Method", "IP", "Device"))
        End Using
    End Sub

    ' ConfigControl2: servers from the branding EWS/XSI lists, the forgotten-password link, countries of
    ' branding Country; GetValues gives Ip/Xsi/XsiPort with the user's EWS-<domain>, and the LAB- ones for a LAB: user.
    ' Filling it leaves a password failure marked; the CTI-TLS method stores the username as User.
    <Test>
    Public Sub ConfigControl2ServerListAndLabVariants()
        ' The saved IP ews2.example.net is the second EWS entry, so cmbServer should select
        ' Backup.
        Dim t As New TestDevice("<Equipment>EQUBROADSOFT2,EQUBROADSOFT2T,EQUBROADSOFT3</Equipment><Method>EQUBROADSOFT3</Method><IP>ews2.example.net</IP><User>bob@acme.example</User><Password>" & EncodeText("secret") & "</Password>", sCC2)
        ' A password failure is marked before the dialog opens, so the test can check that filling
        ' the control does not clear it.
        Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "PasswordFail", "1")
        Using f As Host.HostDialog = Open(t, "CONFIGURATIONCONTROL")
            Assert.AreEqual("1", Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "PasswordFail", ""))
            Dim c As Control = f.Control
            Assert.IsInstanceOf(Of devEquipment.ConfigControl2)(c)
            Assert.AreEqual("Main|Backup", Items(c, "cmbServer"))
            Assert.AreEqual("49 - Germany|44 - United Kingdom", Items(c, "locCountry"))
            Assert.AreEqual("Backup|bob@acme.example|44 - United Kingdom", Texts(c, "cmbServer", "txtDevice", "locCountry"))
            Dim l As Control = Ctl(c, "linkForgotten")
            ' The forgotten-password link carries the branding URL in Tag and must fit inside its
            ' parent's client width.
            Assert.AreEqual("True|http://127.0.0.1:9/forgot|True", l.Visible & "|" & l.Tag & "|" & (l.Left >= 0 And l.Right <= l.Parent.ClientSize.Width))
            Assert.IsTrue(t.WaitFor(Function() Ctl(c, "locArea").Text = "0121 - Birmingham"))
            ' Worked values: Ip comes from EWS-acme.example, because the user's domain is
            ' acme.example. Xsi is xsi2.example.net, the second XSI entry, matching the Backup
            ' server. XsiPort comes from the branding XSIPORT.
            Assert.AreEqual("ews.acme.example|xsi2.example.net|8443|bob@acme.example|0|220|00|0|21", Values(CObj(c).GetValues(), "Ip", "Xsi", "XsiPort", "User", "Lab", "LocationCountryId", "InternationalAccess", "StdAccess", "LocationAreaId"))
            ' A LAB: prefix switches to the LAB-EWS and LAB-XSI servers, sets Lab to 1 and is
            ' stripped from User.
            Ctl(c, "txtDevice").Text = "LAB:bob@acme.example"
            Assert.AreEqual("ews.lab.example|xsi.lab.example|bob@acme.example|1", Values(CObj(c).GetValues(), "Ip", "Xsi", "User", "Lab"))
            ' With EQUBROADSOFT2T selected, the typed name goes to User and Device is left empty.
            SetComboId(Ctl(c, "cmbMethod"), "EQUBROADSOFT2T")
            Ctl(c, "txtDevice").Text = "carol@acme.example"
            Assert.AreEqual("carol@acme.example|", Values(CObj(c).GetValues(), "User", "Device"))
        End Using
    End Sub

    ' ConfigControl2: a directory (AD) user locks both user and password, also when no method is listed
    ' (an operator's OCI-only configuration), as ConfigControl and Load read them.
    <Test>
    Public Sub ConfigControl2LocksUserAndPasswordOfTheDirectoryUser()
        Dim t As New TestDevice("<Equipment>EQUBROADSOFT</Equipment><Operator>1</Operator><User>bob</User><Password>" & EncodeText("secret") & "</Password>", sCC2)
        ' The ADUSER packet supplies the main device user and password from the directory. The
        ' control must show the user, mask the password and disable both fields.
        t.Device.SetProperty("ADUSER", UCDatabase.StringToPacket("<AdUser><Settings><Machine.Devices.MainDevice.User>ad.user</Machine.Devices.MainDevice.User><Machine.Devices.MainDevice.Password>x</Machine.Devices.MainDevice.Password></Settings></AdUser>"))
        Try
            Using f As Host.HostDialog = Open(t, "CONFIGURATIONCONTROL")
                Dim c As Control = f.Control
                Assert.AreEqual("ad.user|*|False|False", Texts(c, "txtDevice", "txtPassword") & "|" & Ctl(c, "txtDevice").Enabled & "|" & Ctl(c, "txtPassword").Enabled)
            End Using
        Finally
            ' ADUSER is emptied in Finally, so it is reset even when the assertion fails.
            t.Device.SetProperty("ADUSER", New dbPacket)
        End Try
    End Sub

    ' ConfigControl3 (demo): filled from the configuration; GetValues forces Equipment=equDemo, and a
    ' device made from what it gives loads and gets READY.
    <Test>
    Public Sub ConfigControl3GivesADemoConfigurationThatLoads()
        ' The configuration names EQUBROADSOFT3, yet the demo control must still produce
        ' Equipment=equDemo.
        Dim t As New TestDevice("<Equipment>EQUBROADSOFT3</Equipment><Device>202</Device><LocationCountryId>73</LocationCountryId><LocationAreaId>41</LocationAreaId>", sName)
        Dim p As dbPacket
        Using f As Host.HostDialog = Open(t, "CONFIGURATION3")
            Dim c As Control = f.Control
            Assert.IsTrue(t.WaitFor(Function() Ctl(c, "locArea").Text = "04 - Marseille"))
            Assert.AreEqual("202|33 - France", Texts(c, "txtDevice", "locCountry"))
            Ctl(c, "txtDevice").Text = "203"
            ' GetValues is read while the dialog is still open; p is checked after it closes.
            p = CObj(c).GetValues()
        End Using
        Assert.AreEqual("equDemo|203|73|33|41|04", Values(p, "Equipment", "Device", "LocationCountryId", "LocationCountry", "LocationAreaId", "LocationArea"))
        ' The packet's inner XML serves as a new configuration, proving that what the demo control
        ' gives is complete enough to load.
        Dim t2 As New TestDevice(p.InnerXml, sName)
        ' Load answers Pending, and READY arrives afterwards as an event, so the test checks both.
        Assert.IsTrue(t2.Device.Load().Pending)
        Assert.IsNotNull(t2.LastEvent("READY"))
        Assert.AreEqual("203", t2.Device.GetProperty("DATA").Value("Device"))
        t2.Device.Unload()
    End Sub

    ' Configure: frmConfig opens filled; OK gives the edited configuration, Cancel the one passed in,
    ' untouched by what SetValues adds from the branding (XSIPORT).
    <Test>
    Public Sub ConfigureGivesTheEditOnOkAndTheSameConfigurationOnCancel()
        ' The configuration is empty; the only branding beyond the name is XSIPORT, which
        ' SetValues adds on OK.
        Dim t As New TestDevice("", sName & "<Text Key=""XSIPORT"">8443</Text>")
        Dim cfg As dbPacket = UCDatabase.StringToPacket("<Configuration><Method>EQUBROADSOFT3</Method><IP>xsp.example.net</IP><User>alice</User><LocationCountryId>220</LocationCountryId><LocationAreaId>21</LocationAreaId></Configuration>")
        ' The XML is captured before Configure so the Cancel case can prove that cfg came back
        ' unchanged.
        Dim sBefore As String = cfg.OuterXml
        Dim sShown As String = ""
        ' The answer is armed before Configure, because the form is driven by the timer while
        ' Configure runs. sShown records the filled texts before they are edited.
        Answer(Sub(f)
                   sShown = Texts(f, "txtServer", "txtDevice", "locArea")
                   Ctl(f, "txtServer").Text = "xsp2.example.net"
                   f.AcceptButton.PerformClick()
               End Sub)
        Dim r As dbResult = t.Device.Configure(cfg)
        Assert.AreEqual("xsp.example.net|alice|0121 - Birmingham", sShown)
        ' After OK, the edited server, the untouched user and area, and the branding XsiPort 8443
        ' all come back.
        Assert.AreEqual("xsp2.example.net|alice|21|0121|8443", Values(r.Packet, "IP", "User", "LocationAreaId", "LocationArea", "XsiPort"))
        Answer(Sub(f)
                   Ctl(f, "txtServer").Text = "other.example.net"
                   f.CancelButton.PerformClick()
               End Sub)
        ' After Cancel, the result is byte-for-byte the configuration passed in, without the
        ' XsiPort that OK would add.
        Assert.AreEqual(sBefore, t.Device.Configure(cfg).Packet.OuterXml)
    End Sub

    ' Shows the control GetProperty returns in the host's dialog.
    Private Function Open(t As TestDevice, sProperty As String) As Host.HostDialog
        ' GetProperty gives the configuration control, and the host dialog hosts it together with
        ' the device.
        Dim f As New Host.HostDialog(t.Device.GetProperty(sProperty), t.Device)
        f.Show()
        ' DoEvents lets the dialog handle its pending load messages before the test reads the
        ' controls.
        Application.DoEvents()
        Return f
    End Function

    ' Once the open frmConfig shows its area, hands it to a.
    Private Sub Answer(a As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread. It keeps ticking during the modal form's
        ' message loop, so it can reach frmConfig while Configure waits.
        Dim tm As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                Dim f As Form = Application.OpenForms.OfType(Of devEquipment.frmConfig)().FirstOrDefault()
                                ' Ticks do nothing until frmConfig is open and an area is
                                ' selected, so a sees a fully filled form.
                                If f Is Nothing OrElse Ctl(f, "locArea").SelectedIndex = -1 Then Exit Sub
                                ' The timer stops before a runs, so a button click in a cannot
                                ' trigger a second answer.
                                tm.Stop()
                                a(f)
                            End Sub
        tm.Start()
    End Sub


    Private Function Items(c As Control, sName As String) As String
        ' Joins the items' display strings, which for dbPacket items are whatever their ToString
        ' gives.
        Return String.Join("|", CType(Ctl(c, sName), ComboBox).Items.Cast(Of Object))
    End Function

    Private Function Texts(c As Control, ParamArray sNames() As String) As String
        ' CStr turns each control's Text into a string; the results are joined with "|" in the
        ' order given.
        Return String.Join("|", sNames.Select(Function(s) CStr(Ctl(c, s).Text)))
    End Function

    Private Function Values(p As dbPacket, ParamArray sKeys() As String) As String
        Return String.Join("|", sKeys.Select(Function(s) CStr(p.Value(s))))
    End Function
End Class
