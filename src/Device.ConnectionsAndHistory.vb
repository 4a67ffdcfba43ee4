' Helpers for a device's call connections and call history, in the Device partial class.
' SetActiveConnection, GetConnectionValue and SetConnectionValue each scan the shared Connections
' collection under its SyncRoot lock. ConnectionCommand turns a textual command into one
' call-control request and answers PENDING, while completion is reported separately through
' events. FirstLoad opens the OLE DB call-history database into gContactCache and loads the
' contacts packet, unless branding turns cloud contacts on. FirstWriteCall inserts a history row
' only when gContactCache is set, and it posts a CONNECTIONCOMPLETE event either way. Every
' routine reports errors to DealError and then resumes at the next statement.
Imports Microsoft.VisualBasic.Strings
Imports UCClient
Imports UCClient.Interfaces
Imports System.Data.OleDb
Imports System.IO
Imports UCClientUI

Partial Public Class Device
    Implements IDevice
    Implements IDeviceAll

    ''' <summary>
    ''' Stamps the pending id on the result, blanks its RequestId, and fills AccountId with m_Id
    ''' only when the packet carries none. When no result is passed, a fresh dbResult is sent
    ''' instead.
    ''' </summary>
    Private Sub PostPendingEvent(sPendingId As String, Optional Result As dbResult = Nothing)
        On Error GoTo ErrHandler
        If Result Is Nothing Then
            Result = New dbResult
        End If
        Result.Packet.Value("PendingId") = sPendingId
        Result.Packet.Value("RequestId") = ""
        If Len(Result.Packet.Value("AccountId")) = 0 Then
            Result.Packet.Value("AccountId") = m_Id
        End If
        ' Raising inside syncDeviceEvent makes concurrent raisers take turns, and handlers run
        ' while the lock is held.
        SyncLock syncDeviceEvent
            RaiseEvent PendingEvent(Result)
        End SyncLock
        Exit Sub
ErrHandler:
        Call DealError(Err.Description & " @ PostPendingEvent")
        Resume Next
    End Sub

    ''' <summary>
    ''' The precedence depends on the order of the scan. A later CONNECTED or RINGING connection
    ''' replaces an earlier one. HELDXFER always beats HELD, because HELD is taken only while no
    ''' held id is set. Any other state is kept only if it comes first.
    ''' </summary>
    Private Sub SetActiveConnection()
        '========================================================================
        '  We set the Active, Held, Ringing, and Connected connections id's
        '========================================================================
        On Error GoTo ErrHandler
        Dim ConnHeld As String = ""
        Dim ConnRinging As String = ""
        Dim ConnUnknown As String = ""
        Dim ConnConnected As String = ""
        SyncLock Connections.SyncRoot
            For Each conn In Connections
                If conn IsNot Nothing Then
                    Select Case conn.State
                        Case "CONNECTED"
                            ConnConnected = conn.Id
                        Case "RINGING"
                            ConnRinging = conn.Id
                        Case "HELDXFER"
                            ConnHeld = conn.Id
                        Case "HELD"
                            If Len(ConnHeld) = 0 Then
                                ConnHeld = conn.Id
                            End If
                        Case Else
                            If Len(ConnUnknown) = 0 Then
                                ConnUnknown = conn.Id
                            End If
                    End Select
                End If
            Next
        End SyncLock

        ' The active id is chosen in this order: ringing, then connected, then the first other
        ' state, then held. For example, A CONNECTED with B RINGING gives active B. A alone in
        ' HELD gives active A.
        If Len(ConnConnected) > 0 Then
            ConnUnknown = ConnConnected
        End If
        If Len(ConnRinging) > 0 Then
            ConnUnknown = ConnRinging
        End If
        m_RingingConnectionId = ConnRinging
        m_HeldConnectionId = ConnHeld
        m_ConnectedConnectionId = ConnConnected
        m_ActiveConnectionId = ConnUnknown
        If Len(m_ActiveConnectionId) = 0 Then
            m_ActiveConnectionId = m_HeldConnectionId
        End If
        Exit Sub
