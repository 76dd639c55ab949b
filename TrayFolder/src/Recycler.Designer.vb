Partial Class Recycler
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents NewPassword As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.TextBox
	Public WithEvents CmdOK2 As System.Windows.Forms.Button
	Public WithEvents SavePassword As System.Windows.Forms.Button
	Public WithEvents VerifyPassword As System.Windows.Forms.TextBox
	Public WithEvents CmdOK As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents Password As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.NewPassword = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.TextBox
		Me.CmdOK2 = New System.Windows.Forms.Button
		Me.SavePassword = New System.Windows.Forms.Button
		Me.VerifyPassword = New System.Windows.Forms.TextBox
		Me.CmdOK = New System.Windows.Forms.Button
		Me.CmdCancel = New System.Windows.Forms.Button
		Me.Password = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		Me.NewPassword.AcceptsReturn = True
		Me.NewPassword.AutoSize = False
		Me.NewPassword.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
		Me.NewPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.NewPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NewPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.NewPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NewPassword.Location = New System.Drawing.Point(49, 3)
		Me.NewPassword.MaxLength = 0
		Me.NewPassword.Name = "NewPassword"
		Me.NewPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NewPassword.Size = New System.Drawing.Size(86, 16)
		Me.NewPassword.TabIndex = 8
		Me.NewPassword.Text = "New Password:"
		Me.NewPassword.Visible = False
		Me.Label2.AcceptsReturn = True
		Me.Label2.AutoSize = False
		Me.Label2.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label2.Location = New System.Drawing.Point(8, 12)
		Me.Label2.MaxLength = 0
		Me.Label2.Multiline = True
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(64, 30)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "Current Password ?"
		Me.Label1.AcceptsReturn = True
		Me.Label1.AutoSize = False
		Me.Label1.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.Location = New System.Drawing.Point(24, 16)
		Me.Label1.MaxLength = 0
		Me.Label1.Name = "Label1"
		Me.Label1.ReadOnly = True
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(57, 20)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Password:"
		Me.CmdOK2.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOK2.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOK2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdOK2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdOK2.Location = New System.Drawing.Point(10, 48)
		Me.CmdOK2.Name = "CmdOK2"
		Me.CmdOK2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdOK2.Size = New System.Drawing.Size(76, 28)
		Me.CmdOK2.TabIndex = 5
		Me.CmdOK2.Text = "Change"
		Me.SavePassword.BackColor = System.Drawing.SystemColors.Control
		Me.SavePassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.SavePassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SavePassword.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SavePassword.Location = New System.Drawing.Point(10, 48)
		Me.SavePassword.Name = "SavePassword"
		Me.SavePassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SavePassword.Size = New System.Drawing.Size(76, 28)
		Me.SavePassword.TabIndex = 4
		Me.SavePassword.Text = "Save"
		Me.SavePassword.Visible = False
		Me.VerifyPassword.AcceptsReturn = True
		Me.VerifyPassword.AutoSize = False
		Me.VerifyPassword.BackColor = System.Drawing.SystemColors.Window
		Me.VerifyPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.VerifyPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.VerifyPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.VerifyPassword.Location = New System.Drawing.Point(20, 21)
		Me.VerifyPassword.MaxLength = 0
		Me.VerifyPassword.Name = "VerifyPassword"
		Me.VerifyPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.VerifyPassword.Size = New System.Drawing.Size(146, 23)
		Me.VerifyPassword.TabIndex = 3
		Me.VerifyPassword.Text = ""
		Me.CmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdOK.Location = New System.Drawing.Point(8, 48)
		Me.CmdOK.Name = "CmdOK"
		Me.CmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdOK.Size = New System.Drawing.Size(76, 28)
		Me.CmdOK.TabIndex = 1
		Me.CmdOK.Text = "OK"
		Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCancel.Location = New System.Drawing.Point(100, 48)
		Me.CmdCancel.Name = "CmdCancel"
		Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCancel.Size = New System.Drawing.Size(76, 28)
		Me.CmdCancel.TabIndex = 2
		Me.CmdCancel.Text = "Cancel"
		Me.Password.AcceptsReturn = True
		Me.Password.AutoSize = False
		Me.Password.BackColor = System.Drawing.SystemColors.Window
		Me.Password.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Password.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Password.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Password.Location = New System.Drawing.Point(88, 21)
		Me.Password.MaxLength = 0
		Me.Password.Name = "Password"
		Me.Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.Password.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Password.Size = New System.Drawing.Size(86, 23)
		Me.Password.TabIndex = 0
		Me.Password.Text = ""
		Me.AcceptButton = Me.CmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
		Me.CancelButton = Me.CmdCancel
		Me.ClientSize = New System.Drawing.Size(185, 83)
		Me.ControlBox = False
		Me.Controls.Add(Me.NewPassword)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.VerifyPassword)
		Me.Controls.Add(Me.Password)
		Me.Controls.Add(Me.CmdOK2)
		Me.Controls.Add(Me.SavePassword)
		Me.Controls.Add(Me.CmdOK)
		Me.Controls.Add(Me.CmdCancel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(189, 232)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Recycler"
		Me.Opacity = 0
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Login"
		Me.ResumeLayout(False)
	End Sub
End Class
