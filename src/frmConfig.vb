''' <summary>
''' The configuration dialog of Configure: ConfigControl1 is filled from ConfigTemp when the dialog opens,
''' and OK puts its values back into ConfigTemp. cmbmode and ShowAudio are what the control calls on its
''' parent form.
''' </summary>
Public Class frmConfig
    Inherits Form

    Friend WithEvents ConfigControl1 As New ConfigControl
    Public cmbmode As New ComboBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Text = QT("Configuration")
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(ConfigControl1.Width + 16, ConfigControl1.Height + 48)
        ConfigControl1.Location = New Point(8, 8)
        cmbmode.DropDownStyle = ComboBoxStyle.DropDownList
        cmbmode.SetBounds(8, ConfigControl1.Bottom + 12, 150, 24)
        btnOK.Text = QT("OK")
        btnOK.SetBounds(ClientSize.Width - 168, ConfigControl1.Bottom + 10, 76, 26)
        btnCancel.Text = QT("Cancel")
        btnCancel.SetBounds(ClientSize.Width - 84, ConfigControl1.Bottom + 10, 76, 26)
        Controls.AddRange(New Control() {ConfigControl1, cmbmode, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ' This dialog has no audio page to show or hide.
    Public Sub ShowAudio(bShow As Boolean)
    End Sub

    Private Sub frmConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo Err_
        ' A copy: SetValues writes branding values into it, and Cancel returns ConfigTemp untouched.
        ConfigControl1.SetValues(ConfigTemp.Clone())
        Exit Sub
Err_:
        DealError(Err.Description & " @ frmConfig_Load")
        Resume Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        On Error GoTo Err_
        ConfigTemp = ConfigControl1.GetValues()
        DialogResult = DialogResult.OK
        Exit Sub
Err_:
        DealError(Err.Description & " @ frmConfig.btnOK_Click")
        Resume Next
    End Sub
End Class
