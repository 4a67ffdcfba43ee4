Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography
Imports UCClient

''' <summary>
''' Configuration panel for a device connection. SetValues fills the controls from a settings
''' packet, GetValues writes them back into that same packet, and the serial box with its
''' Set/Release button handles registration through m_Device and the registry. m_Device must be
''' assigned before SetValues, since nearly every method dereferences it and its branding object.
''' </summary>
Public Class ConfigControl
    ''' <summary>
    ''' Must be set by the host before any other call; its QT, RegistryKey, branding and service
    ''' calls are used throughout.
    ''' </summary>
    Public m_Device As Device = Nothing
    ''' <summary>
    ''' The settings packet shared by all methods. SetValues replaces it with the caller's packet,
    ''' so GetValues edits and returns that same object.
    ''' </summary>
    Private m_Config As New dbPacket
    Private m_SiteId As String = GetGuid(False)

    ''' <summary>
    ''' Once the trimmed serial is 8 characters, shows a tick or a cross. Each of the first seven
    ''' characters scores its 1-based position in the 35-character alphabet, which has no zero,
    ''' weighted 1,3,1,3,1,3,1. The sum mod 35 plus 1 must equal the position of the eighth
    ''' character. Example: "1111111?" scores 1+3+1+3+1+3+1=13, and 13 mod 35 + 1 = 14, so the
    ''' eighth must be "E". Characters outside the alphabet score 0, and case is ignored.
    ''' </summary>
    Private Sub lic_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles licSerial.TextChanged
        On Error GoTo ErrorHandler

        If Len(Trim(licSerial.Text)) = 8 Then
            Dim iCheck As Integer = InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 1, 1), CompareMethod.Text)
            iCheck = iCheck + InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 2, 1), CompareMethod.Text) * 3
            iCheck = iCheck + InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 3, 1), CompareMethod.Text)
            iCheck = iCheck + InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 4, 1), CompareMethod.Text) * 3
            iCheck = iCheck + InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 5, 1), CompareMethod.Text)
            iCheck = iCheck + InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 6, 1), CompareMethod.Text) * 3
            iCheck = iCheck + InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 7, 1), CompareMethod.Text)
            iCheck = iCheck Mod 35 + 1
            If iCheck = InStr("123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(licSerial.Text, 8, 1), CompareMethod.Text) Then
                picSerialValid.Image = My.Resources.Resources.Tick16
            Else
                picSerialValid.Image = My.Resources.Resources.Cross16
            End If
        Else
            picSerialValid.Image = Nothing
        End If

        ' The button's Tag holds the mode. In REGISTER mode the serial is editable and Set is
        ' enabled only when text is present; any other tag locks the box and shows Release.
        If licSetRelease.Tag = "REGISTER" Then
            licSerial.Enabled = True
            licSetRelease.Enabled = Len(licSerial.Text) > 0
        Else
            licSetRelease.Text = m_Device.QT("&Release", True, "", "")
            licSetRelease.Image = My.Resources.Resources.Unlicense16
            licSerial.Enabled = False
        End If
        Exit Sub
ErrorHandler:
        ' Logs the error and resumes at the statement after the one that failed, so a failure does
        ' not abort the handler; the same pattern recurs throughout this class.
        DealError(Err.Description + "  @  btnLic_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Releases or registers the serial, chosen by the Tag set in SetValues or by a previous click.
    ''' </summary>
    Private Sub licSetRelease_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles licSetRelease.Click
        On Error GoTo ErrorHandler

        Dim sRegKey As String = m_Device.RegistryKey
        Select Case UCase(licSetRelease.Tag)
            Case "RELEASE"
                ' Release needs confirmation. Cancel is the default button, and any answer but OK
                ' leaves everything unchanged.
                If MsgBox(m_Device.QT("Are you sure that you want to release this serial number? This action cannot be reversed.", False, "", ""), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, m_Device.QT("Registration", False, "", "")) <> MsgBoxResult.Ok Then Exit Sub
                Dim dbVals As New dbValues
                ' Hands the current settings to the device before the service call.
                m_Device.m_Config = m_Config
                Dim res As dbResult = m_Device.ServiceRelease()
                ' On failure the stored serial is cleared. The service's error text is then
                ' translated with the branded application name, or with gAppDisplayName when no
                ' branding is loaded.
                If Not res.Success Then
                    My.Computer.Registry.SetValue(sRegKey, "Serial", "")
                    Dim sAppName As String = gAppDisplayName
                    If m_Device.m_Branding2 IsNot Nothing Then
                        sAppName = m_Device.m_Branding2.GetText("ApplicationDisplayName", sAppName)
                    End If
                    MsgBox(devEquipmentGlobal.QT(res.ErrorText, False, sAppName, ""), MsgBoxStyle.Exclamation, devEquipmentGlobal.QT("Error", False, "", ""))
                Else
                    ' Shows the serial together with a release code of six hex digits.
                    ' Rnd()*16777215 is converted with Hex, prefixed with zeros and cut to the
                    ' last six characters, so a value of 255 shows as "0000FF". The code is not
                    ' stored here, hence the request to note it down.
                    MsgBox(m_Device.QT("Your serial number is:", False, "", "") & " " & licSerial.Text & vbCrLf & m_Device.QT("Your release code is:", False, "", "") & " " & Strings.Right("000000" & Hex(Rnd() * 16777215), 6) & vbCrLf & vbCrLf & m_Device.QT("You must make a note of these two values if you want to register this serial number again.", False, "", ""), MsgBoxStyle.OkOnly, m_Device.QT("Registration", False, "", ""))
                    ' Returns to REGISTER mode. The Tag is set before the text is cleared because
                    ' clearing it runs lic_TextChanged, which reads the Tag.
                    licSetRelease.Tag = "REGISTER"
                    licSetRelease.Text = m_Device.QT("S&et", True, "", "")
                    licSerial.Text = ""
                    licSerial.Enabled = True
                    ' Wipes the registration data: Serial and Data under the device key, and a
                    ' value named by the hash of the application name. SetValuesLic(Nothing) then
                    ' rebuilds the license list from what remains.
                    Dim sHash As String = EncodeHash(m_Device.ApplicationName)
                    My.Computer.Registry.SetValue(sRegKey, "Serial", "")
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DigitalPersona\Applications\Sim", sHash, "")
                    My.Computer.Registry.SetValue(sRegKey, "Data", "")
                    SetValuesLic(Nothing)
                End If
            Case "REGISTER"
                Dim dbVals As New dbValues
                ' Strips dashes and surrounding spaces, so " ABCD-1234 " is stored as "ABCD1234".
                licSerial.Text = Replace(Trim(licSerial.Text), "-", "")
                ' The serial is written before ServiceCheck runs and blanked again if the check
                ' fails, so a rejected serial is not left in the registry.
                My.Computer.Registry.SetValue(sRegKey, "Serial", licSerial.Text)
                m_Device.m_Config = m_Config
                Dim res As dbResult = m_Device.ServiceCheck()
                If Not res.Success Then
                    My.Computer.Registry.SetValue(sRegKey, "Serial", "")
                    Dim sAppName As String = gAppDisplayName
                    If m_Device.m_Branding2 IsNot Nothing Then
                        sAppName = m_Device.m_Branding2.GetText("ApplicationDisplayName", sAppName)
                    End If
                    MsgBox(devEquipmentGlobal.QT(res.ErrorText, False, sAppName, ""), MsgBoxStyle.Exclamation, devEquipmentGlobal.QT("Error", False, "", ""))
                Else
                    ' On success the control moves to RELEASE mode, locks the serial and applies
                    ' the values the service returned.
                    licSetRelease.Text = m_Device.QT("&Release", True, "", "")
                    licSetRelease.Tag = "RELEASE"
                    licSerial.Enabled = False
                    SetValuesLic(res)
                    ' Reading the value back detects a registry write that did not take effect;
                    ' the message attributes that to missing administrator rights.
                    If My.Computer.Registry.GetValue(sRegKey, "Serial", "") <> licSerial.Text Then
                        MsgBox(m_Device.QT("Could not store license key.", False, "", "") & " " & m_Device.QT("You must be an 'Administrator' to do this.", False, "", ""), MsgBoxStyle.Exclamation, m_Device.QT("Registration", False, "", ""))
                    End If
                End If
        End Select
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  licRelease_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns an unlock code into an eight-character license string: a three-letter product prefix,
    ''' a three-character version, and two characters holding a day count from a fixed base date
    ''' (high byte, then low byte). Fixed unlock values and the FIELDTRIAL prefix build that string
    ''' directly. Any other code is read as 16 hex digits and decrypted. The UCL and CRM prefixes
    ''' return True; any other prefix returns False.
    ''' </summary>
    Public Function ValidateLicense(ByVal sSerial As String, ByVal sUnlock As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sLicense As String
        Dim iDays As Integer
        Dim dExpiry As Date = Date.MinValue
        Dim dbVals As New dbValues
        Dim IV(7) As Byte
        Dim bInput(7) As Byte
        Dim bOutput(7) As Byte
        Dim oRC2 As RC2 = RC2.Create()
        Dim Decryptor As ICryptoTransform
        Dim msInput As MemoryStream
        Dim csDecrypt As CryptoStream
        ' The machine value comes from a registry default value, with GetGuid(False) as the
        ' fallback. Twelve of its characters at fixed positions are kept, and characters 3 to 10
        ' of that result form half of the decryption key.
        Dim sMachine As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\GnvHelper", "", GetGuid(False))
        sMachine = Mid(sMachine, 2, 1) & Mid(sMachine, 4, 1) & Mid(sMachine, 6, 1) & Mid(sMachine, 8, 1) & Mid(sMachine, 10, 1) & Mid(sMachine, 12, 1) & Mid(sMachine, 15, 1) & Mid(sMachine, 16, 1) & Mid(sMachine, 18, 1) & Mid(sMachine, 20, 1) & Mid(sMachine, 22, 1) & Mid(sMachine, 25, 1)
        Dim i As Integer

        ' The fixed values build a license expiring three days after today. With 8000 days,
        ' Int(8000/256)=31 and 8000 mod 256=64, giving ChrW(31) and ChrW(64).
        If sUnlock = "0101010101010101" Then
            iDays = DateDiff(DateInterval.Day, New Date(2000, 1, 1), Now) + 3
            sLicense = "UCL001" & ChrW(CInt(Int(iDays / 256))) & ChrW(iDays Mod 256)
        ElseIf sUnlock = "0303030303030303" Then
            iDays = DateDiff(DateInterval.Day, New Date(2000, 1, 1), Now) + 3
            sLicense = "CRM001" & ChrW(CInt(Int(iDays / 256))) & ChrW(iDays Mod 256)
        ElseIf UCase(Mid(sUnlock, 1, 10)) = "FIELDTRIAL" Then
            iDays = DateDiff(DateInterval.Day, New Date(2000, 1, 1), Now) + 7
            sLicense = Mid(sUnlock, 11, 3) & Mid(sUnlock, 14, 3) & ChrW(CInt(Int(iDays / 256))) & ChrW(iDays Mod 256)
        ElseIf sUnlock = "TAPTEPTIPTOPTUP0" Then
            ' Two null characters give a day count of 0, meaning no expiry. The "TAP" prefix is
            ' then rejected by the Select below.
            sLicense = "TAP032" & vbNullChar & vbNullChar
        Else
            ' The RC2 key is 16 ASCII bytes: the serial, padded with "0" and cut to eight
            ' characters, followed by eight machine characters. With no padding, the 16 hex digits
            ' must decrypt as exactly one 8-byte block.
            oRC2.KeySize = 128
            oRC2.Padding = PaddingMode.None
            oRC2.Key = System.Text.Encoding.ASCII.GetBytes(Mid(sSerial & "0000", 1, 8) & Mid(sMachine, 3, 8))
            oRC2.IV = IV
            Decryptor = oRC2.CreateDecryptor()
            For i = 0 To 7
                ' Each pair of hex digits becomes one byte. A non-hex pair raises an error, which
                ' the handler logs before continuing.
                bInput(i) = Byte.Parse(Mid(sUnlock, i * 2 + 1, 2), System.Globalization.NumberStyles.HexNumber)
            Next
            msInput = New MemoryStream(bInput)
            csDecrypt = New CryptoStream(msInput, Decryptor, CryptoStreamMode.Read)
            csDecrypt.Read(bOutput, 0, 8)
            csDecrypt.FlushFinalBlock()
            sLicense = System.Text.Encoding.Default.GetString(bOutput)
        End If

        Dim sVersion As String = Mid(sLicense, 4, 3)
        ' Appending a character stops AscW from failing on an empty string when the license is
        ' shorter than eight characters. The sum rebuilds the count, so codes 31 and 64 give
        ' 31*256+64 = 8000.
        iDays = AscW(Mid(sLicense, 7, 1) & vbNullChar) * 256 + AscW(Mid(sLicense, 8, 1) & ChrW(5))
        ' Only the product prefix decides the result; UCL is renamed CLIENT.
        Select Case Mid(sLicense, 1, 3)
            Case "UCL"
                sLicense = "CLIENT"
            Case "CRM"
                sLicense = Mid(sLicense, 1, 3)
            Case Else
                Return False
        End Select
        ' A day count of 0 means no expiry, leaving dExpiry at Date.MinValue.
        If iDays <> 0 Then
            dExpiry = DateAdd(DateInterval.Day, iDays, New Date(2000, 1, 1))
        End If
        dbVals.Value("Serial", Nothing) = Trim(sSerial)
        Dim sExpiry As String = ""
        If dExpiry <> Date.MinValue Then
            sExpiry = Format(dExpiry, "yyMMdd")
        End If
        Return True
ErrorHandler:
        DealError(Err.Description + "  @  ValidateLicense")
        Resume Next
    End Function

    ''' <summary>
    ''' Copies the control values into m_Config and returns it. Which fields are written depends on
    ''' the selected method id, and both Method and Equipment receive that id.
    ''' </summary>
    Function GetValues() As dbPacket
        On Error GoTo ErrorHandler

        Dim sEquipment As String = ""
        If cmbMethod.SelectedItem IsNot Nothing Then
            sEquipment = cmbMethod.SelectedItem.Id
        End If

        Dim sPbxType As String = sEquipment

        With m_Config
            m_Config.Value("IP", True) = Trim(txtServer.Text)
            m_Config.Remove("XSI")
            ' The password is stored only in its EncodeText form; SetValues reverses it with
            ' DecodeText.
            .Value("Password", True) = EncodeText(Trim(txtPassword.Text))

            ' Methods differ in where the typed username goes. Some store it as User and clear
            ' Device, some also derive Device from it, and the Else branch stores the text as
            ' Device alone.
            Select Case sEquipment
                Case "EQUBROADSOFT", "EQUBROADSOFT2", "EQUBROADSOFT3", "EQUNECACD"
                    .Value("User", True) = Trim(txtDevice.Text)
                    .Value("Device", True) = ""
                    ' The paired-device and client-credential fields come from branding, not from
                    ' the form, so m_Device.m_Branding2 must be set for these methods.
                    .Value("PairedDevice", Nothing) = m_Device.m_Branding2.GetText("PairedDevice", "")
                    .Value("PairedEnabled", Nothing) = m_Device.m_Branding2.GetText("PairedEnabled", "0")
                Case "EQUBROADSOFT2T"
                    .Value("User", True) = Trim(txtDevice.Text)
                    .Value("Device", True) = ""
                    .Value("PairedDevice", Nothing) = m_Device.m_Branding2.GetText("PairedDevice", "")
                    .Value("PairedEnabled", Nothing) = m_Device.m_Branding2.GetText("PairedEnabled", "0")
                Case "EQUGENBAND", "EQUNUVIA", "EQUMETASWITCH", "EQUPORTAONE", "EQUNETSAPIENS", "EQUCSTAXML", "EQU4PSA"
                    txtDevice.Text = Trim(txtDevice.Text)
                    .Value("User", True) = txtDevice.Text
                    ' Device is the part before the first "@". Appending "@" to the searched text
                    ' keeps text without one whole: "1234@host" and "1234" both give "1234".
                    .Value("Device", True) = Strings.Left(txtDevice.Text, InStr(txtDevice.Text + "@", "@") - 1)
                    .Value("ClientId", Nothing) = m_Device.m_Branding2.GetText("ClientId", "")
                    .Value("ClientSecret", Nothing) = m_Device.m_Branding2.GetText("ClientSecret", "")
                Case "EQUUNIVERSE", "EQUTELEPO", "EQUNTA", "EQUTELENCY"
                    txtDevice.Text = Trim(txtDevice.Text)
                    .Value("User", True) = txtDevice.Text
                    .Value("Device", Nothing) = ""
                Case "EQURINGCENTRAL"
                    txtDevice.Text = Trim(txtDevice.Text)
                    .Value("User", True) = txtDevice.Text
                    .Value("Device", Nothing) = txtDevice.Text
                Case "EQUTAPI"
                    ' TAPI values are saved only after the background directory load has enabled
                    ' tapDevice and an item is chosen; otherwise the values already stored stay.
                    If tapDevice.Enabled AndAlso tapDevice.SelectedItem IsNot Nothing Then
                        .Value("Device", True) = tapDevice.SelectedItem("ShortName")
                        .Value("LineIndex", True) = tapDevice.SelectedItem("LineIndex")
                        .Value("DeviceName", True) = tapDevice.SelectedItem.Id
                    End If
                Case "DEVBTBC"
                    .Value("ShortName", Nothing) = "devBTBC.Device"
                Case Else
                    .Value("Device", True) = Trim(txtDevice.Text)
            End Select

            .Value("Method", Nothing) = sEquipment
            .Value("Equipment", Nothing) = sPbxType

            If locCountry.SelectedItem IsNot Nothing Then
                m_Config.Value("LocationCountryId", True) = locCountry.SelectedItem.Id
                ' The combo text is "Code - Name" (see clsLocation.ToString), so the text before
                ' the first space is the code. The appended space handles text that has no space.
                m_Config.Value("LocationCountry", True) = Mid(locCountry.Text, 1, InStr(locCountry.Text & " ", " ") - 1)
                m_Config.Value("InternationalAccess", True) = CType(locCountry.SelectedItem, clsLocation).InternationalAccess
                m_Config.Value("StdAccess", True) = CType(locCountry.SelectedItem, clsLocation).StdAccess
            End If
            If cmbDirectoryMode.SelectedItem IsNot Nothing Then
                m_Config.Value("DirectoryMode", True) = cmbDirectoryMode.SelectedItem.Id
            End If
            If locArea.SelectedItem IsNot Nothing Then
                m_Config.Value("LocationAreaId", True) = locArea.SelectedItem.Id
                m_Config.Value("LocationArea", True) = Mid(locArea.Text, 1, InStr(locArea.Text & " ", " ") - 1)
            End If

            ' Location is read from the area text even when no area is selected, so it can hold
            ' typed text or the first word of the wait message.
            .Value("Location", True) = Mid(locArea.Text, 1, InStr(locArea.Text & " ", " ") - 1)

            ' The mode combo belongs to the parent form and is reached late-bound. Errors are
            ' suppressed, so a parent without it leaves cmbmode as Nothing.
            On Error Resume Next
            Dim cmbmode As ComboBox = CObj(Me.ParentForm).cmbmode
            On Error GoTo ErrorHandler
            If cmbmode IsNot Nothing Then
                If cmbmode.SelectedItem IsNot Nothing Then
                    m_Config.Value("LicenseRequired", Nothing) = cmbmode.SelectedItem.Id
                End If
            End If

            ' Choosing the softphone overwrites ShortName, replacing the value set above for
            ' DEVBTBC.
            .Value("Softphone", Nothing) = IIf(chkSoftphone.Checked, "1", "0")
            If chkSoftphone.Checked Then
                m_Config.Value("ShortName", Nothing) = "devSip.Device"
            End If
        End With

        Return m_Config
ErrorHandler:
        DealError(Err.Description + " @ devEquipment.ConfigControl_GetValues")
        Resume Next
    End Function

    ''' <summary>
    ''' Loads a settings packet into the form and must run before GetValues. It sets m_Config and
    ''' builds the method, directory-mode, location and license lists.
    ''' </summary>
    Sub SetValues(ByVal _Config As dbPacket)
        On Error GoTo ErrorHandler

        If devEquipmentGlobal.m_Translate IsNot Nothing Then
            devEquipmentGlobal.m_Translate.TranslateComponent(Me)
        End If

        PLabel.Text = m_Device.QT("&Password:", True, "", "")
        chkSoftphone.Text = devEquipmentGlobal.QT("Use so&ftphone", False, "", "") + " " + devEquipmentGlobal.QT("(requires restart)", False, "", "")

        ' A null packet is replaced by an empty one so the later Value calls have a target.
        m_Config = _Config
        If m_Config Is Nothing Then m_Config = New dbPacket
        ' A branded EWS or XSI address overrides the stored server and locks the server box; EWS
        ' wins when both are present.
        If m_Device.m_Branding2 IsNot Nothing Then
            If Len(m_Device.m_Branding2.GetText("EWS", "")) > 0 Then
                m_Config.Value("Ip", Nothing) = m_Device.m_Branding2.GetText("EWS", "")
                txtServer.Enabled = False
            ElseIf Len(m_Device.m_Branding2.GetText("XSI", "")) > 0 Then
                m_Config.Value("IP", Nothing) = m_Device.m_Branding2.GetText("XSI", "")
                txtServer.Enabled = False
            End If
            m_Config.Value("XsiPort", Nothing) = m_Device.m_Branding2.GetText("XSIPORT", "")
        End If

        chkSoftphone.Checked = IsTrue(m_Config.Value("Softphone", Nothing))
        ' The softphone box is shown when branding says so, where the default depends on whether
        ' sip32.dll exists, or when "-sip" is on the command line.
        chkSoftphone.Visible = IsTrue(m_Device.m_Branding2.GetText("Softphone", IIf(Exist("sip32.dll"), "1", "0")))
        If InStr(Command(), "-sip", CompareMethod.Text) <> 0 Then chkSoftphone.Visible = True

        ' Suppresses txtPassword_TextChanged while the fields are filled, so loading does not
        ' reset the PasswordFail flag.
        bIgnoreChange = True
        txtServer.Text = CStr(m_Config.Value("IP", Nothing))
        txtDevice.Text = CStr(m_Config.Value("Device", Nothing))
        txtPassword.Text = DecodeText(Trim(m_Config.Value("Password", Nothing)))

        pnlHosted.Visible = True
        pnlTapi.Visible = False
        ' Equipment is a comma-separated list of method ids, read from the packet with branding's
        ' Equipment as the second argument. A built-in list is used when the result is empty.
        Dim sPbxType As String = m_Config.Value("Equipment", m_Device.m_Branding2.GetText("Equipment", ""))
        If Len(sPbxType) = 0 Then
            sPbxType = "EQUBROADSOFT,EQUBROADSOFT2,EQUBROADSOFT2T,EQUBROADSOFT3,DEVBTBC"
        End If

        ' Each known id becomes a combo item whose Id is the upper-cased id and whose display text
        ' is the translated caption. Unknown ids are skipped, and EQUBROADSOFT and DEVBTBC are
        ' left out when the Operator flag is set.
        For Each sType As String In sPbxType.Split(",")
            Dim sCaption As String
            Select Case UCase(sType)
                Case "EQUBROADSOFT"
                    sCaption = "OCI protocol"
                    If IsTrue(m_Config.Value("Operator", Nothing)) Then Continue For
                Case "EQUBROADSOFT2"
                    sCaption = "CTI protocol"
                Case "EQUBROADSOFT2T"
                    sCaption = "CTI-TLS protocol"
                Case "EQUBROADSOFT3"
                    sCaption = "HTTP(S) protocol"
                Case "EQUGENBAND"
                    sCaption = "uaCSTA protocol"
                Case "EQUNUVIA"
                    sCaption = "SPiDR API"
                Case "EQUMETASWITCH"
                    sCaption = "EAS"
                Case "EQUPORTAONE"
                    sCaption = "JSON-RPC"
                Case "EQUUNIVERSE"
                    sCaption = "Universe"
                Case "EQUTELENCY"
                    sCaption = "REST API"
                Case "EQURINGCENTRAL"
                    sCaption = "RingCentral"
                Case "EQUTELEPO"
                    sCaption = "BCS REST"
                Case "EQUNETSAPIENS"
                    sCaption = "SNAPsolution"
                Case "EQU4PSA"
                    sCaption = "VoipNow"
                Case "EQUNTA"
                    sCaption = "JSON API"
                Case "EQUCSTAXML"
                    sCaption = "CSTA-XML"
                Case "DEVBTBC"
                    sCaption = "UC One"
                    If IsTrue(m_Config.Value("Operator", Nothing)) Then Continue For
                Case Else
                    Continue For
            End Select

            Dim Item As New dbPacket
            Item.ToStringName = "Name"
            Item.Value("Id", Nothing) = UCase(sType)
            Item.Value("Name", Nothing) = QT(sCaption, False, "", "")
            cmbMethod.Items.Add(Item)
        Next
        If cmbMethod.Items.Count = 0 Then
            lMethod.Visible = False
            cmbMethod.Visible = False
        Else
            ' Selection uses Method, with Equipment as the second argument. A stored Method that
            ' matches no item is added under its own name so the saved choice survives. With a
            ' single item, that item is selected and the combo locked.
            SetComboId(cmbMethod, UCase(m_Config.Value("Method", m_Config.Value("Equipment", Nothing))))
            If cmbMethod.SelectedIndex = -1 Then
                If Len(m_Config.Value("Method", Nothing)) > 0 Then
                    Dim Item As New dbPacket
                    Item.ToStringName = "Name"
                    Item.Value("Id", Nothing) = UCase(m_Config.Value("Method", Nothing))
                    Item.Value("Name", Nothing) = m_Config.Value("Method", Nothing)
                    cmbMethod.Items.Add(Item)
                    cmbMethod.SelectedIndex = cmbMethod.Items.Count - 1
                Else
                    cmbMethod.SelectedIndex = 0
                End If
            End If
            If cmbMethod.Items.Count = 1 Then
                cmbMethod.SelectedIndex = 0
                cmbMethod.Enabled = False
            End If
        End If

        ' Cleared only after the method is selected, because selecting it runs
        ' cmbMethod_SelectedIndexChanged, which rewrites txtDevice.
        bIgnoreChange = False

        ' The directory-mode items have the fixed ids Group, Enterprise and Auto, with translated
        ' names.
        Dim Item2 As New dbPacket
        cmbDirectoryMode.Items.Clear()
        Item2 = New dbPacket("Mode", "Id=Group")
        Item2.Value("Name", Nothing) = QT("Group", False, "", "")
        Item2.ToStringName = "Name"
        cmbDirectoryMode.Items.Add(Item2)
        Item2 = New dbPacket("Mode", "Id=Enterprise")
        Item2.Value("Name", Nothing) = QT("Enterprise", False, "", "")
        Item2.ToStringName = "Name"
        cmbDirectoryMode.Items.Add(Item2)
        Item2 = New dbPacket("Mode", "Id=Auto")
        Item2.Value("Name", Nothing) = QT("Auto detect", False, "", "")
        Item2.ToStringName = "Name"
        cmbDirectoryMode.Items.Add(Item2)

        ' A -DirMode switch on the command line overrides branding; when several are given, the
        ' last check (Auto) wins.
        Dim sDirectoryMode As String = m_Device.m_Branding2.GetText("DirectoryMode", "")
        If InStr(Command, "-DirMode=Group", CompareMethod.Text) <> 0 Then sDirectoryMode = "GROUP"
        If InStr(Command, "-DirMode=Enterprise", CompareMethod.Text) <> 0 Then sDirectoryMode = "ENTERPRISE"
        If InStr(Command, "-DirMode=Auto", CompareMethod.Text) <> 0 Then sDirectoryMode = "AUTO"

        ' The directory mode is forced and its controls hidden when a mode is preset or the method
        ' is outside the EQUBROADSOFT family, judged by the first 12 characters. Otherwise the
        ' stored mode is used, with Group as the second argument.
        If cmbMethod.SelectedItem IsNot Nothing AndAlso (Len(sDirectoryMode) > 0 Or Strings.Left(cmbMethod.SelectedItem.id, 12) <> "EQUBROADSOFT") Then
            SetComboId(cmbDirectoryMode, sDirectoryMode)
            cmbDirectoryMode.Visible = False
            lDirectoryMode.Visible = False
        Else
            SetComboId(cmbDirectoryMode, CStr(m_Config.Value("DirectoryMode", "Group")))
        End If

        ' SessionOnly shrinks the control to 220 pixels high. Branding can hide the location panel
        ' unless "-configurelocation" is given; otherwise the location lists are loaded.
        If IsTrue(m_Config.Value("SessionOnly", Nothing)) Then
            Me.Height = 220
        ElseIf IsTrue(m_Device.m_Branding2.GetText("DeviceLocation", "0")) And (InStr(Command, "-configurelocation", CompareMethod.Text) = 0) Then
            pnlLocation.Visible = False
        Else
            InitLocation()
            Dim sId As String
            If Len(m_Device.m_Branding2.GetText("Country", "")) > 0 Then
                sId = m_Device.m_Branding2.GetText("Country", "")
                ' A branded country of "1" selects by id 221; other branded values select by the
                ' text up to the first comma. Without branding, the stored id is tried first and
                ' then a fixed default text.
                If sId = "1" Then
                    SetComboId(locCountry, 221)
                Else
                    SetComboText(locCountry, Strings.Left(sId, InStr(sId & ",", ",") - 1))
                End If
                locCountry.Enabled = False
            Else
                sId = m_Config.Value("LocationCountryId", Nothing)
                If Len(sId) > 0 Then SetComboId(locCountry, sId)
                If locCountry.SelectedIndex = -1 Then
                    SetComboText(locCountry, "1 - United States")
                End If
            End If
            sId = m_Config.Value("LocationAreaId", Nothing)
            If Len(sId) > 0 Then SetComboId(locArea, sId)
        End If

        ' Serial migration: when the device key has no serial, Serial and Data are copied from the
        ' shared key into the device key and blanked in the shared key.
        Dim sRegKey As String = m_Device.RegistryKey
        Dim sSerial As String = My.Computer.Registry.GetValue(sRegKey, "Serial", "")
        If Len(sSerial) = 0 Then
            sSerial = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UnifiedCommunications", "Serial", "")
            My.Computer.Registry.SetValue(sRegKey, "Serial", sSerial)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UnifiedCommunications", "Serial", "")
            Dim sData As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UnifiedCommunications", "Data", "")
            My.Computer.Registry.SetValue(sRegKey, "Data", sData)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UnifiedCommunications", "Data", "")
        End If

        ' Called directly because assigning Checked the value it already has raises no event, yet
        ' the parent's audio panel must still match the box.
        chkSoftphone_CheckedChanged(Nothing, Nothing)

        ' The Tag is set before the text because assigning the text runs lic_TextChanged, which
        ' reads the Tag. An 8-character serial counts as registered.
        licSetRelease.Tag = IIf(Len(sSerial) = 8, "RELEASE", "REGISTER")
        licSerial.Text = sSerial
        SetValuesLic(Nothing)
        Exit Sub
ErrorHandler:
        DealError(Err.Description + " @ devEquipment.ConfigControl_SetValues")
        Resume Next
    End Sub

    ''' <summary>
    ''' Applies values from a service result, when one is given, to the form. It then rebuilds the
    ''' parent form's license-mode list from the stored registration data. Called with Nothing on
    ''' load and after a release, and with a result after registration.
    ''' </summary>
    Sub SetValuesLic(ByVal res As dbResult)
        On Error GoTo ErrorHandler
        If res IsNot Nothing Then
            If Len(res.Value("AddinInclude", Nothing)) > 0 Then My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Include", res.Value("AddinInclude", Nothing))
            If Len(res.Value("Method", Nothing)) > 0 Then
                ' Short method names from the service map to combo ids, so "CTITLS" selects
                ' equBroadsoft2T; any other name is used as the id itself.
                Select Case res.Value("Method", Nothing)
                    Case "OCI"
                        SetComboId(cmbMethod, "equBroadsoft")
                    Case "CTI"
                        SetComboId(cmbMethod, "equBroadsoft2")
                    Case "CTITLS"
                        SetComboId(cmbMethod, "equBroadsoft2T")
                    Case "HTTP"
                        SetComboId(cmbMethod, "equBroadsoft3")
                    Case "BTBC"
                        SetComboId(cmbMethod, "devBTBC")
                    Case Else
                        SetComboId(cmbMethod, res.Value("Method", Nothing))
                End Select
            End If
            If Len(res.Value("XSIURL", Nothing)) > 0 Then txtServer.Text = res.Value("XSIURL", Nothing)
            ' When both URLs are present the EWS address wins, since it is applied last.
            If Len(res.Value("EWSURL", Nothing)) > 0 Then txtServer.Text = res.Value("EWSURL", Nothing)
            If Len(res.Value("BwUserId", Nothing)) > 0 Then txtDevice.Text = res.Value("BwUserId", Nothing)
            If Len(res.Value("BwPassword", Nothing)) > 0 Then txtPassword.Text = res.Value("BwPassword", Nothing)
        End If

        On Error Resume Next
        Dim cmbmode As ComboBox = CObj(Me.ParentForm).cmbmode
        On Error GoTo ErrorHandler
        ' Without the parent's mode combo there is nothing to fill, so the rest is skipped.
        If cmbmode Is Nothing Then Exit Sub

        Dim sLicenses As String = ""
        Dim sRegKey As String = m_Device.RegistryKey
        Dim sData As String = My.Computer.Registry.GetValue(sRegKey, "Data", "")
        Dim sLicensesUser As String = ""
        Dim sLicenseUser As String = ""
        ' Stored Data is used only when its EncodeHash equals the default value of a separate
        ' registry key. The decoded text is cut at the first ":#:" marker and parsed as a packet.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DigitalPersona\Applications\Sim", "", "") = EncodeHash(sData) Then
            sData = DecodeText(sData)
            sData = Strings.Left(sData, InStr(sData + ":#:", ":#:") - 1)
            If Len(sData) = 0 Then GoTo noSimData
            Dim dbPkt As dbPacket = UCDatabase.StringToPacket(sData)

            ' License names are joined into a comma list, and Mid from position 2 drops the
            ' leading comma. LicenseAllocated gives the one to preselect.
            For Each License As dbPacket In dbPkt.SubPacket("Licenses", False).SubPackets
                sLicensesUser = sLicensesUser & "," & License.InnerText
            Next
            sLicensesUser = Mid(sLicensesUser, 2)
            sLicenseUser = dbPkt.Value("LicenseAllocated", "")
            GoTo simDataRead
        End If
