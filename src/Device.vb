' Keeps one device's identity, state and configuration, plus an array of Connection packets that
' is read and trimmed only under a lock on its SyncRoot. Lookups return a clone of the stored
' connection, with call actions added by AddCallActions, wrapped in a new Connection. The caller
' never receives the stored entry itself. The Post helpers stamp each event with a rolling EventNo
' and the device's AccountId, then hand it to RaiseDeviceEvent. InitializeBase sets m_Id from the
' configuration, so events posted before it runs carry an empty AccountId. Each routine jumps past
' its error label and sends runtime errors to DealError, then resumes at the next statement.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports UCClient
Imports UCClient.Interfaces

#End Region

Partial Public Class Device
    Implements IDevice, IDeviceAll

#Region "Private properties"

    Private WithEvents m_DevUc As IDeviceAll

    Protected m_Error As String
    Protected m_Id As String = ""
    ''' <summary>
    ''' PostStateEvent compares against this value in upper case, so the first state posted that
    ''' differs from INITIALIZING raises a STATEUPDATE.
    ''' </summary>
    Protected m_State As String = "INITIALIZING"
    Protected m_UserState As String = "ONLINE"
    Protected m_Availability As String = "UNKNOWN"
    Protected m_AvailabilityUntil As DateTime = DateTime.MinValue

    Protected Friend m_Config As New dbPacket("Configuration")
    Protected m_Ready As Boolean = False
    Protected m_ConfigChanged As Boolean = False
    Protected m_Log As New dbPacket("Log")
    Protected m_Capabilities As New dbPacket("Capabilities")
    Protected m_Location As New dbPacket("Location")
    Protected m_Intersite As String = ""

    ''' <summary>
    ''' Shared by every Post routine; it counts 1 to 100000, then wraps back to 1.
    ''' </summary>
    Private EventNo As Integer = 0
    Private m_Disabled As Boolean = False
    Private m_MultiDev As Boolean = False
    Private m_PopDDI As Boolean

    Private m_ActiveConnectionId As String = ""
    Private m_RingingConnectionId As String = ""
    Private m_HeldConnectionId As String = ""
    Private m_ConnectedConnectionId As String = ""
    Private m_LastMeetingId As String = ""
    Private m_Meeting As New dbPacket
    ''' <summary>
    ''' Starts with a single slot. Slots may hold Nothing or a connection with an empty Id, and
    ''' every routine here skips both kinds.
    ''' </summary>
    Private Connections(0) As Connection
    Private m_MinSearchLen As Integer = 6
    Friend m_Branding As IBranding = Nothing
    Friend m_Branding2 As IBranding = Nothing
    Friend m_DevTelephony As IDeviceTelephony = Nothing

    Public Event DeviceEvent As IDevice.DeviceEventEventHandler Implements IDevice.DeviceEvent
    Public Event PendingEvent As IDevice.PendingEventEventHandler Implements IDevice.PendingEvent
    Private syncDeviceEvent As New Object

    Private gContactCache As OleDb.OleDbConnection = Nothing

    Private m_LocationId As Long

    ''' <summary>
    ''' Built from the per-user roaming application data folder, so each Windows user gets a
    ''' separate contacts file.
    ''' </summary>
    Private m_ContactFile As String = _
        Environment.GetFolderPath(
        Environment.SpecialFolder.ApplicationData
      ) & "\Contacts.dat"

    Private m_Contacts As dbPacket = Nothing
    Private m_Device As String = ""

    Private m_Cloud As Boolean = False
    Private m_CloudKey As String = ""
    Private m_CloudUrl As String = "https://apps.contacts-service.example/cloudcontacts/api/v1/"

    Private WithEvents m_Equipment As IEquipment = Nothing

    Private m_Directory As New dbPacket
    Private m_Data As New dbPacket("Data")
    Private m_Connected As Boolean = False

    Private m_MaxExtLength As Integer = 6
    Private m_InternationalAccess As String = "00"
    Private m_StdAccess As String = "0"
    Private m_CountryCode As String = ""
    Private m_AreaCode As String = ""
    Private m_MyNumber As String = ""
    Private m_TrunkAccess As String = ""
    Private m_LocalAreas As String = ""
    Private m_DialingRule As String = ""
    Private m_OverlayCode As String
    Private m_DirectoryResync As Integer = 1440


    Private m_AllConnections(0) As clsConnection
    Private WithEvents m_DirTimer As Threading.Timer
    Friend m_DeviceLocation As Boolean = False
    Friend m_License As String = "CLIENT,CRM"
    Private m_PeerMonitors As String = ","


    Private m_SoftphoneLicense As Boolean

    Friend m_Outgoing As New dbPacket

#End Region

#Region "Events"


    Public Event PeerEvent As IDevicePeers.PeerEventEventHandler Implements IDevicePeers.PeerEvent
    Public Event VideoEvent As IDeviceVideo.VideoEventEventHandler Implements IDeviceVideo.VideoEvent

#End Region
#Region "Local variables"

    Private mrSync As New Object

    ''' <summary>
    ''' Declares the Telephony API address translation call. The result is marshalled into the
    ''' LINETRANSLATEOUTPUT structure passed by reference.
    ''' </summary>
    Declare Function lineTranslateAddress Lib "tapi32.dll" (
        ByVal hLineApp As Integer,
        ByVal dwDeviceID As Integer,
        ByVal dwAPIVersion As Integer,
        ByVal lpszAddressIn As String,
        ByVal dwCard As Integer,
        ByVal dwTranslateOptions As Integer,
        ByRef lpTranslateOutput As LINETRANSLATEOUTPUT) As Int32

#End Region

#Region "Interface Methods"

#Region "IDevice"

    Public Property Id As String Implements IDevice.Id, IDeviceAll.Id
        Get
            Return m_Id
        End Get
        Set(value As String)
            m_Id = value
        End Set
    End Property

    Public Property Disabled As Boolean Implements IDevice.Disabled, IDeviceAll.Disabled
        Get
            Return m_Disabled
        End Get
        Set(value As Boolean)
            m_Disabled = value
        End Set
    End Property

    Public ReadOnly Property ActiveConnectionId As String Implements IDevice.ActiveConnectionId
        Get
            Return m_ActiveConnectionId
        End Get
    End Property

    Public ReadOnly Property RingingConnectionId As String Implements IDevice.RingingConnectionId
        Get
            Return m_RingingConnectionId
        End Get
    End Property

    Public ReadOnly Property HeldConnectionId As String Implements IDevice.HeldConnectionId
        Get
            Return m_HeldConnectionId
        End Get
    End Property

    Public ReadOnly Property ConnectedConnectionId As String Implements IDevice.ConnectedConnectionId
        Get
            Return m_ConnectedConnectionId
        End Get
    End Property

    ''' <summary>
    ''' Passes an empty state filter. An empty ConnectionId therefore returns the first connection
    ''' that has an Id, whatever its state.
    ''' </summary>
    Public Function GetConnection(ConnectionId As String) As Connection Implements IDevice.GetConnection
        Dim sState As String = ""
        Return GetConnection(ConnectionId, sState)
    End Function

    ''' <summary>
    ''' Both arguments are ByRef. On success they are overwritten with the found connection's Id and
    ''' State, which tells the caller what a wildcard search matched.
    ''' </summary>
    Public Function GetConnection(ByRef ConnectionId As String, ByRef State As String) As Connection Implements IDevice.GetConnection
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ GetConnection")
        Resume Next
Body:
        ' An asterisk is treated like an empty Id, meaning any connection is acceptable.
        If ConnectionId = "*" Then ConnectionId = ""
        ' A 32-digit GUID written without hyphens is rewritten in hyphenated form before
        ' comparing. For example, 0123456789abcdef0123456789abcdef becomes
        ' 01234567-89ab-cdef-0123-456789abcdef, so stored Ids must use the hyphenated form to
        ' match.
        If Len(ConnectionId) = 32 Then
            Dim g As New Guid
            If Guid.TryParse(ConnectionId, g) Then ConnectionId = g.ToString
        End If
        SyncLock Connections.SyncRoot
            For Each oConnection As Connection In Connections
                If Not oConnection Is Nothing Then
                    Dim v As dbPacket
                    If Len(oConnection.Id) > 0 Then
                        If oConnection.Id = ConnectionId Then
                            ConnectionId = oConnection.Id
                            State = oConnection.Value("State")
                            v = oConnection.Clone
                            AddCallActions(v)
                            GetConnection = New Connection(v)
                            Exit Function
                        ElseIf Len(ConnectionId) = 0 AndAlso
                            (InStr("," & State & ",", "," & oConnection.Value("State") & ",", CompareMethod.Text) Or
                            (Len(State) = 0)) Then
                            ConnectionId = oConnection.Id
                            State = oConnection.Value("State")
                            v = oConnection.Clone
                            AddCallActions(v)
                            GetConnection = New Connection(v)
                            Exit Function
                        End If
                    End If
                End If
            Next
        End SyncLock
        ' Nothing means no slot matched either the exact Id or the state filter.
        GetConnection = Nothing
    End Function

    Public Function GetConnectionFromHostId(ByVal HostId As String) As Connection Implements IDevice.GetConnectionFromHostId
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ GetConnectionFromHostId")
        Resume Next
Body:
        SyncLock Connections.SyncRoot
            For Each oConnection As Connection In Connections
                If Not oConnection Is Nothing AndAlso Len(oConnection.Id) > 0 _
                AndAlso oConnection.Value("HostId") = HostId Then
                    HostId = oConnection.Id
                    Dim v As dbPacket = oConnection.Clone
                    AddCallActions(v)
                    GetConnectionFromHostId = New Connection(v.Clone)
                    Exit Function
                End If
            Next
        End SyncLock
        ' Unlike GetConnection, a missed lookup here yields a Connection around an empty packet,
        ' not Nothing, so callers cannot test for Nothing.
        GetConnectionFromHostId = New Connection(New dbPacket)
    End Function


    Public Property State As String Implements IDevice.State
        Get
            Return m_State
        End Get
        Set(value As String)
            m_State = value
        End Set
    End Property

    ''' <summary>
    ''' Passing a configuration equal to the current one returns success at once and leaves
    ''' m_ConfigChanged and m_Id untouched.
    ''' </summary>
    Friend Function InitializeBase(Config As dbPacket) As dbResult Implements IDeviceAll.InitializeBase
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ InitializeBase")
        Resume Next
Body:
        If Not m_Config Is Nothing AndAlso m_Config.Equals(Config) Then
            Return New dbResult("SUCCESS")
        End If
        m_Config = Config
        m_ConfigChanged = True
        ' A missing or invalid packet is replaced by an empty Configuration packet, so later reads
        ' of m_Config do not hit Nothing.
        If m_Config Is Nothing OrElse Not m_Config.Valid Then m_Config = New dbPacket("Configuration")
        ' m_Id comes from the packet's Id entry, with GetGuid supplied as the second argument to
        ' Value.
        m_Id = m_Config.Value("Id", GetGuid)
        AppendLog("Initializing")
        Return New dbResult("SUCCESS")
    End Function


#End Region


    ''' <summary>
    ''' The index is 1-based and counts only slots that hold a connection with an Id. For slots
    ''' [Nothing, A, empty Id, B], index 2 returns B. An index of 0 or one past the count returns
    ''' Nothing.
    ''' </summary>
    Public Function GetConnection(ByRef iIndex As Integer) As Connection
        Dim iCount As Integer
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ GetConnection (Index)")
        Resume Next
