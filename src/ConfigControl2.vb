''' <summary>
''' A settings panel that loads a device's connection settings into its controls and writes the
''' edited values back into the same packet. SetValues must run first. It stores the packet and
''' builds the method, server and directory-mode lists from branding text, the packet and
''' command-line switches. It then opens the location database through InitLocation. A country
''' change posts locCountry_SelectedValueChanged2, which refills the area list, and the method
''' combo's handler relabels and locks the credential boxes. GetValues reads the controls back,
''' resolving server addresses from branding per user domain, and returns the packet; the routines
''' report errors through Common.DealError and resume at the next statement.
''' </summary>
Public Class ConfigControl2

    ''' <summary>
    ''' Must be assigned before SetValues or GetValues run; nearly every branch reads branding text
    ''' through m_Branding2.
    ''' </summary>
    Public m_Device As devEquipment.Device = Nothing
    ''' <summary>
    ''' Replaced by the packet passed to SetValues, so GetValues writes into and returns the
    ''' caller's own object.
    ''' </summary>
    Dim m_Config As UCClient.dbPacket = New UCClient.dbPacket

    Dim gLocPath As String
    ''' <summary>
    ''' Opened by InitLocation and then reused by the area queries in
    ''' locCountry_SelectedValueChanged2.
    ''' </summary>
    Dim gLocConn As OleDb.OleDbConnection = New OleDb.OleDbConnection
    ''' <summary>
    ''' Country id and access codes cached from the last country read; GetValues copies them into
    ''' the packet even when no country is selected at that moment.
    ''' </summary>
    Dim m_CountryId As Integer = 0
    Dim m_IntAccess As String = ""
    Dim m_StdAccess As String = ""
    ''' <summary>
    ''' True while SetValues fills the credential boxes, so the TextChanged handler does not treat
    ''' that fill as a user edit.
    ''' </summary>
    Dim bIgnoreChange As Boolean = False

    ''' <summary>
    ''' Checked every tenth area row in InitLocation_old to end the fill early.
    ''' </summary>
    Dim m_Quit As Boolean = False

    ''' <summary>
    ''' One row from the location database, used as a combo item for both countries and areas.
    ''' </summary>
    Public Class clsLocation
        Public Id As Integer
        Public Code As String
        Public Name As String
        ''' <summary>
        ''' Standard access digits placed before area codes; empty when the country's StdAccess is
        ''' "1".
        ''' </summary>
        Public Prefix As String
        Public InternationalAccess As String
        Public StdAccess As String
        Public Overrides Function ToString() As String
            ' Code "1" with Name "United States" shows "1 - United States", and an empty Code
            ' shows only the name; GetValues and SetValues rely on this format when they cut the
            ' text at the first space.
            Return Code & IIf(Len(Code) > 0, " - ", "") & Name
        End Function
    End Class

    ''' <summary>
    ''' Writes control values into m_Config in a fixed order: method-specific user fields, directory
    ''' mode, branded server addresses, location, then the softphone flag. Because of Resume Next, a
    ''' failing line, such as reading the method with nothing selected, is reported and skipped, and
    ''' the packet is still returned with the other values filled.
    ''' </summary>
    Public Function GetValues() As UCClient.dbPacket
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler
        Dim sDirID As String
        Dim sDirName As String

        '----- Get new values
        sDirID = cmbMethod.SelectedItem.Id
        sDirName = sDirID

        ' Stored encoded; SetValues decodes it back into the password box.
        m_Config.Value("Password", True) = Common.EncodeText(Trim(txtPassword.Text))

        ' A branded serial is copied to the device's own registry key only under the SERVICECHECK
        ' licensing setting.
        If m_Device.m_Branding2.GetText("Licensing", "SERVICECHECK") = "SERVICECHECK" Then
            Dim Serial As String = m_Device.m_Branding2.GetText("Serial", "")
            If Len(Serial) > 0 Then
                Dim sSubKey = m_Device.RegistryKey()
                My.Computer.Registry.SetValue(sSubKey, "Serial", Serial)
            End If
        End If

        Select Case sDirID
            Case "EQUBROADSOFT", "EQUBROADSOFT2", "EQUBROADSOFT2T", "EQUBROADSOFT3"
                m_Config.Value("User", True) = Trim(txtDevice.Text)
                m_Config.Value("Device", True) = ""
            Case "EQUNETSAPIENS"
                txtDevice.Text = Trim(txtDevice.Text)
                m_Config.Value("User", True) = txtDevice.Text
                ' Device is the part before the first "@"; appending "@" makes the search always
                ' succeed, so "7001@dom" gives "7001" and "7001" stays "7001".
                m_Config.Value("Device", True) = Strings.Left(txtDevice.Text, InStr(txtDevice.Text & "@", "@") - 1)
                m_Config.Value("ClientSecret") = m_Device.m_Branding2.GetText("ClientSecret", "")
            Case "DEVBTBC"
                ' May still be replaced by the softphone check at the end.
                m_Config.Value("ShortName") = "devBTBC.Device"
            Case Else
                'BroadWorks 2/3
                m_Config.Value("Device", True) = Trim(txtDevice.Text)
        End Select

        If cmbDirectoryMode.SelectedItem IsNot Nothing Then
            m_Config.Value("DirectoryMode", True) = cmbDirectoryMode.SelectedItem.Id
        End If
        ' Uses the DirectoryMode just stored when branding has no CommonMode entry.
        m_Config.Value("CommonMode") = m_Device.m_Branding2.GetText("CommonMode", m_Config.Value("DirectoryMode"))

        If m_Device.m_Branding IsNot Nothing Then
            If Len(m_Device.m_Branding2.GetText("EWS", "")) > 0 Or Len(m_Device.m_Branding2.GetText("XSI", "")) > 0 Then

                ' Reads User before any "LAB:" prefix is stripped below, which leaves the domain
                ' part unchanged.
                Dim sUserName As String = m_Config.Value("User")
                ' Keeps only the text after the first "@": "ann@dom" gives "dom". With no "@",
                ' InStr points one past the end and the result is empty, so the lookups use the
                ' bare "EWS-" and "XSI-" keys.
                sUserName = Mid(sUserName, InStr(sUserName & "@", "@") + 1)

                ' Precedence runs from weakest to strongest: the server chosen in cmbServer, then
                ' a branding entry for the user's domain, then the LAB entries. Each later lookup
                ' takes the previous value as its fallback.
                m_Config.Value("Ip") = cmbServer.SelectedItem("EWS")
                m_Config.Value("Xsi") = cmbServer.SelectedItem("XSI")
                m_Config.Value("XsiPort") = m_Device.m_Branding2.GetText("XSIPORT", "")

                m_Config.Value("Ip") = m_Device.m_Branding2.GetText("EWS-" & sUserName, m_Config.Value("Ip"))
                m_Config.Value("Xsi") = m_Device.m_Branding2.GetText("XSI-" & sUserName, m_Config.Value("Xsi"))


                ' Case-insensitive "LAB:" prefix: its four characters are stripped from User and
                ' Lab is set, and SetValues puts the prefix back in front of the user on reload.
                If UCase(Strings.Left(m_Config.Value("User"), 4)) = "LAB:" Then
                    m_Config.Value("Ip") = m_Device.m_Branding2.GetText("LAB-EWS", m_Config.Value("Ip"))
                    m_Config.Value("Xsi") = m_Device.m_Branding2.GetText("LAB-XSI", m_Config.Value("Xsi"))
                    m_Config.Value("User") = Mid(m_Config.Value("User"), 5)
                    m_Config.Value("Lab") = "1"
                Else
                    m_Config.Value("Lab") = "0"
                End If
            End If
            If locCountry.SelectedItem IsNot Nothing Then
                ' Takes the text up to the first space, so "1 - United States" gives "1"; the
                ' appended space covers text with no space.
                m_Config.Value("LocationCountry", True) = Mid(locCountry.Text, 1, InStr(locCountry.Text & " ", " ") - 1)
                m_CountryId = locCountry.SelectedItem.id
                m_IntAccess = locCountry.SelectedItem.InternationalAccess
                m_StdAccess = locCountry.SelectedItem.StdAccess
            ElseIf Len(m_Device.m_Branding2.GetText("Country", "")) > 0 Then
                m_Config.Value("LocationCountry") = m_Device.m_Branding2.GetText("Country", "")
            End If
        End If

        ' Method and Equipment get the same id, so the next SetValues can select it from either
        ' key.
        m_Config.Value("Method") = sDirID
        m_Config.Value("Equipment") = sDirName

        ' The area id is stored only when an item is chosen, while Location below is cut from the
        ' box text even if it was typed.
        If locArea.SelectedItem IsNot Nothing Then
            m_Config.Value("LocationAreaId", True) = locArea.SelectedItem.Id
            m_Config.Value("LocationArea", True) = Mid(locArea.Text, 1, InStr(locArea.Text & " ", " ") - 1)
        End If

        m_Config.Value("Location", True) = Mid(locArea.Text, 1, InStr(locArea.Text & " ", " ") - 1)

        ' These may come from an earlier call or from the location load rather than from the
        ' current selection.
        m_Config.Value("LocationCountryId") = m_CountryId
        m_Config.Value("InternationalAccess") = m_IntAccess
        m_Config.Value("StdAccess") = m_StdAccess

        m_Config.Value("Softphone") = IIf(chkSoftphone.Checked, "1", "0")
        ' Written last so the softphone setting wins over the ShortName set for DEVBTBC.
        If chkSoftphone.Checked Then
            m_Config.Value("ShortName") = "devSip.Device"
        End If

        Return m_Config

        Exit Function
