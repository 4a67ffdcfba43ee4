' Turns user telephony requests into commands for the attached equipment. Each method checks its
' inputs and, for call operations, the session. Connection ids are resolved through GetConnection,
' and the command is forwarded to SendCommand or to one of m_Equipment's FeatureCommand,
' AgentCommand or ConnectionCommand. MakeCall can first choose an outgoing identity from
' m_Outgoing, whose Locations list the LOCATIONCHECK feature loads from the registry and fills
' with location data. In each method with an error handler, DealError logs the error and Resume
' Next continues at the statement after the one that failed.
Imports UCClient

Partial Public Class Device
    Implements Interfaces.IDevice, Interfaces.IDeviceAll

    ''' <summary>
    ''' Places an outgoing call. When outgoing identity selection is enabled and CRM is licensed, it
    ''' first sends an OutgoingAs feature packet to the equipment, chosen by matching the dialled
    ''' number's location against the stored Locations entries. The call is dialled whatever that
    ''' selection produces.
    ''' </summary>
    Function MakeCall(ByVal sNumber As String, Optional ByVal sCustom As String = "") As dbResult Implements Interfaces.IDevice.MakeCall
        On Error GoTo failed

        Dim xOutgoing As dbPacket
        Dim nDistance As Double
        Dim nBestDistance As Double
        Dim xLocation As dbPacket
        Dim sCountryCode As String
        Dim sSearch As String
        Dim sNoMatch As String
        Dim xResult As dbPacket

        Call GetGuid()

        If Not m_Connected Then
            Return New dbResult("FAILURE", "NOSESSION")
        End If

        If Len(sNumber) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        End If

        ' The converted number is used both for the location lookup and for dialling, so the
        ' identity is matched against the digits actually sent.
        sNumber = ExternalNo(sNumber)

        ' Selection needs all three conditions. m_Outgoing must exist, its Enabled value must be
        ' true (a missing value counts as "0", so off), and the CRM licence must be present.
        If Not m_Outgoing Is Nothing Then
            If IsTrue(m_Outgoing.Value("Enabled", "0")) Then
                If HasLicense("CRM") Then
                    ' Match selects the mode, and only "NEAREST" triggers distance matching.
                    ' NoMatchId names the entry used in other modes when no area Id matches; both
                    ' are upper-cased so the comparisons ignore case.
                    sSearch = UCase(m_Outgoing.Value("Match"))
                    sNoMatch = UCase(m_Outgoing.Value("NoMatchId"))
                    xResult = New dbPacket

                    ' Numbers shorter than 7 characters skip matching entirely, so xResult stays
                    ' the freshly created packet.
                    If Len(sNumber) >= 7 Then
                        ' Sentinel distance: any real squared distance below 9999 replaces it on
                        ' the first geographic candidate.
                        nBestDistance = 9999
                        xLocation = GetLocation(sNumber, m_LocationId, False)
                        sCountryCode = xLocation.Value("Country\Code")

                        ' Without a longitude for the dialled area no distance can be computed, so
                        ' the mode is forced away from NEAREST. Only an exact area Id match or the
                        ' NoMatchId entry can then be chosen.
                        If xLocation.Value("Area\Longitude", 0) = 0 Then
                            sSearch = "EXACT"
                        End If

                        For Each xOutgoing In m_Outgoing.SubPacket("Locations").SubPackets
                            ' An entry with no Country defaults to the dialled number's country
                            ' code, so entries lacking a country are treated as matching.
                            If xOutgoing.Value("Country", sCountryCode) <> sCountryCode Then
                                Continue For
                            End If

                            ' Entries without an Area are skipped. LOCATIONCHECK builds Area from
                            ' the access prefix and area code, so these are entries whose number
                            ' could not be placed.
                            If Len(xOutgoing.Value("Area")) = 0 Then
                                Continue For
                            End If

                            ' An exact area Id match wins outright and ends the loop, overriding
                            ' any nearest or NoMatchId candidate found earlier.
                            If xLocation.Value("Area\Id") = xOutgoing.Value("Id") Then
                                xResult = xOutgoing
                                Exit For
                            ElseIf sSearch = "NEAREST" Then
                                ' A non-geographic entry is taken only while nothing valid has
                                ' been chosen yet. It acts as a placeholder that any later
                                ' geographic candidate with a distance replaces.
                                If Not xResult.Valid And IsTrue(xOutgoing.Value("NonGeographic")) Then
                                    xResult = xOutgoing
                                End If

                                If IsFalse(xOutgoing.Value("NonGeographic")) Then
                                    If xOutgoing.Value("Longitude", 0) <> 0 Then
                                        ' Squared planar distance in degrees, with no square root
                                        ' because only the ordering matters. For example, a
                                        ' longitude difference of 3 and a latitude difference of 4
                                        ' give 9 + 16 = 25.
                                        nDistance = (Math.Abs(xLocation.Value("Area\Longitude") - xOutgoing.Value("Longitude")) ^ 2) + (Math.Abs(xLocation.Value("Area\Latitude") - xOutgoing.Value("Latitude")) ^ 2)

                                        If nDistance < nBestDistance Then
                                            nBestDistance = nDistance
                                            xResult = xOutgoing
                                        End If
                                    End If
                                End If
                            ElseIf UCase(xOutgoing.Value("Name")) = sNoMatch Then
                                xResult = xOutgoing
                            End If
                        Next
                    End If

                    ' With no usable entry, the packet still goes to the equipment but is flagged
                    ' Disable=1 instead of carrying a chosen identity.
                    If Not xResult.Valid Then
                        xResult.Value("Disable") = "1"
                    End If

                    ' With Show enabled, the chosen name is reported through PostEventError.
                    ' "(Default)" is used when the packet has no Name.
                    If IsTrue(m_Outgoing.Value("Show")) Then
                        Call PostEventError(QT("Outgoing as: " & xResult.Value("Name", QT("(Default)"))))
                    End If

                    xResult.Value("Device") = m_Device
                    xResult.Value("Feature") = "OutgoingAs"
                    ' The FeatureCommand result is not checked, so a failed identity switch does
                    ' not stop the call.
                    Call m_Equipment.FeatureCommand(xResult)
                End If
            End If
        End If

        ' The number goes in the destination argument; connection and consult ids are empty
        ' because a new call has neither.
        Return SendCommand(m_Device, "MakeCall", "", "", sNumber)
