' Sets up the call-features form and reads the user's current service settings from an XSI-style
' web service. The Load handler labels and trims the tabs, records branding and license choices,
' and builds the base URL and credentials in m_url, m_cred and m_creds. It then hands off to
' LoadSettings on a thread-pool thread. LoadSettings relies on that state to issue one GET per
' service and passes each reply to UpdateSettings under a fixed key.
Imports System.Collections.Generic

Imports System.ComponentModel
Imports System.Threading
Imports System.Text
Imports System.Net
Imports UCSettings.UCSettings
Imports UCClient.Interfaces

Partial Friend Class frmFeatures
    Inherits System.Windows.Forms.Form

    Private Sub frmFeatures_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing step such as a missing Branding or configuration is reported
        ' through DealError and the following statement still runs, so the form opens partly set
        ' up rather than failing.
        On Error GoTo Err_Handler

        Dim Branding As IBranding = m_Device.GetProperty("Branding")


        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.CallSettings3.GetHicon)

        ''Translate items 
        m_Translate.TranslateComponent(Me)
        ' Tabs is left disabled here, and nothing in this handler enables it again.
        Tabs.Enabled = False
        'no availability in 3.5
        Tabs.TabPages.Remove(TabPage2)
        Tabs.TabPages.Remove(TabPage2a)
        'no click 2 call included
        Tabs.TabPages.Remove(TabPage3)
        'no camp on included
        Tabs.TabPages.Remove(TabPage4)
        'no instant conferencing yet
        Tabs.TabPages.Remove(TabPage5)
        'no Call Center yet
        Tabs.TabPages.Remove(TabPage6)
        'No additional Numbers
        Tabs.TabPages.Remove(TabPage7)
        'No Remote office
        Tabs.TabPages.Remove(TabPage8)
        'no hide
        Tabs.TabPages.Remove(TabPage9)

        ' Each caption takes a branded text by key, with the given default when the key is absent;
        ' the ampersand marks the mnemonic key in the label.
        Label1.Text = QT(Branding.GetText("#FORWARD IMMEDIATE", "Forward &immediate"), True, "", "")
        Label6.Text = QT(Branding.GetText("#FORWARD ON NO ANSWER", "Forward on &no answer"), True, "", "")
        Label12.Text = QT(Branding.GetText("#DND", "Do not &disturb"), True, "", "")
        Label15.Text = QT(Branding.GetText("#Hide Number", "Hide Number"), True, "", "")
        TabPage4.Text = QT(Branding.GetText("#DND", "DND"), False, "", "") & " / " & Label15.Text
        Label18.Text = QT(Branding.GetText("#Anywhere", "Anywhere"), True, "", "")
        TabPage2.Text = Label18.Text
        lAvailableIn.Text = "CommPilot Express - " & QT("In Office", False, "", "")
        lAvailableOut.Text = "CommPilot Express - " & QT("Out Of Office", False, "", "")
        lBusy.Text = "CommPilot Express - " & QT("Busy", False, "", "")
        lUnavailable.Text = "CommPilot Express - " & QT("Unavailable", False, "", "")

        Label8.Text = QT("This allows you to use your home phone, your cell phone, or even a hotel phone as your business phone.", False, "", "") & " " & QT("Incoming calls will be sent to the configured phone.", False, "", "") & " " & QT("Outgoing calls must be made using this application or they will not be billed to your business.", False, "", "")

        ' Places the rings box directly after the seconds label, so the two read as one line.
        txtForwardNoAnsRings.Left = lForwardNoAnsSecs.Right

        ' This is set before LoadSettings is queued, so the background thread sees it when
        ' choosing whether to fetch the availability profiles.
        m_Availablility = IsTrue(Branding.GetInteger("HasAvailability", 1))
        ' For this partner id, the controls that apply a setting to all Anywhere locations and the
        ' extra grid columns are hidden.
        If UCase(Branding.GetText("PartnerId", "")) = "GAMMA" Then
            lAnywhereAll.Visible = False
            chkAnywhereAll.Visible = False
            Column3.Visible = False
            Column4.Visible = False
            Column5.Visible = False
        End If

        ' Without the CRM license, the outgoing text becomes a highlighted notice naming the
        ' license that is needed.
        If Not m_Device.HasLicense("CRM") Then
            lOutgoingText.BackColor = Color.LemonChiffon
            lOutgoingText.BorderStyle = BorderStyle.FixedSingle
            lOutgoingText.Text = QT("This service requires the user to have a <1> license.", True, m_Device.GetLicenseName("CRM"), "")
        End If

        ' Keeps the check box 25 pixels to the right of its label, whatever the translated label
        ' width.
        chkAnywhereAll.Left = lAnywhereAll.Right + 25

        Dim configuration As UCClient.dbPacket = m_Device.GetProperty("Configuration")
        Dim SIPName As String = configuration.Value("User", Nothing)
        Dim authName As String = SIPName
        m_services = m_Device.GetProperty("Services")
        m_services = Nothing

        If configuration IsNot Nothing And Branding IsNot Nothing Then
            ' The Xsi address takes precedence, and Ip is used only when Xsi is absent.
            m_url = configuration.Value("Xsi", configuration.Value("Ip", Nothing))
            Dim protocol As String = "https://"

            If InStr(m_url, "//") > 0 Then
                protocol = Strings.Left(m_url, InStr(m_url, "//") + 1)
                m_url = Mid(m_url, InStr(m_url, "//") + 2)
            End If


            ' Adds the branded actions path only when nothing follows the first "/". For "host" or
            ' "host/", Len is at most InStr("host/", "/") = 5, so it becomes
            ' "host/com.broadsoft.xsi-actions". For "host/x", 6 > 5, so the address is kept as it
            ' is.
            If Len(m_url) <= InStr(m_url & "/", "/") Then m_url = Strings.Left(m_url & "/", InStr(m_url & "/", "/")) & Branding.GetText("XsiActions", "com.broadsoft.xsi-actions")
            ' Drops one trailing slash, so joining the version path does not produce "//".
            If Strings.Right(m_url, 1) = "/" Then m_url = Strings.Left(m_url, Len(m_url) - 1)

            m_url = protocol & m_url & "/v2.0/user/" & authName & "/"
            ' The replacement ignores case, so "XSP." is also turned into "xsp-l.".
            If InStr(m_url, "@eng.lab1") > 0 Then m_url = Replace(m_url, "xsp.", "xsp-l.", , , CompareMethod.Text)


            m_cred = New System.Net.NetworkCredential(SIPName, DecodeText(configuration.Value("Password", Nothing).ToString))
            ' The Base64 of "name:password" has the form of an HTTP Basic authentication token.
            m_creds = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(SIPName & ":" & DecodeText(configuration.Value("Password", Nothing).ToString)))
        End If

        ' Runs the network requests off the UI thread, so the form can appear before any reply
        ' arrives.
        ThreadPool.QueueUserWorkItem(AddressOf LoadSettings, Nothing)


        Exit Sub
