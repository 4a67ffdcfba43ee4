' Keeps the device's peer directory and turns dialed numbers into dialable strings. AddDirectory
' loads peers into m_Directory under the key "Dev" plus the short name with "+" replaced by "_".
' RecalcState folds all connections of one device into a single state under that same key and
' posts peer events. GetPeer, GetPeers and MonitorPeer read from that directory. ExternalNo
' rewrites a destination with the access codes, country code and area settings held on the class,
' or hands it to the Windows TAPI translator when branding sets TapiRules. Several IDevice calls
' go through FeatureCommand when branding sets DeviceAb, and otherwise fall back to other members.
Imports UCClient
Imports UCClient.Interfaces
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility
Imports Newtonsoft.Json

Partial Public Class Device
    Implements IDevice, IDeviceAll

    ''' <summary>
    ''' Size of the fixed part of the TAPI output record; subtracting it from an offset the API
    ''' returns gives a position inside the mem text.
    ''' </summary>
    Private Const LINETRANSLATEOUTPUT_FIXEDSIZE As Integer = 40

    ''' <summary>
    ''' Merges each peer of xDir into m_Directory. A changed existing peer replaces the stored one
    ''' and raises a peer event, and a new peer is stored without an event. Peers without a
    ''' ShortName are skipped.
    ''' </summary>
    Public Sub AddDirectory(ByVal xDir As dbPacket) Implements IDeviceAll.AddDirectory

        On Error GoTo errorHandler

        Dim xPeer As dbPacket
        Dim sPeerId As String

        If xDir Is Nothing Then Exit Sub

        For Each xPeer In xDir.SubPackets
            If Len(xPeer.Value("ShortName")) = 0 Then Continue For

            ' Example: ShortName "+4912" gives Id "Dev_4912", the same key RecalcState builds for
            ' that device.
            sPeerId = "Dev" & Replace(xPeer.Value("ShortName"), "+", "_")
            xPeer.Value("Id") = sPeerId
            xPeer.Value("CurrentTel") = xPeer.Value("ShortName")
            If m_Directory.HasValue(sPeerId) Then
                ' Id and CurrentTel are written onto xPeer before this comparison, so they take
                ' part in it; identical XML raises no event.
                If m_Directory.SubPacket(sPeerId).InnerXml <> xPeer.InnerXml Then
                    m_Directory.SubPacket(sPeerId) = xPeer
                    PostPeerEvent(xPeer.Id, xPeer.Value("ShortName"), xPeer.Value("Name"), "", xPeer)
                End If
            Else
                m_Directory.SubPacket(sPeerId) = xPeer
            End If

            ' The peer that is this device also merges its fields into m_Data.
            If m_Device = xPeer.Value("ShortName") Then
                m_Data.Merge(xPeer)
            End If
        Next

        Exit Sub

' Errors are logged and execution resumes at the statement after the failing one, so one bad peer
' does not end the loop.
errorHandler:

        DealError(Err.Description & "  @  devEquipment.AddDirectory")
        Resume Next

    End Sub

    ''' <summary>
    ''' Picks the strongest state among sDevice's connections, ranking RINGING 4, HELD 3, OFFHOOK 2
    ''' and any other value 1. With no matching connections it stays ONHOOK with empty direction and
    ''' contact states.
    ''' </summary>
    Public Sub RecalcState(ByVal sDevice As String)

        On Error GoTo errorHandler

        Dim nState As Integer
        Dim nThisState As Integer

        Dim sState As String = "ONHOOK"
        Dim sDirectionState As String = ""
        Dim sContactState As String = ""

        Dim xPeer As dbPacket
        Dim sId As String

        ' The key is built before the "@" part is cut off. So "+100@host" looks up "Dev_100@host",
        ' while sDevice becomes "+100" for matching connections and m_Device.
        sId = Replace(sDevice, "+", "_")

        If sDevice = "%" Then Exit Sub
        sDevice = Left(sDevice, InStr(sDevice & "@", "@") - 1)

        ' Held so the connection list cannot change during the scan; entries with no Connection
        ' value are ignored.
        SyncLock m_AllConnections.SyncRoot
            For Each xConnection In m_AllConnections
                If xConnection Is Nothing Then Continue For
                If Len(xConnection.Connection) = 0 Then Continue For

                If xConnection.Device <> sDevice Then Continue For
                Select Case xConnection.DeviceState
                    Case "RINGING"
                        nThisState = 4
                    Case "HELD"
                        nThisState = 3
                    Case "OFFHOOK"
                        nThisState = 2
                    Case Else
                        nThisState = 1
                End Select
                ' Strict greater-than keeps the first of equal-ranked connections. With two HELD
                ' calls, the first one's direction and contact states are reported.
                If nThisState > nState Then
                    sState = xConnection.DeviceState
                    nState = nThisState
                    sDirectionState = xConnection.DirectionState
                    sContactState = xConnection.ContactState
                End If
            Next xConnection
        End SyncLock

        xPeer = m_Directory.SubPacket("Dev" & sId, True)

        ' Only the device itself updates its own state event and m_Data.
        If sDevice = m_Device Then
            PostStateEvent(sState)
            m_Data.Value("DirectionState") = sDirectionState
            m_Data.Value("ContactState") = sContactState
        End If

        ' For this one Equipment setting, any non-empty direction is reduced to "N" on the peer.
        ' m_Data has already taken the unreduced value.
        Select Case UCase(m_Config.Value("Equipment"))
            Case "EQUBROADSOFT"
                If Len(sDirectionState) > 0 Then
                    sDirectionState = "N"
                End If
        End Select

        xPeer.Value("DirectionState", True) = sDirectionState
        xPeer.Value("ContactState", True) = sContactState


        ' An event is posted when the state changed, or whenever the peer packet has any content
        ' (Count > 0). It carries a Clone of the packet.
        If xPeer.Value("State") <> sState Or xPeer.Count > 0 Then
            xPeer.Value("State") = sState
            PostPeerEvent("Dev" & sId, sDevice, xPeer.Value("Name"), sState, xPeer.Clone())
        End If

        Exit Sub

