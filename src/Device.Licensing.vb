Imports System.Threading
Imports UCClient
Imports System.Net
Imports System.Drawing
Imports System.Text
Imports System.Collections.Specialized
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports UCClientUi
Imports UCClient.Interfaces

Partial Public Class Device
    Implements Interfaces.IDevice, Interfaces.IDeviceAll

    ''' <summary>
    ''' Posts the configured user, licence and installation details to the service-check endpoint
    ''' and returns the parsed reply. When no reply arrives, it falls back to the last reply cached
    ''' in the registry, but only if that cache still matches its stored hash. Each live reply is
    ''' cached for that fallback, and a reply carrying Errors\Error becomes a NOPERMISSION failure.
    ''' </summary>
    Friend Function ServiceCheck() As dbResult
        ' Get Webclient
        Dim sError As String = ""

        ' Any runtime error runs the handler at Cont and then resumes at the statement after the
        ' one that failed. A failed upload therefore leaves response as Nothing, and control goes
        ' to the cached-reply path with sError already set.
        On Error GoTo Cont
        GoTo Body
Cont:
        ' Err.LastDllError 10060 selects the cannot-connect text, and 11004 or 11001 select the
        ' no-access text. Any other error keeps Err.Description and also goes to DealError. The
        ' <1> placeholder is left for the caller to fill.
        Select Case Err.LastDllError
            Case 10060
                sError = "<1> can't connect to the server. Please check your internet connection. If your connection is fine, please contact your maintainer."

            Case 11004, 11001
                sError = "<1> has no internet access. Please check your internet connection."
            Case Else
                sError = Err.Description
                DealError(sError & "  @  ServiceCheck")
        End Select
        Resume Next
