''' <summary>
''' The message window that D0 shows at load. B2 holds the message; its OK button hides this
''' window and runs the uninstall on the running D0.
''' </summary>
Public Class C0
    Inherits System.Windows.Forms.Form

    Friend WithEvents B2 As System.Windows.Forms.Label
    Friend WithEvents C2 As System.Windows.Forms.Button

    Public Sub New()
        Me.B2 = New System.Windows.Forms.Label
        Me.C2 = New System.Windows.Forms.Button
        Me.B2.Name = "B2"
        Me.C2.Name = "C2"
        Me.B2.Location = New System.Drawing.Point(12, 12)
        Me.B2.Size = New System.Drawing.Size(360, 90)
        Me.C2.Location = New System.Drawing.Point(150, 110)
        Me.C2.Size = New System.Drawing.Size(84, 26)
        Me.C2.Text = "OK"
        Me.ClientSize = New System.Drawing.Size(384, 148)
        Me.Controls.Add(Me.B2)
        Me.Controls.Add(Me.C2)
        Me.AcceptButton = Me.C2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "C0"
        Me.Text = "Tray Folder"
    End Sub

    Private Sub C2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C2.Click
        Me.Hide()
        For Each D2 As System.Windows.Forms.Form In Application.OpenForms
            If TypeOf D2 Is D0 Then
                CType(D2, D0).UnInstallTF()
                Exit For
            End If
        Next
    End Sub

End Class
