' Stand-in for the host library's interfaces (UCClient.Interfaces): the host application is not to be had.
Imports System.Drawing

Namespace UCClient.Interfaces

    Public Enum ValidationResult
        eInvalid
        eEmpty
        eExt
        eValid
    End Enum

    Public Interface IBranding
        ReadOnly Property Id As String
        Function GetText(sKey As String, Optional sDefault As String = "") As String
        Function GetInteger(sKey As String, iDefault As Integer) As Integer
    End Interface

    ' The equipment driver that a device loads by name.
    Public Interface IEquipment
        Event EquipmentEvent(Packet As dbPacket)
        Function Initialize(Config As dbPacket) As dbResult
        Function Connect() As dbResult
        Sub Disconnect()
        Function GetDirectory() As dbResult
        Function Monitor(sDevice As String, sOptions As String) As dbResult
        Sub Unmonitor(sDevice As String, sOptions As String)
        Sub Snapshot(sDevice As String)
        Function GetProperty(sName As String) As Object
        Sub SetProperty(sName As String, value As Object)
        Function FeatureCommand(p As dbPacket) As dbResult
        Function AgentCommand(p As dbPacket) As dbResult
        Function ConnectionCommand(p As dbPacket) As dbResult
        Function Configure(p As dbPacket) As dbResult
    End Interface

    Public Interface IDeviceTelephony
        Function MakeCall(ByVal sNumber As String, Optional ByVal sCustom As String = "") As dbResult
        Function SetupTransfer(ConnectionId As String, Number As String) As dbResult
    End Interface

    Public Interface IDevicePeers
        Event PeerEvent(Vars As dbPacket)
        Function RequestPeer(sShortName As String, sMessage As String) As dbResult
        Function UnmonitorPeer(sId As String) As dbResult
    End Interface

    Public Interface IDeviceVideo
        Event VideoEvent(Vars As dbPacket)
        Function BeginVideo(ConnectionId As String) As dbResult
        Function EndVideo(ConnectionId As String) As dbResult
    End Interface

    Public Interface IDevice
        Inherits IDeviceTelephony
        Event DeviceEvent(Vars As dbPacket)
        Event PendingEvent(Result As dbResult)
        Property Id As String
        Property Disabled As Boolean
        Property State As String
        ReadOnly Property ActiveConnectionId As String
        ReadOnly Property RingingConnectionId As String
        ReadOnly Property HeldConnectionId As String
        ReadOnly Property ConnectedConnectionId As String
        Function GetConnection(ConnectionId As String) As Connection
        Function GetConnection(ByRef ConnectionId As String, ByRef State As String) As Connection
        Function GetConnectionFromHostId(HostId As String) As Connection
        Function Load() As dbResult
        Function GetProperty(sProperty As String) As Object
        Sub SetProperty(sProperty As String, value As Object)
        Function Feature(sCode As String, sState As String) As dbResult
        Function AgentLogin(sAgent As String, sGroup As String, sPassword As String) As dbResult
        Function AgentChangeState(sAgent As String, sState As String) As dbResult
        Function AgentLogout(sAgent As String, sGroup As String) As dbResult
        Function Pickup(sNumber As String) As dbResult
        Function Answer(ConnectionId As String) As dbResult
        Function Hangup(ConnectionId As String) As dbResult
        Function Hold(ConnectionId As String) As dbResult
        Function Unhold(ConnectionId As String) As dbResult
        Function TransferBlind(ConnectionId As String, Number As String) As dbResult
        Function Deflect(ConnectionId As String, Number As String) As dbResult
        Function SetupConference(ConnectionId As String, Number As String) As dbResult
        Function TransferCancel(ConnectionId As String, ConsultId As String) As dbResult
        Function TransferComplete(ConnectionId As String, ConsultId As String) As dbResult
        Function ConferenceComplete(ConnectionId As String, ConsultId As String) As dbResult
        Function SendDTMF(ConnectionId As String, DTMF As String) As dbResult
        Function RecordStart(ConnectionId As String, Filename As String) As dbResult
        Function RecordStop(ConnectionId As String) As dbResult
        Function Configure(Config As dbPacket) As dbResult
        Function Delete(sType As String, sEntityId As String) As dbResult
        Function Save(sType As String, sEntityId As String, xValues As dbPacket) As dbResult
        Function Search(sType As String, Filter As dbPacket) As dbResult
        Function GetActions(oEntity As dbPacket, sEntityType As String) As dbPacket
        Function GetPicture(sPicture As String) As Image
        Function CacheRecord() As dbResult
        Function CacheStart(sType As String) As dbResult
        Function CacheStop() As dbResult
        Function DoAction(sAction As String, sContactId As String) As dbResult
        Function DoAction(sAction As String, sContactId As String, xValues As dbPacket) As dbResult
        Function GetContactData(sType As String, sContactId As String) As dbResult
        Function RecordResume(ConnectionId As String) As dbResult
        Function RecordSuspend(ConnectionId As String) As dbResult
        Function GetMessages(Filter As dbPacket, iMaxRows As Integer, iPageNo As Integer) As dbResult
        Function GetThreads(Filter As dbPacket, iMaxRows As Integer, iPageNo As Integer) As dbResult
        Function SendMessage(Destination As String, Packet As dbPacket) As dbResult
        Function SetRead(sEntityType As String, sMessageId As String, bRead As Boolean) As dbResult
        Function TransferVM(ConnectionId As String, Number As String) As dbResult
        Function DoAction1Custom(sAction As String, sContactId As String, xValues As dbPacket) As dbResult
    End Interface

    Public Interface IDeviceAll
        Inherits IDevicePeers, IDeviceVideo
        Property Id As String
        Property Disabled As Boolean
        Function InitializeBase(Config As dbPacket) As dbResult
        ReadOnly Property ConnectionsCount As Integer
        Default ReadOnly Property ConnectionIndex(sId As String) As Integer
        Function FirstDoAction(sAction As String, sContactId As String, xValues As dbPacket) As dbResult
        Function SendCommand(sDevice As String, sCommand As String, sConnId As String, sConsultId As String, sDest As String) As dbResult
        Function GetCalls(Filter As dbPacket, iMaxRows As Integer, iPageNo As Integer) As dbResult
        Sub AddDirectory(xDir As dbPacket)
        Function ExternalNo(sDest As String) As String
        Function AcceptPeer(sShortName As String, bAccept As Boolean) As dbResult
        Function GetPeer(sId As String) As dbPacket
        Function GetPeers() As dbPacket
        Function GetPeers(Filter As dbPacket) As dbPacket
        Function MonitorPeer(sId As String) As dbResult
        Function GetMessages(Filter As dbPacket, iMaxRows As Integer) As dbResult
        Function GetThreads(Filter As dbPacket, iMaxRows As Integer) As dbResult
        Function CreateThread3(sSubject As String, sSubjectRtf As String) As dbResult
        Function CreateThreadFromAnother3(sNewSubject As String, sNewSubjectRtf As String, sThreadId As String) As dbResult
        Function CreateUserThread3(sThreadId As String, ByRef sUserId As String) As dbResult
        Function GetMessages3(sthreadId As String, dTime As Date, iMaxRows As Integer) As dbResult
        Function GetThreads3(sSearch As String, iMaxRows As Integer, iPageNo As Integer) As dbResult
        Function GetThread3(sThreadId As String) As dbResult
        Function InviteThread3(sThreadId As String, sUserId As String, bAdmin As Boolean) As dbResult
        Function RemoveThread3(sThreadId As String, sUserId As String) As dbResult
        Function RenameThread3(sThreadId As String, sNewSubject As String, sNewSubjectRtf As String, pNewPicture As String) As dbResult
        Function SendMessage3(sThreadId As String, sBody As String, sBodyRtf As String) As dbResult
        Function SetRead3(sThreadId As String, dTime As Date) As dbResult
        Function SyncMessages3(dLastTime As Object) As dbResult
    End Interface

End Namespace