ErrorHandler:
        Common.DealError(Err.Description & " @ devEquipment.ConfigControl_GetValues")
        Resume Next
    End Function

    ''' <summary>
    ''' Loads _Config into the controls, replacing a Nothing packet with an empty one. The method
    ''' and server lists are built before the directory mode. Location comes last so the posted area
    ''' fill can find LocationAreaId in the packet. SetValuesLic then applies the licensing mode to
    ''' the parent form.
    ''' </summary>
    Public Sub SetValues(_Config As UCClient.dbPacket)
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler
        Dim sTmp As String
        Dim oPacket As UCClient.dbPacket

        Dim arrServers() As String
        Dim arrXsis() As String
        Dim DirectoryMode As String

        If m_Translate IsNot Nothing Then
            m_Translate.TranslateComponent(Me)
        End If


        PLabel.Text = m_Device.QT("&Password:", True, "", "")

        ' Set the object
        m_Config = _Config
        If m_Config Is Nothing Then
            m_Config = New UCClient.dbPacket
        End If

        ' Shields the credential assignments below from the TextChanged handler until the flag is
        ' cleared.
        bIgnoreChange = True
        txtPassword.Text = Common.DecodeText(m_Config.Value("Password"))
        ' Restores the "LAB:" prefix that GetValues strips from User.
        txtDevice.Text = IIf(Common.IsTrue(m_Config.Value("Lab")), "LAB:", "") & m_Config.Value("User")

        chkSoftphone.Text = QT("Use so&ftphone", False, "", "") & " " & QT("(requires restart)", False, "", "")
        chkSoftphone.Checked = Common.IsTrue(m_Config.Value("Softphone"))
        ' Follows the Softphone branding entry, whose fallback is "1" only when sip32.dll exists;
        ' the "-sip" switch below forces it visible.
        chkSoftphone.Visible = Common.IsTrue(m_Device.m_Branding2.GetText("Softphone", IIf(Common.Exist("sip32.dll"), "1", "0")))

        If InStr(Command(), "-sip", CompareMethod.Text) <> 0 Then
            chkSoftphone.Visible = True
        End If

        bIgnoreChange = False

        ' EWS and XSI are parallel ";" lists paired by position. Split on an empty string yields
        ' one empty entry, so the server list always gets at least one item.
        arrServers = m_Device.m_Branding2.GetText("EWS", "").Split(";")
        arrXsis = m_Device.m_Branding2.GetText("XSI", "").Split(";")
        DirectoryMode = m_Device.m_Branding2.GetText("DirectoryMode", "")

        linkForgotten.Tag = m_Device.m_Branding2.GetText("ForgotPasswordUrl", "")
        linkForgotten.Visible = Len(linkForgotten.Tag) > 0

        ' Ends the link at the panel's right edge: with the designer values 372 - 254 = 118.
        linkForgotten.Left = (pnlBasic.Right - linkForgotten.Width)

        ' Comma list of method ids to offer; an empty value falls back to the five default ids.
        Dim sEquipment As String = m_Config.Value("Equipment", "")
        If Len(sEquipment) = 0 Then
            sEquipment = "EQUBROADSOFT,EQUBROADSOFT2,EQUBROADSOFT2T,EQUBROADSOFT3,DEVBTBC"
        End If

        Dim arrEquipment() As String = sEquipment.Split(",")
        Dim sEquip As String
        ' Unknown ids are skipped, and EQUBROADSOFT and DEVBTBC are also skipped when Operator is
        ' true. The other listed ids force DirectoryMode to AUTO, which hides the directory-mode
        ' combo further down.
        For Each s In arrEquipment
            Dim Name As String
            sEquip = UCase(s)
            Select Case sEquip
                Case "EQUBROADSOFT"
                    Name = "OCI protocol"
                    If Common.IsTrue(m_Config.Value("Operator")) Then
                        Continue For
                    End If
                Case "EQUBROADSOFT2"
                    Name = "CTI protocol"
                Case "EQUBROADSOFT2T"
                    Name = "CTI-TLS protocol"
                Case "EQUBROADSOFT3"
                    Name = "HTTP(S) protocol"
                Case "EQUGENBAND"
                    Name = "uaCSTA protocol"
                    DirectoryMode = "AUTO"
                Case "EQUNUVIA"
                    Name = "SPiDR API"
                    DirectoryMode = "AUTO"
                Case "EQUMETASWITCH"
                    Name = "EAS"
                    DirectoryMode = "AUTO"
                Case "EQUNETSAPIENS"
                    Name = "SNAPsolution"
                    DirectoryMode = "AUTO"
                Case "EQUPORTAONE"
                    Name = "JSON-RPC"
                    DirectoryMode = "AUTO"
                Case "EQUUNIVERSE"
                    Name = "Universe"
                    DirectoryMode = "AUTO"
                Case "EQUTELENCY"
                    Name = "REST API"
                    DirectoryMode = "AUTO"
                Case "DEVBTBC"
                    Name = "UC One"
                    If Common.IsTrue(m_Config.Value("Operator")) Then
                        Continue For
                    End If
                Case Else
                    Continue For
            End Select
            oPacket = New UCClient.dbPacket
            oPacket.ToStringName = "Name"
            ' Upper-cased so GetValues and cmbMethod_SelectedIndexChanged can compare against
            ' upper-case literals.
            oPacket.Value("Id") = UCase(s)
            oPacket.Value("Name") = QT(Name, False, "", "")
            cmbMethod.Items.Add(oPacket)
        Next

        If cmbMethod.Items.Count = 0 Then
            pnlMethod.Visible = False
        Else
            Common.SetComboId(cmbMethod, UCase(m_Config.Value("Method", m_Config.Value("Equipment"))))

            ' A saved method missing from the list is appended under its raw id so it stays
            ' selected; with no saved method the first item is taken. Setting SelectedIndex raises
            ' SelectedIndexChanged when the index changes, so the method handler runs here.
            If cmbMethod.SelectedIndex = -1 Then
                If Len(m_Config.Value("Method")) > 0 Then
                    oPacket = New UCClient.dbPacket
                    oPacket.ToStringName = "Name"
                    oPacket.Value("Id") = UCase(m_Config.Value("Method"))
                    oPacket.Value("Name") = m_Config.Value("Method")
                    cmbMethod.Items.Add(oPacket)
                    cmbMethod.SelectedIndex = cmbMethod.Items.Count - 1
                Else
                    cmbMethod.SelectedIndex = 0
                End If
            End If

            ' With one method there is nothing to choose, so the combo is locked and its panel
            ' hidden.
            If cmbMethod.Items.Count = 1 Then
                cmbMethod.SelectedIndex = 0
                cmbMethod.Enabled = False
                pnlMethod.Visible = False
            End If
        End If

        Dim nServer As Integer

        cmbServer.Items.Clear()
        ' Pairs entries only up to the shorter list. EWS "A=h1;h2" with XSI "x1;x2" gives Name "A"
        ' with Id and EWS "h1" and XSI "x1", then "h2" as Id, EWS and Name with XSI "x2"; a third
        ' EWS entry with no XSI partner is dropped.
        For nServer = 1 To System.Math.Min(arrServers.Length, arrXsis.Length)

            oPacket = New UCClient.dbPacket
            oPacket.ToStringName = "Name"

            ' A "label=address" entry shows the label and keeps the text after the first "=" as
            ' both Id and EWS.
            If InStr(arrServers(nServer - 1), "=") > 0 Then
                oPacket.Value("Id") = Mid(arrServers(nServer - 1), InStr(arrServers(nServer - 1) & "=", "=") + 1)
                oPacket.Value("EWS") = oPacket.Value("Id")
                oPacket.Value("Name") = QT(Strings.Left(arrServers(nServer - 1), InStr(arrServers(nServer - 1) & "=", "=") - 1), False, "", "")
            Else
                oPacket.Value("Id") = arrServers(nServer - 1)
                oPacket.Value("EWS") = arrServers(nServer - 1)
                oPacket.Value("Name") = arrServers(nServer - 1)
            End If
            oPacket.Value("XSI") = arrXsis(nServer - 1)
            cmbServer.Items.Add(oPacket)

        Next

        ' Reselects by the saved IP; otherwise Math.Min gives index 0 when items exist and -1 when
        ' the list is empty.
        Common.SetComboId(cmbServer, m_Config.Value("IP", ""))
        If cmbServer.SelectedIndex = -1 Then cmbServer.SelectedIndex = Math.Min(0, cmbServer.Items.Count - 1)

        ' The server panel appears only when there is more than one server to choose from.
        pnlServer.Visible = cmbServer.Items.Count > 1

        cmbDirectoryMode.Items.Clear()

        oPacket = New UCClient.dbPacket("Mode", "Id=Group")
        oPacket.Value("Name") = QT("Group", False, "", "")
        oPacket.ToStringName = "Name"
        cmbDirectoryMode.Items.Add(oPacket)

        oPacket = New UCClient.dbPacket("Mode", "Id=Enterprise")
        oPacket.Value("Name") = QT("Enterprise", False, "", "")
        oPacket.ToStringName = "Name"
        cmbDirectoryMode.Items.Add(oPacket)

        oPacket = New UCClient.dbPacket("Mode", "Id=Auto")
        oPacket.Value("Name") = QT("Auto detect", False, "", "")
        oPacket.ToStringName = "Name"
        cmbDirectoryMode.Items.Add(oPacket)

        ' Command-line switches override branding and method, and a later match wins, so
        ' "-DirMode=Auto" beats the other two.
        If InStr(Command(), "-DirMode=Group", CompareMethod.Text) Then DirectoryMode = "GROUP"
        If InStr(Command(), "-DirMode=Enterprise", CompareMethod.Text) Then DirectoryMode = "ENTERPRISE"
        If InStr(Command(), "-DirMode=Auto", CompareMethod.Text) Then DirectoryMode = "AUTO"

        ' A forced mode hides the combo and its label but still selects the mode, so GetValues
        ' stores it. An item is appended when the id matches none of the three. The softphone box
        ' and link then move up into the freed space.
        If Len(DirectoryMode) > 0 Then
            cmbDirectoryMode.Visible = False
            lDirectoryMode.Visible = False

            Common.SetComboId(cmbDirectoryMode, DirectoryMode)
            If cmbDirectoryMode.SelectedIndex = -1 Then
                oPacket = New UCClient.dbPacket("Mode", "Id=" & DirectoryMode)
                oPacket.Value("Name") = DirectoryMode
                oPacket.ToStringName = "Name"
                cmbDirectoryMode.Items.Add(oPacket)

                Common.SetComboId(cmbDirectoryMode, DirectoryMode)

            End If

            chkSoftphone.Top = cmbDirectoryMode.Top + 1
            linkForgotten.Top = cmbDirectoryMode.Top
        Else
            Common.SetComboId(cmbDirectoryMode, m_Config.Value("DirectoryMode", "Group"))
        End If

        Dim sDirName As String = UCase(m_Config.Value("Equipment"))

        '----- Set security flag
        m_Config.Value("Password", True) = Common.EncodeText(Trim(txtPassword.Text))
        ' For these three equipment ids, gAdUser settings override and lock the username, and a
        ' stored password there locks the password box showing only "*".
        If (sDirName = "EQUBROADSOFT") Or (sDirName = "EQUBROADSOFT2") Or (sDirName = "EQUBROADSOFT3") Then
            If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.User") Then
                txtDevice.Enabled = False
                txtDevice.Text = gAdUser.Value("Settings\Machine.Devices.MainDevice.User")
            End If
            If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.Password") Then
                txtPassword.Enabled = False
                txtPassword.Text = "*"
            End If
        End If

        ' SessionOnly cuts the control at the bottom of the basic panel. DeviceLocation branding
        ' hides the location panel unless "-configurelocation" is on the command line. Otherwise
        ' the country list is loaded and a country chosen.
        If Common.IsTrue(m_Config.Value("SessionOnly")) Then
            Me.Height = pnlBasic.Bottom
        ElseIf (Common.IsTrue(m_Device.m_Branding2.GetText("DeviceLocation", "0")) And (InStr(Command(), "-configurelocation", CompareMethod.Text) = 0)) Then
            pnlLocation.Visible = False
        Else
            InitLocation()
            If Len(m_Device.m_Branding2.GetText("Country", "")) > 0 Then
                sTmp = m_Device.m_Branding2.GetText("Country", "")
                ' Branded Country "1" selects the id 221, and any other value selects by the text
                ' of its first comma entry; either way the country combo is then locked.
                If sTmp = "1" Then
                    Common.SetComboId(locCountry, 221)
                Else
                    Common.SetComboText(locCountry, Strings.Left(sTmp, InStr(sTmp & ",", ",") - 1))
                End If
                locCountry.Enabled = False
            Else
                sTmp = m_Config.Value("LocationCountryId")
                If Len(sTmp) > 0 Then Common.SetComboId(locCountry, sTmp)
                ' Falls back to the text "1 - United States" when the saved id selects nothing.
                If locCountry.SelectedIndex = -1 Then Common.SetComboText(locCountry, "1 - United States")
            End If

            sTmp = m_Config.Value("LocationAreaId")
            ' The areas may not be loaded yet, because their fill is posted by the country change
            ' handler; that handler reapplies LocationAreaId itself once the list is filled.
            If Len(sTmp) > 0 Then Common.SetComboId(locArea, sTmp)
        End If

        ' Nothing means no licensing result, so only the registry mode is applied to the parent
        ' form.
        SetValuesLic(Nothing)

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & " @ devEquipment.ConfigControl_SetValues")
        Resume Next
    End Sub


    ''' <summary>
    ''' Opens the location database and reads the branded countries, keeping only the last matching
    ''' row, then fills the area list for that country. m_Quit is checked every tenth row, and
    ''' Application.DoEvents keeps the window responsive during the fill.
    ''' </summary>
    Sub InitLocation_old()
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        gLocPath = "" & My.Application.Info.DirectoryPath & "\"

        gLocConn = New OleDb.OleDbConnection
        ' The Jet 4.0 provider exists only for 32-bit processes, so a 64-bit process opens the
        ' same file through the ACE provider.
        If System.Environment.Is64BitProcess Then
            gLocConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Data source=" & gLocPath & "Areas.lib"
        Else
            gLocConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & gLocPath & "Areas.lib"
        End If
        gLocConn.Open()

        Dim sCountryCode As String = m_Device.m_Branding2.GetText("Country", "1")

        Dim sChar As String
        Dim sLOC As String = ""

        ' Adds one "Code=? or " per comma entry, and the last four characters " or " are cut off,
        ' so "1,44" gives "Code=? or Code=?". OleDb binds "?" by position, so the parameters are
        ' added in the same order.
        For Each sChar In sCountryCode.Split(",")
            sLOC = sLOC & "Code=? or "
        Next
        Dim oCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT * FROM " & _
                                                         "Country where " & _
                                                         Strings.Left(sLOC, Len(sLOC) - 4), _
                                                         gLocConn)
        For Each sChar In sCountryCode.Split(",")
            oCmd.Parameters.AddWithValue("Code", sChar)
        Next

        Dim oRdr As OleDb.OleDbDataReader
        oRdr = oCmd.ExecuteReader
        ' A single object is reused, so after the loop it and the cached access codes hold the
        ' last matching country.
        Dim Item As clsLocation = New clsLocation
        If oRdr IsNot Nothing Then
            While (oRdr.Read)
                Item.Id = oRdr.Item("Id")
                Item.Name = QT("Location:" & oRdr.Item("Name"), False, "", "")
                Item.Code = oRdr.Item("Code") & ""
                Item.Prefix = IIf(oRdr.Item("StdAccess") & "" = "1", "", oRdr.Item("StdAccess") & "")

                m_CountryId = oRdr.Item("Id")
                m_IntAccess = oRdr.Item("InternationalAccess")
                m_StdAccess = oRdr.Item("StdAccess")
            End While
        End If

        ' Excludes non-geographic areas and sorts by name.
        oCmd = New OleDb.OleDbCommand("SELECT Area.* FROM Area inner " & _
                                              "join Country on Area.CountryId=Country.Id " & _
                                              "where Country.Id=" & Item.Id & " and not NonGeographic " & _
                                              "order by Area.Name", _
                                              gLocConn)
        oRdr = oCmd.ExecuteReader
        If oRdr Is Nothing Then
            Exit Sub
        End If

        Dim nCount As Integer
        Dim sTmp As String

        locArea.Enabled = False
        ' Saves the area text, shows a wait message while the list loads, and restores the text
        ' afterwards.
        sTmp = locArea.Text
        locArea.Text = "..."
        locArea.Text = m_Device.QT("Please wait", False, "", "") & "..."


        locArea.Items.Clear()
        Dim ItemA As clsLocation
        While (oRdr.Read)
            ItemA = New clsLocation
            ItemA.Id = oRdr.Item("Id")
            ' Drops the country code from the area code and puts the access prefix in front:
            ' country "44" with StdAccess "0" turns "44207" into "0207".
            ItemA.Code = Item.Prefix & Mid(oRdr.Item("Code"), Len(Item.Code) + 1)
            ItemA.Name = QT("Location:" & oRdr.Item("Name"), False, "", "")

            locArea.Items.Add(ItemA)

            nCount += 1
            If (nCount Mod 10) = 0 Then
                If m_Quit Then
                    Exit While
                End If
                Application.DoEvents()
            End If
        End While
        locArea.Enabled = True
        locArea.Text = sTmp

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  InitLocation")
        Resume Next
    End Sub

    Private Sub locCountry_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles locCountry.SelectedValueChanged
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        ' BeginInvoke posts the area reload to the window's message queue, so it runs after this
        ' event returns and after the caller has finished selecting the country.
        Me.BeginInvoke(New Delegate_locCountry_SelectedValueChanged2(AddressOf locCountry_SelectedValueChanged2))

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  locCountry_SelectedValueChanged")
        Resume Next
    End Sub

    Delegate Sub Delegate_locCountry_SelectedValueChanged2()

    ''' <summary>
    ''' Reloads the areas for the selected country using the same query and code rule as
    ''' InitLocation_old, then reselects the saved area. Both combos stay disabled while
    ''' Application.DoEvents runs every ten rows, so a second country change cannot start a fill
    ''' midway.
    ''' </summary>
    Sub locCountry_SelectedValueChanged2()
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        Dim oCmd As OleDb.OleDbCommand

        Dim oRdr As OleDb.OleDbDataReader
        Dim Item As clsLocation = New clsLocation
        Item = locCountry.SelectedItem

        oCmd = New OleDb.OleDbCommand("SELECT Area.* FROM Area inner " & _
                                              "join Country on Area.CountryId=Country.Id " & _
                                              "where Country.Id=" & Item.Id & " and not NonGeographic " & _
                                              "order by Area.Name", _
                                              gLocConn)
        oRdr = oCmd.ExecuteReader
        If oRdr Is Nothing Then
            Exit Sub
        End If

        Dim nCount As Integer
        Dim sTmp As String
        Dim ItemA As clsLocation

        locArea.Enabled = False
        locCountry.Enabled = False
        sTmp = locArea.Text
        locArea.Text = "..."
        locArea.Text = m_Device.QT("Please wait", False, "", "") & "..."

        locArea.Items.Clear()
        While (oRdr.Read)
            ItemA = New clsLocation
            ItemA.Id = oRdr.Item("Id")

            ' StdAccess "1" gives an empty prefix, so under country "1" the area code "1212"
            ' becomes "212".
            ItemA.Code = Item.Prefix & Mid(oRdr.Item("Code"), Len(Item.Code) + 1)
            ItemA.Name = QT("Location:" & oRdr.Item("Name"), False, "", "")

            locArea.Items.Add(ItemA)

            nCount += 1
            If (nCount Mod 10) = 0 Then
                Application.DoEvents()
            End If
        End While
        oRdr.Close()

        locCountry.Enabled = True
        locArea.Enabled = True

        Dim sAreaId As String = m_Config.Value("LocationAreaId")
        If Len(sAreaId) > 0 Then Common.SetComboId(locArea, sAreaId)

        ' If the saved area is not in the list, the text from before the reload is restored; if
        ' that selects nothing either, the first area is chosen.
        If locArea.SelectedItem Is Nothing Then locArea.Text = sTmp
        If (locArea.Items.Count > 0) AndAlso (locArea.SelectedIndex = -1) Then locArea.SelectedIndex = 0

        ' With one area or none there is nothing to choose, so the combo and its label are hidden,
        ' though a single area is still selected.
        locArea.Visible = locArea.Items.Count > 1
        lLocArea.Visible = locArea.Items.Count > 1

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  locCountry_SelectedValueChanged2")
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the location database and lists every country whose code appears in the branded comma
    ''' list, which defaults to "1", sorted by name. It then selects one; a change of selection
    ''' raises SelectedValueChanged, which posts the area fill.
    ''' </summary>
    Sub InitLocation()
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        gLocPath = "" & My.Application.Info.DirectoryPath & "\"

        gLocConn = New OleDb.OleDbConnection
        If System.Environment.Is64BitProcess Then
            gLocConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Data source=" & gLocPath & "Areas.lib"
        Else
            gLocConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & gLocPath & "Areas.lib"
        End If
        gLocConn.Open()

        Dim sCountryCode As String = m_Device.m_Branding2.GetText("Country", "1")
        Dim sChar As String
        Dim sLOC As String = ""

        For Each sChar In sCountryCode.Split(",")
            sLOC = sLOC & "Code=? or "
        Next

        ' A single country code gives a fixed list that cannot be typed into.
        If InStr(sCountryCode, ",") = 0 Then
            locCountry.DropDownStyle = ComboBoxStyle.DropDownList
        End If
        Dim oCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT * FROM " & _
                                                         "Country where " & _
                                                         Strings.Left(sLOC, Len(sLOC) - 4) & _
                                                         " order by name", _
                                                         gLocConn)
        For Each sChar In sCountryCode.Split(",")
            oCmd.Parameters.AddWithValue("Code", sChar)
        Next
        Dim oRdr As OleDb.OleDbDataReader
        oRdr = oCmd.ExecuteReader
        If oRdr IsNot Nothing Then
            While (oRdr.Read)
                Dim Item As clsLocation
                Item = New clsLocation
                Item.Id = oRdr.Item("Id")
                Item.Name = oRdr.Item("Name") & ""
                Item.Code = oRdr.Item("Code") & ""
                Item.Prefix = IIf(oRdr.Item("StdAccess") & "" = "1", "", oRdr.Item("StdAccess") & "")
                Item.InternationalAccess = oRdr.Item("InternationalAccess") & ""
                Item.StdAccess = oRdr.Item("StdAccess") & ""

                locCountry.Items.Add(Item)

            End While
            oRdr.Close()
        End If

        ' A saved id above zero wins, and Val of an empty or non-numeric value is 0. Otherwise
        ' code "1" selects the id 221, and any other list selects by the text of its first code.
        If Val(m_Config.Value("LocationCountryId")) > 0 Then
            Common.SetComboId(locCountry, Val(m_Config.Value("LocationCountryId")))
        ElseIf sCountryCode = "1" Then
            Common.SetComboId(locCountry, 221)
        Else
            Common.SetComboText(locCountry, Strings.Left(sCountryCode, InStr(sCountryCode & ",", ",") - 1))
        End If

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  InitLocation")
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles both the username and the password box. PasswordFail is reset to "0" as soon as
    ''' either field differs from the stored value, but not while SetValues fills them.
    ''' </summary>
    Private Sub txtPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtDevice.TextChanged, txtPassword.TextChanged
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        If bIgnoreChange Then Exit Sub
        ' No reset when both boxes match the stored values, comparing against the decoded
        ' password.
        If ((txtPassword.Text = Common.DecodeText(Trim(m_Config.Value("Password"))))) And (txtDevice.Text = m_Config.Value("User")) Then
            Exit Sub
        End If

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "PasswordFail", "0")

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  txtPassword_TextChanged")
        Resume Next
    End Sub

    ''' <summary>
    ''' Applies a licensing result, when there is one, to the method and credential controls, then
    ''' locks the parent form's mode combo to the registry Mode value. These credential assignments
    ''' run with bIgnoreChange false, so the TextChanged handler compares them against the stored
    ''' values.
    ''' </summary>
    Sub SetValuesLic(res As UCClient.dbResult)
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        If res IsNot Nothing Then
            If Len(res.Value("AddinInclude")) > 0 Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Include", res.Value("AddinInclude"))
            End If
            If Len(res.Value("Method")) > 0 Then
                ' Short method names from the result map to method ids; any other value is passed
                ' through unchanged.
                Select Case res.Value("Method")
                    Case "OCI"
                        Common.SetComboId(cmbMethod, "equBroadsoft")
                    Case "CTI"
                        Common.SetComboId(cmbMethod, "equBroadsoft2")
                    Case "CTITLS"
                        Common.SetComboId(cmbMethod, "equBroadsoft2T")
                    Case "HTTP"
                        Common.SetComboId(cmbMethod, "equBroadsoft3")
                    Case "BTBC"
                        Common.SetComboId(cmbMethod, "devBTBC")
                    Case Else
                        Common.SetComboId(cmbMethod, res.Value("Method"))
                End Select
            End If
            If Len(res.Value("BwUserId")) > 0 Then
                txtDevice.Text = res.Value("BwUserId")
            End If
            If Len(res.Value("BwPassword")) > 0 Then
                txtPassword.Text = res.Value("BwPassword")
            End If
        End If

        Dim sMode As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Mode", "")
        Dim cmbMode As ComboBox

        ' The parent form is reached late-bound. If it has no cmbmode member, the error is
        ' swallowed, cmbMode stays Nothing and the routine ends.
        On Error Resume Next
        cmbMode = CObj(Me.ParentForm).cmbmode
        On Error GoTo ErrorHandler
        If cmbMode Is Nothing Then Exit Sub

        ' A registry Mode selects and locks that mode, appending an item when the list lacks it.
        ' The item is named from the branding entry "License-" plus the mode, or the mode itself.
        ' Without a Mode the combo stays free.
        If Len(sMode) > 0 Then
            Common.SetComboId(cmbMode, sMode)
            If cmbMode.SelectedIndex = -1 Then
                Dim oPacket As UCClient.dbPacket = New UCClient.dbPacket
                oPacket.Value("Name") = m_Device.m_Branding2.GetText("License-" & sMode, sMode)
                oPacket.Value("Id") = sMode
                oPacket.ToStringName = "Name"
                cmbMode.Items.Add(oPacket)
                Common.SetComboId(cmbMode, sMode)
            End If
            cmbMode.Enabled = False
        Else
            cmbMode.Enabled = True
        End If

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  SetValuesLic")
        Resume Next
    End Sub


    ''' <summary>
    ''' For the listed methods, the username box is refilled from the packet with any "LAB:" prefix.
    ''' DEVBTBC instead clears and locks it, enabling the password unless Licensing is WEBSERVICE,
    ''' and directory mode follows the username box. The gAdUser locks come after the enable flags
    ''' so they are not undone; other methods only get the extension label.
    ''' </summary>
    Private Sub cmbMethod_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbMethod.SelectedIndexChanged
        '--------------------------------------------------------------------------------
        On Error GoTo ErrorHandler

        Select Case cmbMethod.SelectedItem.id
            Case "EQUBROADSOFT", "EQUBROADSOFT2", "EQUBROADSOFT2T", "EQUBROADSOFT3", "EQUGENBAND", "EQUNUVIA", "EQUPORTAONE", "DEVBTBC"
                txtDevice.Text = IIf(Common.IsTrue(m_Config.Value("Lab")), "LAB:", "") & m_Config.Value("User")

                If cmbMethod.SelectedItem.id = "DEVBTBC" Then
                    txtDevice.Enabled = False
                    txtDevice.Text = ""
                    txtPassword.Enabled = m_Device.m_Branding2.GetText("Licensing", "SERVICECHECK") <> "WEBSERVICE"
                Else
                    txtDevice.Enabled = True
                    txtPassword.Enabled = True
                End If
                cmbDirectoryMode.Enabled = txtDevice.Enabled

                ELabel.Text = m_Device.QT("&Username:", True, "", "")

                If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.User") Then
                    txtDevice.Enabled = False
                    txtDevice.Text = gAdUser.Value("Settings\Machine.Devices.MainDevice.User")
                End If
                If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.Password") Then
                    txtPassword.Enabled = False
                    txtPassword.Text = "*"
                End If
            Case Else
                ELabel.Text = m_Device.QT("E&xtension:", True, "", "")
        End Select

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  cmbMethod_SelectedIndexChanged")
        Resume Next
    End Sub

    Private Sub chkSoftphone_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSoftphone.CheckedChanged
        On Error GoTo ErrorHandler

        ' ShowAudio is called late-bound on the parent form; a parent without it is reported
        ' through DealError.
        CObj(Me.ParentForm).ShowAudio(chkSoftphone.Checked)

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  chkSoftphone_CheckedChanged")
        Resume Next
    End Sub

    Private Sub linkForgotten_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkForgotten.LinkClicked
        On Error GoTo ErrorHandler

        ' The Tag holds the branded ForgotPasswordUrl, and Process.Start opens it with the
        ' system's default handler; SetValues shows the link only when that text is non-empty.
        Process.Start(linkForgotten.Tag)

        Exit Sub
ErrorHandler:
        Common.DealError(Err.Description & "  @  linkForgotten_LinkClicked")
        Resume Next
    End Sub
End Class
