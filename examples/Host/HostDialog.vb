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
        oControl.Location = New Point(8, 8)
        btnOK.Text = "OK"
        Controls.AddRange(New Control() {oControl, cmbmode, btnOK})
        AcceptButton = btnOK
        Fit()
        ' The controls BeginInvoke their area reload from SetValues: that needs a window handle.
        Dim h As IntPtr = Handle
        CObj(oControl).SetValues(oDevice.GetProperty("CONFIGURATION").Clone())
    End Sub

    ' Shown, the control takes the height that what SetValues left visible in it needs (its docked panels
    ' may need more than its designer size), and the dialog fits around it.
    Protected Overrides Sub OnLoad(e As EventArgs)
        Control.PerformLayout()
        For Each c As Control In Control.Controls
            If c.Visible Then Control.Height = Math.Max(Control.Height, c.Bottom)
        Next
        Fit()
        MyBase.OnLoad(e)
    End Sub

    Private Sub Fit()
        ClientSize = New Size(Control.Width + 16, Control.Height + 48)
        cmbmode.SetBounds(8, Control.Bottom + 12, 150, 24)
        btnOK.SetBounds(ClientSize.Width - 84, Control.Bottom + 10, 76, 26)
    End Sub

    Public Sub ShowAudio(bShow As Boolean)
        AudioShown = bShow
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Program.Print(CObj(Control).GetValues())
        Close()
    End Sub
End Class