errorHandler:

        DealError(Err.Description & "  @  devEquipment.RecalcState")
        Resume Next

    End Sub

    ''' <summary>
    ''' Applies the same access-code rewrite as ExternalNo but without the TAPI path, the "x"/","
    ''' cut and the country-specific rules. Numbers no longer than m_MaxExtLength, or starting with
    ''' "*", come back unchanged.
    ''' </summary>
    Private Function ExternalNo_Old(ByVal sDest As String) As String

        On Error GoTo errorHandler

        If Len(sDest) > m_MaxExtLength AndAlso Left(sDest, 1) <> "*" Then
            If Left(sDest, 1) = "+" Then
                sDest = m_InternationalAccess & Mid(sDest, 2)
            End If
            sDest = DigitsOnly(sDest)
            If Left(sDest, Len(m_InternationalAccess & m_CountryCode)) = m_InternationalAccess & m_CountryCode Then
                sDest = Mid(sDest, Len(m_InternationalAccess & m_CountryCode) + 1)
                If Left(sDest, Len(m_StdAccess)) <> m_StdAccess Then
                    sDest = m_StdAccess & sDest
                End If
            End If
            Dim sAccess = m_StdAccess
            If Left(sDest, Len(m_InternationalAccess)) = m_InternationalAccess Then
                sAccess = m_InternationalAccess
            End If
            ' If trunk access is a prefix of the chosen access code, trunk is added unless the
            ' number already starts with trunk plus international access. Otherwise trunk is added
            ' only when the number lacks it.
            If m_TrunkAccess = Left(sAccess, Len(m_TrunkAccess)) Then
                If Left(sDest, Len(m_TrunkAccess & m_InternationalAccess)) <> m_TrunkAccess & m_InternationalAccess Then
                    sDest = m_TrunkAccess & sDest
                End If
            ElseIf Left(sDest, Len(m_TrunkAccess)) <> m_TrunkAccess Then
                sDest = m_TrunkAccess & sDest
            End If
        End If

        Return sDest

errorHandler:

        DealError(Err.Description & "  @  ExternalNo")
        Resume Next

    End Function


    ''' <summary>
    ''' Keeps text through the first "x" (any case) or ",", so "5551234x22" becomes "5551234x"
    ''' before DigitsOnly. Only longer numbers not starting with "*" are rewritten further.
    ''' </summary>
    Public Function ExternalNo(ByVal sDest As String) As String Implements IDeviceAll.ExternalNo

        On Error GoTo errorHandler


        If Not (m_Branding2 Is Nothing) Then
            If IsTrue(m_Branding2.GetInteger("TapiRules", 0)) Then
                Return ExternalNoTapi(sDest)
            End If
        End If

        sDest = Left(sDest, InStr(sDest & "x", "x", vbTextCompare))

        sDest = Left$(sDest, InStr(sDest & ",", ","))

        sDest = DigitsOnly(sDest, True)

        If Len(sDest) > m_MaxExtLength AndAlso Left(sDest, 1) <> "*" Then
            ' International access is turned into "+" so Areas.FixInternational can act on it,
            ' then turned back into the access code.
            If Len(m_InternationalAccess) > 0 Then
                If Left(sDest, Len(m_InternationalAccess)) = m_InternationalAccess Then
                    sDest = "+" & Mid(sDest, Len(m_InternationalAccess) + 1)
                End If
            End If
            If Left(sDest, 1) = "+" Then
                sDest = Areas.FixInternational(sDest)
            End If
            If Left(sDest, 1) = "+" Then
                sDest = m_InternationalAccess & Mid(sDest, 2)
            End If
            sDest = DigitsOnly(sDest)

            ' Example with international "00", country "49", standard "0": "+49301234" becomes
            ' "0049301234", loses "0049" and becomes "0301234".
            If Left(sDest, Len(m_InternationalAccess & m_CountryCode)) = m_InternationalAccess & m_CountryCode Then
                sDest = Mid(sDest, Len(m_InternationalAccess & m_CountryCode) + 1)
                If Left(sDest, Len(m_StdAccess)) <> m_StdAccess Then
                    sDest = m_StdAccess & sDest
                End If
            End If
            Dim sAccess = m_StdAccess
            If Left(sDest, Len(m_InternationalAccess)) = m_InternationalAccess Then
                sAccess = m_InternationalAccess
            End If

            ' An empty standard access code selects the country-specific rules on the bare number,
            ' and trunk access is prepended after them.
            If Len(sAccess) = 0 Then
                Select Case m_CountryCode
                    ' Strips a leading trunk prefix, then puts "1" in front of a 10-digit result.
                    Case "x"
                        If Len(m_TrunkAccess) > 0 Then
                            If Left(sDest, Len(m_TrunkAccess)) = m_TrunkAccess Then
                                sDest = Mid(sDest, Len(m_TrunkAccess) + 1)
                            End If
                        End If
                        If Len(sDest) = 10 Then
                            sDest = "1" & sDest
                        End If
                    Case "1"
                        ' A trunk prefix is removed only if at least 10 digits follow it.
                        If Len(m_TrunkAccess) > 0 Then
                            If Left(sDest, Len(m_TrunkAccess)) = m_TrunkAccess Then
                                If Len(sDest) >= Len(m_TrunkAccess) + 10 Then
                                    sDest = Mid(sDest, Len(m_TrunkAccess) + 1)
                                End If
                            End If
                        End If
                        ' With m_LocalAreas "*", a 10-digit number is left as is. With a list, a
                        ' matching prefix sets access "L" and drops the first 3 digits when
                        ' m_DialingRule starts with "7"; no match prefixes "1".
                        If Len(sDest) = 10 Then
                            sAccess = ""
                            If m_LocalAreas = "*" Then
                                Exit Select
                            End If
                            If Len(m_LocalAreas) > 0 Then
                                Dim sLocalArea As String
                                For Each sLocalArea In m_LocalAreas.Split(",")
                                    If Len(sLocalArea) = 0 Then Continue For
                                    If Left(sDest, Len(sLocalArea)) = sLocalArea Then
                                        sAccess = "L"
                                        If Left(m_DialingRule, 1) = "7" Then
                                            sDest = Mid(sDest, 4)
                                        End If
                                        Exit For
                                    End If
                                Next
                                If Len(sAccess) = 0 Then
                                    sDest = "1" & sDest
                                End If
                            Else
                                ' Without a local list, the first dialing-rule character governs
                                ' the home area and the second governs overlays. "7" drops 3
                                ' digits, "D" keeps all 10 and anything else adds "1". Example:
                                ' area "212", rule "7D", "2125551234" becomes "5551234".
                                If Left(sDest, 3) = m_AreaCode Then
                                    sAccess = Left(m_DialingRule, 1)
                                ElseIf InStr(m_OverlayCode, Left(sDest, 3)) > 0 Then
                                    sAccess = Mid(m_DialingRule, 2, 1)
                                End If
                                Select Case sAccess
                                    Case "7"
                                        sDest = Mid(sDest, 4)
                                    Case "D"
                                    Case Else
                                        sDest = "1" & sDest
                                End Select
                            End If

                        End If
                    ' Drops the trunk prefix, reduces a leading "88" to "8" and drops the home
                    ' area code. It then prefixes "8" to anything still longer than 7 digits; with
                    ' area "495", "4951234567" becomes "1234567".
                    Case "7"
                        If Len(m_TrunkAccess) > 0 Then
                            If Left(sDest, Len(m_TrunkAccess)) = m_TrunkAccess Then
                                sDest = Mid(sDest, Len(m_TrunkAccess) + 1)
                            End If
                        End If
                        If Left(sDest, 2) = "88" Then
                            sDest = Mid(sDest, 2)
                        End If
                        If Left(sDest, Len(m_AreaCode)) = m_AreaCode Then
                            sDest = Mid(sDest, Len(m_AreaCode) + 1)
                        End If
                        If Len(sDest) > 7 Then
                            sDest = "8" & sDest
                        End If
                End Select

                sDest = m_TrunkAccess & sDest

            ElseIf m_TrunkAccess = Left(sAccess, Len(m_TrunkAccess)) And Len(m_TrunkAccess) > 0 Then
                If Left(sDest, Len(m_TrunkAccess & m_InternationalAccess)) <> m_TrunkAccess & m_InternationalAccess Then
                    sDest = m_TrunkAccess & sDest
                End If
            ElseIf Left(sDest, Len(m_TrunkAccess)) <> m_TrunkAccess Then
                sDest = m_TrunkAccess & sDest
            Else
                ' Reached when the number already starts with the trunk code. Only with trunk "0"
                ' and country "39" is a second "0" added.
                If m_TrunkAccess = "0" And m_CountryCode = "39" Then
                    sDest = m_TrunkAccess & sDest
                End If
            End If

        End If

        Return sDest

errorHandler:

        ' As in the other handlers, the error is logged and the next statement runs, so sDest is
        ' returned in whatever state it reached.
        DealError(Err.Description & "  @  ExternalNo")
        Resume Next

    End Function


    ''' <summary>
    ''' Asks TAPI lineTranslateAddress for the displayable form of sDest; any non-zero return gives
    ''' back the input unchanged.
    ''' </summary>
    Public Function ExternalNoTapi(ByVal sDest As String) As String

        On Error GoTo errorHandler
        Dim nReturn As Integer
        Dim tOutput As LINETRANSLATEOUTPUT

        ' 240 is the 40 of LINETRANSLATEOUTPUT_FIXEDSIZE plus the 200 characters reserved in mem.
        With tOutput
            .mem = Space(200)
            .dwTotalSize = 240
        End With

        nReturn = lineTranslateAddress(0, 0, &H20000, sDest, 0, 0, tOutput)
        If nReturn = 0 Then
            ' Offsets count from the record start, so subtracting the fixed size and adding one
            ' gives the 1-based Mid position; offset 40 starts at mem's first character.
            Return Trim(Mid$(tOutput.mem, tOutput.dwDisplayableStringOffset - LINETRANSLATEOUTPUT_FIXEDSIZE + 1, tOutput.dwDisplayableStringSize))
        Else
            Return sDest
        End If

errorHandler:

        DealError(Err.Description & "  @  ExternalNo")
        Resume Next

    End Function

    Public Function GetPicture(ByVal sPicture As String) As System.Drawing.Image Implements IDevice.GetPicture
        Return GetPicture(sPicture, "")
    End Function
    Public Function CacheRecord() As dbResult Implements IDevice.CacheRecord
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function
    Public Function CacheStart(ByVal sType As String) As dbResult Implements IDevice.CacheStart
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function
    Public Function CacheStop() As dbResult Implements IDevice.CacheStop
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function
    Public Function DoAction(ByVal sAction As String, ByVal sContactId As String) As dbResult Implements IDevice.DoAction
        Return DoAction(sAction, sContactId, New dbPacket)
    End Function
    ''' <summary>
    ''' With branding DeviceAb set, the contact entity is fetched through FeatureCommand using
    ''' sAction as the feature. The caller's Tel and display name are copied onto it before
    ''' FirstDoAction runs; otherwise xValues is passed on as given.
    ''' </summary>
    Public Function DoAction(ByVal sAction As String, ByVal sContactId As String, ByVal xValues As dbPacket) As dbResult Implements IDevice.DoAction

        On Error GoTo errorHandler

        If Not (m_Branding2 Is Nothing) Then
            If m_Branding2.GetInteger("DeviceAb", 0) <> 0 Then
                Dim xAction As New dbPacket()

                If xValues Is Nothing Then xValues = New dbPacket()

                ' Read before xValues is replaced by the fetched entity; DisplayName falls back to
                ' Name.
                Dim sTel As String = xValues.Value("Tel")
                Dim sDisplayName As String = xValues.Value("DisplayName", xValues.Value("Name"))
                xAction.Value("Feature") = sAction
                xAction.Value("Filter\Id") = sContactId
                xValues = m_Equipment.FeatureCommand(xAction).FirstEntity

                xValues.Value("Tel") = sTel
                xValues.Value("Contact") = sDisplayName


            End If
        End If

        Return FirstDoAction(sAction, sContactId, xValues)

