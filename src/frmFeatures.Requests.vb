' Loads and saves telephony feature settings over HTTP and shows the replies in the features form.
' GetRequest, DeleteRequest and XsiRequest build an HttpWebRequest from m_url plus a relative
' path, follow one 302 redirect by hand, read the body and parse it with UCDatabase.StringToPacket
' into a dbPacket. UpdateSettings takes such a packet and a key naming the feature, moves onto the
' UI thread, fills the matching controls and adds that feature's tab page. Page1_Changed marks the
' first tab as edited through its Tag, and UpdateSettings clears those marks in its closing block.
' Errors go to DealError, and execution resumes at the next statement.
Imports System.Net

Partial Friend Class frmFeatures
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the controls for the feature named by sType from a reply packet; an unknown sType does
    ''' nothing. Most cases end with Exit Sub, so the closing block after End Select runs only for
    ''' "Unavailable", and for "CallingLineIDDeliveryBlocking" when m_Availablility is false.
    ''' </summary>
    Public Sub UpdateSettings(sType As String, xResp As UCClient.dbPacket)
        On Error GoTo LocalError
        If Me.InvokeRequired Then
            ' Calls from a worker thread are queued onto the form's thread with BeginInvoke and
            ' return at once, so the controls are filled later and only on the UI thread.
            Me.BeginInvoke(New Delegate_UpdateSettings(AddressOf UpdateSettings), sType, xResp)
            Exit Sub
        End If

        Select Case sType

            Case "ForwardAll"
                ' An invalid reply disables the controls, but the values below are still written,
                ' so they show whatever the packet holds.
                If xResp.Valid = False Then
                    Me.chkForwardAll.Enabled = False
                    Me.txtForwardAll.Enabled = False
                End If
                Me.chkForwardAll.Checked = IsTrue(xResp.Value("active"))
                Me.txtForwardAll.Text = xResp.Value("forwardToPhoneNumber")
                Exit Sub

            Case "ForwardBusy"
                If xResp.Valid = False Then
                    Me.chkForwardBusy.Enabled = False
                    Me.txtForwardBusy.Enabled = False
                End If
                Me.chkForwardBusy.Checked = IsTrue(xResp.Value("active"))
                Me.txtForwardBusy.Text = xResp.Value("forwardToPhoneNumber")
                Exit Sub

            Case "ForwardNoAns"
                If xResp.Valid = False Then
                    Me.chkForwardNoAns.Enabled = False
                    Me.txtForwardNoAns.Enabled = False
                End If
                Me.chkForwardNoAns.Checked = IsTrue(xResp.Value("active"))
                Me.txtForwardNoAns.Text = xResp.Value("forwardToPhoneNumber")
                Me.txtForwardNoAnsRings.Text = xResp.Value("numberOfRings")
                Exit Sub

            Case "ForwardUnavail"
                If xResp.Valid = False Then
                    Me.chkForwardUnavail.Enabled = False
                    Me.txtForwardUnavail.Enabled = False
                End If
                Me.chkForwardUnavail.Checked = IsTrue(xResp.Value("active"))
                Me.txtForwardUnavail.Text = xResp.Value("forwardToPhoneNumber")
                Exit Sub

            Case "Anywhere"
                Me.chkAnywhereAll.Checked = IsTrue(xResp.Value("alertAllLocationsForClickToDialCalls"))

                Me.grdAnywhere.Rows.Clear()
                For Each X As UCClient.dbPacket In xResp.SubPacket("locations").SubPackets
                    Me.grdAnywhere.Rows.Add(X.Value("phoneNumber"), IsTrue(X.Value("active")), IsTrue(X.Value("useDiversionInhibitor")), IsTrue(X.Value("answerConfirmationRequired")), IsTrue(X.Value("broadworksCallControl")), X.Value("description"))
                    ' Tags the row before the last one, which is the row just added when the grid
                    ' keeps its blank new-row entry at the end, so the source packet stays with
                    ' its row.
                    Me.grdAnywhere.Rows(Me.grdAnywhere.RowCount - 2).Tag = X   'EXTERNAL, ACTIVE, INHIBITED, CONFIRM, DESC Packet
                Next
                ' InStr returns 0 when the text is absent, so the tab is added only for a valid
                ' reply whose summary does not say the service is unassigned.
                If xResp.Valid And InStr(xResp.Value("summaryEnglish"), "Service is not assigned") = 0 Then
                    Me.Tabs.TabPages.Add(TabPage2)
                End If
                Exit Sub

            Case "OutgoingAs"
                Dim xSub As UCClient.dbPacket = xResp.SubPacket("Configuration")

                ' Setting True first means a False value from the packet is still a change, so
                ' CheckedChanged handlers for chkAuto run either way.
                Me.chkAuto.Checked = True               '**force update if otherwise
                Me.chkAuto.Checked = IsTrue(xSub.Value("Enabled"))
                Me.chkAutoShow.Checked = IsTrue(xSub.Value("Show"))

                ' Any Match value other than "NEAREST" (case-insensitive), including an empty one,
                ' selects the first radio button.
                Me.radOutgoingMatch2.Checked = UCase(xSub.Value("Match")) = "NEAREST"
                If Me.radOutgoingMatch2.Checked = False Then Me.radOutgoingMatch1.Checked = True

                Dim sNoMatch As String
                ' Picks the name whose row is checked. With auto on, NoMatchId is used. Otherwise
                ' the call-center DNIS name is used when outgoing calls go as the call center, and
                ' an empty name otherwise. Example: NoMatchId "sales" becomes "SALES".
                If Me.chkAuto.Checked = True Then
                    sNoMatch = UCase(xSub.Value("NoMatchId"))
                Else
                    If IsTrue(xResp.Value("makeOutgoingCallsAsCallCenter")) Then
                        sNoMatch = UCase(xResp.Value("outgoingCallDNIS\Name"))
                    Else
                        sNoMatch = ""
                    End If
                End If

                Dim sDefault As String = QT("Default")
                Me.grdOutgoing.Rows.Clear()
                ' The "<Default>" row is checked only when no name was chosen.
                Dim bCheck As Boolean = Len(sNoMatch) = 0
                Me.grdOutgoing.Rows.Add(bCheck, "<" & sDefault & ">", "<" & sDefault & ">", "<" & sDefault & ">", "<" & sDefault & ">")
                For Each X As UCClient.dbPacket In xResp.SubPacket("Locations").SubPackets
                    ' Locations without a phone number get no row.
                    If Len(X.Value("phoneNumber")) = 0 Then Continue For
                    ' Case-insensitive match: with sNoMatch "SALES", a location named "Sales" is
                    ' checked and the default row is not.
                    bCheck = UCase(X.Value("Name")) = sNoMatch
                    Me.grdOutgoing.Rows.Add(bCheck, X.Value("phoneNumber"), X.Value("Name"), X.Value("Area") & " " & X.Value("AreaName"), X.Value("CallCenter"))
                Next

                If m_Device.HasService("CallCenter") Then
                    Me.Tabs.TabPages.Add(TabPage2a)
                End If
                Exit Sub

            Case "RemoteOffice"
                Me.chkRemote.Checked = IsTrue(xResp.Value("active"))
                Me.txtRemote.Text = xResp.Value("remoteOfficeNumber")
                If xResp.Valid Then Me.Tabs.TabPages.Add(TabPage3)
                Exit Sub

            Case "Dnd"
                If xResp.Valid = False Then Me.chkDnd.Enabled = False
                Me.chkDnd.Checked = IsTrue(xResp.Value("active"))
                Exit Sub

            Case "CallingLineIDDeliveryBlocking"
                If xResp.Valid = False Then Me.chkHideTel.Enabled = False
                Me.chkHideTel.Checked = IsTrue(xResp.Value("active"))
                Me.Tabs.TabPages.Add(TabPage4)

                ' When m_Availablility is false, execution leaves the Select here and runs the
                ' closing block.
                If Me.m_Availablility Then Exit Sub

            Case "InOffice"
                Me.txtInAlso.Text = xResp.Value("AdditionalPhoneNumberToRing")

                Me.txtInBusyForward.Text = xResp.Value("BusySetting\ForwardingAddress")
                Me.txtInNoansForward.Text = xResp.Value("NoAnswerSetting\ForwardingAddress")

                Me.radInBusy1.Checked = UCase(xResp.Value("BusySetting\Action")) = "TRANSFER TO VOICE MAIL"
                ' The first = assigns and the second compares, so radInBusy2 is checked exactly
                ' when radInBusy1 is not, and the pair stays exclusive.
                Me.radInBusy2.Checked = Me.radInBusy1.Checked = False

                Me.radInNoans1.Checked = UCase(xResp.Value("NoAnswerSetting\Action")) = "TRANSFER TO VOICE MAIL"
                Me.radInNoans2.Checked = Me.radInNoans1.Checked = False
                If xResp.Valid Then Me.Tabs.TabPages.Add(TabPage5)
                Exit Sub

            Case "OutOfOffice"

                Me.radOut1.Checked = UCase(xResp.Value("IncomingCalls\Action")) = "TRANSFER TO VOICE MAIL"
                Me.radOut2.Checked = Me.radOut1.Checked = False
                Me.chkOutEmail.Checked = IsTrue(xResp.Value("IncomingCallNotify\SendEmail"))
                Me.txtOutForward.Text = xResp.Value("IncomingCalls\ForwardingAddress")
                Me.chkOutEmail.Checked = IsTrue(xResp.Value("IncomingCallNotify\SendEmail"))
                Me.txtOutEmail.Text = xResp.Value("IncomingCallNotify\EmailAddress")
                If xResp.Valid Then Me.Tabs.TabPages.Add(TabPage6)
                Exit Sub

            Case "Busy"
                Me.txtBusyExclude1.Text = xResp.Value("IncomingCalls\ExcludedAddress1")
                Me.txtBusyExclude2.Text = xResp.Value("IncomingCalls\ExcludedAddress2")
                Me.txtBusyExclude3.Text = xResp.Value("IncomingCalls\ExcludedAddress3")
                Me.txtBusyForward.Text = xResp.Value("IncomingCalls\ForwardToAddress")
                If xResp.Valid Then Me.Tabs.TabPages.Add(TabPage7)
                Exit Sub

            Case "Unavailable"
                Me.txtUnavailExclude1.Text = xResp.Value("IncomingCalls\ExcludedAddress1")
                Me.txtUnavailExclude2.Text = xResp.Value("IncomingCalls\ExcludedAddress2")
                Me.txtUnavailExclude3.Text = xResp.Value("IncomingCalls\ExcludedAddress3")

                ' Any greeting other than "NO ANSWER" selects the second option.
                Me.radUnavail1.Checked = UCase(xResp.Value("VoiceMailGreeting")) = "NO ANSWER"
                Me.radUnavail2.Checked = Me.radUnavail1.Checked = False

                Me.txtUnavailForward.Text = xResp.Value("IncomingCalls\ForwardToAddress")
                ' This case has no Exit Sub, so it goes on to the closing block.
                If xResp.Valid Then Me.Tabs.TabPages.Add(TabPage8)
            Case "Password"
                Me.Tabs.TabPages.Add(TabPage9)
                Exit Sub
            Case Else
                Exit Sub
        End Select

        ' The Tabs control is enabled only here in this code. Tags for pages 1 to 8 are cleared
        ' because filling the controls above also raises change handlers such as Page1_Changed,
        ' which set the edited mark.
        Me.Tabs.Enabled = True
        Me.TabPage1.Tag = ""
        Me.TabPage2.Tag = ""
        Me.TabPage2a.Tag = ""
        Me.TabPage3.Tag = ""
        Me.TabPage4.Tag = ""
        Me.TabPage5.Tag = ""
        Me.TabPage6.Tag = ""
        Me.TabPage7.Tag = ""
        Me.TabPage8.Tag = ""

        Exit Sub
LocalError:
        DealError(Err.Description & "  @  frmFeatures.UpdateSettings")
        ' Resume Next continues with the statement after the one that failed, so one missing field
        ' does not stop the rest from being filled.
        Resume Next
    End Sub

    ''' <summary>
    ''' Sends a GET for sReq relative to m_url and returns the parsed reply. If the request throws,
    ''' the error handler resumes with myResp still Nothing, and the next check returns an empty
    ''' packet.
    ''' </summary>
    Public Function GetRequest(sReq As String) As UCClient.dbPacket
        On Error GoTo LocalError
        Dim myReq As HttpWebRequest = HttpWebRequest.Create(m_url & sReq)
        myReq.Method = "GET"
        myReq.Credentials = m_cred
        myReq.AllowAutoRedirect = False

        Dim myResp As HttpWebResponse = myReq.GetResponse
        If myResp Is Nothing Then Return New UCClient.dbPacket
        ' Auto-redirect is off, so a 302 is followed once by hand to its Location with the
        ' credentials set again. A second redirect is not followed.
        If myResp.StatusCode = HttpStatusCode.Found Then
            myResp.Close()
            myReq = HttpWebRequest.Create(myResp.Headers("Location"))
            myReq.Method = "GET"
            myReq.Credentials = m_cred
            myResp = myReq.GetResponse
        End If
        Dim stream As System.IO.Stream: stream = myResp.GetResponseStream
        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding(0)
        ' GetEncoding(0) is the system ANSI code page. When that is 1252 it is swapped for
        ' ISO-8859-1, which maps every byte to one character, so no byte of the body is lost.
        If encode.CodePage = 1252 Then encode = System.Text.Encoding.GetEncoding(28591)     '  default, UTF8=65001    28591=ISO8859-1WS
        Dim readStream As IO.StreamReader: readStream = New IO.StreamReader(stream, encode)
        Dim sResult As String = readStream.ReadToEnd
        readStream.Close()
        stream.Close()
        myResp.Close()
        Return UCClient.UCDatabase.StringToPacket(sResult)

        Exit Function
