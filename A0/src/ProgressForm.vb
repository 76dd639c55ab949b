''' <summary>
''' The progress window that MainForm.UnInstallTF shows while it works; ProgressBar1 runs
''' from 0 to 100.
''' </summary>
Public Class ProgressForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    Public Sub New()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 12)
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 23)
        Me.ProgressBar1.Minimum = 0
        ' The 0 to 100 range matches the values UnInstallTF assigns; setting Value outside it
        ' raises an error.
        Me.ProgressBar1.Maximum = 100
        Me.ClientSize = New System.Drawing.Size(324, 47)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        ' The title bar has no close button during the uninstall, and UnInstallTF hides this form
        ' when it finishes.
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "ProgressForm"
        Me.Text = "Tray Folder"
    End Sub

End Class
