''' <summary>
''' The host's dialog around a configuration control that GetProperty returns: it sets the control's
''' m_Device, fills it with SetValues and, on OK, prints GetValues. cmbmode and ShowAudio are what the
''' controls call on their parent form.
''' </summary>
Public Class HostDialog
    Inherits Form

    Public ReadOnly Control As Control
    Public cmbmode As New ComboBox
    Public WithEvents btnOK As New Button
    Public AudioShown As Boolean

    Public Sub New(oControl As Control, oDevice As devEquipment.Device)
        Control = oControl
        CObj(oControl).m_Device = oDevice
        Text = "Configuration"
        ClientSize = New Size(oControl.Width + 16, oControl.Height + 48)
        oControl.Location = New Point(8, 8)
        cmbmode.SetBounds(8, oControl.Bottom + 12, 150, 24)
        btnOK.Text = "OK"
        btnOK.SetBounds(ClientSize.Width - 84, oControl.Bottom + 10, 76, 26)
        Controls.AddRange(New Control() {oControl, cmbmode, btnOK})
        AcceptButton = btnOK
        ' The controls BeginInvoke their area reload from SetValues: that needs a window handle.
        Dim h As IntPtr = Handle
        CObj(oControl).SetValues(oDevice.GetProperty("CONFIGURATION").Clone())
    End Sub

    Public Sub ShowAudio(bShow As Boolean)
        AudioShown = bShow
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Program.Print(CObj(Control).GetValues())
        Close()
    End Sub
End Class