LocalError:
        DealError(Err.Description & "  @  frmFeatures.GetRequest")
        Resume Next
    End Function

    ''' <summary>
    ''' General request for any HTTP method. It can skip disabled services, sends Basic credentials
    ''' up front, sends sXml as the body for PUT and POST, and appends the server's summary to sErr
    ''' on HTTP errors.
    ''' </summary>
    Public Function XsiRequest(sMethod As String, sReq As String, sXml As String, Optional ByRef sErr As String = "") As UCClient.dbPacket
        On Error GoTo LocalError
        Dim myResp As HttpWebResponse
        Dim encode As System.Text.Encoding
        Dim sTemp As String
        ' ASCII encoding turns any non-ASCII character in sXml into '?'.
        Dim bData() As Byte = System.Text.Encoding.ASCII.GetBytes(sXml)

        ' An empty path skips the service checks. A GET under "CommPilotExpress/" is gated by that
        ' service's flag. A GET for a single name without "/" is gated by the flag of that name.
        ' Both use "0" when the key is absent, and no gating happens while m_services is Nothing.
        If Len(sReq) = 0 Then
        ElseIf sMethod = "GET" And InStr(sReq, "CommPilotExpress/") > 0 Then       'Is Outlook Add-In Feature Disabled?
            If m_services IsNot Nothing AndAlso IsFalse(m_services.Value("CommPilotExpress", "0")) Then
                Return New UCClient.dbPacket
            End If
        ElseIf sMethod = "GET" And InStr(sReq, "/") = 0 Then       'Is Services Datapacket disabled?
            If m_services IsNot Nothing AndAlso IsFalse(m_services.Value(sReq, "0")) Then
                Return New UCClient.dbPacket
            End If
        End If

        Dim myReq As HttpWebRequest = HttpWebRequest.Create(m_url & sReq)
        myReq.Proxy = HttpWebRequest.GetSystemWebProxy()
        myReq.Proxy.Credentials = CredentialCache.DefaultCredentials
        myReq.Method = sMethod
        myReq.Credentials = m_cred
        myReq.AllowAutoRedirect = False

        ' The Authorization header sends the Basic credentials with the first request instead of
        ' waiting for a challenge.
        myReq.Headers("Authorization") = "Basic " & m_creds
        myReq.ContentLength = bData.Length
        If sMethod = "PUT" Or sMethod = "POST" Then
            Dim newStream As IO.Stream: newStream = myReq.GetRequestStream()
            newStream.Write(bData, 0, bData.Length)
            newStream.Close()
        End If

        myReq.KeepAlive = True
        ' Uses the wrapper below, so 4xx and 5xx replies come back as responses whose bodies can
        ' be read, instead of jumping to the error handler.
        myResp = GetResponse(myReq)
        If myResp Is Nothing Then Return New UCClient.dbPacket
        If myResp.StatusCode = HttpStatusCode.Found Then
            myResp.Close()
            myReq = HttpWebRequest.Create(myResp.Headers("Location"))
            myReq.Method = sMethod
            myReq.Credentials = m_cred

            myReq.Proxy = HttpWebRequest.GetSystemWebProxy()
            myReq.Proxy.Credentials = CredentialCache.DefaultCredentials
            ' A redirected PUT or POST writes the same body again to the new request.
            If sMethod = "PUT" Or sMethod = "POST" Then
                Dim newStream As IO.Stream: newStream = myReq.GetRequestStream()
                newStream.Write(bData, 0, bData.Length)
                newStream.Close()
            End If
            myResp = GetResponse(myReq)
        End If

        Dim stream As System.IO.Stream: stream = myResp.GetResponseStream
        encode = System.Text.Encoding.GetEncoding(0)
        If encode.CodePage = 1252 Then encode = System.Text.Encoding.GetEncoding(28591)     '  default, UTF8=65001    28591=ISO8859-1WS
        Dim readStream As IO.StreamReader: readStream = New IO.StreamReader(stream, encode)
        sTemp = readStream.ReadToEnd
        readStream.Close()
        stream.Close()

        Dim xResp As UCClient.dbPacket = UCClient.UCDatabase.StringToPacket(sTemp)

        ' sErr is ByRef and grows: with sErr "A" and summary "B", it becomes "A" & vbCrLf & "B",
        ' so one caller can collect errors across several requests.
        If myResp.StatusCode >= 400 Then
            sErr &= IIf(Len(sErr) > 0, vbCrLf, "") & xResp.Value("summary")
        End If
        myResp.Close()
        Return xResp

        Exit Function
LocalError:
        DealError(Err.Description & "  @  frmFeatures.XsiRequest")
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the response even for HTTP error statuses, since a WebException carries it. Failures
    ''' without a response, and any other exception, give Nothing, which callers turn into an empty
    ''' packet.
    ''' </summary>
    Public Function GetResponse(wreq As HttpWebRequest) As HttpWebResponse
        Try
            Return wreq.GetResponse
        Catch ex As System.Net.WebException
            Return ex.Response
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same flow as GetRequest, with DELETE used for both the first request and the followed
    ''' redirect.
    ''' </summary>
    Public Function DeleteRequest(sReq As String) As UCClient.dbPacket
        On Error GoTo LocalError
        Dim myReq As HttpWebRequest = HttpWebRequest.Create(m_url & sReq)
        myReq.Method = "DELETE"
        myReq.Credentials = m_cred
        myReq.AllowAutoRedirect = False

        Dim myResp As HttpWebResponse = myReq.GetResponse
        If myResp Is Nothing Then Return New UCClient.dbPacket
        If myResp.StatusCode = HttpStatusCode.Found Then
            myResp.Close()
            myReq = HttpWebRequest.Create(myResp.Headers("Location"))
            myReq.Method = "DELETE"
            myReq.Credentials = m_cred
            myResp = myReq.GetResponse
        End If
        Dim stream As System.IO.Stream: stream = myResp.GetResponseStream
        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding(0)
        If encode.CodePage = 1252 Then encode = System.Text.Encoding.GetEncoding(28591)     '  default, UTF8=65001    28591=ISO8859-1WS
        Dim readStream As IO.StreamReader: readStream = New IO.StreamReader(stream, encode)
        Dim sResult As String = readStream.ReadToEnd
        readStream.Close()
        stream.Close()
        myResp.Close()
        Return UCClient.UCDatabase.StringToPacket(sResult)

        Exit Function
LocalError:
        DealError(Err.Description & "  @  frmFeatures.DeleteRequest")
        Resume Next
    End Function

    Private Sub Page1_Changed(sender As Object, e As System.EventArgs) Handles txtForwardUnavail.TextChanged, chkForwardNoAns.CheckedChanged, _
            txtForwardNoAns.TextChanged, chkForwardBusy.CheckedChanged, txtForwardBusy.TextChanged, chkForwardAll.CheckedChanged, _
            txtForwardAll.TextChanged, chkForwardUnavail.CheckedChanged, txtForwardNoAnsRings.TextChanged
        On Error GoTo LocalError

        ' A non-empty Tag marks the call-forwarding page as edited. UpdateSettings resets it to ""
        ' in its closing block.
        Me.TabPage1.Tag = "x"

        Exit Sub
LocalError:
        DealError(Err.Description & "  @  frmFeatures.Page1_Changed")
        Resume Next
    End Sub

End Class
