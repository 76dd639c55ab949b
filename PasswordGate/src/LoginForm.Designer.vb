Partial Class LoginForm
    Inherits System.Windows.Forms.Form
    Public HintProvider As System.Windows.Forms.ToolTip
    Public WithEvents ChangeButton As System.Windows.Forms.Button
    Public WithEvents PasswordBox As System.Windows.Forms.TextBox
    Public WithEvents PasswordLabel As System.Windows.Forms.TextBox
    Public WithEvents DismissButton As System.Windows.Forms.Button
    Public WithEvents CurrentPasswordLabel As System.Windows.Forms.TextBox
    Public WithEvents VerifyPasswordBox As System.Windows.Forms.TextBox
    Public WithEvents OkButton As System.Windows.Forms.Button
    Public WithEvents SaveButton As System.Windows.Forms.Button
    Public WithEvents NewPasswordBox As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HintProvider = New System.Windows.Forms.ToolTip(components)
        Me.NewPasswordBox = New System.Windows.Forms.TextBox
        Me.CurrentPasswordLabel = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.TextBox
        Me.ChangeButton = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.VerifyPasswordBox = New System.Windows.Forms.TextBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.DismissButton = New System.Windows.Forms.Button
        Me.PasswordBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'NewPasswordBox
        '
        Me.NewPasswordBox.AcceptsReturn = True
        Me.NewPasswordBox.AutoSize = False
        Me.NewPasswordBox.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.NewPasswordBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NewPasswordBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NewPasswordBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NewPasswordBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NewPasswordBox.Location = New System.Drawing.Point(49, 3)
        Me.NewPasswordBox.MaxLength = 0
        Me.NewPasswordBox.Name = "NewPassword"
        Me.NewPasswordBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NewPasswordBox.Size = New System.Drawing.Size(86, 16)
        Me.NewPasswordBox.TabIndex = 8
        Me.NewPasswordBox.Text = "New Password:"
        Me.NewPasswordBox.Visible = False
        '
        'CurrentPasswordLabel
        '
        Me.CurrentPasswordLabel.AcceptsReturn = True
        Me.CurrentPasswordLabel.AutoSize = False
        Me.CurrentPasswordLabel.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.CurrentPasswordLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CurrentPasswordLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CurrentPasswordLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentPasswordLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CurrentPasswordLabel.Location = New System.Drawing.Point(8, 12)
        Me.CurrentPasswordLabel.MaxLength = 0
        Me.CurrentPasswordLabel.Multiline = True
        Me.CurrentPasswordLabel.Name = "Label2"
        Me.CurrentPasswordLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CurrentPasswordLabel.Size = New System.Drawing.Size(64, 30)
        Me.CurrentPasswordLabel.TabIndex = 7
        Me.CurrentPasswordLabel.Text = "Current Password ?"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AcceptsReturn = True
        Me.PasswordLabel.AutoSize = False
        Me.PasswordLabel.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.PasswordLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PasswordLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PasswordLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PasswordLabel.Location = New System.Drawing.Point(24, 16)
        Me.PasswordLabel.MaxLength = 0
        Me.PasswordLabel.Name = "Label1"
        Me.PasswordLabel.ReadOnly = True
        Me.PasswordLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 20)
        Me.PasswordLabel.TabIndex = 6
        Me.PasswordLabel.Text = "Password:"
        '
        'ChangeButton
        '
        Me.ChangeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChangeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeButton.Location = New System.Drawing.Point(10, 48)
        Me.ChangeButton.Name = "CmdOK2"
        Me.ChangeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeButton.Size = New System.Drawing.Size(76, 28)
        Me.ChangeButton.TabIndex = 5
        Me.ChangeButton.Text = "Change"
        '
        'SaveButton
        '
        Me.SaveButton.BackColor = System.Drawing.SystemColors.Control
        Me.SaveButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SaveButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SaveButton.Location = New System.Drawing.Point(10, 48)
        Me.SaveButton.Name = "SavePassword"
        Me.SaveButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaveButton.Size = New System.Drawing.Size(76, 28)
        Me.SaveButton.TabIndex = 4
        Me.SaveButton.Text = "Save"
        Me.SaveButton.Visible = False
        '
        'VerifyPasswordBox
        '
        Me.VerifyPasswordBox.AcceptsReturn = True
        Me.VerifyPasswordBox.AutoSize = False
        Me.VerifyPasswordBox.BackColor = System.Drawing.SystemColors.Window
        Me.VerifyPasswordBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VerifyPasswordBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VerifyPasswordBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VerifyPasswordBox.Location = New System.Drawing.Point(20, 21)
        Me.VerifyPasswordBox.MaxLength = 0
        Me.VerifyPasswordBox.Name = "VerifyPassword"
        Me.VerifyPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.VerifyPasswordBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VerifyPasswordBox.Size = New System.Drawing.Size(146, 23)
        Me.VerifyPasswordBox.TabIndex = 3
        Me.VerifyPasswordBox.Text = ""
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Location = New System.Drawing.Point(8, 48)
        Me.OkButton.Name = "CmdOK"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(76, 28)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        '
        'DismissButton
        '
        Me.DismissButton.BackColor = System.Drawing.SystemColors.Control
        Me.DismissButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DismissButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DismissButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DismissButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DismissButton.Location = New System.Drawing.Point(100, 48)
        Me.DismissButton.Name = "CmdCancel"
        Me.DismissButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DismissButton.Size = New System.Drawing.Size(76, 28)
        Me.DismissButton.TabIndex = 2
        Me.DismissButton.Text = "Cancel"
        '
        'PasswordBox
        '
        Me.PasswordBox.AcceptsReturn = True
        Me.PasswordBox.AutoSize = False
        Me.PasswordBox.BackColor = System.Drawing.SystemColors.Window
        Me.PasswordBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PasswordBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PasswordBox.Location = New System.Drawing.Point(88, 21)
        Me.PasswordBox.MaxLength = 0
        Me.PasswordBox.Name = "Password"
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PasswordBox.Size = New System.Drawing.Size(86, 23)
        Me.PasswordBox.TabIndex = 0
        Me.PasswordBox.Text = ""
        '
        'LoginForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.DismissButton
        Me.ClientSize = New System.Drawing.Size(185, 83)
        Me.ControlBox = False
        Me.Controls.Add(Me.NewPasswordBox)
        Me.Controls.Add(Me.CurrentPasswordLabel)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.VerifyPasswordBox)
        Me.Controls.Add(Me.PasswordBox)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.DismissButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(189, 232)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Login"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
