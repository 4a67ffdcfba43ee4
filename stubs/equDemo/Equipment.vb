' Stand-in for an equipment driver (the host library's IEquipment) and the phone system behind it: no phone
' system or driver is to be had. It keeps in memory the devices, calls, contacts and call history made from
' the configuration it is given and the commands it is sent, and raises its events in order on a worker
' thread. Configuration read: Device, DeviceName, Extensions (entries with ShortName and Name), Outgoings,
' AcdGroups, Acd, LocationNumber, AvailabilityText\<state>, LockedStates\<state>, Capabilities\<name> (else Yes).
' The feature "Ring <number> [<device>]" makes <number> ring the device (by default the sender's own).
Imports UCClient
Imports UCClient.Interfaces

Public Class Equipment
    Implements IEquipment

    Public Event EquipmentEvent(Packet As dbPacket) Implements IEquipment.EquipmentEvent

    Private m_Config As New dbPacket("Configuration")
    Private m_Connected As Boolean
    Private m_Devices As New dbPacket("Devices")
    Private m_Calls As New dbPacket("Calls")
    Private m_Contacts As New dbPacket("Contacts")
    Private m_History As New dbPacket("History")
    Private m_Monitors As String = ","
    Private m_LastId As Integer
    Private m_Events As Task = Task.FromResult(0)

    Public Function Initialize(Config As dbPacket) As dbResult Implements IEquipment.Initialize
        m_Config = Config.Clone("Configuration")
        Return New dbResult("SUCCESS")
    End Function

    Public Function Connect() As dbResult Implements IEquipment.Connect
        For Each xExt As dbPacket In Directory().SubPackets
            m_Devices.Value(xExt.Value("ShortName") & "\Device") = xExt.Value("ShortName")
            m_Devices.Value(xExt.Value("ShortName") & "\Name") = xExt.Value("Name")
        Next
        m_Connected = True
        Raise("EQUIPMENT", "UPDATE", New dbPacket("Packet", "Values\State=CONNECTED"))
        Dim xReady As New dbPacket("Packet", "ShortName=" & m_Config.Value("Device"))
        xReady.Value("Name") = m_Devices.Value(m_Config.Value("Device") & "\Name")
        ' READY comes after what the Device asks for on CONNECTED (directory, monitor, snapshot).
        Later(Sub() Raise("EQUIPMENT", "READY", xReady))
        Return New dbResult("SUCCESS")
    End Function

    Public Sub Disconnect() Implements IEquipment.Disconnect
        m_Connected = False
        ' The devices still monitored go offline with the connection.
        For Each sDevice As String In m_Monitors.Split(","c)
            If Len(sDevice) = 0 Then Continue For
            Dim xPacket As New dbPacket("Packet", "UserState=OFFLINE")
            xPacket.Value("Device") = sDevice
            Raise("DEVICE", "UPDATE", xPacket)
        Next
        m_Monitors = ","
        Raise("EQUIPMENT", "UPDATE", New dbPacket("Packet", "Values\State=DISCONNECTED"))
        ' Called from outside an event, it returns once that update and the events before it are out.
        If Task.CurrentId Is Nothing Then m_Events.Wait()
    End Sub

    Public Function GetDirectory() As dbResult Implements IEquipment.GetDirectory
        Dim xResult As New dbPacket("Packet")
        xResult.SubPacket("Extensions", True) = Directory()
        Return New dbResult("SUCCESS", xResult)
    End Function

    ' The configured Extensions, and the configured Device when they lack it.
    Private Function Directory() As dbPacket
        Dim xDir As dbPacket = m_Config.SubPacket("Extensions").Clone("Extensions")
        Dim sDevice As String = m_Config.Value("Device")
        If Not xDir.SubPackets.Exists(Function(x) x.Value("ShortName") = sDevice) Then
            Dim xOwn As New dbPacket("Extension", "ShortName=" & sDevice)
            xOwn.Value("Name") = m_Config.Value("DeviceName", sDevice)
            xDir.Append(xOwn)
        End If
        Return xDir
    End Function

    Public Function Monitor(sDevice As String, sOptions As String) As dbResult Implements IEquipment.Monitor
        If Len(sDevice) = 0 OrElse Not m_Devices.HasSubPacket(sDevice) Then Return New dbResult("FAILURE", "NOENTITY")
        m_Monitors = Replace(m_Monitors, "," & sDevice & ",", ",") & sDevice & ","
        m_Devices.Value(sDevice & "\UserState") = "ONLINE"
        Snapshot(sDevice)
        Return New dbResult("SUCCESS")
    End Function

    Public Sub Unmonitor(sDevice As String, sOptions As String) Implements IEquipment.Unmonitor
        m_Monitors = Replace(m_Monitors, "," & sDevice & ",", ",")
        Dim xPacket As New dbPacket("Packet", "Device=" & sDevice)
        xPacket.Value("State") = "OFFLINE"
        xPacket.Value("UserState") = "OFFLINE"
        Raise("DEVICE", "UPDATE", xPacket)
    End Sub

    Public Sub Snapshot(sDevice As String) Implements IEquipment.Snapshot
        SyncLock m_Calls
            Dim xDevice As dbPacket = m_Devices.SubPacket(sDevice)
            If Len(sDevice) = 0 OrElse Not xDevice.Valid Then Exit Sub
            xDevice.Value("State") = DeviceState(sDevice)
            Raise("DEVICE", "UPDATE", xDevice)
        End SyncLock
    End Sub

    ' RINGING before HELD before OFFHOOK; with no call ONHOOK. The far party of a call is busy, or ringing
    ' while the caller hears ringback.
    Private Function DeviceState(sDevice As String) As String
        Const sOrder As String = "ONHOOK,OFFHOOK,HELD,RINGING"
        Dim sState As String = "ONHOOK"
        For Each xCall As dbPacket In m_Calls.SubPackets
            Dim s As String = xCall.Value("State")
            If xCall.Value("Device") = sDevice Then
                If s = "HELDXFER" Then s = "HELD"
                If s <> "HELD" And s <> "RINGING" Then s = "OFFHOOK"
            ElseIf FarParty(xCall) = sDevice Then
                s = IIf(s = "RINGBACK", "RINGING", "OFFHOOK")
            Else
                Continue For
            End If
            If InStr(sOrder, s) > InStr(sOrder, sState) Then sState = s
        Next
        Return sState
    End Function

    ' The other party of the device's call: its caller when incoming, else the number called.
    Private Function FarParty(xCall As dbPacket) As String
        Return IIf(xCall.Value("Direction") = "Incoming", xCall.Value("CallerTel"), xCall.Value("CalledTel"))
    End Function

    ' Monitored devices whose state has changed are reported.
    Private Sub Refresh()
        For Each sDevice As String In m_Monitors.Split(","c)
            If Len(sDevice) > 0 AndAlso m_Devices.Value(sDevice & "\State") <> DeviceState(sDevice) Then Snapshot(sDevice)
        Next
    End Sub

    Public Function ConnectionCommand(p As dbPacket) As dbResult Implements IEquipment.ConnectionCommand
        Dim sCommand As String = UCase(p.Value("Command"))
        Dim sDevice As String = p.Value("Device")
        Dim sDest As String = p.Value("Destination")
        Dim sStates As String ' the states the connection must be in: "*" any, "" no connection
        Select Case sCommand
            Case "MAKECALL", "PICKUP" : sStates = ""
            Case "ANSWER", "DEFLECT" : sStates = ",RINGING,"
            Case "HOLD", "SETUPTRANSFER", "SETUPCONFERENCE" : sStates = ",CONNECTED,CONFERENCED,"
            Case "UNHOLD" : sStates = ",HELD,"
            Case "TRANSFERCOMPLETE", "TRANSFERCANCEL", "CONFERENCECOMPLETE" : sStates = ",HELD,HELDXFER,"
            Case "SENDDTMF", "RECORDSUSPEND", "RECORDRESUME" : sStates = ",CONNECTED,CONFERENCED,"
            Case "HANGUP", "TRANSFERBLIND" : sStates = "*"
            Case Else : Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
        End Select
        If Not m_Connected Then Return New dbResult("FAILURE", "NOSESSION")
        SyncLock m_Calls
            Dim xCall As dbPacket = m_Calls.SubPacket("C" & p.Value("Connection"))
            Dim xConsult As dbPacket = m_Calls.SubPacket("C" & p.Value("Consultation"))
            If Len(sStates) > 0 AndAlso Not (xCall.Valid AndAlso xCall.Value("Device") = sDevice AndAlso
                    (sStates = "*" OrElse InStr(sStates, "," & xCall.Value("State") & ",") > 0)) Then
                Return New dbResult("FAILURE", "NOENTITY")
            End If
            If InStr(sCommand, "COMPLETE") > 0 AndAlso Not (xConsult.Valid AndAlso xConsult.Value("Device") = sDevice) Then
                Return New dbResult("FAILURE", "NOENTITY")
            End If
            Select Case sCommand
                Case "MAKECALL"
                    xCall = Dial(sDevice, sDest)
                Case "PICKUP"
                    ' The call ringing at the device named as Destination comes to this device.
                    Dim xRinging As dbPacket = m_Calls.SubPackets.Find(Function(x) x.Value("Device") = sDest And x.Value("State") = "RINGING")
                    If xRinging Is Nothing Then Return New dbResult("FAILURE", "NOENTITY")
                    Drop(xRinging)
                    xCall = NewCall(sDevice, "Incoming", xRinging.Value("CallerTel"), sDest, "CONNECTED")
                Case "ANSWER", "UNHOLD"
                    SetState(xCall, "CONNECTED")
                Case "HOLD"
                    SetState(xCall, "HELD")
                Case "HANGUP", "DEFLECT", "TRANSFERBLIND"
                    Drop(xCall)
                    ' A deflected or transferred call rings on at the destination when it is a device here.
                    If sCommand <> "HANGUP" AndAlso Len(sDest) > 0 AndAlso m_Devices.HasSubPacket(sDest) Then
                        NewCall(sDest, "Incoming", FarParty(xCall), sDest, "RINGING")
                    End If
                Case "SETUPTRANSFER", "SETUPCONFERENCE"
                    SetState(xCall, "HELDXFER")
                    xCall = Dial(sDevice, sDest)
                Case "TRANSFERCOMPLETE"
                    Drop(xCall)
                    Drop(xConsult)
                Case "TRANSFERCANCEL"
                    ' The held leg's own Cancel names it as both legs: the consult is the device's other call.
                    Dim sHeld As String = xCall.Value("Connection")
                    If xConsult.Value("Connection") = sHeld Then xConsult = m_Calls.SubPackets.Find(Function(x) x.Value("Device") = sDevice And x.Value("Connection") <> sHeld)
                    If xConsult?.Valid Then Drop(xConsult)
                    SetState(xCall, "CONNECTED")
                Case "CONFERENCECOMPLETE"
                    SetState(xCall, "CONFERENCED")
                    SetState(xConsult, "CONFERENCED")
                Case "SENDDTMF"
                    xCall.Value("Digits") = xCall.Value("Digits") & p.Value("DTMF")
                    SetState(xCall, xCall.Value("State"))
                Case "RECORDSUSPEND", "RECORDRESUME"
                    Raise("DEVICE", IIf(sCommand = "RECORDSUSPEND", "RECORDINGPAUSED", "RECORDINGRESUMED"), xCall)
            End Select
            Refresh()
            Return New dbResult("SUCCESS", New dbPacket("Packet", "Connection=" & xCall.Value("Connection")))
        End SyncLock
    End Function

    ' An outgoing call, shown as from the identity chosen by OutgoingAs; the far end answers at once.
    Private Function Dial(sDevice As String, sDest As String) As dbPacket
        Dim xCall As dbPacket = NewCall(sDevice, "Outgoing", m_Devices.Value(sDevice & "\OutgoingAs", sDevice), sDest, "DIALING")
        SetState(xCall, "RINGBACK")
        SetState(xCall, "CONNECTED")
        Return xCall
    End Function

    Private Function NewCall(sDevice As String, sDirection As String, sCaller As String, sCalled As String, sState As String) As dbPacket
        m_LastId += 1
        Dim xCall As dbPacket = m_Calls.SubPacket("C" & m_LastId, True)
        xCall.Value("Connection") = m_LastId
        xCall.Value("Device") = sDevice
        xCall.Value("Direction") = sDirection
        xCall.Value("CallerTel") = sCaller
        xCall.Value("CalledTel") = sCalled
        xCall.Value("Call\Start") = Now
        SetState(xCall, sState)
        Return xCall
    End Function

    Private Sub SetState(xCall As dbPacket, sState As String)
        xCall.Value("State") = sState
        If sState = "CONNECTED" Then xCall.Value("Call\Answered") = "1"
        Raise("CONNECTION", "UPDATE", xCall)
    End Sub

    ' The call ends and goes into the call history.
    Private Sub Drop(xCall As dbPacket)
        Raise("CONNECTION", "REMOVE", xCall)
        Dim xHist As New dbPacket("ConnectionHistory")
        xHist.Value("Device") = xCall.Value("Device")
        xHist.Value("Start") = xCall.Value("Call\Start")
        xHist.Value("DurationTotal") = DateDiff(DateInterval.Second, CDate(xCall.Value("Call\Start")), Now)
        xHist.Value("Direction") = IIf(xCall.Value("Direction") = "Incoming", "IN", "OUT")
        xHist.Value("CallHistory\CallerTel") = xCall.Value("CallerTel")
        xHist.Value("CallHistory\CalledTel") = xCall.Value("CalledTel")
        xHist.Value("CallHistory\Missed") = IIf(IsTrue(xCall.Value("Call\Answered")), "0", "1")
        m_History.Append(xHist)
        m_Calls.Remove("C" & xCall.Value("Connection"))
    End Sub

    Public Function FeatureCommand(p As dbPacket) As dbResult Implements IEquipment.FeatureCommand
        Dim sFeature As String = p.Value("Feature")
        Dim sDevice As String = p.Value("Device")
        SyncLock m_Calls
            Select Case UCase(sFeature)
                Case "RING"
                    Dim s() As String = Split(Trim(p.Value("State")) & " " & sDevice, " ")
                    Dim xCall As dbPacket = NewCall(s(1), "Incoming", s(0), s(1), "RINGING")
                    Refresh()
                    Return New dbResult("SUCCESS", New dbPacket("Packet", "Connection=" & xCall.Value("Connection")))
                Case "AVAILABILITY"
                    m_Devices.Value(sDevice & "\Availability") = p.Value("Availability")
                Case "OUTGOINGAS"
                    m_Devices.Value(sDevice & "\OutgoingAs") = IIf(IsTrue(p.Value("Disable")), "", p.Value("phoneNumber"))
                Case "CALLHISTORY"
                    ' The device's ended calls, newest first, Rows to a Page.
                    Dim xResult As New dbPacket("Packet")
                    Dim nRows As Integer = Val(p.Value("Rows"))
                    If nRows <= 0 Then nRows = 50
                    Dim l As List(Of dbPacket) = m_History.SubPackets.FindAll(Function(x) x.Value("Device") = sDevice)
                    l.Reverse()
                    For Each xHist As dbPacket In l.Skip((Val(p.Value("Page", 1)) - 1) * nRows).Take(nRows)
                        xResult.SubPacket("Entities", True).Append(xHist)
                    Next
                    Return New dbResult("SUCCESS", xResult)
                Case "SEARCH"
                    Return Contacts(p.SubPacket("Filter"), False)
                Case "SAVE"
                    Dim sId As String = p.Value("Id")
                    If Len(sId) = 0 Then m_LastId += 1 : sId = m_LastId
                    m_Contacts.SubPacket("Id" & sId, True) = p.SubPacket("Values")
                    m_Contacts.Value("Id" & sId & "\Id") = sId
                    Return New dbResult("SUCCESS", New dbPacket("Packet", "Id=" & sId))
                Case "DELETE"
                    If Not m_Contacts.HasSubPacket("Id" & p.Value("Id")) Then Return New dbResult("FAILURE", "NOENTITY")
                    m_Contacts.Remove("Id" & p.Value("Id"))
                Case Else
                    ' A contact action (SHOWCONTACT...) gives the contact; any other code is a setting of
                    ' the device, held as <code>State (Dnd gives DndState); no State asks for it.
                    If p.HasSubPacket("Filter") Then Return Contacts(p.SubPacket("Filter"), True)
                    If p.HasValue("State") Then m_Devices.Value(sDevice & "\" & sFeature & "State") = p.Value("State")
                    Snapshot(sDevice)
                    Return New dbResult("SUCCESS", New dbPacket("Packet", "State=" & m_Devices.Value(sDevice & "\" & sFeature & "State")))
            End Select
            Snapshot(sDevice)
            Return New dbResult("SUCCESS")
        End SyncLock
    End Function

    ' The contact with the filter's Id; or, unless bIdOnly, those holding every word of Who, Where, What
    ' and Telephone.
    Private Function Contacts(xFilter As dbPacket, bIdOnly As Boolean) As dbResult
        Dim xResult As New dbPacket("Packet")
        For Each xContact As dbPacket In m_Contacts.SubPackets
            Dim bMatch As Boolean = xContact.Value("Id") = xFilter.Value("Id")
            If Not bIdOnly And Len(xFilter.Value("Id")) = 0 Then
                bMatch = True
                For Each sWord As String In Split(xFilter.Value("Who") & " " & xFilter.Value("Where") & " " & xFilter.Value("What") & " " & xFilter.Value("Telephone"), " ")
                    If InStr(xContact.InnerText, sWord, CompareMethod.Text) = 0 Then bMatch = False
                Next
            End If
            If bMatch Then xResult.SubPacket("Entities", True).Append(xContact)
        Next
        If xResult.Count = 0 Then Return New dbResult("FAILURE", "NODATA")
        Return New dbResult("SUCCESS", xResult)
    End Function

    Public Function AgentCommand(p As dbPacket) As dbResult Implements IEquipment.AgentCommand
        Dim sDevice As String = p.Value("Device")
        If Not IsTrue(m_Config.Value("Acd")) Then Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
        SyncLock m_Calls
            Select Case UCase(p.Value("Command"))
                Case "AGENTLOGIN"
                    m_Devices.Value(sDevice & "\Agent") = p.Value("Agent")
                    m_Devices.Value(sDevice & "\AcdGroup") = p.Value("AcdGroup")
                    m_Devices.Value(sDevice & "\AgentState") = "LOGGEDIN"
                Case "AGENTCHANGESTATE", "AGENTLOGOUT"
                    If m_Devices.Value(sDevice & "\AgentState", "LOGGEDOUT") = "LOGGEDOUT" OrElse m_Devices.Value(sDevice & "\Agent") <> p.Value("Agent") Then
                        Return New dbResult("FAILURE", "NOENTITY")
                    End If
                    m_Devices.Value(sDevice & "\AgentState") = p.Value("AgentState", "LOGGEDOUT")
                Case Else
                    Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
            End Select
            Snapshot(sDevice)
        End SyncLock
        Return New dbResult("SUCCESS")
    End Function

    Public Function GetProperty(sName As String) As Object Implements IEquipment.GetProperty
        Dim sKey As String = UCase(Left(sName, InStr(sName & ":", ":") - 1))
        Dim sArg As String = Mid(sName, Len(sKey) + 2)
        Select Case sKey
            Case "STATUS"
                Return IIf(m_Connected, "CONNECTED", "DISCONNECTED")
            Case "CAPABILITIES"
                Dim xCaps As New dbPacket("Capabilities")
                For Each s As String In Split("Answer Hangup Hold Deflect Pickup BlindTransfer Consult Conference DTMF")
                    xCaps.Value(s) = m_Config.Value("Capabilities\" & s, "Yes")
                Next
                Return xCaps
            Case "OUTGOINGS"
                Return m_Config.SubPacket("Outgoings").Clone("Outgoings")
            Case "SERVICES"
                Return New dbPacket("Services", "CallCenter-Standard=" & IIf(IsTrue(m_Config.Value("Acd")), "1", "0"))
            Case "PROFILE"
                Return m_Devices.SubPacket(m_Config.Value("Device")).Clone("Profile")
            Case "ACDGROUPS"
                Return m_Config.SubPacket("AcdGroups").Clone("AcdGroups")
            Case "LOCATIONNUMBER"
                Return m_Config.Value("LocationNumber", m_Config.Value("Device"))
            Case "AVAILABILITYTEXT"
                Return m_Config.Value("AvailabilityText\" & sArg, sArg)
            Case "LOCKEDSTATES"
                Return m_Config.Value("LockedStates\" & sArg)
            Case "SOFTPHONELICENSE"
                Return New dbResult("FAILURE", "NOPERMISSION")
        End Select
        Return Nothing
    End Function

    Public Sub SetProperty(sName As String, value As Object) Implements IEquipment.SetProperty
        m_Config.Value(sName) = value
    End Sub

    Public Function Configure(p As dbPacket) As dbResult Implements IEquipment.Configure
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function

    Private Sub Raise(sEntity As String, sEvent As String, xPacket As dbPacket)
        Dim x As dbPacket = xPacket.Clone("Packet")
        x.Value("Entity") = sEntity
        x.Value("Event") = sEvent
        Later(Sub() RaiseEvent EquipmentEvent(x))
    End Sub

    ' Events go out one after another on a worker thread.
    Private Sub Later(a As Action)
        SyncLock m_History
            m_Events = m_Events.ContinueWith(Sub(t) a(), TaskScheduler.Default)
        End SyncLock
    End Sub

End Class