ErrHandler:
        Call DealError(Err.Description & "  @  Device.SetActiveConnection")
        Resume Next
    End Sub

    ''' <summary>
    ''' Each entry goes both to the diagnostics output and to m_Log as a Row packet. The time is
    ''' stamped to tenths of a second, as "HH:mm:ss.f".
    ''' </summary>
    Protected Sub AppendLog(sText As String, Optional sName As String = "")
        '========================================================================
        '  Appends text to the log output.
        '========================================================================
        On Error GoTo ErrHandler
        Dim xPacket As New dbPacket("Row")
        xPacket.Value("Time") = Format(Now, "HH:mm:ss.f")
        xPacket.Value("Data") = sText
        xPacket.Value("Device") = sName
        DiagnosticsOutput("Log: " & sText, "", "", "")
        m_Log.Append(xPacket)
        Exit Sub
ErrHandler:
        Call DealError(Err.Description & "  @  Device.AppendLog")
        Resume Next
    End Sub

    ''' <summary>
    ''' Walks the text one character at a time. It keeps digits, "*" and "#". With AllowSpace it
    ''' also keeps the marks . ( ) + ; and collapses runs of spaces into one. For example, "+1 (555)
    ''' 123-4567" gives "+1 (555) 1234567" with AllowSpace and "15551234567" without it.
    ''' </summary>
    Protected Function DigitsOnly(Txt As String, Optional AllowSpace As Boolean = False) As String
        '========================================================================
        '  This removes invalid characters from a phone number
        '========================================================================
        On Error GoTo ErrHandler
        Dim Results As String = ""
        Do While Len(Txt) <> 0
            If InStr("0123456789*#", Left(Txt, 1)) Then
                Results = Results & Left(Txt, 1)
            End If
            ' A mark is kept only when the next non-space character is a digit, looking within the
            ' next ten characters. The appended "x" stops an empty remainder from matching, since
            ' InStr with an empty search string returns 1.
            If AllowSpace And InStr(".()+;", Left(Txt, 1)) And InStr("0123456789", Left(Trim(Mid(Txt, 2, 10)) & "x", 1)) > 0 Then
                Results = Results & Left(Txt, 1)
            End If
            ' Prefixing a space to Results means no leading space is ever added while Results is
            ' still empty.
            If AllowSpace And Left(Txt, 1) = " " And Right(" " & Results, 1) <> " " Then
                Results = Results & " "
            End If
            Txt = Mid(Txt, 2)
        Loop
        Return Results
ErrHandler:
        Call DealError(Err.Description & "  @  Device.DigitsOnly")
        Resume Next
    End Function

    ''' <summary>
    ''' Letters and digits are tested with Char.IsLetterOrDigit, so accented letters are kept too.
    ''' Every other character becomes at most one space. For example, "Smith ,  John - Ltd" gives
    ''' "Smith,John Ltd" with AllowComma. Without it, the comma is just another separator.
    ''' </summary>
    Protected Function WordsOnly(Txt As String, Optional AllowComma As Boolean = False) As String
        '========================================================================
        '  This keeps the words of a text: letters and digits, one space between
        '  words, and with AllowComma the commas that part the fields
        '========================================================================
        On Error GoTo ErrHandler
        Dim Results As String = ""
        Do While Len(Txt) <> 0
            If Char.IsLetterOrDigit(Txt, 0) Then
                Results = Results & Left(Txt, 1)
            ElseIf AllowComma And Left(Txt, 1) = "," Then
                ' A comma drops any space just before it, and a space after it is never added. So
                ' "A , B" becomes "A,B".
                Results = RTrim(Results) & ","
            ElseIf Len(Results) > 0 And Right(Results, 1) <> " " And Right(Results, 1) <> "," Then
                Results = Results & " "
            End If
            Txt = Mid(Txt, 2)
        Loop
        Return Trim(Results)
ErrHandler:
        Call DealError(Err.Description & "  @  Device.WordsOnly")
        Resume Next
    End Function

    ''' <summary>
    ''' Queries go to m_DevUc when it is set and otherwise to FirstGetCalls. The filter, page size
    ''' and page number are passed on unchanged.
    ''' </summary>
    Public Function GetCalls(Filter As dbPacket, iMaxRows As Integer, iPageNo As Integer) As dbResult Implements IDeviceAll.GetCalls
        On Error GoTo ErrHandler
        If m_DevUc Is Nothing = False Then
            Return m_DevUc.GetCalls(Filter, iMaxRows, iPageNo)
        Else
            Return FirstGetCalls(Filter, iMaxRows, iPageNo)
        End If
        Exit Function