failed:

        Call DealError(Err.Description & " @ devEquipment.MakeCall(" & sNumber & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Dispatches a feature request by code, compared case-insensitively. CALLSETTINGS and
    ''' LOCATIONCHECK are handled locally; every other code is forwarded to the equipment as a
    ''' feature packet.
    ''' </summary>
    Function Feature(ByVal sCode As String, ByVal sState As String) As dbResult Implements Interfaces.IDevice.Feature
        On Error GoTo failed

        If Not m_Connected Then
            Return New dbResult("FAILURE", "NOSESSION")
        End If

        If Len(sCode) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        End If

        Dim xPacket As New dbPacket("Packet")

        Select Case UCase(sCode)
            Case "CALLSETTINGS"
                ' The Static local keeps one settings window per Device instance across calls, so
                ' repeated requests reuse the same form instead of opening another.
                Static oFeaturesConfig As frmFeatures = New frmFeatures

                ' A closed form is disposed and cannot be shown again, so a new one is created in
                ' its place.
                If oFeaturesConfig.IsDisposed Then
                    oFeaturesConfig = New frmFeatures
                End If

                oFeaturesConfig.m_Device = Me
                ' Show is modeless, so SUCCESS is returned as soon as the window opens, not when
                ' it is closed.
                oFeaturesConfig.Show()
                Return New dbResult("SUCCESS")
            Case "LOCATIONCHECK"
                Dim xOutgoings As dbPacket
                Dim xOutgoing As dbPacket
                Dim xLocation As dbPacket
                Dim sPhone As String

                ' Rebuilds m_Outgoing from the OutgoingAs value under
                ' HKEY_CURRENT_USER\Software\UC, with an empty string when the value is absent.
                ' Any earlier in-memory settings are discarded.
                m_Outgoing = StringToPacket(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", ""))

                xOutgoings = m_Equipment.GetProperty("Outgoings")

                ' Without an Outgoings list from the equipment, identity selection is switched off
                ' so MakeCall skips it.
                If xOutgoings Is Nothing Then
                    m_Outgoing.Value("Enabled") = "False"
                Else
                    For Each xOutgoing In xOutgoings.SubPackets
                        sPhone = xOutgoing.Value("phoneNumber")

                        ' Entries without a phone number get no location fields, so MakeCall later
                        ' skips them for lacking an Area.
                        If Len(sPhone) = 0 Then
                            Continue For
                        End If

                        xLocation = GetLocation(sPhone, m_LocationId, True)

                        ' These fields are exactly the ones MakeCall matches on: Id for exact
                        ' matches, Country and Area for filtering, Longitude and Latitude for
                        ' distance.
                        xOutgoing.Value("Id") = xLocation.Value("Area\Id")
                        xOutgoing.Value("Country") = xLocation.Value("Country\Code")
                        ' Area is the trunk access prefix joined to the area code as text. A
                        ' prefix of "0" and an area code of "20" give "020".
                        xOutgoing.Value("Area") = xLocation.Value("Country\StdAccess") & xLocation.Value("Area\Code")
                        xOutgoing.Value("AreaName") = xLocation.Value("DisplayName")
                        xOutgoing.Value("Longitude") = xLocation.Value("Area\Longitude")
                        xOutgoing.Value("Latitude") = xLocation.Value("Area\Latitude")
                    Next
                End If

                ' The annotated list, possibly Nothing, replaces the Locations sub-packet that
                ' MakeCall iterates.
                m_Outgoing.SubPacket("Locations", True) = xOutgoings
                ' LOCATIONCHECK returns Nothing rather than a dbResult, so callers must not assume
                ' a result object.
                Return Nothing
            Case Else
                ' For CALLHISTORY, sState holds a serialized packet that becomes the request
                ' itself, and State is then sent empty.
                If UCase(sCode) = "CALLHISTORY" Then
                    xPacket = StringToPacket(sState)
                    sState = ""
                End If

                xPacket.Value("Device") = m_Device
                xPacket.Value("Feature") = sCode
                xPacket.Value("State") = sState
                ' Any other code is passed through unchanged in Feature, with sState as given.
                Return m_Equipment.FeatureCommand(xPacket)
        End Select
failed:

        Call DealError(Err.Description & " @ Feature(" & sCode & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Logs an agent into an ACD group; the password travels in the Pin field of the AgentCommand
    ''' packet.
    ''' </summary>
    Function AgentLogin(ByVal sAgent As String, ByVal sGroup As String, ByVal sPassword As String) As dbResult Implements Interfaces.IDevice.AgentLogin
        On Error GoTo failed

        Dim xPacket As dbPacket

        If Not m_Connected Then
            Return New dbResult("FAILURE", "NOSESSION")
        End If

        xPacket = New dbPacket("Packet")

        xPacket.Value("Device") = m_Device
        xPacket.Value("Agent") = sAgent
        xPacket.Value("AcdGroup") = sGroup
        xPacket.Value("Pin") = sPassword
        xPacket.Value("Command") = "AgentLogin"
        Return m_Equipment.AgentCommand(xPacket)
failed:

        Call DealError(Err.Description & " @ AgentLogin(" & sAgent & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Sends the requested agent state as AgentState; the state value is passed through without
    ''' checking.
    ''' </summary>
    Function AgentChangeState(ByVal sAgent As String, ByVal sState As String) As dbResult Implements Interfaces.IDevice.AgentChangeState
        On Error GoTo failed

        Dim xPacket As dbPacket

        If Not m_Connected Then
            Return New dbResult("FAILURE", "NOSESSION")
        End If

        xPacket = New dbPacket("Packet")

        xPacket.Value("Device") = m_Device
        xPacket.Value("Agent") = sAgent
        xPacket.Value("AgentState") = sState
        xPacket.Value("Command") = "AgentChangeState"
        Return m_Equipment.AgentCommand(xPacket)
failed:

        Call DealError(Err.Description & " @ AgentChangeState(" & sAgent & "=" & sState & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Logs the agent out of the given ACD group through the same AgentCommand path as login.
    ''' </summary>
    Function AgentLogout(ByVal sAgent As String, ByVal sGroup As String) As dbResult Implements Interfaces.IDevice.AgentLogout
        On Error GoTo failed

        Dim xPacket As dbPacket

        If Not m_Connected Then
            Return New dbResult("FAILURE", "NOSESSION")
        End If

        xPacket = New dbPacket("Packet")

        xPacket.Value("Device") = m_Device
        xPacket.Value("Agent") = sAgent
        xPacket.Value("AcdGroup") = sGroup
        xPacket.Value("Command") = "AgentLogout"
        Return m_Equipment.AgentCommand(xPacket)
failed:

        Call DealError(Err.Description & " @ AgentLogout(" & sAgent & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Picks up a call at the given number. Unlike MakeCall and SetupTransfer, the number is sent
    ''' without ExternalNo conversion.
    ''' </summary>
    Function Pickup(ByVal sNumber As String) As dbResult Implements Interfaces.IDevice.Pickup
        On Error GoTo failed

        If Not m_Connected Then
            Return New dbResult("FAILURE", "NOSESSION")
        ElseIf Len(sNumber) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        Else
            Return SendCommand(m_Device, "Pickup", "", "", sNumber)
        End If
failed:

        Call DealError(Err.Description & " @ Pickup(" & sNumber & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Answers only a connection that GetConnection finds in the Ringing state; otherwise it
    ''' returns NOENTITY. This method does not check m_Connected, unlike MakeCall.
    ''' </summary>
    Function Answer(ConnectionId As String) As dbResult Implements Interfaces.IDevice.Answer
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        oConnection = GetConnection(ConnectionId, "Ringing")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        Else
            ' The equipment is addressed by the connection's HostId, not by the caller's
            ' ConnectionId.
            Return SendCommand(m_Device, "Answer", oConnection.HostId, "", "")
        End If
failed:

        Call DealError(Err.Description & " @ Answer")

        Resume Next
    End Function

    Function Hangup(ConnectionId As String) As dbResult Implements Interfaces.IDevice.Hangup
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        ' Only a Connected call can be hung up here; ringing or held calls return NOENTITY.
        oConnection = GetConnection(ConnectionId, "Connected")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        Else
            Return SendCommand(m_Device, "Hangup", oConnection.HostId, "", "")
        End If
failed:

        Call DealError(Err.Description & " @ Hangup")

        Resume Next
    End Function

    Function Hold(ConnectionId As String) As dbResult Implements Interfaces.IDevice.Hold
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        ' Hold needs a Connected call, and Unhold below needs a Held one, so the pair cannot be
        ' applied twice in a row.
        oConnection = GetConnection(ConnectionId, "Connected")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        Else
            Return SendCommand(m_Device, "Hold", oConnection.HostId, "", "")
        End If
failed:

        Call DealError(Err.Description & " @ Hold")

        Resume Next
    End Function

    Function Unhold(ConnectionId As String) As dbResult Implements Interfaces.IDevice.Unhold
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        oConnection = GetConnection(ConnectionId, "Held")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        Else
            Return SendCommand(m_Device, "Unhold", oConnection.HostId, "", "")
        End If
failed:

        Call DealError(Err.Description & " @ Unhold")

        Resume Next
    End Function

    ''' <summary>
    ''' Blind transfer of a Connected call; the destination is sent as given, without ExternalNo
    ''' conversion.
    ''' </summary>
    Function TransferBlind(ConnectionId As String, Number As String) As dbResult Implements Interfaces.IDevice.TransferBlind
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(Number) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        End If

        oConnection = GetConnection(ConnectionId, "Connected")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        Else
            Return SendCommand(m_Device, "TransferBlind", oConnection.HostId, "", Number)
        End If
failed:

        Call DealError(Err.Description & " @ TransferBlind(" & Number & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Deflect applies to Ringing calls, redirecting them before they are answered.
    ''' </summary>
    Function Deflect(ConnectionId As String, Number As String) As dbResult Implements Interfaces.IDevice.Deflect
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(Number) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        End If

        oConnection = GetConnection(ConnectionId, "Ringing")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        Else
            Return SendCommand(m_Device, "Deflect", oConnection.HostId, "", Number)
        End If
failed:

        Call DealError(Err.Description & " @ Deflect(" & Number & ")")

        Resume Next
    End Function

    Function SetupTransfer(ConnectionId As String, Number As String) As dbResult Implements Interfaces.IDevice.SetupTransfer
        On Error GoTo failed

        Dim oConnection As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(Number) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        End If

        oConnection = GetConnection(ConnectionId, "Connected")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        ' Conversion happens only after all checks pass, so the DealError message shows the
        ' converted number only for errors raised after this point.
        Number = ExternalNo(Number)

        Return SendCommand(m_Device, "SetupTransfer", oConnection.HostId, "", Number)
failed:

        Call DealError(Err.Description & " @ SetupTransfer(" & Number & ")")

        Resume Next
    End Function

    Function SetupConference(ConnectionId As String, Number As String) As dbResult Implements Interfaces.IDevice.SetupConference
        On Error GoTo failed

        Dim oConnection As Connection
        Dim xResult As dbResult

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(Number) = 0 Then
            Return New dbResult("FAILURE", "NODESTINATION")
        End If

        oConnection = GetConnection(ConnectionId, "Connected")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        ' If the equipment rejects conferencing as COMMANDNOTSUPPORTED, a consultation transfer
        ' with the same arguments is tried instead. The caller receives whichever result came
        ' last.
        xResult = SendCommand(m_Device, "SetupConference", oConnection.HostId, "", Number)

        If xResult.ErrorCode = "COMMANDNOTSUPPORTED" Then
            xResult = SendCommand(m_Device, "SetupTransfer", oConnection.HostId, "", Number)
        End If

        Return xResult
failed:

        Call DealError(Err.Description & " @ SetupConference(" & Number & ")")

        Resume Next
    End Function

    ''' <summary>
    ''' Cancels a consultation. The main call must be Held or HeldXfer, given as a comma-separated
    ''' state list.
    ''' </summary>
    Function TransferCancel(ConnectionId As String, ConsultId As String) As dbResult Implements Interfaces.IDevice.TransferCancel
        On Error GoTo failed

        Dim oConnection As Connection
        Dim oConsult As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        oConnection = GetConnection(ConnectionId, "Held,HeldXfer")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        ' ConsultId is optional and looked up with no state filter. When it is not found, the
        ' null-conditional passes Nothing as the consult host id.
        oConsult = GetConnection(ConsultId)

        Return SendCommand(m_Device, "TransferCancel", oConnection.HostId, oConsult?.HostId, "")
failed:

        Call DealError(Err.Description & " @ TransferCancel")

        Resume Next
    End Function

    Function TransferComplete(ConnectionId As String, ConsultId As String) As dbResult Implements Interfaces.IDevice.TransferComplete
        On Error GoTo failed

        Dim oConnection As Connection
        Dim oConsult As Connection

        ' Both ids are required here, but a ConsultId that matches no connection still sends
        ' Nothing as the consult host id.
        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(ConsultId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        oConnection = GetConnection(ConnectionId, "Held,HeldXfer")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        oConsult = GetConnection(ConsultId)
        Return SendCommand(m_Device, "TransferComplete", oConnection.HostId, oConsult?.HostId, "")
failed:

        Call DealError(Err.Description & " @ TransferComplete")

        Resume Next
    End Function

    Function ConferenceComplete(ConnectionId As String, ConsultId As String) As dbResult Implements Interfaces.IDevice.ConferenceComplete
        On Error GoTo failed

        Dim oConnection As Connection
        Dim oConsult As Connection

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(ConsultId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        ' As in TransferComplete, the original call must be Held or HeldXfer before the conference
        ' can be joined.
        oConnection = GetConnection(ConnectionId, "Held,HeldXfer")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        oConsult = GetConnection(ConsultId)
        Return SendCommand(m_Device, "ConferenceComplete", oConnection.HostId, oConsult?.HostId, "")
failed:

        Call DealError(Err.Description & " @ ConferenceComplete")

        Resume Next
    End Function

    ''' <summary>
    ''' DTMF digits go through ConnectionCommand with the connection's HostId rather than through
    ''' SendCommand, and only for a Connected call.
    ''' </summary>
    Function SendDTMF(ConnectionId As String, DTMF As String) As dbResult Implements Interfaces.IDevice.SendDTMF
        On Error GoTo failed

        Dim oConnection As Connection
        Dim xPacket As dbPacket

        If Len(ConnectionId) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        ElseIf Len(DTMF) = 0 Then
            Return New dbResult("FAILURE", "MISSINGPARAMETER")
        End If

        oConnection = GetConnection(ConnectionId, "Connected")

        If oConnection Is Nothing Then
            Return New dbResult("FAILURE", "NOENTITY")
        End If

        xPacket = New dbPacket("Packet")
        xPacket.Value("Device") = m_Device
        xPacket.Value("Command") = "SendDTMF"
        xPacket.Value("Connection") = oConnection.HostId
        xPacket.Value("DTMF") = DTMF
        Return m_Equipment.ConnectionCommand(xPacket)
failed:

        Call DealError(Err.Description & " @ SendDTMF")

        Resume Next
    End Function

    ''' <summary>
    ''' Recording is not supported by this device, so both record methods return COMMANDNOTSUPPORTED
    ''' without touching the connection.
    ''' </summary>
    Function RecordStart(ByVal ConnectionId As String, ByVal Filename As String) As dbResult Implements Interfaces.IDevice.RecordStart
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function

    Function RecordStop(ByVal ConnectionId As String) As dbResult Implements Interfaces.IDevice.RecordStop
        Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
    End Function

    ''' <summary>
    ''' Opens the configuration dialog modally on the shared ConfigTemp field. The field is set
    ''' before the dialog runs, and whatever it holds after the dialog closes is returned with
    ''' SUCCESS.
    ''' </summary>
    Function Configure(Config As dbPacket) As dbResult Implements Interfaces.IDevice.Configure
        On Error GoTo failed

        Dim frmDialog = New frmConfig

        ConfigTemp = Config
        frmDialog.ConfigControl1.m_Device = Me

        ' Right-to-left reading and mirrored layout follow the translation settings when present;
        ' otherwise the form defaults are kept.
        If Not m_Translate Is Nothing Then
            frmDialog.RightToLeft = m_Translate.RightToLeft
        End If

        If Not m_Translate Is Nothing Then
            frmDialog.RightToLeftLayout = (m_Translate.RightToLeft <> RightToLeft.No)
        End If

        frmDialog.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        frmDialog.Dispose()

        Return New dbResult("SUCCESS", ConfigTemp)
failed:

        Call DealError(Err.Description & " @ Configure")

        Resume Next
    End Function

    Function Delete(ByVal sType As String, ByVal sEntityId As String) As dbResult Implements Interfaces.IDevice.Delete
        On Error GoTo failed
        Dim xPacket As dbPacket

        ' A nonzero DeviceAb branding value routes contact operations to the equipment; otherwise
        ' they fall back to Delete1, Save1 and Search1.
        If Not m_Branding2 Is Nothing Then
            If m_Branding2.GetInteger("DeviceAb", 0) Then
                xPacket = New dbPacket
                xPacket.Value("Feature") = "Delete"
                xPacket.Value("Id", True) = sEntityId
                Return m_Equipment.FeatureCommand(xPacket)
            End If
        End If

        Return Delete1(sType, sEntityId)
failed:

        Call DealError(Err.Description & " @ DeleteMessage")

        Resume Next
    End Function

    ''' <summary>
    ''' Saves a contact through the equipment, then announces the change and asks every current
    ''' connection to refresh, so call displays pick up the new contact details.
    ''' </summary>
    Function Save(ByVal sType As String, ByVal sEntityId As String, ByVal xValues As dbPacket) As dbResult Implements Interfaces.IDevice.Save
        On Error GoTo failed
        Dim xPacket As dbPacket
        Dim oResult As dbResult

        If Not m_Branding2 Is Nothing Then
            If m_Branding2.GetInteger("DeviceAb", 0) Then
                xPacket = New dbPacket
                xPacket.Value("Feature") = "Save"
                xPacket.Value("Id", True) = sEntityId
                xPacket.SubPacket("Values", True) = xValues
                oResult = m_Equipment.FeatureCommand(xPacket)
                ' An empty sEntityId means a new contact; its Id is taken from the equipment's
                ' result and written into xValues before the update event.
                If Len(sEntityId) = 0 Then sEntityId = oResult.Value("Id")
                xValues.Value("Id") = sEntityId
                PostEvent("CONTACTUPDATE", xValues)

                ' Holding SyncRoot while enumerating keeps Connections from changing mid-loop for
                ' code that takes the same lock. Null entries are skipped.
                SyncLock Connections.SyncRoot
                    For Each oConnection As Connection In Connections
                        If Not (oConnection Is Nothing) Then
                            PostConnectionEvent(oConnection.Value("HostId"), oConnection.Value("State"), New dbPacket("", "Refresh=1"))
                        End If
                    Next
                End SyncLock

                Return oResult
            End If
        End If

        Return Save1(sType, sEntityId, xValues)
failed:

        Call DealError(Err.Description & " @ Save")

        Resume Next
    End Function

    ''' <summary>
    ''' The caller's Filter packet is modified in place: the local calling code and access prefixes
    ''' are added so the equipment can normalise numbers during the search.
    ''' </summary>
    Function Search(ByVal sType As String, ByVal Filter As dbPacket) As dbResult Implements Interfaces.IDevice.Search
        On Error GoTo failed

        Dim xPacket As dbPacket

        If Not m_Branding2 Is Nothing Then
            If m_Branding2.GetInteger("DeviceAb", 0) Then
                xPacket = New dbPacket

                Filter.Value("CountryCallingCode") = m_CountryCode
                Filter.Value("InternationalAccess") = m_InternationalAccess
                Filter.Value("StdAccess") = m_StdAccess

                xPacket.Value("Feature") = "Search"
                xPacket.SubPacket("Filter", True) = Filter
                Return m_Equipment.FeatureCommand(xPacket)
            End If
        End If

        Return Search1(sType, Filter)
failed:

        Call DealError(Err.Description & "  @  Search")

        Resume Next
    End Function

    ''' <summary>
    ''' GetActions returns Nothing, so no entity actions are offered.
    ''' </summary>
    Function GetActions(oEntity As dbPacket, sEntityType As String) As dbPacket Implements Interfaces.IDevice.GetActions
        On Error GoTo failed

        Return Nothing
failed:

        Call DealError(Err.Description & "  @  basDevice.GetActions")

        Resume Next
    End Function

End Class
