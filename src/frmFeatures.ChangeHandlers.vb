' Flags a settings tab page as changed by setting its Tag to "x" whenever a control on that page
' is edited, with one handler per page and grid-specific handlers for pages 2 and 2a. Some
' handlers also keep the form consistent: they keep the two outgoing-match radio buttons opposite,
' relabel the outgoing number from chkAuto, show a mismatch marker for the two password fields,
' and keep a single checked row in the first column of grdOutgoing. Deleted grdAnywhere rows add
' their phone number to m_DelLoc. Every handler sends errors to DealError with the handler's name,
' then resumes at the next statement.
Partial Friend Class frmFeatures
    Inherits System.Windows.Forms.Form

    Public Delegate Sub Delegate_UpdateSettings(sType As String, xResp As UCClient.dbPacket)

    Private Sub Page2a_Changed(sender As Object, e As EventArgs) Handles chkAutoShow.CheckedChanged, chkAuto.CheckedChanged, radOutgoingMatch1.CheckedChanged, radOutgoingMatch2.CheckedChanged
        On Error GoTo Err_

        ' Any of these four controls changing marks TabPage2a as modified.
        TabPage2a.Tag = "x"

        ' Setting the partner button raises this handler again with the partner as sender, and
        ' that pass sets this button to the value it already has, so the exchange stops after one
        ' round.
        If sender Is radOutgoingMatch1 Then
            radOutgoingMatch2.Checked = Not radOutgoingMatch1.Checked
        End If
        If sender Is radOutgoingMatch2 Then
            radOutgoingMatch1.Checked = Not radOutgoingMatch2.Checked
        End If
        If sender Is chkAuto Then
            ' The bracketed phrase follows chkAuto, so a checked box gives "Number to use (when no
            ' match):", with each phrase passed through QT.
            lOutNumber.Text = QT("Number to use") + " (" + QT(IIf(chkAuto.Checked, "when no match", "manual selection")) + "):"
        End If

        ' Keeps normal flow from falling into the error block.
        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page2a_Changed")
        ' After logging, execution carries on at the statement after the failing one rather than
        ' leaving the handler.
        Resume Next
    End Sub
    Private Sub Page3_Changed(sender As Object, e As EventArgs) Handles chkRemote.CheckedChanged, txtRemote.TextChanged
        On Error GoTo Err_

        TabPage3.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page3_Changed")
        Resume Next
    End Sub
    Private Sub Page4_Changed(sender As Object, e As EventArgs) Handles chkDnd.CheckedChanged, chkHideTel.CheckedChanged
        On Error GoTo Err_

        TabPage4.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page4_Changed")
        Resume Next
    End Sub
    Private Sub Page5_Changed(sender As Object, e As EventArgs) Handles txtInBusyForward.TextChanged, txtInNoansForward.TextChanged, txtInAlso.TextChanged, radInBusy1.CheckedChanged, radInBusy2.CheckedChanged, radInNoans1.CheckedChanged, radInNoans2.CheckedChanged
        On Error GoTo Err_

        TabPage5.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page5_Changed")
        Resume Next
    End Sub
    Private Sub Page6_Changed(sender As Object, e As EventArgs) Handles txtOutForward.TextChanged, chkOutEmail.CheckedChanged, txtOutEmail.TextChanged, radOut1.CheckedChanged, radOut2.CheckedChanged
        On Error GoTo Err_

        TabPage6.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page6_Changed")
        Resume Next
    End Sub
    Private Sub Page7_Changed(sender As Object, e As EventArgs) Handles txtBusyForward.TextChanged, txtBusyExclude1.TextChanged, txtBusyExclude2.TextChanged, txtBusyExclude3.TextChanged
        On Error GoTo Err_

        TabPage7.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page7_Changed")
        Resume Next
    End Sub
    Private Sub Page8_Changed(sender As Object, e As EventArgs) Handles txtUnavailForward.TextChanged, txtUnavailExclude1.TextChanged, txtUnavailExclude2.TextChanged, txtUnavailExclude3.TextChanged
        On Error GoTo Err_

        TabPage8.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page8_Changed")
        Resume Next
    End Sub
    ''' <summary>
    ''' Just starting to edit any cell counts as a change to TabPage2, even if the value is left as
    ''' it was.
    ''' </summary>
    Private Sub grdAnywhere_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles grdAnywhere.CellBeginEdit
        On Error GoTo Err_

        TabPage2.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page2_Changed")
        Resume Next
    End Sub
    Private Sub grdAnywhere_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles grdAnywhere.UserDeletingRow
        On Error GoTo Err_

        Dim xNumber As UCClient.dbPacket = e.Row.Tag
        ' A row with no packet in its Tag is deleted without being recorded and without flagging
        ' the page.
        If xNumber Is Nothing Then
            Exit Sub
        End If

        TabPage2.Tag = "x"

        ' Each number is added with a trailing comma, so deleting "100" and then "200" adds
        ' "100,200," to whatever m_DelLoc already holds.
        m_DelLoc &= xNumber.Value("phoneNumber") & ","

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.grdAnywhere_UserDeletingRow")
        Resume Next
    End Sub
    Private Sub txtNewPassword2_TextChanged(sender As Object, e As EventArgs) Handles txtNewPassword.TextChanged, txtNewPassword2.TextChanged
        On Error GoTo Err_

        ' The marker shows only while the two fields differ, so two empty fields count as
        ' matching.
        lblPasswordImg.Visible = txtNewPassword.Text <> txtNewPassword2.Text

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.txtNewPassword_TextChanged")
        Resume Next
    End Sub
    Private Sub Page2_Changed(sender As Object, e As EventArgs) Handles chkAnywhereAll.CheckedChanged
        On Error GoTo Err_

        TabPage2.Tag = "x"

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.Page2_Changed")
        Resume Next
    End Sub

    Private Sub grdOutgoing_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles grdOutgoing.CurrentCellDirtyStateChanged
        On Error GoTo Err_

        ' Acts only on a pending edit in the checkbox column; moving the current cell to column 1
        ' of the same row ends that edit, which commits the tick at once and raises CellEndEdit.
        If grdOutgoing.IsCurrentCellDirty = False Then Exit Sub
        If grdOutgoing.CurrentCell.ColumnIndex <> 0 Then Exit Sub

        grdOutgoing.CurrentCell = grdOutgoing.Item(1, grdOutgoing.CurrentCell.RowIndex)

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.grdOutgoing_CurrentCellDirtyStateChanged")
        Resume Next
    End Sub
    Private Sub grdOutgoing_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdOutgoing.CellEndEdit
        On Error GoTo Err_

        ' Static keeps the flag between calls, so value changes made below that raise events back
        ' into this handler are ignored until it finishes.
        Static bBusy As Boolean = False
        If bBusy Then Exit Sub
        bBusy = True

        Dim bCurrentChecked As Boolean = False

        If grdOutgoing.CurrentCell Is Nothing = False Then
            ' Clears every checked row except the current one, and records whether the current row
            ' itself is checked.
            For i As Integer = 0 To grdOutgoing.RowCount - 1
                If grdOutgoing.Rows(i).Cells(0).Value Then
                    If grdOutgoing.CurrentCell.RowIndex <> i Then
                        grdOutgoing.Rows(i).Cells(0).Value = False
                    Else
                        bCurrentChecked = True
                    End If
                End If
            Next
        End If

        ' If the current row is not checked, or there is no current cell, row 0 gets the check, so
        ' unticking the only checked row 3 moves the check to row 0.
        If bCurrentChecked = False Then
            grdOutgoing.Rows(0).Cells(0).Value = True
        End If

        TabPage2a.Tag = "x"

        bBusy = False

        Exit Sub
Err_:
        DealError(Err.Description + "  @  frmFeatures.grdOutgoing_CellEndEdit")
        Resume Next
    End Sub
End Class
