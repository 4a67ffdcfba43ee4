' Turns connection reports from the telephony host into device events. PostConnectionEvent places
' each report in a slot of the shared Connections array, reusing an existing slot or growing the
' array. It then merges caller and called contact data into that slot and works out the device's
' overall hook state. The merged snapshot goes through AddCallActions, which attaches the actions
' allowed for its state and the device capabilities, before RaiseDeviceEvent sends it out and
' PostStateEvent reports the device state. Slot changes run under the Connections lock; events are
' raised afterwards under syncDeviceEvent, which PostPeerEvent also takes, and both kinds of event
' share one EventNo counter.
Imports UCClient
Imports UCClientUi
Imports UCClient.System.Math
Imports UCClient.dbPacket
Imports UCClient.Enums
Imports UCClient.Interfaces
Partial Public Class Device
    Implements IDevice, IDeviceAll

#Region "API"


#End Region

#Region "Events Methods"
    ''' <summary>
    ''' Reports one state change for the connection the host calls HostId; Vars may carry extra
    ''' fields such as Number, contact sub-packets or Refresh, and is replaced by the merged
    ''' snapshot before events go out. Errors are passed to DealError and execution resumes at the
    ''' next statement, so a failure part way through still lets the later steps run.
    ''' </summary>
    Private Sub PostConnectionEvent(ByVal HostId As String, ByVal sState As String, Optional ByVal Vars As dbPacket = Nothing)
        On Error GoTo err
        Dim i As Integer
        Dim sNumber As String
        Dim iFree As Integer
        Dim sNewState As String = "ONHOOK"


        ' An empty HostId can never match a slot, so nothing is posted; it also means the HostId
        ' test inside the lock is always true.
        If Len(HostId) = 0 Then Exit Sub
        If Vars Is Nothing Then
            Vars = New dbPacket
        End If

        ' The input state picks the event: CLEARED becomes CONNECTIONREMOVE, UPDATE keeps the
        ' stored state, a leading underscore marks a private sub-state, and anything else becomes
        ' the new State.
        sState = UCase(sState)
        If sState = "CLEARED" Then
            Vars.Value("Event") = "CONNECTIONREMOVE"
        ElseIf sState = "REFRESH" Then
            ' REFRESH leaves Event as supplied and takes the state from Vars itself.
            sState = Vars.Value("State")
        ElseIf sState = "UPDATE" Then
            Vars.Value("Event") = "CONNECTIONUPDATE"
        ElseIf Left(sState, 1) = "_" Then
            ' A private state is kept only under Private\State; clearing sState leaves the stored
            ' State untouched further down.
            Vars.Value("Event") = "Private"
            Vars.Value("Private\State") = sState
            sState = ""
        Else
            Vars.Value("Event") = "CONNECTIONUPDATE"
            Vars.Value("State") = sState
        End If

        ' Number is moved to the caller or called field and then blanked, so the merge below does
        ' not store a loose Number field.
        sNumber = Vars.Value("Number")
        If Len(sNumber) > 0 Then
            ' A number on a Ringing or Queued connection belongs to the far caller. In any other
            ' state it is the number called. An UPDATE is judged by the connection's stored state.
            If InStr(",Ringing,Queued,", "," & If(sState = "UPDATE", GetConnectionFromHostId(HostId).State, sState) & ",", vbTextCompare) > 0 Then
                Vars.Value("Call\CallerTel") = sNumber
            Else
                Vars.Value("Call\CalledTel") = sNumber
            End If
            Vars.Value("Number") = ""
        End If
        ' Slot lookup, merge and the hook-state scan must not interleave with another post, so
        ' they run under the array's lock; slot 0 is never used.
        SyncLock Connections.SyncRoot
            If Len(HostId) > 0 Then

                '------------------------------------------------------------------------------------------
                '   find connection that matches CallId or else find first empty
                '------------------------------------------------------------------------------------------
                iFree = 0
                ' Finds the slot that already holds HostId and, on the way, remembers the first
                ' empty slot. For example, with slot 1 busy, slot 2 empty and slot 3 holding
                ' HostId, the loop stops at 3 with iFree = 2.
                For i = 1 To UBound(Connections)
                    If Connections(i).HostId = HostId Then
                        If sState = "UPDATE" Then
                            sState = Connections(i).State
                        End If
                        ' Duration counts from the local start time; with no _LocalStart it
                        ' defaults to Now and gives 0.
                        Connections(i).Value("Call\DurationTotal") = DateDiff(DateInterval.Second, CDate(Connections(i).Value("_LocalStart", Now)), Now)
                        Exit For
                    ElseIf iFree = 0 Then
                        If Len(Connections(i).HostId) = 0 Then iFree = i
                    End If
                Next i

                ' sState is still UPDATE only when no slot matched, so an update for an unknown
                ' connection is dropped.
                If sState = "UPDATE" Then
                    Exit Sub

                ElseIf i > UBound(Connections) Then
                    ' When the loop ran off the end, i is UBound + 1: the first free slot is
                    ' reused, or else the array grows by one so that i becomes its new last index.
                    If iFree > 0 Then
                        i = iFree
                    Else
                        ReDim Preserve Connections(i)
                        Connections(i) = New Connection
                    End If
                    ' Start is kept in UTC, while _LocalStart stays local because the duration
                    ' above is computed against local Now.
                    Connections(i).Value("Start") = Now.ToUniversalTime
                    If Len(Connections(i).Value("Id")) = 0 Then
                        Connections(i).Value("Id") = GetGuid(False)
                    End If
                    Connections(i).HostId = HostId
                    Connections(i).Value("_LocalStart") = Now
                    ' Direction is set only from the first state seen: dialing states mean
                    ' outgoing, RINGING means incoming, and any other state leaves it unset.
                    If Not Connections(i).HasValue("Direction") Then
                        Select Case sState
                            Case "DIALTONE", "DIALING", "RINGBACK"
                                Connections(i).Value("Direction") = "O"
                            Case "RINGING"
                                Connections(i).Value("Direction") = "I"
                        End Select
                    End If
                End If
            End If
            ' Contact data is reconciled only on regular updates, not on removals or private
            ' states.
            If Vars.Value("Event") = "CONNECTIONUPDATE" Then
                If Vars.HasSubPacket("Call\CallerContact") Then
                    sNumber = Vars.Value("Call\CallerContact\Tel")
                    ' The stored caller contact is dropped when the incoming Tel is non-empty and
                    ' differs, the ForeignId differs, the Name differs, or Refresh is set. The "#"
                    ' and "@@@" defaults make a missing stored value count as different, while a
                    ' missing incoming Name falls back to the stored one and so never counts as a
                    ' change.
                    If (Len(sNumber) > 0 AndAlso Connections(i).Value("Call\CallerContact\Tel", "#") <> sNumber) OrElse _
                        Vars.Value("Call\CallerContact\ForeignId", "@@@") <> Connections(i).Value("Call\CallerContact\ForeignId", "@@@") OrElse _
                        Vars.Value("Call\CallerContact\Name", Connections(i).Value("Call\CallerContact\Name", "@@@")) <> Connections(i).Value("Call\CallerContact\Name", "@@@") OrElse _
                        IsTrue(Vars.Value("Refresh")) Then

                        ' Removing the old contact before the merge keeps its fields from mixing
                        ' with the new contact's.
                        Connections(i).SubPacket("Call", False).Remove("CallerContact")
                        Select Case Vars.Value("Call\CallerContact\ClassType").ToString
                            Case "CI", "CU"
                                If Len(m_MinSearchLen) > 0 Then
                                End If
                        End Select
                    End If
                End If
                If Vars.HasSubPacket("Call\CalledContact") Then
                    sNumber = Vars.Value("Call\CalledContact\Tel")
                    ' Unlike the caller side, a called contact without a Tel is never compared or
                    ' replaced.
                    If Len(sNumber) > 0 Then
                        If Connections(i).Value("Call\CalledContact\Tel", "#") <> sNumber OrElse _
                        Vars.Value("Call\CalledContact\ForeignId", "@@@") <> Connections(i).Value("Call\CalledContact\ForeignId", "@@@") OrElse _
                        Vars.Value("Call\CalledContact\Name", Connections(i).Value("Call\CalledContact\Name", "@@@")) <> Connections(i).Value("Call\CalledContact\Name", "@@@") OrElse _
                            IsTrue(Vars.Value("Refresh")) Then

                            Connections(i).SubPacket("Call", False).Remove("CalledContact")
                            Select Case Vars.Value("Call\CalledContact\ClassType").ToString
                                Case "CI", "CU"
                                    If Len(m_MinSearchLen) > 0 Then
                                    End If
                            End Select
                        End If
                    End If
                End If
            End If
            ' When the stored contact has an icon, DisplayName is blanked in Vars, and the merge
            ' below writes that blank into the stored connection as well.
            If Connections(i).HasValue("Call\CallerContact\Icon") Then
                Vars.Value("Call\CallerContact\DisplayName") = ""
            End If
            If Connections(i).HasValue("Call\CalledContact\Icon") Then
                Vars.Value("Call\CalledContact\DisplayName") = ""
            End If

            ' DisplayTel defaults to the raw Tel so listeners always have a number to show.
            If Not Vars.HasValue("Call\CallerContact\DisplayTel") Then
                Vars.Value("Call\CallerContact\DisplayTel") = Vars.Value("Call\CallerContact\Tel")
            End If
            If Not Vars.HasValue("Call\CalledContact\DisplayTel") Then
                Vars.Value("Call\CalledContact\DisplayTel") = Vars.Value("Call\CalledContact\Tel")
            End If

            ' The clone is taken after the merge but before State is written, so on CLEARED the
            ' outgoing packet still carries the state stored before the removal.
            Connections(i).Merge(Vars, False)
            Vars = Connections(i).Clone("")
            ' For private states sState is empty, so the packet gets the stored State instead of a
            ' new one.
            If Len(sState) <> 0 Then
                Connections(i).Value("State") = sState
            Else
                Vars.Value("State") = Connections(i).Value("State")
            End If
            Vars.Value("ConnectionId") = HostId
            ' The finished call snapshot is passed to FirstWriteCall before the slot is replaced
            ' by a fresh Connection; the free-slot search takes any slot whose HostId is empty.
            If UCase(sState) = "CLEARED" Then
                FirstWriteCall(Vars)
                Connections(i) = New Connection
            End If

            ' The device state starts as ONHOOK, or OFFLINE, and live connections raise it.
            ' RINGING wins at once, HELD beats OFFHOOK in either order, and any other state gives
            ' OFFHOOK; empty slots and slots without an Id are ignored. For example, CONNECTED in
            ' slot 1 and HELD in slot 2 gives HELD.
            If m_State = "OFFLINE" Then sNewState = m_State
            For i = 1 To UBound(Connections)
                If Connections(i) Is Nothing Then
                ElseIf Len(Connections(i).Id) = 0 Then
                Else
                    Select Case Connections(i).State
                        Case "RINGING"
                            sNewState = "RINGING"
                            Exit For
                        Case "HELD", "HELDXFER"
                            sNewState = "HELD"
                        Case Else
                            If sNewState <> "HELD" Then
                                sNewState = "OFFHOOK"
                            End If
                    End Select
                End If
            Next i
        End SyncLock

        ' Reset is judged after SetActiveConnection has run, so it marks a removal that leaves no
        ' active connection.
        SetActiveConnection()
        AddCallActions(Vars)
        If sState = "CLEARED" And Len(m_ActiveConnectionId) = 0 Then
            Vars.Value("Reset") = "1"
        End If

        ' EventNo counts up to 100000 and then wraps back to 1.
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        Vars.Value("EventNo") = EventNo
        If Len(Vars.Value("AccountId")) = 0 Then Vars.Value("AccountId") = m_Id

        RaiseDeviceEvent(Vars)
        PostStateEvent(sNewState, "")
        Exit Sub

