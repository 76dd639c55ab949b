Imports System.IO
Imports System.IO.Path
Imports Scripting
Imports Microsoft.Win32

Public Class MainForm

    Const SW_SHOWNORMAL As Short = 1
    Dim Shredder As New Shredder
    Dim ProgressForm As New ProgressForm
    Dim AppPath As String = Application.StartupPath


    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer


    ''' <summary>
    ''' STAThread is required for Windows Forms and for the late-bound COM FileSystemObject used in
    ''' UnInstallTF.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        ' The form has zero size and zero opacity, and it has no taskbar button. It only keeps the
        ' message loop alive for the message and progress windows.
        Application.Run(New MainForm)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any error while showing the message is ignored, so loading the form never fails.
        On Error Resume Next
        Dim OVMessage As New MessageForm
        OVMessage.MessageLabel.Text = "The Tray Folder program will now verify that all file system entries made by setup have been removed. The 'Secure Deletions' folder will also be shredded when you click 'OK'. The amount of time this will take depends upon the size of your Secure Deletions folder."
        OVMessage.Show()
    End Sub


    Public Sub UnInstallTF()
        ' Every failing step falls through to the next line. When a key or folder is missing,
        ' OpenSubKey returns Nothing, and the call on it fails and is skipped. So one absent entry
        ' never stops the rest of the uninstall.
        On Error Resume Next
        Dim sA() As String
        Dim sB() As String
        Dim sStrng As String
        Dim SComp As Object
        Dim REgKey As RegistryKey
        Dim REgKey1 As RegistryKey
        Dim REgKey2 As RegistryKey
        Dim REgKey3 As RegistryKey
        Dim REgKey8 As RegistryKey
        Dim REgKey9 As RegistryKey
        Dim REgKey10 As RegistryKey
        Dim REgKey11 As RegistryKey
        Dim REgKey12 As RegistryKey
        Dim REgKey13 As RegistryKey
        Dim REgKey14 As RegistryKey
        Dim REgKey15 As RegistryKey
        Dim SecpathSize As Integer
        Dim SecpathSizeD As String
        Dim SecpathSizeM As Integer
        Dim SupFrm As New MessageForm
        SupFrm.Hide()
        SupFrm = Nothing

        Dim ROKey As RegistryKey
        Dim StrRegNames As String
        Dim Dkey As RegistryKey

        ' SComp is declared As Object, so its calls are bound at run time. Their errors are also
        ' swallowed by On Error Resume Next.
        SComp = CreateObject("Scripting.FileSystemObject")

        ProgressForm.Show()
        ProgressForm.ProgressBar1.Value = 0
        System.Threading.Thread.Sleep(20)

        'This code removes the application's context menu item from the file system.
        REgKey8 = Registry.ClassesRoot.OpenSubKey("AllFilesystemObjects\shell\Secure Deletions", True)
        ' The command subkey goes first because DeleteSubKey fails on a key that still has
        ' children. The same order holds for each pair below.
        REgKey8.DeleteSubKey("command")
        REgKey9 = Registry.ClassesRoot.OpenSubKey("AllFilesystemObjects\shell", True)
        REgKey9.DeleteSubKey("Secure Deletions")
        REgKey10 = Registry.ClassesRoot.OpenSubKey("*\shell\Secure Deletions", True)
        ' Passing False makes DeleteSubKey return quietly when the subkey is already gone, instead
        ' of raising an error.
        REgKey10.DeleteSubKey("command", False)
        REgKey11 = Registry.ClassesRoot.OpenSubKey("*\shell", True)
        REgKey11.DeleteSubKey("Secure Deletions", False)
        REgKey12 = Registry.ClassesRoot.OpenSubKey("Folder\shell\Secure Deletions", True)
        REgKey12.DeleteSubKey("command", False)
        REgKey13 = Registry.ClassesRoot.OpenSubKey("Folder\shell", True)
        REgKey13.DeleteSubKey("Secure Deletions", False)

        'Delete the recycle bin folder.
        'This fine delete procedure will delete ALL SUB FOLDERS and FILES. So make sure the 'Remove Items' program does not alter any files or system code used by this program.
        If SComp.FolderExists("C:\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}") Then
            SComp.DeleteFolder("C:\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}", True)
        End If
        ProgressForm.ProgressBar1.Value = 10
        System.Threading.Thread.Sleep(100)


        'Delete the secure deletion folder if it still exists. This code will allow you to work around having a secure deletion folder on your desktop when the recycle bin entry is still needed.
        'Files in the secure deletions folder will not be restored.
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}") Then
            Call Shredder.ShredFolder("C:\Users\" + Environment.UserName + "\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}", 1)
        End If
        ProgressForm.ProgressBar1.Value = 40
        System.Threading.Thread.Sleep(200)

        'Rename the non-existant secure deletion folder.
        ProgressForm.ProgressBar1.Value = 50
        System.Threading.Thread.Sleep(200)
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Secure Deletions") Then
            Call Shredder.ShredFolder("C:\Users\" + Environment.UserName + "\Secure Deletions", 1)
        End If
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}") Then
            Call Shredder.ShredFolder("C:\Users\" + Environment.UserName + "\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}", 1)
        End If

        sA = System.IO.Directory.GetLogicalDrives()
        For Each sStrng In sA
            ' GetDrive takes the root string returned by GetLogicalDrives, for example "C:\".
            Dim Drv1 As Scripting.Drive = SComp.GetDrive(sStrng)
            ' IsReady is checked so that drives with no media, such as empty card or optical
            ' drives, are never queried for folders.
            If Drv1.IsReady Then
                If SComp.FolderExists(sStrng + "Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}") Then
                    ' The rename only happens when the plain name is free. Otherwise Rename would
                    ' fail, and the suffixed folder is handled by the third loop instead.
                    If Not SComp.FolderExists(sStrng + "Secure Deletions") Then
                        Rename(sStrng + "Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}", sStrng + "Secure Deletions")
                    End If
                End If
            End If
        Next sStrng
        System.Threading.Thread.Sleep(100)

        For Each sStrng In sA
            Dim Drv2 As Scripting.Drive = SComp.GetDrive(sStrng)
            If Drv2.IsReady Then
                If SComp.FolderExists(sStrng + "Secure Deletions") Then
                    Call Shredder.ShredFolder(sStrng + "Secure Deletions", 1)
                End If
            End If
        Next sStrng
        System.Threading.Thread.Sleep(100)

        ' The drive list is read again, and this loop catches suffixed folders the first loop
        ' could not rename because a plain "Secure Deletions" folder already existed.
        sB = System.IO.Directory.GetLogicalDrives()
        For Each sStrng In sB
            Dim Drv3 As Scripting.Drive = SComp.GetDrive(sStrng)
            If Drv3.IsReady Then
                If SComp.FolderExists(sStrng + "Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}") Then
                    Call Shredder.ShredFolder(sStrng + "Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}", 1)
                End If
            End If
        Next sStrng

        'Delete the tray folder main Program Files folder.
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Program Files\Tray Folder") Then
            Call Shredder.ShredFolder("C:\Users\" + Environment.UserName + "\Program Files\Tray Folder", 1)
        End If

        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Secure Deletions") Then
            ' Rename moves the folder into the tray folder's Tools\Shredder path. It fails, and is
            ' skipped, if that path does not exist.
            Rename("C:\Users\" + Environment.UserName + "\Secure Deletions", "C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Tools\Shredder\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}")
            System.Threading.Thread.Sleep(100)
            SComp.DeleteFolder("C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Tools\Shredder\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}", True)
        End If


        ' This second pass removes whatever is left if the call on Shredder.ShredFolder above
        ' did not remove the whole folder. The same check repeats near the end.
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Program Files\Tray Folder") Then
            SComp.DeleteFolder("C:\Users\" + Environment.UserName + "\Program Files\Tray Folder", True)
        End If

        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}") Then
            SComp.DeleteFolder("C:\Users\" + Environment.UserName + "\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}", True)
        End If

        ProgressForm.ProgressBar1.Value = 60
        System.Threading.Thread.Sleep(10)
        'This code deletes all registry entries made by this program in the current user segment.
        '--------------------------
        'First delete the primary garlarix entry for this software.
        REgKey1 = Registry.CurrentUser.OpenSubKey("Software\Garlarix\", True)
        ' DeleteSubKeyTree removes the key together with all of its subkeys and values.
        REgKey1.DeleteSubKeyTree("Tray Folder")

        ProgressForm.ProgressBar1.Value = 70
        System.Threading.Thread.Sleep(100)
        'Delete settings subkeys.

        REgKey2 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Settings", True)
        REgKey2.DeleteSubKeyTree("TS1Zone")

        'Delete remaining archive registry entries.
        '-----------------------------
        'TRAY FOLDER BACKGROUND ARCHIVE.
        'Remove the background entry added by this program.
        '------------------------------
        REgKey3 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
        ' Without a second argument, DeleteValue raises an error when the value is absent. That
        ' error is skipped here like the others.
        REgKey3.DeleteValue("TrayFolder2")

        'Delete the overwrite folder if it exists. This folder should only exist after a software crash.
        ProgressForm.ProgressBar1.Value = 80
        System.Threading.Thread.Sleep(300)

        ProgressForm.ProgressBar1.Value = 90
        System.Threading.Thread.Sleep(100)

        'Delete the overwrite folder.
        If SComp.FolderExists(AppPath & "\Overwrite") Then
            SComp.DeleteFolder(AppPath & "\Overwrite", True)
        End If

        If SComp.FileExists("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Tray Folder\Purchase.url") Then
            SComp.DeleteFile("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Tray Folder\Purchase.url", True)
        End If

        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Tray Folder") Then
            SComp.DeleteFolder("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Tray Folder")
        End If

        If SComp.FileExists("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\SendTo\Backup.lnk") Then
            SComp.DeleteFile("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\SendTo\Backup.lnk", True)
        End If

        If SComp.FileExists("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\SendTo\My Launcher Tray Folder.lnk") Then
            SComp.DeleteFile("C:\Users\" + Environment.UserName + "\AppData\Roaming\Microsoft\Windows\SendTo\My Launcher Tray Folder.lnk", True)
        End If

        'Enable left over space checking.
        '--------------------------------
        REgKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", True)
        ' The value is reset only when it is exactly 1. A missing value returns the default False
        ' and is left untouched.
        If REgKey.GetValue("NoLowDiskSpaceChecks", False) = 1 Then
            REgKey.SetValue("NoLowDiskSpaceChecks", 0)

        End If
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\Program Files\Tray Folder") Then
            SComp.DeleteFolder("C:\Users\" + Environment.UserName + "\Program Files\Tray Folder", True)
        End If

        ProgressForm.ProgressBar1.Value = 100
        System.Threading.Thread.Sleep(1000)
        ProgressForm.Hide()

        ' The box is modal, so the folder moves below start only after the user closes it.
        MsgBox("In order to avoid the risk of removing your personal folders and/or files your personal tray folders will not be removed by this uninstall." + vbCrLf + " " + vbCrLf + "The launcher tray folder is typically located under the user's profile on the C:\Drive." + vbCrLf + " " + vbCrLf + "More specifically at... C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder" + vbCrLf + " " + vbCrLf + "Make sure any personal folders and files located in your launcher tray folder are secured and delete your tray folder." + vbCrLf + " " + vbCrLf + "Your secure/hidden tray folder, named the 'Cycling Folder', located in your 'My Documents' folder will be moved to your launcher tray folder." + vbCrLf + " " + vbCrLf + "The Secure Deletions folder has been shredded and removed.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)

        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\AppData\Cycling Folder") Then
            Rename("C:\Users\" + Environment.UserName + "\AppData\Cycling Folder", "C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder")
        End If
        System.Threading.Thread.Sleep(100)

        'Checks if 'Cycling Folder Items' folder is in the Recycle bin deletion folder then moves it to its primary folder on the drive.
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\AppData\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}") And Not SComp.FolderExists("C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder") Then
            SComp.MoveFolder("C:\Users\" + Environment.UserName + "\AppData\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}", "C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder")
        End If

        System.Threading.Thread.Sleep(100)

        'Checks to see if 'Cycling Folder Items' is inside the same folder as itself in the 'cycling folder'.
        If SComp.FolderExists("C:\Users\" + Environment.UserName + "\AppData\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}") And SComp.FolderExists("C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder") Then
            SComp.MoveFolder("C:\Users\" + Environment.UserName + "\AppData\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}", "C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder\Cycling Folder Items")
        End If
        System.Threading.Thread.Sleep(100)

        'Creates a new 'Cycling Folder' if it doesn't already exist.
        If Not SComp.FolderExists("C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder") Then
            SComp.CreateFolder("C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder")
        End If
        'Rename the ".zip" file if it still exists (the default archive deletion behavior).
        If SComp.FileExists("C:\Users\" + Environment.UserName + "\AppData\Cycling") Then
            Rename("C:\Users\" + Environment.UserName + "\AppData\Cycling", "C:\Users\" + Environment.UserName + "\" + Environment.UserName + "'s Tray Folder\Cycling Folder\CyclingFolder Items.zip")
        End If
        System.Threading.Thread.Sleep(100)
        '------------------------------------


        REgKey14 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
        ' Passing False means a missing value raises no error.
        REgKey14.DeleteValue("DTrayFolder", False)

        '-------------------------------------

        'Delete global garlarix job entries.
        '-----------------------------------
        ROKey = Registry.CurrentUser

        ROKey = ROKey.OpenSubKey("Software\Garlarix", True)
        For Each StrRegNames In ROKey.GetSubKeyNames
            If StrRegNames = "Tray Folder" Then
                Dkey = ROKey.OpenSubKey(StrRegNames)
                ROKey.DeleteSubKey(StrRegNames)
            End If
        Next
        ' The key is reopened read-only, because it is only used to count what is left after the
        ' loop above.
        ROKey = Registry.CurrentUser.OpenSubKey(("Software\Garlarix"), False)
        Dim i As Integer = ROKey.SubKeyCount
        ' Software\Garlarix is removed only when no other subkeys remain under it. Passing False
        ' keeps DeleteSubKey from raising an error if the key is already gone.
        If i = 0 Then
            'Use the deleteSubKey method to delete the 'Software\Garlarix' key path in the current user segment
            Registry.CurrentUser.DeleteSubKey(("Software\Garlarix"), False)
            REgKey15 = Registry.CurrentUser.OpenSubKey("Software", True)
        End If

        '-----------------------------------

        'Delete the non-secure 'Common Files' folders if they still exist.
        If SComp.FolderExists("C:\Program Files\Common Files\Garlarix\dTrayFolder") Then
            SComp.DeleteFolder("C:\Program Files\Common Files\Garlarix\dTrayFolder", True)
        End If

        Dim strDir As String
        strDir = "C:\Program Files\Common Files\Garlarix"
        SecpathSize = FolderSize(strDir, True)
        ' Integer division truncates. For example, 3,145,728 bytes gives 3 MB and 3072 KB.
        SecpathSizeM = SecpathSize \ (1024 * 1024)   '1  MB = 1024 x 1024 Bytes.
        SecpathSizeD = CStr(SecpathSize \ 1024)               '1  KB = 1024 Bytes.

        ' SecpathSize is in bytes, so the shared folder is deleted only when its files total less
        ' than 20 bytes. A missing or unreadable folder counts as 0.
        If SecpathSize < 20 Then
            SComp.DeleteFolder("C:\Program Files\Common Files\Garlarix", True)
        End If

        ' This ends the message loop started in Main, which closes the hidden form and the
        ' process.
        Application.Exit()

    End Sub

    ''' <summary>
    ''' The result accumulates in the function's own return variable, which starts at 0. If any
    ''' GetFiles or GetDirectories call throws, the subtotal reached so far is returned and nothing
    ''' is raised. A missing folder gives 0.
    ''' </summary>
    Function FolderSize(ByVal DirPath As String, ByVal IncludeSubFolders As Boolean) As Long
        'The behavior of this function is to add to current subtotal.
        Dim DirInfo As New System.IO.DirectoryInfo(DirPath)
        Try
            For Each file As System.IO.FileInfo In DirInfo.GetFiles
                FolderSize += file.Length
            Next
            If IncludeSubFolders Then
                For Each folder As System.IO.DirectoryInfo In DirInfo.GetDirectories
                    ' Each subfolder's total is computed by its own call and added to this level's
                    ' sum.
                    FolderSize += FolderSize(folder.FullName, IncludeSubFolders)
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

End Class
