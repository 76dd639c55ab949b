''' <summary>
''' Gates the tray folder behind a password stored as the entire text of a file in the system root.
''' Loading creates that file empty if it is absent, so a blank entry matches at first. A match
''' hides this form and opens the folder through a new Form1.
''' </summary>
Public Class GetPassword

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private SysRoot As String = Environment.GetEnvironmentVariable("SystemRoot")
    Private AppPath As String = Application.StartupPath
    Private objFSO As New IWshRuntimeLibrary.FileSystemObject
    Private Sub GetPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        If objFSO.FileExists(SysRoot & "\pltQr01w.sys") = False Then
            MessageBox.Show("Leave the entry box for the password blank.")
            Dim fstream As System.IO.StreamWriter = _
              New System.IO.StreamWriter(SysRoot & "\pltQr01w.sys")
            fstream.Close()
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CheckPassword()
    End Sub

    Private Sub CheckPassword()
        On Error Resume Next
        Dim AppSett As System.IO.StreamReader = System.IO.File.OpenText(SysRoot & "\pltQr01w.sys")
        Dim lineSett As String = AppSett.ReadToEnd
        AppSett.Close()
        ' The entry must equal the whole file exactly, so any trailing newline in the file must
        ' match too. If reading failed, lineSett stays Nothing and nothing matches.
        If lineSett IsNot Nothing AndAlso txtPassword.Text = lineSett Then

            'password is correct
            Me.Hide()
            Dim frmTrayFolder As New Form1
            frmTrayFolder.OpenTrayFolder()


        ElseIf Not objFSO.FileExists(SysRoot & "\pltQr01w.sys") = False Then
            MessageBox.Show("Invalid Password")
            txtPassword.Focus()
        Else
            MessageBox.Show("There Was an error")
        End If
    End Sub

End Class