Body:

        Dim oWebClient As New System.Net.WebClient
        Dim params As New System.Collections.Specialized.NameValueCollection

        ' Get User
        If Len(m_Config.Value("User")) > 0 Then
            params.Add("UserId", m_Config.Value("User"))
        End If


        ' Always send License information
        If Len(m_Config.Value("User")) > 0 Or Len(m_Config.Value("LicenseRequired")) > 0 Then
            ' License is sent whenever a user or a LicenseRequired value is configured. With a
            ' user but no LicenseRequired, the value sent is "NONE".
            params.Add("License", m_Config.Value("LicenseRequired", "NONE"))
        End If

        params.Add("PartnerId", m_Branding2.GetText("PartnerId", ""))
        params.Add("Server", m_Config.Value("Ip"))
        params.Add("LocationCountry", m_Config.Value("LocationCountry"))
        params.Add("LocationArea", m_Config.Value("LocationArea"))


        ' Append Serial number
        params.Add("Serial", My.Computer.Registry.GetValue(RegistryKey(), "Serial", ""))
        ' Version is sent as major.minor, for example "3.2", and the revision number goes as its
        ' own field.
        params.Add("Version", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
        params.Add("Revision", My.Application.Info.Version.Revision)

        ' Supply Options
        Dim response = oWebClient.UploadValues("https://www.licensehost.example/servicecheck.ws", params)
        ' This per-installation value is appended to the cached reply after ":#:". Once it has
        ' been created below, it stays the same across calls.
        Dim sChecksum As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\OLEViewer TypeLib Reader", "", "")
        Dim sData As String
        Dim oXml As dbPacket = Nothing

        If response Is Nothing Then
            sData = My.Computer.Registry.GetValue(RegistryKey(), "Data", "")
            ' The cache is used only when the hash stored under the second key equals EncodeHash
            ' of the cached text. If Data changes without its hash, the result is the TIMEOUT
            ' failure.
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DigitalPersona\Applications\Sim", "", "") = EncodeHash(sData) Then
                sData = DecodeText(sData)
                ' The decoded cache has the form "<xml>:#:<checksum>", and only the part before
                ' the first ":#:" is kept. For example, "<P/>:#:abc" gives "<P/>".
                sData = Left(sData, InStr(sData, ":#:") - 1)

                oXml = UCClient.UCDatabase.StringToPacket(sData)
                ' A cached reply is returned as SUCCESS at once, without the Errors\Error check
                ' that live replies go through.
                Return New dbResult("SUCCESS", oXml)
            Else
                ' TIMEOUT
                Return New dbResult("FAILURE", "TIMEOUT", sError)
            End If
        Else
            ' The reply bytes are decoded as ASCII before they are parsed into a packet.
            oXml = UCClient.UCDatabase.StringToPacket(System.Text.Encoding.ASCII.GetString(response))
        End If

        ' Store in local registry
        If Len(sChecksum) = 0 Then
            ' The checksum is generated only when none is stored, so every later call reuses the
            ' same value.
            sChecksum = GetGuid(False)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\OLEViewer TypeLib Reader", "", sChecksum)
        End If


        sData = EncodeText(oXml.OuterXml & ":#:" & sChecksum)

        ' The registry is written only when the encoded reply differs from what is stored. Data
        ' and its hash are always written together, which keeps the fallback check above valid.
        If sData <> My.Computer.Registry.GetValue(RegistryKey(), "Data", "") Then
            My.Computer.Registry.SetValue(RegistryKey(), "Data", sData)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DigitalPersona\Applications\Sim", "", EncodeHash(sData))
        End If

        ' Insert License required !
        If Len(oXml.Value("Errors\Error")) > 0 Then
            sData = m_Config.Value("LicenseRequired", "NONE")
            oXml.Value("ErrorCode") = "NOPERMISSION"
            ' For example, Errors\Error "Expired" with LicenseRequired "CRM" gives "Expired ("
            ' plus the branding text LICENSE-CRM, or "CRM" itself if branding has no such text,
            ' plus ")".
            oXml.Value("Description") = oXml.Value("Errors\Error") & " (" & m_Branding2.GetText("LICENSE-" & sData, sData) & ")"
            Return New dbResult("FAILURE", oXml)
        End If

        Return New dbResult("SUCCESS", oXml)
    End Function

    ''' <summary>
    ''' Sends the same request as ServiceCheck without the License field and with Release=1. It also
    ''' follows the same caching and error rules, so its reply replaces the cache that ServiceCheck
    ''' falls back on.
    ''' </summary>
    Friend Function ServiceRelease() As dbResult
        ' Get Webclient
        Dim sError As String = ""

        On Error GoTo Cont
        GoTo Body
Cont:
        Select Case Err.LastDllError
            Case 10060
                sError = "<1> can't connect to the server. Please check your internet connection. If your connection is fine, please contact your maintainer."

            Case 11004, 11001
                sError = "<1> has no internet access. Please check your internet connection."
            Case Else
                sError = Err.Description
                DealError(sError & "  @  ServiceRelease")
        End Select
        Resume Next
Body:

        Dim oWebClient As New System.Net.WebClient
        Dim params As New System.Collections.Specialized.NameValueCollection

        ' Get User
        If Len(m_Config.Value("User")) > 0 Then
            params.Add("UserId", m_Config.Value("User"))
        End If

        params.Add("PartnerId", m_Branding2.GetText("PartnerId", ""))
        params.Add("Server", m_Config.Value("Ip"))
        params.Add("LocationCountry", m_Config.Value("LocationCountry"))
        params.Add("LocationArea", m_Config.Value("LocationArea"))


        ' Append Serial number
        params.Add("Serial", My.Computer.Registry.GetValue(RegistryKey(), "Serial", ""))
        params.Add("Version", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
        params.Add("Revision", My.Application.Info.Version.Revision)
        params.Add("Release", "1")

        ' Supply Options
        Dim response = oWebClient.UploadValues("https://www.licensehost.example/servicecheck.ws", params)
        Dim sChecksum As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\OLEViewer TypeLib Reader", "", "")
        Dim sData As String
        Dim oXml As dbPacket = Nothing

        If response Is Nothing Then
            sData = My.Computer.Registry.GetValue(RegistryKey(), "Data", "")
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DigitalPersona\Applications\Sim", "", "") = EncodeHash(sData) Then
                sData = DecodeText(sData)
                sData = Left(sData, InStr(sData, ":#:") - 1)

                oXml = UCClient.UCDatabase.StringToPacket(sData)
                Return New dbResult("SUCCESS", oXml)
            Else
                ' TIMEOUT
                Return New dbResult("FAILURE", "TIMEOUT", sError)
            End If
        Else
            oXml = UCClient.UCDatabase.StringToPacket(System.Text.Encoding.ASCII.GetString(response))
        End If

        ' Store in local registry
        If Len(sChecksum) = 0 Then
            sChecksum = GetGuid(False)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\OLEViewer TypeLib Reader", "", sChecksum)
        End If


        sData = EncodeText(oXml.OuterXml & ":#:" & sChecksum)

        If sData <> My.Computer.Registry.GetValue(RegistryKey(), "Data", "") Then
            My.Computer.Registry.SetValue(RegistryKey(), "Data", sData)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\DigitalPersona\Applications\Sim", "", EncodeHash(sData))
        End If

        ' Insert License required !
        If Len(oXml.Value("Errors\Error")) > 0 Then
            sData = m_Config.Value("LicenseRequired", "NONE")
            oXml.Value("ErrorCode") = "NOPERMISSION"
            oXml.Value("Description") = oXml.Value("Errors\Error") & " (" & m_Branding2.GetText("LICENSE-" & sData, sData) & ")"
            Return New dbResult("FAILURE", oXml)
        End If

        Return New dbResult("SUCCESS", oXml)
    End Function

    ''' <summary>
    ''' Posts the identity fields plus m_License to the validate endpoint through the
    ''' timeout-capable client and returns the parsed reply. It returns Nothing when NoValidate is
    ''' set, when branding is missing, or when no reply arrives. Load treats Nothing as an empty
    ''' packet.
    ''' </summary>
    Private Function WebValidate() As dbPacket
        On Error GoTo Cont
        GoTo Body
Cont:
        DealError(Err.Description & "  @  WebValidate")
        Resume Next
Body:

        ' If NoValidate = 1
        If IsTrue(m_Branding2.GetInteger("NoValidate", 0)) Then
            Return Nothing
        End If

        Dim oWebClient As New Device.WebClientWithTimeout
        Dim params As New System.Collections.Specialized.NameValueCollection

        If m_Branding2 Is Nothing Then Return Nothing
        If IsFalse(m_Branding2.GetInteger("ObfuscateUser", 0)) Then
            params.Add("UserId", m_Config.Value("User"))
        Else
            params.Add("UserId", EncodeText(m_Config.Value("User")))
        End If

        params.Add("PartnerId", m_Branding2.GetText("PartnerId", ""))
        params.Add("Server", m_Config.Value("Ip"))
        params.Add("LocationCountry", m_Config.Value("LocationCountry"))
        params.Add("LocationArea", m_Config.Value("LocationArea"))


        ' Append Serial number
        params.Add("Serial", My.Computer.Registry.GetValue(RegistryKey(), "Serial", ""))
        params.Add("Version", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
        params.Add("Revision", My.Application.Info.Version.Revision)

        params.Add("License", m_License)

        ' Supply Options
        Dim response = oWebClient.UploadValues("https://www.licensehost.example/validate.php", params)

        ' Because the handler resumes after an error, a failed upload leaves response as Nothing
        ' and the function returns Nothing.
        If response Is Nothing Then
            Return Nothing
        End If

        Return UCClient.UCDatabase.StringToPacket(System.Text.Encoding.ASCII.GetString(response))
    End Function

    ''' <summary>
    ''' Asks the licence service whether the configured user's licence type is one of m_License. No
    ''' answer is a refusal, and sText stays empty so that Load gives its own text.
    ''' </summary>
    Private Function WebLicenseCheck(sMode As String, ByRef sText As String) As Boolean
        On Error GoTo Cont
        Dim oInfo As Sellelio.SubscriberInformation
        ' The stored password is passed through DecodeText before it is sent.
        oInfo = New Sellelio.ServiceProcess().processRequest(m_Config.Value("User"), DecodeText(m_Config.Value("Password")))
        ' Both sides are wrapped in commas so that only whole names match, ignoring case. For
        ' example, m_License "CLIENT,CRM" matches licenseType "crm" but not "CR".
        Return InStr("," & m_License & ",", "," & oInfo.licenseType & ",", CompareMethod.Text) > 0
' This line is reached only after an error. The function then ends without a Return, so it gives
' False.
Cont:
        DealError(Err.Description & "  @  WebLicenseCheck")
    End Function

    ''' <summary>
    ''' Returns 1 while a trial period runs or when the stored key matches the hash of a machine
    ''' value. It returns 0 otherwise, and -1 when no check value can be stored. On first use, the
    ''' trial start is written as a day count since 1/1/1970.
    ''' </summary>
    Private Function LicenseCheck() As Integer
        On Error GoTo Cont
        GoTo Body
Cont:
        DealError(Err.Description & "  @  LicenseCheck")
        Resume Next
Body:

        Dim sWin7 As String
        Dim sCheck As String

        ' When the key is absent, the value from GetGuid(False) is used in its place.
        sWin7 = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\GnvHelper", "", GetGuid(False))

        ' Twelve single characters, at positions 2, 4, 6, 8, 10, 12, 15, 16, 18, 20, 22 and 25,
        ' form the string whose hash a key must match.
        sWin7 = Mid(sWin7, 2, 1) &
            Mid(sWin7, 4, 1) &
            Mid(sWin7, 6, 1) &
            Mid(sWin7, 8, 1) &
            Mid(sWin7, 10, 1) &
            Mid(sWin7, 12, 1) &
            Mid(sWin7, 15, 1) &
            Mid(sWin7, 16, 1) &
            Mid(sWin7, 18, 1) &
            Mid(sWin7, 20, 1) &
            Mid(sWin7, 22, 1) &
            Mid(sWin7, 25, 1)

        ' First time ?
        sCheck = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\SetupSensor.2", "", "")

        If Len(sCheck) = 0 Then
            ' Stores "g", then the current day count in hex padded to its last five digits, then
            ' the hash of a GetGuid value from its seventh character on, all in lower case. For
            ' example, day 19000 is hex 4A38 and is stored as "g04a38…".
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\SetupSensor.2", "", LCase("g" & Right("00000000" & Hex(DateDiff(DateInterval.Day, #1/1/1970#, Now)), 5) & Mid(EncodeHash(GetGuid(False)), 7)))
            ' The value is read back, so a write that did not persist leaves sCheck empty and
            ' gives -1.
            sCheck = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\SetupSensor.2", "", "")
        End If

        ' No darn way
        If Len(sCheck) = 0 Then
            Return -1
        End If

        If Left(sCheck, 1) = "g" Then
            Dim iDays As Integer

            ' Characters 2 to 6 hold the hex day count. For example, "04a38" gives day 19000,
            ' which is the first trial day.
            iDays = Val("&h" & Mid(sCheck, 2, 5))
            Dim dFirstDay As Date
            dFirstDay = DateAdd(DateInterval.Day, iDays, #1/1/1970#)
            iDays = DateDiff(DateInterval.Day, dFirstDay, Now)
            PostEventError("Trial running until: " & DateAdd(DateInterval.Day, 30, dFirstDay).ToShortDateString())
            ' Days 0 to 30 inclusive pass, which is 31 days. A start date in the future gives a
            ' negative count and fails. The posted end date is the first day plus 30.
            If iDays >= 0 And iDays <= 30 Then
                Return 1
            Else
                ' Assigning to the function name sets the result without leaving, so control falls
                ' through to End Function and returns 0.
                LicenseCheck = 0
            End If
        ElseIf LCase(EncodeHash(sWin7)) = sCheck Then
            Return 1
        Else
            LicenseCheck = 0
        End If
    End Function

    ''' <summary>
    ''' Unmonitors every listed peer and the device, disconnects, and stops the directory timer.
    ''' Clearing m_Equipment makes the next Load create a new equipment object. Errors are posted
    ''' and then skipped.
    ''' </summary>
    Public Function Unload() As dbResult
        On Error GoTo Cont
        GoTo Body
Cont:
        m_Error = Err.Description
        PostEventError("Error: " & m_Error)
        Resume Next
Body:

        If Not m_Equipment Is Nothing Then
            Dim aMonitors() As String = m_PeerMonitors.Split(",")
            For Each sPeer As String In aMonitors
                ' Empty entries from leading, trailing or doubled commas are skipped. For example,
                ' ",A,,B," unmonitors only A and B.
                If Len(sPeer) = 0 Then
                    Continue For
                Else
                    m_Equipment.Unmonitor(sPeer, "")
                End If
            Next

            ' The peer list is reset to a single comma, not to an empty string.
            m_PeerMonitors = ","

            m_Equipment.Unmonitor(m_Config.Value("Device"), "")
            m_Equipment.Disconnect()
        End If

        If Not m_DirTimer Is Nothing Then
            ' Changing both times to Infinite stops any further ticks before the reference is
            ' dropped.
            m_DirTimer.Change(Timeout.Infinite, Timeout.Infinite)
        End If
        m_DirTimer = Nothing
        m_Equipment = Nothing
        m_Ready = False

        Thread.Sleep(1500)

        Return New dbResult("SUCCESS")
    End Function

    ''' <summary>
    ''' Maps the picture name, ignoring case, to an embedded image. sState is not used, and any name
    ''' other than ICON or ICON16 gives the telephone32 resource.
    ''' </summary>
    Public Function GetPicture(ByVal sPicture As String, ByVal sState As String) As System.Drawing.Image
        On Error GoTo Cont
        GoTo Body
Cont:
        DealError(Err.Description & " @ GetPicture")
        Resume Next
Body:

        Select Case UCase(sPicture)
            Case "ICON"
                Return My.Resources.telephone16

            Case "ICON16"
                Return My.Resources.Contact16

            Case Else
                Return My.Resources.telephone32

        End Select
    End Function
End Class