ErrHandler:
        Call DealError(Err.Description & "  @  GetCalls")
        Resume Next
    End Function

    Public Function GetConnectionId(sState As String) As String
        '========================================================================
        '  Returns a connection id that matches the state.  Ringing will give
        '  the ringing connection.
        '========================================================================
        On Error GoTo ErrHandler
        ' An empty state returns "" without searching. Otherwise GetConnection is asked with an
        ' empty id and the given state.
        If Len(sState) = 0 Then Return ""
        Dim Found As Connection
        Found = GetConnection("", sState)
        If Found Is Nothing Then
            Return ""
        Else
            Return Found.Id
        End If
        Exit Function
ErrHandler:
        Call DealError(Err.Description & "  @  GetConnectionId")
        Resume Next
    End Function

    Friend Function QT(sText As String, Optional bAccelerator As Boolean = False, Optional sP1 As String = "", Optional sP2 As String = "") As String
        On Error GoTo ErrHandler
        If m_Translate Is Nothing Then
            Return Replace(Replace(Replace(sText, "<1>", sP1), "<2>", sP2), "Location:", "")
        Else
            Return m_Translate.Translate(sText, bAccelerator, sP1, sP2)
        End If
        Exit Function
ErrHandler:
        Call DealError(Err.Description & "  @  basDevice.QT")
        Resume Next
    End Function

    Public Function GetHeldConnectionId(sConsultId As String) As String
        '========================================================================
        '  SetupTransfer will place the other calls on hold.
        '========================================================================
        On Error GoTo ErrHandler
        ' The consult id is only checked for emptiness. An empty id returns Nothing, while a
        ' missing held connection returns "".
        If Len(sConsultId) = 0 Then Return Nothing

        ' A connection held for transfer is preferred over a plainly held one, matching the order
        ' used in SetActiveConnection.
        Dim Found As Connection = GetConnection("", "HeldXfer")
        If Found Is Nothing Then
            Found = GetConnection("", "Held")
        End If
        If Found Is Nothing Then
            Return ""
        Else
            Return Found.Id
        End If
        Exit Function
ErrHandler:
        Call DealError(Err.Description & "  @  devNfon.GetHeldConnectionId")
        Resume Next
    End Function

    Public Function ConnectionCommand(sCommand As String, sDestination As String) As UCClient.dbResult
        '========================================================================
        '  This command passes through SQCmd("Command...") to the prototype
        '  version of the function
        '========================================================================
        On Error GoTo ErrHandler
        ' The command has the form Name(ConnectionId=x,HeldConnectionId=y). ConnectionId must come
        ' first, because the first "ConnectionId=" text found is the one used. Each key sought is
        ' first appended to the text, so a missing key makes InStr point past the end, and Mid
        ' then yields "".
        If Len(sCommand) = 0 Then Return New dbResult("FAILURE", "MISSINGPARAMETER")

        ' For example, take "Complete(ConnectionId=12,HeldConnectionId=7)". "ConnectionId=" is
        ' found at 10, and 10+13=23 starts at "12,HeldConnectionId=7)". Cutting at ")" leaves
        ' "12,HeldConnectionId=7".
        Dim ConnId As String = Mid(sCommand, InStr(sCommand & "ConnectionId=", "ConnectionId=", CompareMethod.Text) + 13)
        ConnId = Left(ConnId, InStr(ConnId & ")", ")") - 1)
        sCommand = Left(sCommand, InStr(sCommand & "(", "(") - 1)

        ' Continuing the example, "HeldConnectionId=" is found at 4, and 4+17=21 gives "7". The
        ' next step cuts ConnId to "12", so the call becomes TransferComplete("7","12").
        Dim HeldConnId As String = Mid(ConnId, InStr(ConnId & "HeldConnectionId=", "HeldConnectionId=", CompareMethod.Text) + 17)
        ConnId = Left(ConnId, InStr(ConnId & ",", ",") - 1)    '...get the connection id before the comma

        ' The results of the called methods are not looked at. An unknown name does nothing but
        ' still answers PENDING.
        Select Case UCase(sCommand)
            Case "MAKECALL" : Call MakeCall(Trim(sDestination), "")
            Case "CONSULT" : Call SetupTransfer(ConnId, Trim(sDestination))
            Case "DEFLECT" : Call Deflect(ConnId, Trim(sDestination))
            Case "TRANSFER" : Call TransferBlind(ConnId, Trim(sDestination))
            Case "PICKUP" : Call Pickup(Trim(sDestination))
            Case "ANSWER" : Call Answer(ConnId)
            Case "HANGUP" : Call Hangup(ConnId)
            Case "HOLD" : Call Hold(ConnId)
            Case "UNHOLD" : Call Unhold(ConnId)
            Case "COMPLETE" : Call TransferComplete(HeldConnId, ConnId)
            Case "CONFERENCE" : Call ConferenceComplete(HeldConnId, ConnId)
            Case "CANCEL" : Call TransferCancel(HeldConnId, ConnId)
        End Select
        Return New dbResult("PENDING")