Err_Handler:
        DealError(Err.Description & "  @  frmFeatures.Load")
        Resume Next
    End Sub

    ''' <summary>
    ''' Called only from the thread pool, with state unused; it runs the requests one after another
    ''' and hands each reply to UpdateSettings.
    ''' </summary>
    Private Sub LoadSettings(ByVal state As Object)
        On Error GoTo Err_Handler
        'get all services
        Dim Packet As UCClient.dbPacket = XsiRequest("GET", "services", "", "")


        ' The service list is rebuilt from scratch on each run, so services dropped by the server
        ' disappear from m_services.
        m_services = New UCClient.dbPacket
        For Each svc As UCClient.dbPacket In Packet.SubPackets
            ' Spaces and slashes are stripped to form a key, so "Call Forwarding Always" becomes
            ' "CallForwardingAlways", with "1" marking that the service exists.
            Dim se As String = Replace(Replace(svc.Value("Name", Nothing), " ", ""), "/", "")
            m_services.Value(se, Nothing) = "1"
        Next
        'end of reading all services


        'get call forward always
        Packet = XsiRequest("GET", "services/CallForwardingAlways", "", "")
        UpdateSettings("ForwardAll", Packet)


        'get call forward busy
        Packet = XsiRequest("GET", "services/CallForwardingBusy", "", "")
        UpdateSettings("ForwardBusy", Packet)

        'get call forward On no answer
        Packet = XsiRequest("GET", "services/CallForwardingNoAnswer", "", "")
        UpdateSettings("ForwardNoAns", Packet)

        'get call forward not reachable
        Packet = XsiRequest("GET", "services/CallForwardingNotReachable", "", "")
        UpdateSettings("ForwardUnavail", Packet)

        If IsTrue(m_Device.m_Branding.GetText("FeatureAnywhere", "1")) Then
            'get anywhere
            Packet = XsiRequest("GET", "services/BroadworksAnywhere", "", "")
            ' Each location's full record is fetched by its phone number and merged into the list
            ' entry, so UpdateSettings receives complete locations.
            For Each loc As UCClient.dbPacket In Packet.SubPacket("locations", False).SubPackets
                Dim tmp As UCClient.dbPacket = XsiRequest("GET", "services/BroadworksAnywhere/location/" & loc.Value("phoneNumber", Nothing), "", "")
                loc.Merge(tmp, False)
            Next
            UpdateSettings("Anywhere", Packet)
        End If

        If IsTrue(m_Device.m_Branding.GetText("OutgoingAs", "0")) Then
            Packet = XsiRequest("GET", "services/CallCenter", "", "")
            ' An empty packet stands in when no reply comes back, so the registry configuration
            ' and the device's outgoing locations can still be attached.
            If Packet Is Nothing Then Packet = New UCClient.dbPacket
            Packet.SubPacket("Configuration", False) = UCClient.UCDatabase.StringToPacket(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", ""))
            Packet.SubPacket("Locations", False) = m_Device.GetProperty("Outgoings")
            UpdateSettings("OutgoingAs", Packet)
        End If
        'get RemoteOffice
        Packet = XsiRequest("GET", "services/RemoteOffice", "", "")
        UpdateSettings("RemoteOffice", Packet)
        'get dnd
        Packet = XsiRequest("GET", "services/DoNotDisturb", "", "")
        UpdateSettings("Dnd", Packet)


        Packet = XsiRequest("GET", "services/CallingLineIDDeliveryBlocking", "", "")
        UpdateSettings("CallingLineIDDeliveryBlocking", Packet)

        ' The four availability profiles are fetched only when branding enabled them at load.
        If m_Availablility Then
            'GetAvailability InOffice
            Packet = XsiRequest("GET", "services/CommPilotExpress/AvailableInOffice", "", "")
            UpdateSettings("InOffice", Packet)

            'GetAvailability OutOfOffice
            Packet = XsiRequest("GET", "services/CommPilotExpress/AvailableOutOfOffice", "", "")
            UpdateSettings("OutOfOffice", Packet)

            'GetAvailability Busy
            Packet = XsiRequest("GET", "services/CommPilotExpress/Busy", "", "")
            UpdateSettings("Busy", Packet)

            'GetAvailability unavail
            Packet = XsiRequest("GET", "services/CommPilotExpress/Unavailable", "", "")
            UpdateSettings("Unavailable", Packet)
        End If

        If IsTrue(m_Device.m_Branding.GetText("FeatureChangePassword", "0")) Then
            ' No request is made here; UpdateSettings is called with Nothing under the Password
            ' key.
            UpdateSettings("Password", Nothing)
        End If

        Exit Sub
Err_Handler:
        ' As in the Load handler, one failed request is reported and the remaining requests still
        ' run.
        DealError(Err.Description & "  @  frmFeatures.LoadSettings")
        Resume Next
    End Sub


End Class
