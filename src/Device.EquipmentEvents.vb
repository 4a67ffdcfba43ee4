' Handles every event raised by the attached equipment and routes it by the packet's Entity and
' Event values, with equipment, device and connection each taking its own branch. The equipment
' branch drives the connection lifecycle: a connected state update loads the directory and starts
' monitoring, and a later READY resolves location and dialing settings and then runs the licence
' check before READY is posted to listeners. Device updates are merged into the account data and
' the shared directory, and are passed on as peer events. Connection updates keep the
' m_AllConnections table of live calls under its SyncRoot lock, and only calls on this device are
' reported through PostConnectionEvent.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Web
Imports UCClient
Imports UCClient.xmlFunctions
Imports UCClient.dbFunctions
Imports UCClient.UCFunctions
Imports UCClient.Interfaces
Imports Newtonsoft.Json
Partial Public Class Device
    Implements Interfaces.IDevice
    Implements Interfaces.IDeviceAll

    Private Sub m_Equipment_EquipmentEvent(Packet As dbPacket) Handles m_Equipment.EquipmentEvent
        ' Any runtime error jumps to DoError, which logs it and resumes at the statement after the
        ' failing one, so the rest of the handler still runs.
        On Error GoTo DoError

        Select Case UCase(Packet.Value("Entity"))
            Case "EQUIPMENT"
                Select Case UCase(Packet.Value("Event"))
                    Case "INFORMATION"

                        ' Informational text from the equipment is written to the local log and
                        ' also forwarded to listeners as a LOG event carrying the packet.
                        AppendLog(Packet.Value("Values\Text"))

                        PostEvent("LOG", Packet)
                    Case "READY"
                        ' A blank device name or the "%" wildcard means no device was configured,
                        ' so the equipment's own ShortName and Name are adopted.
                        If Len(m_Device) = 0 Or m_Device = "%" Then
                            m_Device = Packet.Value("ShortName")

                            m_Data.Value("ShortName") = m_Device
                            m_Data.Value("Name") = Packet.Value("Name")
                        End If

                        ' Set before the licence check, so a later DIRECTORY event re-posts READY
                        ' even when licensing fails below.
                        m_Ready = True

                        If (m_Contacts IsNot Nothing) Then
                            If (m_Contacts.Count > 0) Then
                                If IsTrue(m_Branding2.GetInteger("DeviceAb", 0)) Then
                                    ' The migration dialog opens modally only when contacts exist,
                                    ' the DeviceAb branding flag is on, and the Migration registry
                                    ' value reads as 0.
                                    If Val(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\UC", "Migration", "0")) = 0 Then
                                        Dim frm As New frmMigrate

                                        frm.frmInvoke = UCClientUI.UCClientUi.gfrmDial
                                        frm.m_device = Me

                                        frm.ShowDialogInvoke()

                                    End If
                                End If
                            End If
                        End If

                        Dim sValue As String
                        sValue = m_Equipment.GetProperty("LocationNumber")

                        Dim xLocation As dbPacket
                        xLocation = Areas.GetLocationFromTel(sValue)

                        ' When m_DeviceLocation is off, the location fields keep their earlier
                        ' values, and the country and area log lines below use that earlier
                        ' m_Location.
                        If (m_DeviceLocation) Then
                            m_LocationId = xLocation.Value("Area\Id", 0)

                            ' An Area Id of 0 means the number matched no known area, so the
                            ' location is stored under the "Loc0" entry and the raw number is used
                            ' as its display form; otherwise the area is registered and its
                            ' formatted display number is copied in.
                            If (m_LocationId = 0) Then
                                Areas.gLocations.SubPacket("Loc0", True) = xLocation

                                xLocation.Value("DisplayTel") = sValue

                            Else
                                Areas.AddLocation(m_LocationId)

                                xLocation.Value("DisplayTel") = Areas.GetLocation(sValue, m_LocationId).Value("DisplayTel")

                            End If

                            m_Location = xLocation
                            m_CountryCode = xLocation.Value("Country\Code")
                            m_AreaCode = xLocation.Value("LocationArea")
                            m_InternationalAccess = xLocation.Value("Country\InternationalAccess", "")
                            m_StdAccess = xLocation.Value("Country\StdAccess", "")
                            m_DialingRule = xLocation.Value("Area\DialingRule", "")
                            m_OverlayCode = xLocation.Value("Area\OverlayCode", "")
                            m_LocalAreas = xLocation.Value("Area\LocalAreas", "")

                            ' The equipment gets the same international, trunk, country and area
                            ' codes cached here, so it can apply the same dialing rules.
                            m_Equipment.SetProperty("International", m_InternationalAccess)
                            m_Equipment.SetProperty("Std", m_StdAccess)
                            m_Equipment.SetProperty("Country", m_CountryCode)
                            m_Equipment.SetProperty("Area", m_AreaCode)

                            AppendLog(QT("Number:") & " " & xLocation.Value("DisplayTel"))
                        End If

                        AppendLog(QT("Country:") & " " & m_Location.Value("Country\Code") & " - " & QT("Location:" & m_Location.Value("Country\Name")))

                        If (Len(m_Location.Value("LocationArea")) > 0) Then
                            AppendLog(QT("Area code:") & "  " & m_Location.Value("LocationArea") & " - " & QT("Location:" & m_Location.Value("Area\Name")))
                        End If

                        Feature("LocationCheck", "")

                        ' The check runs only when the Licensing branding text equals
                        ' SERVICECHECK, which is also the default when the setting is absent.
                        If m_Branding2.GetText("Licensing", "SERVICECHECK") = "SERVICECHECK" Then
                            Dim sCaption As String = ""

                            ' A stored serial leads to the remote ServiceCheck; without one,
                            ' LicenseCheck handles the local trial. Either path leaves a non-empty
                            ' sCaption to reject the licence.
                            If Len(My.Computer.Registry.GetValue(RegistryKey(), "Serial", "")) > 0 Then
                                Dim resC As dbResult

                                resC = ServiceCheck()
                                If resC.Success Then
                                    ' The "-licove" switch on the command line, matched without
                                    ' regard to case, copies LicenseRequired into
                                    ' LicenseAllocated. It does this on both the success and
                                    ' failure paths, and on failure it also keeps the caption
                                    ' empty.
                                    If InStr(Command, "-licove", CompareMethod.Text) > 0 Then
                                        m_Config.Value("LicenseAllocated") = m_Config.Value("LicenseRequired")
                                    End If

                                    ' Check the expiry date.
                                    Dim sExpire As String

                                    sExpire = resC.Value("ExpiryDate")

                                    If Len(sExpire) > 0 Then
                                        Dim tThen As Date = Nothing

                                        tThen = CDate(sExpire)

                                        If tThen <> Nothing Then
                                            ' A past expiry rejects the licence. An expiry no more
                                            ' than 7 whole days ahead, for example 5 days, only
                                            ' posts a warning and startup continues.
                                            If Now > tThen Then
                                                ' expired
                                                sCaption = QT("The license has expired.") & " " & QT("Please obtain a license for continued use.")
                                                GoTo Skip
                                            ElseIf (DateDiff(DateInterval.Day, Now, tThen) <= 7) Then
                                                PostEventError(QT("The license expires on <1>", False, tThen))
                                            End If
                                        End If
                                    End If

                                    ' An allocation returned by the service replaces the
                                    ' configured one only when it is non-empty.
                                    If Len(resC.Value("LicenseAllocated")) > 0 Then
                                        m_Config.Value("LicenseAllocated") = resC.Value("LicenseAllocated")
                                    End If

                                Else
                                    If InStr(Command, "-licove", CompareMethod.Text) > 0 Then
                                        m_Config.Value("LicenseAllocated") = m_Config.Value("LicenseRequired")
                                    Else
                                        ' The service's error text is run through QT with the
                                        ' application display name as its argument.
                                        sCaption = QT(resC.ErrorText, False, m_Branding2.GetText("ApplicationDisplayName"))
                                    End If

                                End If

                            Else
                                ' A result of 1 accepts the trial and leaves the caption empty, -1
                                ' means the trial could not be issued, and any other value is
                                ' treated as an expired trial.
                                Select Case LicenseCheck()
                                    Case 1

                                    Case -1
                                        sCaption = QT("Could not issue trial.") & " " & QT("Trying running as an administrator.")
                                        GoTo Skip
                                    Case Else
                                        sCaption = QT("The trial has expired.") & " " & QT("Please obtain a license for continued use.")
                                End Select

                            End If

Skip:
                            ' A non-empty caption is fatal. NOLICENSE and FAILED are posted, the
                            ' state is pinned to NOLICENSE, the equipment is disconnected, and the
                            ' handler exits before READY.
                            If Len(sCaption) > 0 Then
                                AppendLog(sCaption)

                                PostStateEvent("NOLICENSE")

                                PostStateEvent("FAILED")
                                m_State = "NOLICENSE"

                                m_Equipment.Disconnect()

                                PostEventError(sCaption)

                                Exit Sub
                            End If
                        End If

                        PostEvent("READY")

                    Case "DIRECTORY"
                        ' Both extensions and agents go into the shared directory; if startup
                        ' already finished, READY is posted again so listeners pick up the new
                        ' entries.
                        AddDirectory(Packet.SubPacket("Extensions"))
                        AddDirectory(Packet.SubPacket("Agents"))

                        If m_Ready Then
                            PostEvent("READY")
                        End If

                    Case "ERROR"
                        ' Once licensing has failed, errors from the disconnect that followed are
                        ' not passed up, because the failure was already reported.
                        If m_State = "NOLICENSE" Then
                            Exit Sub
                        End If

                        RaiseDeviceEvent(Packet)

                    Case "UPDATE"
                        If Packet.HasValue("Values\State") Then
                            Select Case UCase(Packet.Value("Values\State"))
                                Case "CONNECTED"
                                    ' Setup runs only on the change from disconnected to
                                    ' connected, so a repeated CONNECTED update does nothing.
                                    If Not m_Connected Then
                                        ' Just connected state.
                                        m_Ready = False

                                        Dim res As dbResult

                                        ' The directory is rebuilt from scratch only when the
                                        ' fetch succeeds; a failed fetch keeps the previous
                                        ' m_Directory.
                                        res = m_Equipment.GetDirectory()

                                        If (res.Success) Then
                                            m_Directory = New dbPacket("Directory")
                                            AddDirectory(res.Packet.SubPacket("Extensions"))
                                        End If

                                        SetEquipConnected(True)
                                        m_Capabilities = GetProperty("CAPABILITIES")

                                        ' A snapshot is requested only if the monitor request
                                        ' succeeded or is still pending.
                                        res = m_Equipment.Monitor(m_Config.Value("Device"), "DE")

                                        If res.Success Or res.Pending Then
                                            m_Equipment.Snapshot(CStr(m_Config.Value("Device")))
                                        End If

                                        Dim sPeerMonitors() As String

                                        ' Peers are a comma-separated list, and empty items are
                                        ' skipped; "101,,102" yields three items, and only 101 and
                                        ' 102 get a monitor and a snapshot.
                                        sPeerMonitors = m_PeerMonitors.Split(",")

                                        For Each sMon As String In sPeerMonitors
                                            If Len(sMon) = 0 Then
                                                Continue For
                                            End If

                                            m_Equipment.Monitor(sMon, "DE")
                                            m_Equipment.Snapshot(sMon)
                                        Next

                                    End If

                                Case Else
                                    ' Peers are marked OFFLINE only if the equipment was
                                    ' connected. The disconnected flag is then cleared on every
                                    ' non-CONNECTED state, and FAILED is posted unless the licence
                                    ' already failed.
                                    If m_Connected Then
                                        ' Just disconnected state.
                                        Dim sPeerMonitors() As String

                                        sPeerMonitors = m_PeerMonitors.Split(",")

                                        For Each sMon As String In sPeerMonitors
                                            If Len(sMon) = 0 Then
                                                Continue For
                                            End If

                                            PostPeerEvent("Dev" & sMon, sMon, "", "OFFLINE")
                                        Next

                                    End If

                                    SetEquipConnected(False)

                                    If m_State <> "NOLICENSE" Then
                                        PostStateEvent("FAILED", "")
                                    End If

                            End Select
                        End If
                End Select

            Case "DEVICE"
                Select Case UCase(Packet.Value("Event"))
                    Case "UPDATE"

                        Dim vShortName As String = Packet.Value("Device")
                        ' Directory keys are "Dev" plus the device name with "+" replaced by "_",
                        ' so "+123" is stored under "Dev_123".
                        Dim sId As String = Replace(vShortName, "+", "_")

                        If vShortName <> "%" Then
                            ' Update Packet level
                            If m_Device = vShortName Then
                                SyncLock (m_Data)
                                    m_Data.Merge(Packet, False)
                                End SyncLock

                                If Packet.HasValue("State") Then
                                    PostStateEvent(Packet.Value("State"))
                                End If

                                PostEvent("ACCOUNTUPDATE", Packet)

                                Packet = m_Data.Clone()
                            End If

                            ' The "$OCI" device is kept out of the directory State field, but it
                            ' still gets a peer event and its other state fields.
                            If Packet.HasValue("State") And vShortName <> "$OCI" Then
                                m_Directory.Value(String.Concat("Dev", sId, "\State")) = Packet.Value("State")
                            End If
                            PostPeerEvent("Dev" & sId, vShortName, Packet.Value("Name"), Packet.Value("State"), Packet)

                            ' Each optional state field overwrites the directory entry only when
                            ' it is present, so fields not sent keep their previous values.
                            If Packet.HasValue("DndState") Then
                                m_Directory.Value(String.Concat("Dev", sId, "\DndState")) = Packet.Value("DndState")
                            End If
                            If Packet.HasValue("ForwardState") Then
                                m_Directory.Value(String.Concat("Dev", sId, "\ForwardState")) = Packet.Value("ForwardState")
                            End If
                            If Packet.HasValue("MessageState") Then
                                m_Directory.Value(String.Concat("Dev", sId, "\MessageState")) = Packet.Value("MessageState")
                            End If
                            If Packet.HasValue("ContactState") Then
                                m_Directory.Value(String.Concat("Dev", sId, "\ContactState")) = Packet.Value("ContactState")
                            End If

                        End If

                    Case "RECORDINGPAUSED", "RECORDINGRESUMED"
                        ' Just pass up
                        RaiseDeviceEvent(Packet)

                End Select

            Case "CONNECTION"
                Select Case UCase(Packet.Value("Event"))
                    Case "UPDATE"
                        Dim n As Integer

                        ' Only the first character of Direction is kept, so a value such as
                        ' "Outbound" becomes "O".
                        Packet.Value("Direction") = Left(Packet.Value("Direction"), 1)

                        SyncLock (m_AllConnections.SyncRoot)
                            ' The incoming Call subpacket is discarded; call data such as Start is
                            ' taken from the stored entry instead.
                            Packet.Remove("Call")

                            FirstAddContact(Packet, "Caller")
                            FirstAddContact(Packet, "Called")

                            Dim x As Integer

                            ' A single pass looks for an existing entry with the same Connection
                            ' id and also records in x the first empty slot. The loop stops at a
                            ' match, leaving n on that slot.
                            x = -1
                            For n = 0 To UBound(m_AllConnections)
                                If m_AllConnections(n) Is Nothing Then
                                    If x = -1 Then
                                        x = n
                                    End If
                                ElseIf m_AllConnections(n).Value("Connection") = Packet.Value("Connection") Then
                                    ' The original start time and direction are carried over into
                                    ' the new packet, so neither is lost when the stored entry is
                                    ' overwritten with it.
                                    Packet.Value("Call\Start") = m_AllConnections(n).Value("Call\Start", Now.ToUniversalTime())
                                    Packet.Value("Direction") = m_AllConnections(n).Value("Direction")

                                    m_AllConnections(n).XmlElement() = Packet.XmlElement()

                                    Exit For
                                End If
                            Next

                            ' n past the upper bound means no match was found. If there is no free
                            ' slot, the array grows by ten slots; with upper bound 4 all full, n
                            ' is 5, the bound becomes 14, and the call goes into slot 5. Otherwise
                            ' the first free slot is reused.
                            If n > UBound(m_AllConnections) Then
                                If x = -1 Then
                                    ReDim Preserve m_AllConnections(n + 9)
                                    x = n
                                Else
                                    n = x
                                End If

                                ' A new call starts at the current UTC time and is flagged missed
                                ' until a CONNECTED state clears the flag below.
                                Packet.Value("Call\Start") = Now.ToUniversalTime
                                Packet.Value("Missed") = "1"
                                Packet.Value("Call\Missed") = "1"

                                m_AllConnections(x) = New clsConnection()
                                m_AllConnections(x).XmlElement() = Packet.XmlElement()
                            End If

                            ' A missing direction is inferred once: ringing means inbound, and
                            ' dialing-type states mean outbound. For other states the device's
                            ' number is compared with the called and caller numbers, and if
                            ' neither matches the direction is stored as empty.
                            If Not m_AllConnections(n).HasValue("Direction") Then
                                Dim sDirection As String = ""
                                Select Case UCase(m_AllConnections(n).Value("State"))
                                    Case "RINGING"
                                        sDirection = "I"
                                    Case "DIALBACK", "DIALING", "DIALTONE", "NETWORK", "RINGBACK"
                                        sDirection = "O"
                                    Case Else
                                        If m_AllConnections(n).Value("CalledTel") = Packet.Value("Device") Then
                                            sDirection = "I"
                                        ElseIf m_AllConnections(n).Value("CallerTel") = Packet.Value("Device") Then
                                            sDirection = "O"
                                        End If
                                End Select

                                m_AllConnections(n).Value("Direction") = sDirection
                            End If

                        End SyncLock

                        ' Only the event packet is marked not missed here; the stored entry is not
                        ' changed at this step.
                        If Packet.Value("State") = "CONNECTED" Then
                            Packet.Value("Missed") = "0"
                            Packet.Value("Call\Missed") = "0"
                        End If

                        If Packet.Value("Device") = m_Device Then
                            SyncLock (mrSync)

                                ' Total duration is the number of whole seconds from Call\Start to
                                ' now in UTC, so a call first seen in this event reports 0.
                                Packet.Value("Call\DurationTotal") = DateDiff(DateInterval.Second, Packet.Value("Call\Start", Now.ToUniversalTime), Now.ToUniversalTime)
                                Packet.Value("Call\External") = "1"

                                PostConnectionEvent(Packet.Value("Connection"), Packet.Value("State"), Packet)
                            End SyncLock
                        End If

                    Case "REMOVE"
                        Dim n As Integer

                        SyncLock (m_AllConnections.SyncRoot)
                            ' The matching slot is set to Nothing rather than removed, so the
                            ' array keeps its size and a later update can reuse the slot.
                            For n = 0 To UBound(m_AllConnections)
                                If m_AllConnections(n) IsNot Nothing Then
                                    If m_AllConnections(n).Value("Connection") = Packet.Value("Connection") Then
                                        m_AllConnections(n) = Nothing
                                        Exit For
                                    End If
                                End If
                            Next
                        End SyncLock

                        If Packet.Value("Device") = m_Device Then
                            SyncLock (mrSync)
                                PostConnectionEvent(Packet.Value("Connection"), "CLEARED")
                            End SyncLock
                        End If

                End Select

                ' The device's state is recalculated after every connection event, including event
                ' types not handled above.
                RecalcState(Packet.Value("Device"))

        End Select


        Exit Sub

DoError:
        ' The handler name is appended to the error text so the log shows where it came from.
        ' Resume Next then continues with the following statement.
        DealError(Err.Description & "  @  m_Equipment_EquipmentEvent")
        Resume Next

    End Sub

End Class
