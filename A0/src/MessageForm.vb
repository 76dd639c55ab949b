''' <summary>
''' The message window that MainForm shows at load. MessageLabel holds the message; its OK button
''' hides this window and runs the uninstall on the running MainForm.
''' </summary>
Public Class MessageForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MainForm sets this label's text before it shows the form, and the message is laid out inside
    ''' the 360 by 90 area set in the constructor.
    ''' </summary>
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button

    Public Sub New()
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.MessageLabel.Name = "MessageLabel"
        Me.OKButton.Name = "OKButton"
        Me.MessageLabel.Location = New System.Drawing.Point(12, 12)
        Me.MessageLabel.Size = New System.Drawing.Size(360, 90)
        Me.OKButton.Location = New System.Drawing.Point(150, 110)
        Me.OKButton.Size = New System.Drawing.Size(84, 26)
        Me.OKButton.Text = "OK"
        Me.ClientSize = New System.Drawing.Size(384, 148)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.OKButton)
        ' Enter clicks OK, and with ControlBox off the title bar has no close button.
        Me.AcceptButton = Me.OKButton
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "MessageForm"
        Me.Text = "Tray Folder"
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' The form hides first, so only the progress window is visible while UnInstallTF runs
        ' inside this handler.
        Me.Hide()
        ' This form keeps no reference to MainForm, so the running instance is looked up in
        ' Application.OpenForms.
        For Each openForm As System.Windows.Forms.Form In Application.OpenForms
            If TypeOf openForm Is MainForm Then
                CType(openForm, MainForm).UnInstallTF()
                Exit For
            End If
        Next
    End Sub

End Class