errorHandler:

        DealError(Err.Description & "  @  dev.DoAction")
        Resume Next

    End Function
    ''' <summary>
    ''' With DeviceAb, a Search feature filtered on the id answers directly as SUCCESS; otherwise
    ''' GetContactData1 handles the request.
    ''' </summary>
    Public Function GetContactData(ByVal sType As String, ByVal sContactId As String) As dbResult Implements IDevice.GetContactData

        On Error GoTo errorHandler

        If Not (m_Branding2 Is Nothing) Then
            If m_Branding2.GetInteger("DeviceAb", 0) <> 0 Then
                Dim xAction As New dbPacket()

                xAction.Value("Feature") = "Search"
                xAction.Value("Filter\Id") = sContactId
                Return New dbResult("SUCCESS", m_Equipment.FeatureCommand(xAction).FirstEntity)

            End If
        End If

        Return GetContactData1(sType, sContactId)

errorHandler:

        DealError(Err.Description & "  @  dev.GetContactData")
        Resume Next

    End Function

    ''' <summary>
    ''' Only a connection found in the Connected state qualifies. The command is sent for m_Device
    ''' with that connection's HostId, not the ConnectionId given.
    ''' </summary>
    Public Function RecordResume(ByVal ConnectionId As String) As dbResult Implements IDevice.RecordResume

        On Error GoTo errorHandler

        Dim xConnection As Connection
        Dim sHostID As String

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        xConnection = GetConnection(ConnectionId, "Connected")
        If xConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        sHostID = xConnection.HostId

        Return SendCommand(m_Device, "RecordResume", sHostID, "", "")

