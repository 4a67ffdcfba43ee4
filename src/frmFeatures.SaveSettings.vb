' When OK is clicked, the form sends every settings tab the user changed to the Xsi service
' through XsiRequest. Each service gets its own PUT, POST or DELETE, with an XML body built by
' joining control values into a string. A tab is sent only when its TabPage Tag is "x". Before its
' requests run, that tab is selected and DoEvents runs, so the page being saved is on screen.
' Every request gets the same sError string, and whatever text it holds at the end is reported
' once through m_Device.PostEventError before the form closes. Cancel sends nothing and only
' closes.
Imports UCClient.frmDevice
Imports UCClient


Partial Friend Class frmFeatures
    Inherits System.Windows.Forms.Form

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click

		' With GoTo ErrHand and Resume Next, a statement that fails is logged through DealError
		' and execution goes on at the next statement. One failed request therefore does not stop
		' the other tabs, the error report or the Close.
		On Error GoTo ErrHand

        Dim sError As String = ""

        ' DialogResult is set before any request, so the caller sees OK even if some of the later
        ' steps fail.
        DialogResult = Windows.Forms.DialogResult.OK

		' When Tabs is disabled, no request is sent: sError stays empty, nothing is posted, and
		' the form just closes.
		If Tabs.Enabled Then
			If TabPage1.Tag = "x" Then

                Tabs.SelectedIndex = 0 : Application.DoEvents()

				' LCase of Boolean.ToString gives "true" or "false". xs:nil is "true" only for an
				' empty box, so an empty txtForwardAll sends an explicit nil number instead of a
				' plain empty string.
				XsiRequest("PUT", "services/CallForwardingAlways", "<?xml version='1.0' encoding='UTF-8'?><CallForwardingAlways xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkForwardAll.Checked.ToString) & "</active><forwardToPhoneNumber xs:nil='" & LCase((Len(txtForwardAll.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & txtForwardAll.Text & "</forwardToPhoneNumber></CallForwardingAlways>", sError)
				XsiRequest("PUT", "services/CallForwardingBusy", "<?xml version='1.0' encoding='UTF-8'?><CallForwardingBusy xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkForwardBusy.Checked.ToString) & "</active><forwardToPhoneNumber  xs:nil='" & LCase((Len(txtForwardBusy.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & txtForwardBusy.Text & "</forwardToPhoneNumber></CallForwardingBusy>", sError)
				' numberOfRings goes in exactly as typed and has no nil handling, unlike the
				' forwarding number.
				XsiRequest("PUT", "services/CallForwardingNoAnswer", "<?xml version='1.0' encoding='UTF-8'?><CallForwardingNoAnswer xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkForwardNoAns.Checked.ToString) & "</active><forwardToPhoneNumber xs:nil='" & LCase((Len(txtForwardNoAns.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & txtForwardNoAns.Text & "</forwardToPhoneNumber><numberOfRings>" & txtForwardNoAnsRings.Text & "</numberOfRings></CallForwardingNoAnswer>", sError)
				XsiRequest("PUT", "services/CallForwardingNotReachable", "<?xml version='1.0' encoding='UTF-8'?><CallForwardingNotReachable xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkForwardUnavail.Checked.ToString) & "</active><forwardToPhoneNumber xs:nil='" & LCase((Len(txtForwardUnavail.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & txtForwardUnavail.Text & "</forwardToPhoneNumber></CallForwardingNotReachable>", sError)

			End If

			If TabPage2.Tag = "x" Then

                Tabs.SelectedIndex = 1 : Application.DoEvents()

				XsiRequest("PUT", "services/BroadWorksAnywhere", "<?xml version='1.0' encoding='UTF-8'?><BroadWorksAnywhere xmlns='http://schema.broadsoft.com/xsi'><alertAllLocationsForClickToDialCalls>" & LCase(chkAnywhereAll.Checked.ToString) & "</alertAllLocationsForClickToDialCalls></BroadWorksAnywhere>", sError)

                ' m_DelLoc is a comma-separated list, and empty pieces are skipped, so ",123,"
                ' sends one DELETE, for 123. Deletes run before the grid is written, so a number
                ' that was removed and then added again is deleted first and POSTed after.
                For Each sLocation As String In m_DelLoc.Split(","c)
                    If Len(sLocation) > 0 Then
                        XsiRequest("DELETE", "services/BroadWorksAnywhere/location/" & sLocation, "", sError)
                    End If
                Next

				' Cell columns by index: 0 number, 1 active, 2 diversion inhibitor, 3 answer
				' confirmation, 4 call control, 5 description. A check cell whose Value is Nothing
				' compares unequal to True and is sent as false.
				For Each nRow As DataGridViewRow In grdAnywhere.Rows

					Dim sLocationData As String = "<?xml version='1.0' encoding='UTF-8'?><BroadWorksAnywhereLocation xmlns='http://schema.broadsoft.com/xsi'><phoneNumber>" & nRow.Cells(0).Value & "</phoneNumber><active>" & LCase(nRow.Cells(1).Value = True) & "</active><broadworksCallControl>" & LCase(nRow.Cells(4).Value = True) & "</broadworksCallControl>" & "<useDiversionInhibitor>" & LCase(nRow.Cells(2).Value = True) & "</useDiversionInhibitor>" & "<answerConfirmationRequired>" & LCase(nRow.Cells(3).Value = True) & "</answerConfirmationRequired></BroadWorksAnywhereLocation>"

                    ' A row with a Tag was loaded from the server, and its PUT goes to the
                    ' phoneNumber kept in the Tag, not to the value now in cell 0. An untagged row
                    ' with a number is POSTed as a new location, and an empty row, such as the
                    ' grid's new-row line, is skipped.
                    If nRow.Tag IsNot Nothing Then
                        XsiRequest("PUT", "services/BroadWorksAnywhere/location/" & nRow.Tag("phoneNumber"), sLocationData, sError)

                    ElseIf Len(nRow.Cells(0).Value) > 0 Then
                        XsiRequest("POST", "services/BroadWorksAnywhere/location/" & nRow.Cells(0).Value, sLocationData, sError)

                    End If

					' The description goes in a second PUT, addressed by the current cell 0
					' number. An empty description is sent as "." instead of an empty element.
					If Len(nRow.Cells(0).Value) > 0 Then
                        If Len(nRow.Cells(5).Value) = 0 Then
                            sLocationData = "<?xml version='1.0' encoding='UTF-8'?><BroadWorksAnywhereLocation xmlns='http://schema.broadsoft.com/xsi'><description xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>.</description></BroadWorksAnywhereLocation>"
                        Else
                            sLocationData = "<?xml version='1.0' encoding='UTF-8'?><BroadWorksAnywhereLocation xmlns='http://schema.broadsoft.com/xsi'><description xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & nRow.Cells(5).Value & "</description></BroadWorksAnywhereLocation>"

                        End If

                        XsiRequest("PUT", "services/BroadWorksAnywhere/location/" & nRow.Cells(0).Value, sLocationData, sError)
                    End If
				Next

			End If

            ' Outgoing-as settings are always saved locally in the registry. They are also pushed
            ' to CallCenter, but only when automatic mode is off.
            If TabPage2a.Tag = "x" Then

                Tabs.SelectedIndex = 3 : Application.DoEvents()

                Dim oDevice As New dbPacket
                Dim sNum As String = ""
                Dim sName As String = ""

                oDevice("Enabled") = chkAuto.Checked
                oDevice("Show") = chkAutoShow.Checked
                oDevice("Match") = IIf(radOutgoingMatch2.Checked, "Nearest", "Exact")

                ' The loop starts at row 1, so row 0 is never read. Where more than one row is
                ' checked, the last one wins: with rows 2 and 4 checked, sNum and sName come from
                ' row 4.
                For N As Integer = 1 To grdOutgoing.RowCount - 1

                    If IsTrue(grdOutgoing.Rows(N).Cells(0).Value) Then
                        sNum = grdOutgoing.Rows(N).Cells(4).Value
                        sName = grdOutgoing.Rows(N).Cells(2).Value
                    End If
                Next

                ' With auto off, the server's outgoing call-center identity is set to the chosen
                ' number, or turned off when no row was checked. With auto on, only the chosen
                ' name is kept, as NoMatchId in the registry packet.
                If Not chkAuto.Checked Then
                    If Len(sNum) > 0 Then
                        XsiRequest("PUT", "services/CallCenter", "<?xml version=""1.0"" encoding=""UTF-8""?>" & "<CallCenter xmlns=""http://schema.broadsoft.com/xsi"">" & "<makeOutgoingCallsAsCallCenter>true</makeOutgoingCallsAsCallCenter>" & "<outgoingCallDNIS>" & "<serviceUserId>" & sNum & "</serviceUserId>" & "<name>" & sName & "</name>" & "</outgoingCallDNIS>" & "</CallCenter>", sError)
                    Else
                        XsiRequest("PUT", "services/CallCenter", "<?xml version=""1.0"" encoding=""UTF-8""?>" & "<CallCenter xmlns=""http://schema.broadsoft.com/xsi"">" & "<makeOutgoingCallsAsCallCenter>false</makeOutgoingCallsAsCallCenter>" & "</CallCenter>", sError)
                    End If
                Else
                    oDevice("NoMatchId") = sName
                End If

                ' The whole dbPacket is stored as one XML string under OutgoingAs.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "OutgoingAs", oDevice.OuterXml)
                m_Device.Feature("LocationCheck", "")
            End If

            If TabPage3.Tag = "x" Then

                Tabs.SelectedIndex = 4 : Application.DoEvents()

				XsiRequest("PUT", "services/RemoteOffice", "<?xml version='1.0' encoding='UTF-8'?><RemoteOffice xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkRemote.Checked.ToString) & "</active><remoteOfficeNumber xs:nil='" & LCase((Len(txtRemote.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & txtRemote.Text & "</remoteOfficeNumber></RemoteOffice>", sError)

			End If

			If TabPage4.Tag = "x" Then

                Tabs.SelectedIndex = 5 : Application.DoEvents()

                XsiRequest("PUT", "services/DoNotDisturb", "<?xml version='1.0' encoding='UTF-8'?><DoNotDisturb xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkDnd.Checked.ToString) & "</active></DoNotDisturb>", sError)
                XsiRequest("PUT", "services/CallingLineIDDeliveryBlocking", "<?xml version='1.0' encoding='UTF-8'?><CallingLineIDDeliveryBlocking xmlns='http://schema.broadsoft.com/xsi'><active>" & LCase(chkHideTel.Checked.ToString) & "</active></CallingLineIDDeliveryBlocking>", sError)



            End If

            ' Available in office
            '   To Mobile =  additionalPhoneNumberToRing
            '   Busy = action, then forward to number
            '   No answer = action, then forword to number
            '   Transfer to voice mail = Busy/action
            '   Forward = Busy/action

            If TabPage5.Tag = "x" Then
                Tabs.SelectedIndex = 6 : Application.DoEvents()

				' The radio button picks the action text, and each number box is trimmed before it
				' is placed in the body.
				XsiRequest("PUT", "services/commpilotexpress/availableinoffice", "<?xml version='1.0' encoding='UTF-8'?><availableInOffice>" & "<additionalPhoneNumberToRing xs:nil='" & LCase((Len(txtInAlso.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtInAlso.Text) & "</additionalPhoneNumberToRing>" & "<busySetting><action>" & IIf(radInBusy1.Checked, "Transfer To Voice Mail", "Forward") & "</action>" & "<forwardingAddress xs:nil='" & LCase((Len(txtInBusyForward.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtInBusyForward.Text) & "</forwardingAddress></busySetting>" & "<noAnswerSetting><action>" & IIf(radInNoans1.Checked, "Transfer To Voice Mail", "Forward") & "</action><forwardingAddress xs:nil='" & LCase((Len(txtInNoansForward.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtInNoansForward.Text) & "</forwardingAddress></noAnswerSetting></availableInOffice>", sError)
            End If

			' Available out of office

			If TabPage6.Tag = "x" Then

				Tabs.SelectedIndex = 7 : Application.DoEvents()

                ' LCase on a Boolean turns True into the text "true", the same as the ToString
                ' form used elsewhere.
                XsiRequest("PUT", "services/commpilotexpress/availableoutofoffice", "<?xml version='1.0' encoding='UTF-8'?><availableOutOfOffice><incomingCalls><action>" & IIf(radOut1.Checked, "Transfer To Voice Mail", "Forward") & "</action><forwardingAddress xs:nil='" & LCase((Len(txtOutForward.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtOutForward.Text) & "</forwardingAddress></incomingCalls>" & "<incomingCallNotify><sendEmail>" & LCase(chkOutEmail.Checked) & "</sendEmail><emailAddress xs:nil='" & LCase((Len(txtOutEmail.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtOutEmail.Text) & "</emailAddress></incomingCallNotify></availableOutOfOffice>", sError)
            End If

            ' Busy

            If TabPage7.Tag = "x" Then

                Tabs.SelectedIndex = 8 : Application.DoEvents()

				' Set when any of the three exclude boxes has text. For example, only
				' txtBusyExclude2 filled gives true.
				XsiRequest("PUT", "services/commpilotexpress/busy", "<?xml version='1.0' encoding='UTF-8'?><busy>" & "<incomingCalls><sendCallsToVoiceMailExceptExcludedAddresses>" & LCase((Len(txtBusyExclude1.Text & txtBusyExclude2.Text & txtBusyExclude3.Text) > 0).ToString) & "</sendCallsToVoiceMailExceptExcludedAddresses>" & "<excludedAddress1 xs:nil='" & LCase((Len(txtBusyExclude1.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtBusyExclude1.Text) & "</excludedAddress1>" & "<excludedAddress2 xs:nil='" & LCase((Len(txtBusyExclude2.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtBusyExclude2.Text) & "</excludedAddress2>" & "<excludedAddress3 xs:nil='" & LCase((Len(txtBusyExclude3.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtBusyExclude3.Text) & "</excludedAddress3>" & "<forwardToAddress xs:nil='" & LCase((Len(txtBusyForward.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtBusyForward.Text) & "</forwardToAddress></incomingCalls></busy>", sError)
            End If

            If TabPage8.Tag = "x" Then

                Tabs.SelectedIndex = 9 : Application.DoEvents()

				' Same exclusion rule as the busy page, and the greeting choice comes from
				' radUnavail1.
				XsiRequest("PUT", "services/commpilotexpress/unavailable", "<?xml version='1.0' encoding='UTF-8'?><unavailable>" & "<incomingCalls><sendCallsToVoiceMailExceptExcludedAddresses>" & LCase((Len(txtUnavailExclude1.Text & txtUnavailExclude2.Text & txtUnavailExclude3.Text) > 0).ToString) & "</sendCallsToVoiceMailExceptExcludedAddresses>" & "<excludedAddress1 xs:nil='" & LCase((Len(txtUnavailExclude1.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtUnavailExclude1.Text) & "</excludedAddress1>" & "<excludedAddress2 xs:nil='" & LCase((Len(txtUnavailExclude2.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtUnavailExclude2.Text) & "</excludedAddress2>" & "<excludedAddress3 xs:nil='" & LCase((Len(txtUnavailExclude3.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtUnavailExclude3.Text) & "</excludedAddress3>" & "<forwardToAddress xs:nil='" & LCase((Len(txtUnavailForward.Text) = 0).ToString) & "' xmlns:xs='http://www.w3.org/2001/XMLSchema-instance'>" & Trim(txtUnavailForward.Text) & "</forwardToAddress></incomingCalls>" & "<voiceMailGreeting>" & IIf(radUnavail1.Checked, "No Answer", "Unavailable") & "</voiceMailGreeting></unavailable>", sError)
            End If

            ' A password change is tried only when both the old and new boxes have text. With
            ' either box empty, the password part is skipped without any message.
            If Len(txtOldPassword.Text) > 0 And Len(txtNewPassword.Text) > 0 Then
                If txtNewPassword.Text = txtNewPassword2.Text Then
                    Tabs.SelectedIndex = 10 : Application.DoEvents()

                    ' sError may already hold errors from earlier tabs, so it is saved here. An
                    ' unchanged sError after the call is taken to mean that the password request
                    ' added no error.
                    Dim sCheck As String = sError

                    XsiRequest("PUT", "profile/password/portal", "<?xml version='1.0' encoding='UTF-8'?><Portal xmlns='http://schema.broadsoft.com/xsi'>" & "<oldPassword>" & Trim(txtOldPassword.Text) & "</oldPassword>" & "<newPassword>" & Trim(txtNewPassword.Text) & "</newPassword></Portal>", sError)

                    ' Only after that check does the stored configuration password get replaced
                    ' with the EncodeText form. The NewPassword event is then raised, carrying the
                    ' trimmed plain text.
                    If sError = sCheck Then
                        Dim dbP As dbPacket = m_Device.GetProperty("Configuration")
                        dbP("Password") = EncodeText(Trim(txtNewPassword.Text))


                        Dim oP As New dbPacket
                        oP("Event") = "NewPassword"
                        oP("Password") = Trim(txtNewPassword.Text)
                        m_Device.RaiseDeviceEvent(oP)
                    End If
                Else
                    ' When the confirmation differs, a line is appended to sError, with a CRLF in
                    ' front only if sError already holds text, so each message stays on its own
                    ' line.
                    sError &= IIf(Len(sError) > 0, vbCrLf, "") & QT("Invalid password", False, "", "")
                End If
			End If

		End If

        ' Every error gathered from all tabs is reported together in a single PostEventError call.
        If Len(sError) > 0 Then
            m_Device.PostEventError(sError)
        End If

        Me.Close()
        Exit Sub

ErrHand:
        ' The form and method name are added to the text so the logged error shows where it came
        ' from. Resume Next then carries on after the failed statement.
        DealError(Err.Description & "  @  frmFeatures.OK_Click")
        Resume Next

    End Sub

    ''' <summary>
    ''' Nothing is sent and m_DelLoc is left alone, so edits made on any tab are dropped.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        On Error GoTo ErrHand

        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

        Exit Sub

ErrHand:
        DealError(Err.Description & "  @  frmFeatures.Cancel_Click")
        Resume Next

    End Sub

End Class