err:
        DealError(Err.Description & " @ PostConnectionEvent")
        Resume Next
    End Sub
    ''' <summary>
    ''' Raises DeviceEvent under syncDeviceEvent, so device-event and peer-event handlers never run
    ''' at the same time.
    ''' </summary>
    Public Sub RaiseDeviceEvent(ByVal Vars As dbPacket)
        On Error GoTo err

        SyncLock syncDeviceEvent
            RaiseEvent DeviceEvent(Vars)
        End SyncLock
        Exit Sub
err:
        DealError(Err.Description & " @ RaiseDeviceEvent")
        Resume Next
    End Sub
    ''' <summary>
    ''' Attaches an Actions sub-packet for this connection. It is built from a ";"-separated list in
    ''' which each entry is either plain text or "Text,Command(...)", and the list is then trimmed
    ''' by the device capabilities.
    ''' </summary>
    Private Sub AddCallActions(ByRef xPacket As dbPacket)
        On Error GoTo err
        Dim xChild As dbPacket
        Dim sAction As String
        Dim xActions As New dbPacket("Actions")
        Dim sActions As String
        Dim sCommand As String
        Dim sId As String
        Dim sState As String
        Dim sOptions As String

        sId = xPacket.Id
        sState = UCase(xPacket.Value("State"))
        sOptions = ""
        ' Direction is filled in the same way as when a slot is first taken, for packets that
        ' arrive without one.
        If Not xPacket.HasValue("Direction") Then
            Select Case sState
                Case "DIALTONE", "DIALING", "RINGBACK"
                    xPacket.Value("Direction") = "O"
                Case "RINGING"
                    xPacket.Value("Direction") = "I"
            End Select
        End If
        Select Case sState
            Case "DIALBACK"
                sActions = "Answer;Hangup;"
            Case "TRANSFERING"
                sActions = "Cancel"
            Case "COMPLETED"
                sActions = "Edit call"
            Case "CONFERENCED", "CONNECTED"
                ' The capability filters below match entries including their trailing ";", so any
                ' edit to these lists must keep that spelling (the lists ending in Hangup end in ";").
                sActions = "Hangup;Hold;Consult,MakeCall(Consult);Transfer,MakeCall(Transfer);Conference,MakeCall(Conference);Feature,MakeCall(Feature);Send digits,SendDigits()"
            Case "DIALTONE"
                sActions = "Make call;Hangup;"
            Case "DISCONNECTED"
                sActions = "Hangup;"
            Case "HELD"
                sActions = "Unhold;Make call;"
            Case "RINGING"
                sActions = "Answer;Deflect,MakeCall(Deflect);"
            Case "HELDXFER"
                sActions = "Make call;Cancel;"
            Case Else
                sActions = "Hangup;"
        End Select
        ' While another connection is on hold, every command carries the held connection's Id. A
        ' connected or dialing call offers Complete and Cancel instead of its normal list, but an
        ' incoming connected call keeps its list unless a HELDXFER connection exists.
        If Len(m_HeldConnectionId) > 0 Then
            If sState = "CONNECTED" Then
                If xPacket.Value("Direction") <> "I" OrElse
                        GetConnection("", "HELDXFER") IsNot Nothing Then
                    sActions = "Complete;Conference;Cancel;Send digits,SendDigits()"
                End If
            ElseIf sState = "DIALING" OrElse sState = "RINGBACK" Then
                sActions = "Complete;Cancel;"
            End If
            sOptions = ",HeldConnectionId=" & m_HeldConnectionId
        End If
        ' The NoAnswer flag is written back so later readers of the packet see the same decision.
        If IsFalse(m_Capabilities.Value("Answer", "Yes")) Or IsTrue(xPacket.Value("NoAnswer")) Then
            sActions = Replace(sActions, "Answer;", "")
            xPacket.Value("NoAnswer") = "1"
        End If
        ' CallFeature defaults to No, so Feature is removed unless the capability is set
        ' explicitly.
        If IsFalse(m_Capabilities.Value("CallFeature", "No")) Then
            sActions = Replace(sActions, "Feature,MakeCall(Feature);", "")
        End If
        If IsFalse(m_Capabilities.Value("BlindTransfer", "Yes")) Then
            sActions = Replace(sActions, "Transfer,MakeCall(Transfer);", "")
        End If
        If IsFalse(m_Capabilities.Value("Consult", "Yes")) Then
            sActions = Replace(sActions, "Consult,MakeCall(Consult);", "")
        End If
        If IsFalse(m_Capabilities.Value("Consult", "Yes")) Then
            sActions = Replace(sActions, "Complete;", "")
        End If
        ' Without consult support, Cancel is offered as Hangup.
        If IsFalse(m_Capabilities.Value("Consult", "Yes")) Then
            sActions = Replace(sActions, "Cancel;", "Hangup;")
        End If
        If IsFalse(m_Capabilities.Value("Consult", "Yes")) Then
            sActions = Replace(sActions, "Make call;", "")
        End If
        ' Command is the program's command line; Video is added only when it contains "-beta",
        ' Video is allowed and the call is CONNECTED.
        If InStr(Command, "-beta", vbTextCompare) > 0 And IsTrue(m_Capabilities.Value("Video", "Yes")) And sState = "CONNECTED" Then
            sActions = Replace(sActions, "Hangup;", "Hangup;Video;")
        End If
        If IsFalse(m_Capabilities.Value("Conference", "Yes")) Then
            sActions = Replace(sActions, "Conference,MakeCall(Conference);", "")
            sActions = Replace(sActions, "Conference;", "")
        End If
        ' Hangup is removed unless the call is in DIALBACK and HangupDialback is still allowed.
        If IsFalse(m_Capabilities.Value("Hangup", "Yes")) Then
            If sState = "DIALBACK" Then
                If IsFalse(m_Capabilities.Value("HangupDialback", "Yes")) Then
                    sActions = Replace(sActions, "Hangup;", "")
                End If
            Else
                sActions = Replace(sActions, "Hangup;", "")
            End If
            sActions = Replace(sActions, "Conference;", "")
        End If
        If IsFalse(m_Capabilities.Value("DTMF", "Yes")) Then
            sActions = Replace(sActions, "Send digits,SendDigits()", "")
        End If
        If IsFalse(m_Capabilities.Value("Deflect", "Yes")) Then
            sActions = Replace(sActions, "Deflect,MakeCall(Deflect);", "")
        End If
        If IsFalse(m_Capabilities.Value("Hold", "Yes")) Then
            sActions = Replace(Replace(sActions, "Hold;", ""), "Unhold;", "")
        End If
        sActions = sActions & ""
        ' Empty entries, such as the one after a trailing ";", are skipped by the length test.
        For Each sAction In sActions.Split(";")
            If Len(sAction) Then
                xChild = New dbPacket("Action")
                ' An entry with a command keeps the text before the comma and gets the
                ' ConnectionId inserted before the closing bracket: "Consult,MakeCall(Consult)" on
                ' connection C5 becomes text Consult with command
                ' "MakeCall(Consult,ConnectionId=C5)".
                If InStr(sAction, ",") > 0 Then
                    sCommand = Mid(sAction, InStr(sAction, ",") + 1)
                    sAction = Left(sAction, InStr(sAction, ",") - 1)
                    sCommand = Replace(sCommand, ")", ",ConnectionId=" & sId & sOptions & ")")
                Else
                    ' A plain entry builds its command from its text with the spaces removed:
                    ' "Make call" on C5 becomes "Makecall(,ConnectionId=C5)".
                    sCommand = Replace(sAction, " ", "") & "(,ConnectionId=" & sId & sOptions & ")"
                End If
                xChild.Value("Text") = sAction
                xChild.Value("Picture") = Proper(sAction, False) & "16"
                xChild.Value("Action") = sCommand
                xActions.Append(xChild)
            End If
        Next
        ' Hangup targets the connected call if there is one. Otherwise it targets the active call,
        ' unless that is the ringing call, in which case it is left empty.
        xActions.Value("HangupConnectionId") = IIf(Len(m_ConnectedConnectionId) > 0, m_ConnectedConnectionId, IIf(m_RingingConnectionId = m_ActiveConnectionId, "", m_ActiveConnectionId))
        xActions.Value("HoldConnectionId") = m_ConnectedConnectionId
        xActions.Value("UnholdConnectionId") = m_HeldConnectionId
        xActions.Value("AnswerConnectionId") = m_RingingConnectionId
        xPacket.SubPacket("Actions", False) = xActions
        Exit Sub
err:
        DealError(Err.Description & " @ Device.AddCallActions")
        Resume Next
    End Sub
#End Region

#Region "peers"
    ''' <summary>
    ''' Posts a PEERUPDATE event for another party, writing the Id, the names and the upper-cased
    ''' State into Vars.
    ''' </summary>
    Private Sub PostPeerEvent(sId As String, sShortName As String, sName As String, sState As String, Optional Vars As dbPacket = Nothing)
        On Error GoTo err
        If Vars Is Nothing Then
            Vars = New dbPacket("Packet")
        End If

        ' Shares the EventNo counter with connection events, so listeners see a single numbering
        ' across both kinds.
        EventNo = IIf(EventNo = 100000, 1, EventNo + 1)
        Vars.Value("EventNo") = EventNo
        Vars.Value("Event") = "PEERUPDATE"
        ' Any "+" in the peer Id is replaced by "_".
        Vars.Value("Id") = Replace(sId, "+", "_")
        Vars.Value("ShortName") = sShortName
        Vars.Value("Name") = sName
        Vars.Value("State") = UCase(sState)
        If Len(Vars.Value("AccountId")) = 0 Then Vars.Value("AccountId") = m_Id
        ' Uses the same lock as RaiseDeviceEvent, so peer and device handlers never overlap.
        SyncLock syncDeviceEvent
            RaiseEvent PeerEvent(Vars)
        End SyncLock
        Exit Sub
err:
        DealError(Err.Description & " @ PostPeerEvent")
        Resume Next
    End Sub
#End Region
End Class
