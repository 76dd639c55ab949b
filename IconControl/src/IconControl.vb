''' <summary>
''' A Windows Forms window that runs as its own program, exits if another copy is already running,
''' and fades itself in on load. Its two buttons write opposite strings to the same per-user
''' registry value, Enable storing "0" and Disable storing "1" under the icnc value of the Tray
''' Folder Settings key.
''' </summary>
Public Class IconControl

    <STAThread()> _
    Shared Sub Main()
        System.Windows.Forms.Application.Run(New IconControl)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub IconControl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' UBound returns the process count minus one, so two matching processes give 1, which
        ' means another copy exists besides this one.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName())) > 0 Then
            MsgBox("This program is already running !", MsgBoxStyle.Critical, "Fallout[Icon Control]")
            End
        End If
        Me.Opacity = 0
        Me.Show()
        Dim i As Integer
        For i = 1 To 100 Step 8
            Me.Opacity = i / 100
            Application.DoEvents()
        Next
        Me.Opacity = 1
        Me.Enabled = True
    End Sub

    Private Sub Enable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Enable.Click
        Dim trayFolderKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key if it exists and creates it otherwise, so this also works on
        ' first use.
        trayFolderKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Titlebar\Tray Folder")
        Dim settingsKey As Microsoft.Win32.RegistryKey = trayFolderKey.CreateSubKey("Settings")
        ' Passing a String stores the value as REG_SZ, not as a DWORD.
        settingsKey.SetValue("icnc", "0")
        settingsKey.Close()
        trayFolderKey.Close()
    End Sub

    Private Sub Disable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Disable.Click
        Dim trayFolderKey As Microsoft.Win32.RegistryKey
        trayFolderKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Titlebar\Tray Folder")
        Dim settingsKey As Microsoft.Win32.RegistryKey = trayFolderKey.CreateSubKey("Settings")
        settingsKey.SetValue("icnc", "1")
        settingsKey.Close()
        trayFolderKey.Close()
    End Sub
End Class
