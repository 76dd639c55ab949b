''' <summary>
''' The progress window that D0.UnInstallTF shows while it works; A1 runs from 0 to 100.
''' </summary>
Public Class B0
    Inherits System.Windows.Forms.Form

    Friend WithEvents A1 As System.Windows.Forms.ProgressBar

    Public Sub New()
        Me.A1 = New System.Windows.Forms.ProgressBar
        Me.A1.Name = "A1"
        Me.A1.Location = New System.Drawing.Point(12, 12)
        Me.A1.Size = New System.Drawing.Size(300, 23)
        Me.A1.Minimum = 0
        Me.A1.Maximum = 100
        Me.ClientSize = New System.Drawing.Size(324, 47)
        Me.Controls.Add(Me.A1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "B0"
        Me.Text = "Tray Folder"
    End Sub

End Class
