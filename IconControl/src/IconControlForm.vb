' Runs a single-instance form that fades into view. Its two buttons write "0" (Enable) or "1"
' (Disable) to the icnc value under the current user's Software\Titlebar\Tray Folder\Settings
' registry key.
Partial Public Class IconControlForm

    <STAThread()> Public Shared Sub Main()
        Application.Run(New IconControlForm)
    End Sub

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub IconControl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' UBound returns the process count minus one, so a result above 0 means another process
        ' shares this name, and End then quits this copy.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Dim alreadyrunning As MsgBoxResult = MsgBox("This program is already running !", MsgBoxStyle.Critical, "Fallout[Icon Control]")
            End
        End If
        Me.Opacity = 0
        Me.Show()
        Dim fade As Integer
        ' Opacity steps 0.01, 0.07 … 0.97 over 17 frames, with DoEvents repainting each frame; the
        ' loop never reaches 1, hence the assignment after it.
        For fade = 1 To 100 Step 6
            Me.Opacity = fade / 100
            Application.DoEvents()
        Next
        Me.Opacity = 1
        Me.Enabled = True
    End Sub

    Private Sub Enable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EnableButton.Click
        Dim formkeyin As Microsoft.Win32.RegistryKey
        Dim subkeyin As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key if it exists and creates it otherwise, so this works on first
        ' use.
        formkeyin = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Titlebar\Tray Folder")
        subkeyin = formkeyin.CreateSubKey("Settings")
        subkeyin.SetValue("icnc", "0")
        subkeyin.Close()
        formkeyin.Close()
    End Sub

    Private Sub Disable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DisableButton.Click
        Dim formkeyin As Microsoft.Win32.RegistryKey
        Dim subkeyin As Microsoft.Win32.RegistryKey
        formkeyin = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Titlebar\Tray Folder")
        subkeyin = formkeyin.CreateSubKey("Settings")
        subkeyin.SetValue("icnc", "1")
        subkeyin.Close()
        formkeyin.Close()
    End Sub
End Class