errorHandler:

        DealError(Err.Description & "  @  dev.RecordResume")
        Resume Next

    End Function

    ''' <summary>
    ''' Same checks as RecordResume, sending RecordSuspend.
    ''' </summary>
    Public Function RecordSuspend(ByVal ConnectionId As String) As dbResult Implements IDevice.RecordSuspend

        On Error GoTo errorHandler

        Dim xConnection As Connection
        Dim sHostID As String

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        xConnection = GetConnection(ConnectionId, "Connected")
        If xConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        sHostID = xConnection.HostId

        Return SendCommand(m_Device, "RecordSuspend", sHostID, "", "")

errorHandler:

        DealError(Err.Description & "  @  dev.RecordSuspend")
        Resume Next

    End Function

    ''' <summary>
    ''' Reports COMMANDNOTSUPPORTED for every input.
    ''' </summary>
    Public Function AcceptPeer(ByVal sShortName As String, ByVal bAccept As Boolean) As dbResult Implements IDeviceAll.AcceptPeer

        On Error GoTo errorHandler

        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")

errorHandler:

        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next

    End Function

    ''' <summary>
    ''' Tries sId as a key first, then with "Dev" prefixed, so "Dev100" and "100" reach the same
    ''' entry. Returns a Clone, or Nothing for an empty or unknown id.
    ''' </summary>
    Public Function GetPeer(ByVal sId As String) As dbPacket Implements IDeviceAll.GetPeer

        On Error GoTo errorHandler

        Dim xPeer As dbPacket

        If Len(sId) = 0 Then
            Return Nothing
        End If

        xPeer = m_Directory.SubPacket(sId)
        If Not xPeer.Valid Then
            xPeer = m_Directory.SubPacket("Dev" & sId)
        End If
        If Not xPeer.Valid Then
            Return Nothing
        End If
        Return xPeer.Clone

