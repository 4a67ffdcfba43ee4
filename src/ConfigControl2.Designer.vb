<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigControl2
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
            m_Quit = True
        End Try
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtDevice = New System.Windows.Forms.TextBox()
        Me.ELabel = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.PLabel = New System.Windows.Forms.Label()
        Me.locArea = New System.Windows.Forms.ComboBox()
        Me.lLocArea = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.locCountry = New System.Windows.Forms.ComboBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cmbDirectoryMode = New System.Windows.Forms.ComboBox()
        Me.lDirectoryMode = New System.Windows.Forms.Label()
        Me.pnlLocation = New System.Windows.Forms.Panel()
        Me.cmbServer = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlBasic = New System.Windows.Forms.Panel()
        Me.chkSoftphone = New System.Windows.Forms.CheckBox()
        Me.linkForgotten = New System.Windows.Forms.LinkLabel()
        Me.pnlServer = New System.Windows.Forms.Panel()
        Me.pnlMethod = New System.Windows.Forms.Panel()
        Me.cmbMethod = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlLocation.SuspendLayout()
        Me.pnlBasic.SuspendLayout()
        Me.pnlServer.SuspendLayout()
        Me.pnlMethod.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDevice
        '
        Me.txtDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDevice.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtDevice.Location = New System.Drawing.Point(115, 6)
        Me.txtDevice.Name = "txtDevice"
        Me.txtDevice.Size = New System.Drawing.Size(256, 23)
        Me.txtDevice.TabIndex = 3
        '
        'ELabel
        '
        Me.ELabel.AutoSize = True
        Me.ELabel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ELabel.Location = New System.Drawing.Point(1, 9)
        Me.ELabel.Name = "ELabel"
        Me.ELabel.Size = New System.Drawing.Size(63, 15)
        Me.ELabel.TabIndex = 2
        Me.ELabel.Text = "&Username:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtPassword.Location = New System.Drawing.Point(115, 35)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(256, 23)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'PLabel
        '
        Me.PLabel.AutoSize = True
        Me.PLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.PLabel.Location = New System.Drawing.Point(1, 38)
        Me.PLabel.Name = "PLabel"
        Me.PLabel.Size = New System.Drawing.Size(60, 15)
        Me.PLabel.TabIndex = 4
        Me.PLabel.Text = "&Password:"
        '
        'locArea
        '
        Me.locArea.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.locArea.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.locArea.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.locArea.FormattingEnabled = True
        Me.locArea.Location = New System.Drawing.Point(115, 69)
        Me.locArea.Name = "locArea"
        Me.locArea.Size = New System.Drawing.Size(256, 23)
        Me.locArea.TabIndex = 11
        '
        'lLocArea
        '
        Me.lLocArea.AutoSize = True
        Me.lLocArea.Location = New System.Drawing.Point(1, 69)
        Me.lLocArea.Name = "lLocArea"
        Me.lLocArea.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lLocArea.Size = New System.Drawing.Size(63, 18)
        Me.lLocArea.TabIndex = 10
        Me.lLocArea.Text = "&Area code:"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label50.Location = New System.Drawing.Point(1, 13)
        Me.Label50.Name = "Label50"
        Me.Label50.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label50.Size = New System.Drawing.Size(111, 18)
        Me.Label50.TabIndex = 57
        Me.Label50.Text = "Select your location"
        '
        'Label47
        '
        Me.Label47.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label47.BackColor = System.Drawing.Color.Silver
        Me.Label47.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label47.Location = New System.Drawing.Point(0, 6)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(371, 1)
        Me.Label47.TabIndex = 52
        '
        'locCountry
        '
        Me.locCountry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.locCountry.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.locCountry.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.locCountry.FormattingEnabled = True
        Me.locCountry.Location = New System.Drawing.Point(115, 41)
        Me.locCountry.Name = "locCountry"
        Me.locCountry.Size = New System.Drawing.Size(256, 23)
        Me.locCountry.TabIndex = 9
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(1, 41)
        Me.Label49.Name = "Label49"
        Me.Label49.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label49.Size = New System.Drawing.Size(53, 18)
        Me.Label49.TabIndex = 8
        Me.Label49.Text = "&Country:"
        '
        'cmbDirectoryMode
        '
        Me.cmbDirectoryMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDirectoryMode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbDirectoryMode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDirectoryMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDirectoryMode.FormattingEnabled = True
        Me.cmbDirectoryMode.Location = New System.Drawing.Point(115, 64)
        Me.cmbDirectoryMode.Name = "cmbDirectoryMode"
        Me.cmbDirectoryMode.Size = New System.Drawing.Size(256, 23)
        Me.cmbDirectoryMode.TabIndex = 7
        '
        'lDirectoryMode
        '
        Me.lDirectoryMode.AutoSize = True
        Me.lDirectoryMode.Location = New System.Drawing.Point(1, 64)
        Me.lDirectoryMode.Name = "lDirectoryMode"
        Me.lDirectoryMode.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lDirectoryMode.Size = New System.Drawing.Size(92, 18)
        Me.lDirectoryMode.TabIndex = 6
        Me.lDirectoryMode.Text = "&Directory mode:"
        '
        'pnlLocation
        '
        Me.pnlLocation.Controls.Add(Me.Label50)
        Me.pnlLocation.Controls.Add(Me.lLocArea)
        Me.pnlLocation.Controls.Add(Me.Label47)
        Me.pnlLocation.Controls.Add(Me.locCountry)
        Me.pnlLocation.Controls.Add(Me.locArea)
        Me.pnlLocation.Controls.Add(Me.Label49)
        Me.pnlLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLocation.Location = New System.Drawing.Point(0, 189)
        Me.pnlLocation.Name = "pnlLocation"
        Me.pnlLocation.Size = New System.Drawing.Size(372, 96)
        Me.pnlLocation.TabIndex = 131
        '
        'cmbServer
        '
        Me.cmbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbServer.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbServer.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbServer.FormattingEnabled = True
        Me.cmbServer.Location = New System.Drawing.Point(114, 7)
        Me.cmbServer.Name = "cmbServer"
        Me.cmbServer.Size = New System.Drawing.Size(257, 23)
        Me.cmbServer.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(-1, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(42, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Server:"
        '
        'pnlBasic
        '
        Me.pnlBasic.Controls.Add(Me.chkSoftphone)
        Me.pnlBasic.Controls.Add(Me.cmbDirectoryMode)
        Me.pnlBasic.Controls.Add(Me.ELabel)
        Me.pnlBasic.Controls.Add(Me.txtDevice)
        Me.pnlBasic.Controls.Add(Me.lDirectoryMode)
        Me.pnlBasic.Controls.Add(Me.PLabel)
        Me.pnlBasic.Controls.Add(Me.txtPassword)
        Me.pnlBasic.Controls.Add(Me.linkForgotten)
        Me.pnlBasic.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBasic.Location = New System.Drawing.Point(0, 72)
        Me.pnlBasic.Name = "pnlBasic"
        Me.pnlBasic.Size = New System.Drawing.Size(372, 117)
        Me.pnlBasic.TabIndex = 132
        '
        'chkSoftphone
        '
        Me.chkSoftphone.AutoSize = True
        Me.chkSoftphone.Location = New System.Drawing.Point(115, 93)
        Me.chkSoftphone.Name = "chkSoftphone"
        Me.chkSoftphone.Size = New System.Drawing.Size(102, 19)
        Me.chkSoftphone.TabIndex = 8
        Me.chkSoftphone.Text = "Use s&oftphone"
        Me.chkSoftphone.UseVisualStyleBackColor = True
        '
        'linkForgotten
        '
        Me.linkForgotten.ActiveLinkColor = System.Drawing.Color.Blue
        Me.linkForgotten.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkForgotten.Location = New System.Drawing.Point(115, 94)
        Me.linkForgotten.Name = "linkForgotten"
        Me.linkForgotten.Size = New System.Drawing.Size(254, 19)
        Me.linkForgotten.TabIndex = 134
        Me.linkForgotten.TabStop = True
        Me.linkForgotten.Text = "Forgot password"
        Me.linkForgotten.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.linkForgotten.Visible = False
        Me.linkForgotten.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'pnlServer
        '
        Me.pnlServer.Controls.Add(Me.cmbServer)
        Me.pnlServer.Controls.Add(Me.Label1)
        Me.pnlServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlServer.Location = New System.Drawing.Point(0, 36)
        Me.pnlServer.Name = "pnlServer"
        Me.pnlServer.Size = New System.Drawing.Size(372, 36)
        Me.pnlServer.TabIndex = 133
        '
        'pnlMethod
        '
        Me.pnlMethod.Controls.Add(Me.cmbMethod)
        Me.pnlMethod.Controls.Add(Me.Label2)
        Me.pnlMethod.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMethod.Location = New System.Drawing.Point(0, 0)
        Me.pnlMethod.Name = "pnlMethod"
        Me.pnlMethod.Size = New System.Drawing.Size(372, 36)
        Me.pnlMethod.TabIndex = 134
        '
        'cmbMethod
        '
        Me.cmbMethod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMethod.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbMethod.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMethod.FormattingEnabled = True
        Me.cmbMethod.Location = New System.Drawing.Point(114, 7)
        Me.cmbMethod.Name = "cmbMethod"
        Me.cmbMethod.Size = New System.Drawing.Size(257, 23)
        Me.cmbMethod.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(-1, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(52, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "&Method:"
        '
        'ConfigControl2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlLocation)
        Me.Controls.Add(Me.pnlBasic)
        Me.Controls.Add(Me.pnlServer)
        Me.Controls.Add(Me.pnlMethod)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Name = "ConfigControl2"
        Me.Size = New System.Drawing.Size(372, 256)
        Me.pnlLocation.ResumeLayout(False)
        Me.pnlLocation.PerformLayout()
        Me.pnlBasic.ResumeLayout(False)
        Me.pnlBasic.PerformLayout()
        Me.pnlServer.ResumeLayout(False)
        Me.pnlServer.PerformLayout()
        Me.pnlMethod.ResumeLayout(False)
        Me.pnlMethod.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDevice As System.Windows.Forms.TextBox
    Friend WithEvents ELabel As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents PLabel As System.Windows.Forms.Label
    Friend WithEvents locArea As System.Windows.Forms.ComboBox
    Friend WithEvents lLocArea As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents locCountry As System.Windows.Forms.ComboBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents cmbDirectoryMode As System.Windows.Forms.ComboBox
    Friend WithEvents lDirectoryMode As System.Windows.Forms.Label
    Friend WithEvents pnlLocation As System.Windows.Forms.Panel
    Friend WithEvents cmbServer As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlBasic As System.Windows.Forms.Panel
    Friend WithEvents pnlServer As System.Windows.Forms.Panel
    Friend WithEvents chkSoftphone As System.Windows.Forms.CheckBox
    Friend WithEvents linkForgotten As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlMethod As System.Windows.Forms.Panel
    Friend WithEvents cmbMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