noSimData:
        ' Without usable stored data, the branded ClientLicenses list applies, with "CLIENT,CRM"
        ' as its default.
        sLicensesUser = m_Device.m_Branding2.GetText("ClientLicenses", "CLIENT,CRM")
simDataRead:

        ' The running assembly's name limits which licenses may be offered. An unlisted name
        ' leaves sLicenses empty, so every license is filtered out.
        Select Case UCase(My.Application.Info.AssemblyName)
            Case "CONNECT", "COMMUNICATOR", "PHONE"
                sLicenses = "CLIENT,PRESENCE,CRM"
            Case "OPERATOR"
                sLicenses = "OPERATOR"
            Case "PRESENCEVIEW"
                sLicenses = "PRESENCE"
            Case "INTEGRATOR"
                sLicenses = "PRESENCE,CRM"
        End Select
        cmbmode.Items.Clear()
        For Each License As String In sLicensesUser.Split(",")
            ' Filtering is a case-insensitive substring test, so "crm" passes against
            ' "CLIENT,PRESENCE,CRM".
            If InStr(sLicenses, License, CompareMethod.Text) = 0 Then Continue For
            Dim Item As New dbPacket
            Item.Value("Name", Nothing) = m_Device.m_Branding2.GetText("License-" & License, License)
            Item.Value("Id", Nothing) = License
            Item.ToStringName = "Name"
            cmbmode.Items.Add(Item)
        Next

        ' An empty list gets a single NONE item, so the combo still has something to select.
        If cmbmode.Items.Count = 0 Then
            Dim Item As New dbPacket
            Item.Value("Name", Nothing) = QT("No license", False, "", "")
            Item.Value("Id", Nothing) = "NONE"
            Item.ToStringName = "Name"
            cmbmode.Items.Add(Item)
            sLicenseUser = "NONE"
        End If
        SetComboId(cmbmode, sLicenseUser)

        If cmbmode.SelectedIndex = -1 Then cmbmode.SelectedIndex = 0
        ' The combo is editable only when it offers two or more choices.
        cmbmode.Enabled = cmbmode.Items.Count > 1
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  SetValuesLic")
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread, queued from cmbMethod_SelectedIndexChanged, so loading the
    ''' equipment library and its directory does not block the form. The result returns to the UI
    ''' thread through BeginInvoke.
    ''' </summary>
    Sub SetTapiDevice(ByVal state As Object)
        On Error GoTo ErrorHandler

        Dim sEquipment As String = m_Config.Value("Equipment", Nothing)
        ' The "-devicesource" switch tries three fixed paths in turn. Otherwise a bare name
        ' resolves to a DLL beside the application, and a value containing "\" is used as a path.
        If InStr(Command, "-devicesource", CompareMethod.Text) <> 0 Then
            sEquipment = "c:\source.net\suite.25\Equipments\" + sEquipment + "\bin\" + sEquipment + ".dll"
            If Exist(sEquipment) = False Then sEquipment = "c:\source.net\suite.25\Equipments\TapiPBXs\equ" & Mid(m_Config.Value("Equipment", Nothing), 4) & "\bin\" & m_Config.Value("Equipment", Nothing) & ".dll"
            If Exist(sEquipment) = False Then sEquipment = "c:\source.net\suite.25\Equipments\TapiPBXs\equTapi" & Mid(m_Config.Value("Equipment", Nothing), 4) & "\bin\" & m_Config.Value("Equipment", Nothing) & ".dll"
        ElseIf InStr(sEquipment, "\") = 0 Then
            sEquipment = My.Application.Info.DirectoryPath + "\" + sEquipment + ".dll"
        End If
        ' The created type is "<Equipment>.Equipment" from that file. The object is kept in
        ' m_Equipment for tapConfigure_Click.
        m_Equipment = CreateNetObjectFrom(sEquipment, m_Config.Value("Equipment", Nothing) & ".Equipment")

        If m_Equipment IsNot Nothing Then
            If m_Device.m_Branding2 IsNot Nothing Then
                m_Config.Value("PbxType", Nothing) = m_Device.m_Branding2.GetText("PbxType", "")
            End If
            ' Initialize, Connect and GetDirectory run in that order; only the last result reaches
            ' the UI.
            Dim res As dbResult = m_Equipment.Initialize(m_Config)
            res = m_Equipment.Connect()
            res = m_Equipment.GetDirectory()
            ' Controls must be touched on the UI thread, hence BeginInvoke rather than a direct
            ' call.
            Me.BeginInvoke(New Delegate_SetTapiDeviceUI(AddressOf SetTapiDeviceUI), res)
        End If
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  SetTapiDevice")
        Resume Next
    End Sub

    Delegate Sub Delegate_SetTapiDeviceUI(ByVal res As dbResult)
    ''' <summary>
    ''' Fills tapDevice from the result's Extensions. Each item's Id becomes its Name, and its
    ''' display text is "ShortName - Name", such as "201 - Reception", or just "201" when Name is
    ''' empty. The list is then enabled and the saved DeviceName reselected.
    ''' </summary>
    Sub SetTapiDeviceUI(ByVal res As dbResult)
        On Error GoTo ErrorHandler

        tapDevice.Items.Clear()
        For Each Extension As dbPacket In res.Packet.SubPacket("Extensions", False).SubPackets
            Extension.Value("Id", Nothing) = Extension.Value("Name", Nothing)
            Extension.Value("NiceName", Nothing) = Extension.Value("ShortName", Nothing) & IIf(Len(Extension.Value("Name", Nothing)) > 0, " - ", "") & Extension.Value("Name", Nothing)
            Extension.ToStringName = "NiceName"
            tapDevice.Items.Add(Extension)
        Next
        tapDevice.Enabled = True
        SetComboId(tapDevice, m_Config.Value("DeviceName", Nothing))
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  SetTapiDeviceUI")
        Resume Next
    End Sub

    ''' <summary>
    ''' The area reload is deferred with BeginInvoke so it runs after the selection event has
    ''' finished.
    ''' </summary>
    Private Sub locCountry_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles locCountry.SelectedValueChanged
        On Error GoTo ErrorHandler
        Me.BeginInvoke(New Delegate_locCountry_SelectedValueChanged2(AddressOf locCountry_SelectedValueChanged2))
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  locCountry_SelectedValueChanged")
        Resume Next
    End Sub
    Delegate Sub Delegate_locCountry_SelectedValueChanged2()
    ''' <summary>
    ''' Reloads the area list for the selected country from the connection opened by InitLocation,
    ''' keeping the current area where possible.
    ''' </summary>
    Sub locCountry_SelectedValueChanged2()
        On Error GoTo ErrorHandler


        Dim clsLoc As New clsLocation
        clsLoc = locCountry.SelectedItem
        ' Id is an Integer, so the concatenated SQL contains only a number. Non-geographic areas
        ' are excluded.
        Dim lozCmdMain As New System.Data.OleDb.OleDbCommand("SELECT Area.* FROM Area inner join Country on Area.CountryId=Country.Id where Country.Id=" + CStr(clsLoc.Id) + " and not NonGeographic order by Area.Name", gLocConn)
        Dim rdrZipMain As System.Data.OleDb.OleDbDataReader
        rdrZipMain = lozCmdMain.ExecuteReader

        If rdrZipMain Is Nothing Then Exit Sub
        ' Both combos are disabled while loading and the area box shows a wait message; the
        ' previous text is kept in sText for later restoring.
        locArea.Enabled = False
        locCountry.Enabled = False

        Dim sText As String = locArea.Text
        locArea.Text = "..."
        locArea.Text = m_Device.QT("Please wait", False, "", "") + "..."

        locArea.Items.Clear()
        Dim clsLocArea As clsLocation
        Dim iCount As Integer
        While rdrZipMain.Read
            clsLocArea = New clsLocation
            clsLocArea.Id = CInt(rdrZipMain!Id)
            ' Drops as many leading characters as the country code has and puts the country's
            ' Prefix in front. With country code "44", Prefix "0" and area code "4420", Mid gives
            ' "20", and the result is "020".
            clsLocArea.Code = clsLoc.Prefix + Mid(CStr(rdrZipMain!Code), Len(clsLoc.Code) + 1)
            clsLocArea.Name = QT("Location:" & rdrZipMain!Name, False, "", "")
            locArea.Items.Add(clsLocArea)

            iCount += 1
            ' Every tenth row, DoEvents keeps the form responsive, and the loop stops early when
            ' m_Quit is set.
            If (iCount Mod 10) = 0 Then
                If m_Quit Then Exit While
                Windows.Forms.Application.DoEvents()
            End If
        End While
        rdrZipMain.Close()
        locCountry.Enabled = True
        locArea.Enabled = True

        ' The saved area is reselected. If it is not found, the earlier text is restored, and if
        ' nothing is selected the first area is taken.
        Dim sTmp As String = m_Config.Value("LocationAreaId", Nothing)
        If Len(sTmp) > 0 Then SetComboId(locArea, sTmp)
        If locArea.SelectedItem Is Nothing Then locArea.Text = sText

        If locArea.Items.Count > 0 AndAlso locArea.SelectedIndex = -1 Then
            locArea.SelectedIndex = 0
        End If
        ' With one area or none, the area list and its label are hidden.
        locArea.Visible = locArea.Items.Count > 1
        lLocArea.Visible = locArea.Items.Count > 1
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  locCountry_SelectedValueChanged2")
        Resume Next
    End Sub

    Dim gLocPath As String
    ''' <summary>
    ''' Shared by InitLocation, which opens it, and the area loader, which queries it.
    ''' </summary>
    Dim gLocConn As New System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Opens Areas.lib from the application folder and fills the country list. It must run before a
    ''' country selection loads areas.
    ''' </summary>
    Sub InitLocation()

        On Error GoTo ErrorHandler

        gLocPath = My.Application.Info.DirectoryPath + "\"
        ' The earlier connection is closed before a new one is made, so repeated calls do not
        ' leave one open.
        gLocConn.Close()
        gLocConn = New System.Data.OleDb.OleDbConnection
        ' The OLE DB provider depends on process bitness: ACE for a 64-bit process, Jet 4.0 for a
        ' 32-bit one.
        If Environment.Is64BitProcess Then
            gLocConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Data source=" + gLocPath + "Areas.lib"
        Else
            gLocConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" + gLocPath + "Areas.lib"
        End If
        gLocConn.Open()

        Dim lozCmdMain As New System.Data.OleDb.OleDbCommand("SELECT * FROM Country order by name", gLocConn)
        Dim rdrZipMain As System.Data.OleDb.OleDbDataReader
        rdrZipMain = lozCmdMain.ExecuteReader

        If rdrZipMain Is Nothing Then Exit Sub
        Dim clsLoc As clsLocation
        While rdrZipMain.Read
            clsLoc = New clsLocation
            clsLoc.Id = CInt(rdrZipMain!Id)
            clsLoc.Name = QT("Location:" & rdrZipMain!Name, False, "", "")
            ' Appending "" turns a DBNull field into an empty string.
            clsLoc.Code = rdrZipMain!Code & ""
            ' Prefix is empty when StdAccess is "1" and otherwise equals StdAccess; the area
            ' loader puts it in front of area codes.
            clsLoc.Prefix = IIf(rdrZipMain!StdAccess & "" = "1", "", rdrZipMain!StdAccess & "")
            clsLoc.InternationalAccess = rdrZipMain!InternationalAccess & ""
            clsLoc.StdAccess = rdrZipMain!StdAccess & ""
            locCountry.Items.Add(clsLoc)
        End While
        rdrZipMain.Close()
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  InitLocation")
        Resume Next
    End Sub
    ''' <summary>
    ''' Item type for the country and area combos. ToString gives "Code - Name", or the name alone
    ''' when there is no code; GetValues relies on this to read the code back from the combo text.
    ''' </summary>
    Public Class clsLocation
        Public Id As Integer
        Public Code, Name, Prefix, InternationalAccess, StdAccess As String
        Public Overrides Function ToString() As String
            Return Code & IIf(Len(Code) > 0, " - ", "") & Name
        End Function
    End Class

    Private Sub tapDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tapDevice.SelectedIndexChanged
        On Error GoTo ErrorHandler

        ' Configure is available only while a line is selected.
        tapConfigure.Enabled = tapDevice.SelectedIndex > -1
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  tapDevice_SelectedIndexChanged")
        Resume Next
    End Sub

    Private Sub tapConfigure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tapConfigure.Click
        On Error GoTo ErrorHandler

        Dim tagDevice As dbPacket = tapDevice.SelectedItem
        Dim iIndex As Integer = tagDevice.Value("LineIndex", -1)
        ' Configure is abandoned and disabled when no equipment object has been loaded or the line
        ' index is -1.
        If m_Equipment Is Nothing Or iIndex = -1 Then
            tapConfigure.Enabled = False
            Exit Sub
        End If
        Dim res As dbResult = m_Equipment.Configure(tagDevice)
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  tapConfigure_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles edits to both the password and the username. When either differs from the saved
    ''' value, the registry's PasswordFail flag is reset to "0"; changes are ignored while SetValues
    ''' fills the fields.
    ''' </summary>
    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged, txtDevice.TextChanged
        On Error GoTo ErrorHandler

        If bIgnoreChange Then Exit Sub
        If txtPassword.Text = DecodeText(Trim(m_Config.Value("Password", Nothing))) And txtDevice.Text = m_Config.Value("User", Nothing) Then Exit Sub
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "PasswordFail", "0")
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  txtPassword_TextChanged")
        Resume Next
    End Sub

    Private Sub cmbMethod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMethod.SelectedIndexChanged
        On Error GoTo ErrorHandler

        Select Case cmbMethod.SelectedItem.id
            Case "EQUTAPI"
                ' TAPI swaps to its own panel, moves the location panel beneath it and sizes the
                ' control to end there. The device list stays disabled until SetTapiDeviceUI fills
                ' it from the background load.
                pnlHosted.Visible = False
                pnlTapi.Visible = True
                pnlLocation.Top = pnlTapi.Bottom
                Me.Height = pnlLocation.Bottom
                ThreadPool.QueueUserWorkItem(AddressOf SetTapiDevice)
                tapDevice.Enabled = False
                SetComboId(tapDevice, m_Config.Value("DeviceName", Nothing))
            Case "EQUBROADSOFT", "EQUBROADSOFT2", "EQUBROADSOFT2T", "EQUBROADSOFT3", "EQUGENBAND", "EQUNUVIA", "EQUMETASWITCH", "EQUUNIVERSE", "EQUTELENCY", "EQURINGCENTRAL", "EQUPORTAONE", "EQUTELEPO", "EQUNETSAPIENS", "EQUCSTAXML", "EQUNTA", "DEVBTBC", "EQU4PSA"
                ' Hosted methods restore the stored User. DEVBTBC then locks and clears the
                ' credentials, EQUTELENCY locks the server box to the stored IP (with a fixed host
                ' as the second argument), and the others are editable. Directory mode follows the
                ' server box's enabled state.
                txtDevice.Text = m_Config.Value("User", Nothing)
                txtDevice.Enabled = True
                txtPassword.Enabled = True
                If cmbMethod.SelectedItem.Id = "DEVBTBC" Then
                    txtServer.Enabled = False
                    txtDevice.Enabled = False
                    txtPassword.Enabled = False
                    txtDevice.Text = ""
                ElseIf cmbMethod.SelectedItem.Id = "EQUTELENCY" Then
                    txtServer.Enabled = False
                    txtServer.Text = m_Config.Value("IP", "api.sandbox.telency.com")
                Else
                    txtServer.Enabled = True
                End If
                cmbDirectoryMode.Enabled = txtServer.Enabled
                SLabel.Text = m_Device.QT("Ser&ver:", True, "", "")
                ELabel.Text = m_Device.QT("&Username:", True, "", "")

                ' Values supplied through gAdUser lock the matching field; the password box then
                ' shows only "*".
                If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.User") Then
                    txtDevice.Enabled = False
                    txtDevice.Text = gAdUser.Value("Settings\Machine.Devices.MainDevice.User", Nothing)
                End If
                If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.Password") Then
                    txtPassword.Enabled = False
                    txtPassword.Text = "*"
                End If

            Case "EQUNECACD"
                SLabel.Text = m_Device.QT("SQL ser&ver:", True, "", "")
                ELabel.Text = m_Device.QT("SQL &username:", True, "", "")
                PLabel.Text = m_Device.QT("SQL &password:", True, "", "")
            Case Else
                SLabel.Text = m_Device.QT("&PBX:", True, "", "")
                ELabel.Text = m_Device.QT("E&xtension:", True, "", "")
        End Select
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  txtPassword_TextChanged")
        Resume Next
    End Sub

    Private Sub chkSoftphone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSoftphone.CheckedChanged
        On Error GoTo ErrorHandler


        On Error Resume Next
        ' Late-bound call to the parent form. Errors are ignored, so a parent without ShowAudio
        ' does nothing.
        CObj(Me.ParentForm).ShowAudio(chkSoftphone.Checked)
        Exit Sub
ErrorHandler:
        DealError(Err.Description + "  @  chkSoftphone_CheckedChanged")
        Resume Next
    End Sub

    ''' <summary>
    ''' Created on a worker thread by SetTapiDevice and later used from the UI thread by
    ''' tapConfigure_Click.
    ''' </summary>
    Public m_Equipment As UCClient.Interfaces.IEquipment = Nothing
    ''' <summary>
    ''' Checked between batches of area rows so loading can stop early.
    ''' </summary>
    Private m_Quit As Boolean
    ''' <summary>
    ''' True while SetValues fills the text boxes, so txtPassword_TextChanged ignores those changes.
    ''' </summary>
    Private bIgnoreChange As Boolean = False
End Class