errorHandler:

        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next

    End Function

    ''' <summary>
    ''' Delegates with a dbFilter built from "All" and an empty value.
    ''' </summary>
    Public Function GetPeers() As dbPacket Implements IDeviceAll.GetPeers

        On Error GoTo errorHandler

        Return GetPeers(New dbFilter("All", ""))

errorHandler:

        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next

    End Function

    ''' <summary>
    ''' Case-insensitive substring match against ShortName and Name. An empty match string makes
    ''' InStr return 1, so then every peer not flagged Ignore is returned.
    ''' </summary>
    Public Function GetPeers(ByVal Filter As dbPacket) As dbPacket Implements IDeviceAll.GetPeers

        On Error GoTo errorHandler

        Dim StringToMatch As String
        Dim xPeer As dbPacket
        Dim xReturn As New dbPacket("Peers")

        StringToMatch = Filter.Value("Condition.Or\ShortName")

        For Each xPeer In m_Directory.SubPackets
            With xPeer
                ' The ",,," separators stop a match from spanning the end of ShortName into the
                ' start of Name.
                Dim sName As String = .Value("ShortName") & ",,," & .Value("Name") & ",,,"
                If InStr(sName, StringToMatch, vbTextCompare) = 0 Then Continue For
                If IsTrue(xPeer.Value("Ignore")) Then Continue For
                xReturn.Append(.Clone())
            End With
        Next
        Return xReturn

errorHandler:

        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next

    End Function

    ''' <summary>
    ''' Resolves the peer through GetPeer, starts monitoring it with "DE" and takes a snapshot, then
    ''' records its short name in m_PeerMonitors.
    ''' </summary>
    Public Function MonitorPeer(ByVal sId As String) As dbResult Implements IDeviceAll.MonitorPeer

        On Error GoTo errorHandler

        Dim xPeer As dbPacket

        xPeer = GetPeer(sId)

        If xPeer Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        m_Equipment.Monitor(xPeer.Value("ShortName"), "DE")
        m_Equipment.Snapshot(xPeer.Value("ShortName"))

        ' Removes ",name," and then appends "name," so each name appears once at the end. Example:
        ' ",100,200," monitoring 100 becomes ",200,100,".
        m_PeerMonitors = Replace(m_PeerMonitors, "," & xPeer.Value("ShortName") & ",", ",") & xPeer.Value("ShortName") & ","

        Return New dbResult("SUCCESS")

errorHandler:

        DealError(Err.Description & "  @  dev.AcceptPeer")
        Resume Next

    End Function

End Class
