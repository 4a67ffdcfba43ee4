' Implements the peer, messaging, thread, video and licensing members of the device interfaces,
' along with small helper types. Most members here do not touch the equipment. They return a fixed
' dbResult whose first value is SUCCESS or FAILURE and whose second value gives the reason. The
' members that do real work read shared device state: UnmonitorPeer edits m_PeerMonitors and calls
' m_Equipment, HasService reads the equipment's Services property, and HasLicense reads the
' registry. Most guarded methods pass errors to DealError and then continue at the following
' statement through Resume Next.
Imports System.Net
Imports System.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports Newtonsoft.Json
Imports UCClient
Imports UCClient.Interfaces

Partial Public Class Device
    Implements IDevice, Interfaces.IDeviceAll

    ''' <summary>
    ''' Peer requests are refused with FAILURE and the reason COMMANDNOTSUPPORTED, the same pair
    ''' returned by TransferVM, BeginVideo, EndVideo and DoAction1Custom.
    ''' </summary>
    Public Function RequestPeer(sShortName As String, sMessage As String) As dbResult Implements IDevicePeers.RequestPeer
        On Error GoTo ErrorHandler
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
        Exit Function
ErrorHandler:
        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next
    End Function

    ''' <summary>
    ''' Looks up the peer by id and uses its ShortName both to stop equipment monitoring and to
    ''' remove it from the monitor list; an unknown id gives FAILURE/NOENTITY before anything
    ''' changes.
    ''' </summary>
    Public Function UnmonitorPeer(sId As String) As dbResult Implements IDevicePeers.UnmonitorPeer
        On Error GoTo ErrorHandler
        Dim dPeer As dbPacket = GetPeer(sId)
        If dPeer Is Nothing Then Return New dbResult("FAILURE", "NOENTITY")
        ' If this call raises an error, the handler logs it and Resume Next continues with the
        ' list update below, so the result is still SUCCESS.
        m_Equipment.Unmonitor(dPeer.Value("ShortName"), "")
        ' m_PeerMonitors is a comma-delimited list with commas at both ends, so every name is
        ' wrapped as ,Name,. Example: removing B from ",A,B,C," replaces ",B," with "," and gives
        ' ",A,C,"; a name not in the list leaves the string unchanged.
        m_PeerMonitors = Replace(m_PeerMonitors, "," & dPeer.Value("ShortName") & ",", ",")
        Return New dbResult("SUCCESS")
        Exit Function
ErrorHandler:
        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next
    End Function


    ''' <summary>
    ''' The paged message and thread queries return SUCCESS with the text NotWritten and do not read
    ''' Filter, iMaxRows or iPageNo.
    ''' </summary>
    Public Function GetMessages(ByVal Filter As dbPacket, iMaxRows As Integer, ByVal iPageNo As Integer) As dbResult Implements IDevice.GetMessages
        On Error GoTo ErrorHandler
        Return New dbResult("SUCCESS", "NotWritten")
        Exit Function
ErrorHandler:
        DealError(Err.Description & "  @  dev.GetMessages")
        Resume Next
    End Function

    Public Function GetThreads(ByVal Filter As dbPacket, iMaxRows As Integer, ByVal iPageNo As Integer) As dbResult Implements IDevice.GetThreads
        On Error GoTo ErrorHandler
        Return New dbResult("SUCCESS", "NotWritten")
        Exit Function
ErrorHandler:
        DealError(Err.Description & "  @  dev.GetThreads")
        Resume Next
    End Function

    Public Function SendMessage(ByVal Destination As String, ByVal Packet As dbPacket) As dbResult Implements IDevice.SendMessage
        On Error GoTo ErrorHandler
        Return New dbResult("SUCCESS", "NotWritten")
        Exit Function
ErrorHandler:
        DealError(Err.Description & "  @  dev.SendMessage")
        Resume Next
    End Function

    Public Function SetRead(sEntityType As String, sMessageId As String, bRead As Boolean) As dbResult Implements IDevice.SetRead
        On Error GoTo ErrorHandler
        Return New dbResult("SUCCESS", "NotWritten")
        Exit Function
ErrorHandler:
        DealError(Err.Description & "  @  dev.SetRead")
        Resume Next
    End Function

    ''' <summary>
    ''' Records the equipment connection flag; the early exit makes a repeat call with the current
    ''' value do nothing.
    ''' </summary>
    Private Sub SetEquipConnected(bConnect As Boolean)
        On Error GoTo ErrorHandler
        If m_Connected = bConnect Then Exit Sub
        m_Connected = bConnect
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  dev.SetEquipConnected")
        Resume Next
    End Sub


    Public Function TransferVM(ConnectionId As String, Number As String) As dbResult Implements IDevice.TransferVM
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function

    ''' <summary>
    ''' Unlike the other guarded methods, the handler keeps the error text in m_Error and logs it
    ''' prefixed with the action name, so an action X gives "Error: X-" followed by the message.
    ''' </summary>
    Public Function DoAction1Custom(sAction As String, sContactId As String, xValues As dbPacket) As dbResult Implements IDevice.DoAction1Custom
        On Error GoTo ErrorHandler
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
        Exit Function
ErrorHandler:
        m_Error = Err.Description
        AppendLog("Error: " & sAction & "-" & m_Error, "")
        Resume Next
    End Function

    Public Function BeginVideo(ConnectionId As String) As dbResult Implements IDeviceVideo.BeginVideo
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function
    Public Function EndVideo(ConnectionId As String) As dbResult Implements IDeviceVideo.EndVideo
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function

    ''' <summary>
    ''' Two-argument overload for IDeviceAll that forwards to the paged version with page 1 and
    ''' returns its result unchanged.
    ''' </summary>
    Public Function GetMessages(ByVal Filter As dbPacket, iMaxRows As Integer) As dbResult Implements IDeviceAll.GetMessages
        Return GetMessages(Filter, iMaxRows, 1)
    End Function

    ''' <summary>
    ''' Same forwarding as the GetMessages overload, with page 1.
    ''' </summary>
    Public Function GetThreads(ByVal Filter As dbPacket, iMaxRows As Integer) As dbResult Implements IDeviceAll.GetThreads
        Return GetThreads(Filter, iMaxRows, 1)
    End Function

    ''' <summary>
    ''' Each thread member ending in 3 returns SUCCESS with NotWritten without reading its
    ''' arguments; CreateUserThread3 leaves its ByRef sUserId as passed.
    ''' </summary>
    Public Function CreateThread3(sSubject As String, sSubjectRtf As String) As dbResult Implements IDeviceAll.CreateThread3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function CreateThreadFromAnother3(sNewSubject As String, sNewSubjectRtf As String, sThreadId As String) As dbResult Implements IDeviceAll.CreateThreadFromAnother3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function


    Public Function CreateUserThread3(sThreadId As String, ByRef sUserId As String) As dbResult Implements IDeviceAll.CreateUserThread3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function GetMessages3(sthreadId As String, dTime As Date, iMaxRows As Integer) As dbResult Implements IDeviceAll.GetMessages3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function GetThreads3(sSearch As String, iMaxRows As Integer, iPageNo As Integer) As dbResult Implements IDeviceAll.GetThreads3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function InviteThread3(sThreadId As String, sUserId As String, bAdmin As Boolean) As dbResult Implements IDeviceAll.InviteThread3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function RemoveThread3(sThreadId As String, sUserId As String) As dbResult Implements IDeviceAll.RemoveThread3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function SendMessage3(sThreadId As String, sBody As String, sBodyRtf As String) As dbResult Implements IDeviceAll.SendMessage3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function SetRead3(sThreadId As String, dTime As Date) As dbResult Implements IDeviceAll.SetRead3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function SyncMessages3(dLastTime As Object) As dbResult Implements IDeviceAll.SyncMessages3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function GetThread3(sThreadId As String) As dbResult Implements IDeviceAll.GetThread3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    Public Function RenameThread3(sThreadId As String, sNewSubject As String, sNewSubjectRtf As String, pNewPicture As String) As dbResult Implements IDeviceAll.RenameThread3
        Return New dbResult("SUCCESS", "NotWritten")
    End Function

    ''' <summary>
    ''' Ignores sType and returns the branding text for the License-CRM key, passing CRM as the
    ''' second argument to GetText.
    ''' </summary>
    Friend Function GetLicenseName(sType As String) As String
        On Error GoTo ErrorHandler
        Return m_Branding2.GetText("License-CRM", "CRM")
        Exit Function