Body:
        SyncLock Connections.SyncRoot
            For Each oConnection As Connection In Connections
                If Not oConnection Is Nothing AndAlso Len(oConnection.Id) > 0 Then
                    iCount = iCount + 1
                    If iCount = iIndex Then
                        Dim v As dbPacket = oConnection.Clone
                        AddCallActions(v)
                        Return New Connection(v)
                    End If
                End If
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same filter as the index lookup, so valid indexes run from 1 to this count.
    ''' </summary>
    Public ReadOnly Property ConnectionsCount As Integer Implements IDeviceAll.ConnectionsCount
        Get
            On Error GoTo ErrorHandler
            GoTo Body
ErrorHandler:
            DealError(Err.Description & " @ ConnectionsCount")
            Resume Next
Body:
            Dim i As Integer = 0
            SyncLock Connections.SyncRoot
                For Each oConnection As Connection In Connections
                    If Not oConnection Is Nothing AndAlso Len(oConnection.Id) > 0 Then
                        i += 1
                    End If
                Next
            End SyncLock
            Return i
        End Get
    End Property
    ''' <summary>
    ''' Returns the same 1-based position that GetConnection(iIndex) accepts, or 0 when no
    ''' connection has that Id.
    ''' </summary>
    Default Public ReadOnly Property ConnectionIndex(ByVal sId As String) As Integer Implements IDeviceAll.ConnectionIndex
        Get
            On Error GoTo ErrorHandler
            GoTo Body
ErrorHandler:
            DealError(Err.Description & " @ ConnectionIndex")
            Resume Next
Body:
            Dim iCount As Integer = 0
            SyncLock Connections.SyncRoot
                For Each oConnection As Connection In Connections
                    If Not oConnection Is Nothing AndAlso Len(oConnection.Id) > 0 Then
                        iCount += 1
                        If oConnection.Id = sId Then
                            ConnectionIndex = iCount
                            Exit Property
                        End If
                    End If
                Next
            End SyncLock
            ConnectionIndex = 0
        End Get
    End Property
    ''' <summary>
    ''' Private events all share Event = "Private". The specific event name travels in the
    ''' Private\Event entry instead.
    ''' </summary>
    Private Sub PostPrivateEvent(sEvent As String, Optional Vars As dbPacket = Nothing)
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ PostPrivateEvent")
        Resume Next
Body:
        If Vars Is Nothing Then Vars = New dbPacket("Packet")
        ' The counter goes from 100000 back to 1, so event numbers stay within 1 to 100000.
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        Vars.Value("EventNo") = EventNo
        Vars.Value("Event") = "Private"
        Vars.Value("Private\Event") = sEvent
        ' An AccountId the caller already set is kept, so another account's id can pass through
        ' unchanged.
        If Len(Vars.Value("AccountId")) = 0 Then
            Vars.Value("AccountId") = m_Id
        End If
        RaiseDeviceEvent(Vars)
    End Sub
    Friend Sub PostEvent(sEvent As String, Optional Vars As dbPacket = Nothing)
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ PostEvent")
        Resume Next
Body:
        If Vars Is Nothing Then Vars = New dbPacket
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        Vars.Value("EventNo") = EventNo
        Vars.Value("Event") = sEvent
        If Len(Vars.Value("AccountId")) = 0 Then
            Vars.Value("AccountId") = m_Id
        End If
        RaiseDeviceEvent(Vars)
    End Sub
    Friend Sub PostEventError(sError As String)
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ PostEventError")
        Resume Next
Body:
        Dim vars As New dbPacket
        ' The error text passes through QT before it is both logged and sent, so the log and the
        ' ERROR event carry the same text.
        sError = QT(sError, , ApplicationName)
        AppendLog(QT("Error:") & " " & sError)
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        vars.Value("EventNo") = EventNo
        vars.Value("Event") = "ERROR"
        vars.Value("Text") = sError
        If Len(vars.Value("AccountId")) = 0 Then
            vars.Value("AccountId") = m_Id
        End If
        RaiseDeviceEvent(vars)
    End Sub

    Friend Sub PostEventInfo(sInfo As String)
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ PostEventInfo")
        Resume Next
Body:
        Dim vars As New dbPacket
        ' Only the log prefix goes through QT. The event's Text is the raw sInfo.
        AppendLog(QT("Information:") & " " & sInfo)
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        vars.Value("EventNo") = EventNo
        vars.Value("Event") = "INFO"
        vars.Value("Text") = sInfo
        If Len(vars.Value("AccountId")) = 0 Then
            vars.Value("AccountId") = m_Id
        End If
        RaiseDeviceEvent(vars)
    End Sub

    Protected Sub PostStateEvent(sDeviceState As String, Optional sAvailability As String = "")
        On Error GoTo ErrorHandler
        GoTo Body
ErrorHandler:
        DealError(Err.Description & " @ PostStateEvent")
        Resume Next
Body:
        ' Both sides are compared in upper case, so posting the current state again, in any letter
        ' case, raises no event and leaves availability unchanged.
        If m_State = UCase(sDeviceState) Then Exit Sub
        Dim vars As New dbPacket("Packet")
        ' The STATEUPDATE takes its number before any CONNECTIONREMOVE events are numbered, yet it
        ' is raised after them. Starting from EventNo 5 with two connections, STATEUPDATE gets 6,
        ' the removals get 7 and 8, and 6 arrives last.
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        vars.Value("EventNo") = EventNo
        vars.Value("Event") = "STATEUPDATE"
        m_State = UCase(sDeviceState)
        vars.Value("State") = m_State
        ' Availability is changed and sent only when one is supplied. Otherwise the previous
        ' m_Availability stays and the event has no Availability entry.
        If Len(sAvailability) > 0 Then
            m_Availability = UCase(sAvailability)
            vars.Value("Availability") = m_Availability
        End If
        If Len(vars.Value("AccountId")) = 0 Then
            vars.Value("AccountId") = m_Id
        End If
        ' Going on hook clears the connection list only on a single-device setup, and only when
        ' the array has grown past its initial single slot.
        If sDeviceState = "ONHOOK" AndAlso Not m_MultiDev _
        AndAlso UBound(Connections) > 0 Then
            SyncLock Connections.SyncRoot
                For Each oConnection As Connection In Connections
                    If Not oConnection Is Nothing AndAlso oConnection.Valid Then
                        Dim v As dbPacket = oConnection.Clone
                        ' Each removal event is a clone of the stored packet, so stamping Event
                        ' and EventNo does not alter the connection before the array is trimmed.
                        v.Value("AccountId") = m_Id
                        v.Value("Event") = "CONNECTIONREMOVE"
                        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
                        v.Value("EventNo") = EventNo
                        RaiseDeviceEvent(v)
                    End If
                Next
                ' Preserve keeps slot 0 and drops the rest, returning the array to its initial
                ' single-slot size.
                ReDim Preserve Connections(0)
            End SyncLock
        End If
        RaiseDeviceEvent(vars)

    End Sub

#End Region

End Class
