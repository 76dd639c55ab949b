''' <summary>
''' The window that StartModule.Main opens: it shows the long path of the item that the program
''' was started with.
''' </summary>
Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PathLabel As System.Windows.Forms.Label

    Public Sub New(ByVal Opened As Boolean, ByVal LongPath As String)
        Me.PathLabel = New System.Windows.Forms.Label
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PathLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PathLabel.Text = LongPath
        Me.ClientSize = New System.Drawing.Size(480, 80)
        Me.Controls.Add(Me.PathLabel)
        Me.Name = "MainForm"
        Me.Text = "Tray Folder"
    End Sub

End Class