ErrorHandler:
        DealError(Err.Description & " @ GetLicenseName")
        Resume Next
    End Function

    Friend Function HasLicense(sType As String) As Boolean
        On Error GoTo ErrorHandler
        ' The registry Mode value is read with m_License as the default when the value name is
        ' absent; the result stays False unless the value read equals sType.
        If sType = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Mode", m_License) Then HasLicense = True
        Exit Function
ErrorHandler:
        DealError(Err.Description & " @ HasLicense")
        Resume Next
    End Function

    ''' <summary>
    ''' A missing Services packet gives False before sType is examined; otherwise sType itself is
    ''' tested with IsTrue first, then checked as the CALLCENTER name.
    ''' </summary>
    Friend Function HasService(sType As String) As Boolean
        On Error GoTo ErrorHandler
        Dim dService As dbPacket = m_Equipment.GetProperty("Services")
        If dService Is Nothing Then Return False
        If IsTrue(sType) Then Return True
        ' UCase makes the name match case-insensitive, so callcenter and CallCenter both reach the
        ' check below, which accepts either the Standard or the Premium flag.
        Dim sUpperType As String = UCase(sType)
        If sUpperType = "CALLCENTER" Then
            If IsTrue(dService.Value("CallCenter-Standard")) Then Return True
            If IsTrue(dService.Value("CallCenter-Premium")) Then Return True
        End If
        Return False
        Exit Function