ErrHandler:
        Call DealError(Err.Description & "  @  basDevice.ConnectionCommand")
        Resume Next
    End Function

    Friend Function ApplicationName() As String
        '========================================================================
        '  This returns the display name of the application.
        '========================================================================
        On Error GoTo ErrHandler
        Dim sResults As String = gAppDisplayName
        ' The branding text overrides gAppDisplayName, which is passed as the fallback when
        ' branding has no such entry.
        If m_Branding2 IsNot Nothing Then
            sResults = m_Branding2.GetText("ApplicationDisplayName", sResults)
        End If
        Return sResults
ErrHandler:
        Call DealError(Err.Description & " @ Device.ApplicationName")
        Resume Next
    End Function

    Private Function GetDisplayName(Contact As dbPacket) As String
        '========================================================================
        '  This sub returns the display name formatted for this contact.
        '  @Contact is that name portion of the packet
        '========================================================================
        On Error GoTo ErrHandler
        ' Each name falls back through its keys in turn: ContactName, then Contact, then Name for
        ' the contact, and CompanyName, then Company for the company. For example, "Sales desk"
        ' with "Head office" gives "Sales desk, Head office". When both are empty, the result is
        ' "".
        Dim sContact As String = Contact.Value("ContactName", Contact.Value("Contact", Contact.Value("Name")))
        Dim sCompany As String = Contact.Value("CompanyName", Contact.Value("Company"))
        If Len(sContact) > 0 And Len(sCompany) > 0 Then
            GetDisplayName = sContact & ", " & sCompany
        ElseIf Len(sContact) > 0 Then
            GetDisplayName = sContact
        Else
            GetDisplayName = sCompany
        End If
        Exit Function
ErrHandler:
        Call DealError(Err.Description & "  @  Device.GetDisplayName")
        Resume Next
    End Function

    Public Function GetConnectionValue(ConnId As String, sValueName As String) As String
        '========================================================================
        '  This sub returns a value from a connection object.
        '========================================================================
        On Error GoTo ErrHandler
        ' Exit Function inside SyncLock still releases the lock. When no connection has that id,
        ' the function returns Nothing.
        SyncLock Connections.SyncRoot
            For Each conn In Connections
                If conn IsNot Nothing Then
                    If conn.Id = ConnId Then
                        GetConnectionValue = conn.Value(sValueName)
                        Exit Function
                    End If
                End If
            Next
        End SyncLock
        Exit Function
ErrHandler:
        Call DealError(Err.Description & " @ GetConnectionValue")
        Resume Next
    End Function

    Public Sub SetConnectionValue(ConnId As String, sValueName As String, sValue As String)
        '========================================================================
        '  This sub sets a value in a connection object.
        '========================================================================
        On Error GoTo ErrHandler
        ' Only the first connection with a matching id is changed. When the id is unknown, nothing
        ' is written.
        SyncLock Connections.SyncRoot
            For Each conn In Connections
                If conn IsNot Nothing Then
                    If conn.Id = ConnId Then
                        conn.Value(sValueName) = sValue
                        Exit Sub
                    End If
                End If
            Next
        End SyncLock
        Exit Sub
