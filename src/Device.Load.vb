' Loads a telephony equipment driver for the device and connects it. Load resets device state,
' picks the driver library from the configured equipment name and command-line switches, and
' merges branding and user settings into m_Config. It then checks licensing and starts the
' connection. It returns PENDING and starts a periodic timer whose ticks count toward
' m_DirectoryResync. RegistryKey builds the per-user settings key from branding names.
Imports UCClient
Imports UCClient.Interfaces
Imports System.Web
Imports System.Reflection
Imports System.Threading

Partial Public Class Device
    Implements IDevice
    Implements IDeviceAll

    Public Function Load() As dbResult Implements IDevice.Load
        ' Any runtime error posts an event and Resume Next continues with the following statement,
        ' so a failing step does not stop the load.
        On Error GoTo failed
        GoTo done
failed:
        m_Error = Err.Description
        PostEventError("Error: " & m_Error)
        Resume Next
done:
        ' Already loaded with unchanged config: report success without reloading.
        If m_ConfigChanged = False And m_Ready = True Then
            Return New dbResult("SUCCESS")
        End If
        If m_Ready = True Then
            Unload()
        End If
        m_Ready = False
        m_Device = ""
        m_Error = ""
        m_ConfigChanged = False

        m_Log = New dbPacket("Log")
        m_DirectoryResync = m_Config.Value("DirectoryResync", m_DirectoryResync)
        AppendLog("Loading")
        FirstLoad()
        If m_Config Is Nothing Then m_Config = New dbPacket
        Dim s As String
        Dim e As String
        Dim eq As String

        eq = m_Config.Value("Equipment")
        ' The T variant maps to the plain EQUBROADSOFT2 driver with TLS forced on.
        If UCase(eq) = "EQUBROADSOFT2T" Then
            eq = "EQUBROADSOFT2"
            m_Config.Value("Tls") = "1"
        End If
        ' e names the library file while eq still names the class, so with -xsihttp and eq
        ' "equBroadsoft2" the code loads equBroadsoft3.dll but asks for equBroadsoft2.Equipment;
        ' -xsihttp wins if both switches are given.
        e = eq
        If InStr(Command(), "-xsicti", CompareMethod.Text) > 0 Then
            e = "equBroadsoft2"
        End If
        If InStr(Command(), "-xsihttp", CompareMethod.Text) > 0 Then
            e = "equBroadsoft3"
        End If

        If UCase(e) = "EQUBROADSOFT" Or
           UCase(e) = "EQUBROADSOFT2" Or
           UCase(e) = "EQUBROADSOFT3" Then
            ' For the Broadsoft drivers, user settings stored under the main device replace the
            ' configured credentials.
            If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.User") Then
                m_Config.Value("User") = gAdUser.Value("Settings\Machine.Devices.MainDevice.User")
            End If
            If gAdUser.HasValue("Settings\Machine.Devices.MainDevice.Password") Then
                m_Config.Value("Password") = gAdUser.Value("Settings\Machine.Devices.MainDevice.Password")
            End If
        End If
        ' A bare name resolves to the application folder, e.g. "equX" becomes "<appdir>\equX.dll",
        ' while a name containing a backslash is used as given. With -devicesource, three
        ' source-tree paths are tried in turn.
        If InStr(Command(), "-devicesource", CompareMethod.Text) = 0 Then
            If (InStr(e, "\") = 0) Then
                e = My.Application.Info.DirectoryPath & "\" & e & ".dll"
            End If
        Else
            e = "c:\source\suite.30\Equipments\" & e & "\bin\" & e & ".dll"

            If Not Common.Exist(e) Then
                ' Mid(eq, 4) drops the first three characters, so "equAbc" gives folder "equAbc"
                ' here and "equTapiAbc" below.
                e = "c:\source\suite.30\Equipments\TapiPBXs\equ" & Mid(eq, 4) & "\bin\" & eq & ".dll"
            End If
            If Not Common.Exist(e) Then
                e = "c:\source\suite.30\Equipments\TapiPBXs\equTapi" & Mid(eq, 4) & "\bin\" & eq & ".dll"
            End If

        End If

        ' An equipment object from an earlier load is reused, not recreated.
        If m_Equipment Is Nothing Then
            m_Equipment = CreateNetObjectFrom(e, eq & ".Equipment")
        End If

        If m_Equipment Is Nothing Then
            PostEventError("Could not create equipment: " & eq)
            Return New dbResult("FAILURE", "NOSESSION")
        End If
        m_Config.Value("FirstParty") = "1"

        If Not (m_Branding2 Is Nothing) Then
            Dim d As IBranding
            d = m_Branding2
            m_Config.Value("Ssl") = d.GetText("Ssl")
            ' Tls keeps its configured value unless branding sets one.
            m_Config.Value("Tls") = d.GetText("Tls", m_Config.Value("Tls"))
            m_Config.Value("Acd") = d.GetText("Acd")
            m_Config.Value("NoPrefix") = d.GetText("NoPrefix")
            m_Config.Value("PbxDomain") = d.GetText("PbxDomain")
            m_Config.Value("PbxLicenseDial") = d.GetText("PbxLicenseDial")
            m_Config.Value("PbxLicenseClient") = d.GetText("PbxLicenseClient")
            m_Config.Value("PbxLicenseCRM") = d.GetText("PbxLicenseCRM")
            m_Config.Value("PbxLicensePresence") = d.GetText("PbxLicensePresence")
            m_Config.Value("PbxLicenseOperator") = d.GetText("PbxLicenseOperator")
            m_Config.Value("PbxLicenseSoftphone") = d.GetText("PbxLicenseSoftphone")
            m_Config.Value("PbxType") = d.GetText("PbxType")
            m_Config.Value("HasAvailability") = d.GetInteger("HasAvailability", 2)
            m_Config.Value("XsiActions") = d.GetText("XsiActions")
            m_Config.Value("XsiEvents") = d.GetText("XsiEvents")
            m_Config.Value("PartnerId") = d.GetText("PartnerId")
            m_Config.Value("SimpleMonitor") = d.GetText("SimpleMonitor")
            m_Config.Value("HideColumns") = d.GetText("HideColumns")
            m_Config.Value("Minimal") = d.GetText("Minimal")
            m_Config.Value("NoProxy") = d.GetText("NoProxy")
            m_Config.Value("PbxFullType") = d.GetText("PbxFullType")
            m_Config.Value("SuppressDndRinging") = d.GetInteger("SuppressDndRinging", 0)
            m_Config.Value("ValidateCertificate", True) = d.GetText("ValidateCertificate")
        End If
        ' Mode is cleared here and written again further down only when validation returns a
        ' license.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Mode", "")

        s = ""
        If Not (m_Branding2 Is Nothing) Then
            s = m_Branding2.GetText("Licensing", "SERVICECHECK")
            m_License = m_Branding2.GetText("ClientLicenses", "CLIENT,CRM")
        End If
        ' A single license name (no comma) becomes LicenseRequired; a configured LicenseRequired
        ' then overrides the branding list.
        If s = "SERVICECHECK" Or s = "WEBSERVICE" Then
            If InStr(m_License, ",") = 0 Then
                m_Config.Value("LicenseRequired") = m_License
            End If
            m_License = m_Config.Value("LicenseRequired", m_License)
        End If

        m_Equipment.SetProperty("LICENSING", s)
        m_Equipment.SetProperty("ApiKey", m_Branding2.GetText("ApiKey"))
        m_Equipment.SetProperty("EWS", IIf(IsTrue(m_Config.Value("Lab")), m_Branding2.GetText("LAB-EWS"), m_Branding2.GetText("EWS")))
        m_Equipment.SetProperty("LICENSE", m_License)
        ' The demo equipment, SERVICECHECK and DUBBER skip the web check; any other non-empty mode
        ' must pass WebLicenseCheck, which may supply its own message in l.
        If UCase(eq) = "EQUDEMO" Then
        Else
            If Not (m_Branding2 Is Nothing) Then
                If Len(s) > 0 Then
                    Dim l As String
                    l = ""
                    If s = "SERVICECHECK" Then
                    ElseIf s = "DUBBER" Then
                    ElseIf WebLicenseCheck(s, l) = False Then
                        If Len(l) = 0 Then
                            l = "The user '<1>' does not have a license for '<2>'"
                        End If
                        ' QT fills <1> with the user and <2> with the application display name.
                        l = QT(l, False, m_Config.Value("User"), m_Branding2.GetText("ApplicationDisplayName"))
                        AppendLog(l)
                        Return New dbResult("FAILURE", "NOPERMISSION", l)
                    End If
                End If
            End If
        End If

        If m_Equipment Is Nothing Then
            Return New dbResult("SUCCESS")
        End If

        ' The equipment gets the merged config before validation runs.
        m_Equipment.Initialize(m_Config)
        Dim p As dbPacket
        p = WebValidate()
        If p Is Nothing Then p = New dbPacket
        ' A returned license of NONE refuses the load; an empty or missing packet lets it
        ' continue.
        Select Case UCase(p.Value("License"))
            Case "NONE"
                Return New dbResult("FAILURE", "NOPERMISSION")
        End Select
        If Len(p.Value("License")) > 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Mode", p.Value("License"))
        End If
        If Len(p.Value("AddinInclude")) > 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Include", p.Value("AddinInclude"))
        End If

        m_Data = New dbPacket
        m_State = "MISSING"
        If UCase(eq) = "EQUBROADSOFT" Then
            ' Plain EQUBROADSOFT uses "%" as the device, which also keeps ShortName unset below.
            m_Device = "%"
        Else
            m_Device = m_Config.Value("Device")
        End If

        ' Location data comes from the device only when branding enables it and -configurelocation
        ' is absent; otherwise it comes from the configured area.
        m_DeviceLocation = IsTrue(m_Branding2.GetText("DeviceLocation", "0")) And (InStr(Command(), "-configurelocation", CompareMethod.Text) = 0)
        If Not m_DeviceLocation Then
            ' LocationAreaId falls back to Area, and Val turns a missing value into 0.
            m_LocationId = Val(m_Config.Value("LocationAreaId", m_Config.Value("Area")))

            AppendLog("Loading areas")

            Areas.AddLocation(CInt(m_LocationId))

            m_TrunkAccess = m_Config.Value("TrunkAccess")
            Dim xLocation As dbPacket
            xLocation = Areas.gLocations.SubPacket("Loc" & (m_LocationId), False)
            ' Configured country and area codes take precedence over the location record.
            m_CountryCode = m_Config.Value("LocationCountry", xLocation.Value("Country\Code"))
            m_AreaCode = m_Config.Value("LocationArea", xLocation.Value("LocationArea"))
            m_Location = xLocation.Clone("Location")
            m_InternationalAccess = xLocation.Value("Country\InternationalAccess", "")
            m_StdAccess = xLocation.Value("Country\StdAccess", "")
            m_DialingRule = xLocation.Value("Area\DialingRule", "")
            m_OverlayCode = xLocation.Value("Area\OverlayCode", "")
            m_LocalAreas = xLocation.Value("Area\LocalAreas", "")
        End If
        If m_Device = "%" Then
        Else
            m_Data.Value("ShortName") = m_Device
        End If

        ' The equipment is marked disconnected before Connect, so the connected state is set only
        ' by later events; hence PENDING rather than SUCCESS.
        SetEquipConnected(False)


        AppendLog("Connecting")
        m_Equipment.Connect()

        ' The first tick comes after 60 seconds, then one every 60 seconds. A timer left by an
        ' earlier Load that did not unload is stopped first.
        If Not m_DirTimer Is Nothing Then m_DirTimer.Dispose()
        m_DirTimer = New System.Threading.Timer(New TimerCallback(AddressOf DirTimer_Tick), Nothing, 60000, 60000)

        Return New dbResult("PENDING")
    End Function

    ''' <summary>
    ''' Builds the per-user registry root for settings.
    ''' </summary>
    Public Function RegistryKey() As String
        On Error GoTo failed
        GoTo done
failed:
        DealError(Err.Description & " @ devEquipment.RegistryKey")
        Resume Next
done:
        Dim n As String
        n = gAppDisplayName
        If Not (m_Branding2 Is Nothing) Then
            ' Name order is SettingsName, then ApplicationDisplayName, then gAppDisplayName;
            ' spaces are removed, so "My App" gives "HKEY_CURRENT_USER\Software\MyApp".
            n = m_Branding2.GetText("SettingsName", m_Branding2.GetText("ApplicationDisplayName", n))
        End If
        Return "HKEY_CURRENT_USER\Software\" & Replace(n, " ", "")

    End Function

    ''' <summary>
    ''' Counts timer ticks toward m_DirectoryResync.
    ''' </summary>
    Public Sub DirTimer_Tick(ByVal state As Object)
        On Error GoTo failed
        GoTo done
failed:
        DealError(Err.Description & " @ devEquipment.DirTimer")
        Resume Next
done:
        ' Static keeps the count between ticks for this instance.
        Static i As Integer = 0
        ' The timer is stopped while the tick runs, so ticks cannot overlap.
        m_DirTimer.Change(Timeout.Infinite, Timeout.Infinite)
        i += 1


        ' With m_DirectoryResync 3, ticks 1 and 2 restart the timer and tick 3 resets the count
        ' and returns with the timer left stopped; a value of 0 or less restarts it every time.
        If i >= m_DirectoryResync And m_DirectoryResync > 0 Then
            i = 0
            Return
        End If
        m_DirTimer.Change(60000, 60000)
    End Sub

End Class
