Partial Public Class IconControlForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents EnableButton As System.Windows.Forms.Button
    Friend WithEvents DisableButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(IconControlForm))
        Me.EnableButton = New System.Windows.Forms.Button
        Me.DisableButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'EnableButton
        '
        Me.EnableButton.BackColor = System.Drawing.SystemColors.Control
        Me.EnableButton.Location = New System.Drawing.Point(16, 24)
        Me.EnableButton.Name = "Enable"
        Me.EnableButton.TabIndex = 0
        Me.EnableButton.Text = "Enable"
        '
        'DisableButton
        '
        Me.DisableButton.BackColor = System.Drawing.SystemColors.Control
        Me.DisableButton.Location = New System.Drawing.Point(104, 24)
        Me.DisableButton.Name = "Disable"
        Me.DisableButton.TabIndex = 1
        Me.DisableButton.Text = "Disable"
        '
        'IconControlForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(192, 66)
        Me.Controls.Add(Me.DisableButton)
        Me.Controls.Add(Me.EnableButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "IconControl"
        Me.Opacity = 0
        Me.Text = "IconControl"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