ErrHandler:
        Call DealError(Err.Description & " @ SetConnectionValue")
        Resume Next
    End Sub

    Private Sub FirstLoad()
        '========================================================================
        '  This routine first reads the history files, then it 
        '  initializes the datasets for the address book.
        '========================================================================
        On Error GoTo ErrHandler
        ' Any non-empty CloudContacts branding text switches on cloud loading. This code never
        ' sets m_Cloud back to False.
        If m_Branding2 Is Nothing = False Then
            If Len(m_Branding2.GetText("CloudContacts", "")) > 0 Then
                m_Cloud = True
            End If
        End If

        If m_Cloud Then
            CloudLoad()
        Else
            '-------------- Get the call history location -------------------------------------------------
            Dim sDirectoryName As String = "Device-" & Id
            ' The path comes first from the registry. If that is empty, it comes from a
            ' "-callhistory=" argument on the command line. If the argument is absent, the start
            ' position falls past the end and gives "".
            Dim CallHistoryFile As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\UC", "CallHistory", "")
            If Len(CallHistoryFile) = 0 Then
                CallHistoryFile = Trim(Mid(Command, InStr(Command & "-callhistory=", "-callhistory=") + 13))  'Optional CallHistory file
            End If
            ' Environment variables are expanded first. Then a quoted value keeps the text up to
            ' the closing quote, and an unquoted value keeps the text up to the first space. For
            ' example, "C:\My Data\h.mdb" in quotes gives C:\My Data\h.mdb.
            CallHistoryFile = Environment.ExpandEnvironmentVariables(CallHistoryFile)
            If Len(CallHistoryFile) > 0 Then
                If Left(CallHistoryFile, 1) = """" Then
                    CallHistoryFile = Mid(CallHistoryFile, 2, InStr(2, CallHistoryFile & """", """") - 2)
                Else
                    CallHistoryFile = Left(CallHistoryFile, InStr(CallHistoryFile & " ", " ") - 1)
                End If
            End If
            ' With no configured path, the file defaults to DeviceData.mdb in a Device-<Id> folder
            ' under the roaming application data folder.
            If Len(CallHistoryFile) = 0 Then CallHistoryFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & sDirectoryName & "\DeviceData.mdb"


            '-------------- Setup the Session management DB ------------------------------------------------
            m_Config.Value("FirstParty") = "1"
            If File.Exists(CallHistoryFile) Then
                ' The Jet 4.0 OLE DB provider exists only for 32-bit processes, so a 64-bit
                ' process opens the file with the ACE 12.0 provider.
                If Environment.Is64BitProcess Then
                    gContactCache = New OleDbConnection("Provider=Microsoft.Ace.Oledb.12.0;Data source=" & CallHistoryFile)
                    gContactCache.Open()
                Else
                    gContactCache = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & CallHistoryFile)
                    gContactCache.Open()
                End If
            ElseIf File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & sDirectoryName & "\DeviceData.mdb") Then
                MkDir(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & sDirectoryName)
                FileCopy(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & sDirectoryName & "\DeviceData.mdb", CallHistoryFile)
                If Environment.Is64BitProcess Then
                    gContactCache = New OleDbConnection("Provider=Microsoft.Ace.Oledb.12.0;Data source=" & CallHistoryFile)
                    gContactCache.Open()
                Else
                    gContactCache = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & CallHistoryFile)
                    gContactCache.Open()
                End If
            Else
                ' With no database anywhere, the embedded ContactCache resource is written out as
                ' a new file. Errors are suspended around MkDir so that an existing folder does
                ' not stop the write.
                Dim oStream As System.IO.FileStream
                Dim binResource() As Byte = UCClientUI.Resources.GetFile("ContactCache")
                On Error Resume Next
                MkDir(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & sDirectoryName)
                On Error GoTo ErrHandler
                oStream = New System.IO.FileStream(CallHistoryFile, IO.FileMode.Create)
                oStream.Write(binResource, 0, binResource.Length)
                oStream.Close()
                If Environment.Is64BitProcess Then
                    gContactCache = New OleDbConnection("Provider=Microsoft.Ace.Oledb.12.0;Data source=" & CallHistoryFile)
                    gContactCache.Open()
                Else
                    gContactCache = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & CallHistoryFile)
                    gContactCache.Open()
                End If
            End If

            ' The contacts are loaded only after the connection is opened. A Contacts.dat file
            ' under local application data is read first. If m_ContactFile exists, its content
            ' replaces what Contacts.dat gave.
            If gContactCache.State <> ConnectionState.Closed Then
                If Exist(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Contacts.dat") Then
                    m_Contacts = UCDatabase.StringToPacket(My.Computer.FileSystem.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Contacts.dat"))
                End If
                If Exist(m_ContactFile) Then
                    m_Contacts = UCDatabase.StringToPacket(My.Computer.FileSystem.ReadAllText(m_ContactFile))
                End If
                ' When neither file loads or the parsed packet is invalid, the code starts an
                ' empty Contacts packet.
                If m_Contacts Is Nothing OrElse m_Contacts.Valid = False Then
                    m_Contacts = New dbPacket("Contacts")
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call DealError(Err.Description & "  @  DeviceFirst.FirstLoad")
        Resume Next
    End Sub

    Private Sub FirstWriteCall(xCall As dbPacket)
        '========================================================================
        '  This writes a line to the call history file.  It makes the entry so
        '  the call history application will see the entry
        '========================================================================
        On Error GoTo ErrHandler
        ' The duration runs from _LocalStart to now. With no _LocalStart, the default Now makes it
        ' 0, so no row is written. For example, a start of 10:00:00 ended at 10:00:45 gives 45
        ' seconds.
        Dim DurationSeconds As Long = DateDiff(DateInterval.Second, CDate(xCall.Value("_LocalStart", Now)), Now)
        Dim StartTimeGMT As Date = CDate(xCall.Value("_LocalStart", Now)).ToUniversalTime
        ' Calls shorter than two seconds, or a missing connection, skip the database row, but the
        ' event below is still posted.
        If gContactCache IsNot Nothing AndAlso DurationSeconds >= 2 Then
            Dim command As OleDbCommand = New OleDbCommand("insert into [Calls] ([Start], [Duration], [CallerTel], [CalledTel], [Direction], [Missed]) values (@Start, @Duration, @CallerTel, @CalledTel, @Direction, @Missed)", gContactCache)
            ' OLE DB binds parameters by position, not by name, so these calls must stay in the
            ' same order as the values list. The start time is stored in UTC.
            command.Parameters.AddWithValue("@Start", StartTimeGMT)
            command.Parameters.AddWithValue("@Duration", DurationSeconds)
            ' The phone numbers are cut to 25 characters, and the direction to its first
            ' character.
            command.Parameters.AddWithValue("@CallerTel", Left(CStr(xCall.Value("Call\CallerContact\Tel")), 25))
            command.Parameters.AddWithValue("@CalledTel", Left(CStr(xCall.Value("Call\CalledContact\Tel")), 25))
            command.Parameters.AddWithValue("@Direction", Left(CStr(xCall.Value("Direction")), 1))
            command.Parameters.AddWithValue("@Missed", xCall.Value("Missed", "1"))
            command.ExecuteNonQuery()
        End If
        ' The history packet mirrors the database row and adds the caller and called contact
        ' subpackets. Missed defaults to "1", and Recorded to "0".
        Dim xHist As New dbPacket("ConnectionHistory")
        xHist.Value("NoShow") = "1"
        xHist.Value("Start") = StartTimeGMT
        xHist.Value("DurationTotal") = DateDiff(DateInterval.Second, CDate(xCall.Value("_LocalStart", Now)), Now)
        xHist.Value("Direction") = Left(CStr(xCall.Value("Direction")), 1)
        xHist.Value("CallHistory\CallerTel") = xCall.Value("Call\CallerContact\Tel")
        xHist.SubPacket("CallerContact") = xCall.SubPacket("Call\CallerContact")
        xHist.Value("CallHistory\CalledTel") = xCall.Value("Call\CalledContact\Tel")
        xHist.SubPacket("CalledContact") = xCall.SubPacket("Call\CalledContact")
        xHist.Value("CallHistory\Missed") = xCall.Value("Missed", "1")
        xHist.Value("CallHistory\Recorded") = xCall.Value("Recorded", "0")
        ' The packet goes out flagged NoShow=1 as a CONNECTIONCOMPLETE event.
        PostEvent("CONNECTIONCOMPLETE", xHist)
        Exit Sub
ErrHandler:
        Call DealError(Err.Description & "  @  DeviceFirst.FirstWriteCall")
        Resume Next
    End Sub

End Class