ErrorHandler:
        DealError(Err.Description & " @ HasService")
        Resume Next
    End Function

    ''' <summary>
    ''' Read-only view over a dbPacket describing one connection, turning its raw fields into
    ''' normalized state strings.
    ''' </summary>
    Private Class clsConnection
        Inherits dbPacket

        Public ReadOnly Property Connection() As String
            Get
                Return Value("Connection")
            End Get
        End Property

        Public ReadOnly Property Device() As String
            Get
                Return Value("Device")
            End Get
        End Property

        Public ReadOnly Property DeviceState() As String
            Get
                ' Only three states come out: HELD for held or held-for-transfer, RINGING, and
                ' OFFHOOK for every other value, including an empty State. The comparison uses
                ' UCase, so heldxfer gives HELD.
                Select Case UCase(Value("State"))
                    Case "HELD", "HELDXFER"
                        Return "HELD"
                    Case "RINGING"
                        Return "RINGING"
                    Case Else
                        Return "OFFHOOK"
                End Select
            End Get
        End Property

        Public ReadOnly Property DirectionState() As String
            Get
                ' A missing Direction gives an empty string, which ContactState treats as having
                ' no contact.
                Return UCase(Value("Direction", ""))
            End Get
        End Property

        Public ReadOnly Property ContactState() As String
            Get
                Dim dContact As dbPacket = Nothing
                ' Only the first letter of the direction picks the contact: INBOUND uses
                ' CallerContact, OUTBOUND uses CalledContact, and any other value leaves dContact
                ' as Nothing, so the result is empty.
                Select Case Left(DirectionState, 1)
                    Case "I"
                        dContact = SubPacket("Call\CallerContact")
                    Case "O"
                        dContact = SubPacket("Call\CalledContact")
                End Select
                If dContact Is Nothing Then Return ""
                ' Name is used only when DisplayName and Name are non-empty and Name does not
                ' start with "(". Otherwise DisplayTel is returned, falling back to Tel when it is
                ' missing.
                If Len(dContact.Value("DisplayName")) > 0 _
                        AndAlso Len(dContact.Value("Name")) > 0 _
                        AndAlso Left(dContact.Value("Name"), 1) <> "(" _
                Then Return dContact.Value("Name")
                Return dContact.Value("DisplayTel", dContact.Value("Tel"))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' WebClient whose every request gets a 20000 ms (20 second) limit, both on waiting for the
    ''' response and on stream reads and writes.
    ''' </summary>
    Public Class WebClientWithTimeout
        Inherits WebClient
        Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
            ' The cast expects an HTTP or HTTPS address; other schemes create request types that
            ' are not HttpWebRequest, and CType then throws.
            Dim w As HttpWebRequest = CType(MyBase.GetWebRequest(address), HttpWebRequest)
            w.Timeout = 20000
            w.ReadWriteTimeout = 20000
            Return w
        End Function
    End Class

    ''' <summary>
    ''' Managed layout of the TAPI LINETRANSLATEOUTPUT record. The fixed fields come first in native
    ''' order. The variable dialable and displayable strings sit in mem and are located by their
    ''' Size and Offset fields, which TAPI measures from the start of the structure.
    ''' </summary>
    Public Structure LINETRANSLATEOUTPUT
        ''' <summary>
        ''' Under TAPI the caller sets dwTotalSize to the whole buffer size, and dwNeededSize
        ''' reports the size required when the strings do not fit.
        ''' </summary>
        Public dwTotalSize As Int32
        Public dwNeededSize As Int32
        Public dwUsedSize As Int32

        Public dwDialableStringSize As Int32
        Public dwDialableStringOffset As Int32

        Public dwDisplayableStringSize As Int32
        Public dwDisplayableStringOffset As Int32

        Public dwCurrentCountry As Int32
        Public dwDestCountry As Int32

        Public dwTranslateResults As Int32

        ''' <summary>
        ''' SizeConst 200 marshals mem inline as exactly 200 elements, which keeps the structure a
        ''' fixed size; VBFixedString gives it the same length for VB file I/O.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=200)>
        <VBFixedString(200)>
        Public mem As Char()
    End Structure

End Class
