Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports VbTests.Runner

Public Class A0Tests

    Private ReadOnly User As String = Environment.UserName
    ''' <summary>
    ''' Each entry ends in "command", but the uninstall must take away its parent "Secure Deletions"
    ''' key as well; the checks further down look for that parent.
    ''' </summary>
    Private ReadOnly MenuKeys() As String = {"AllFilesystemObjects\shell\Secure Deletions\command", "*\shell\Secure Deletions\command", "Folder\shell\Secure Deletions\command"}

    <Fact>
    Public Sub OkRunsTheUninstallAndEnds()
        ' Each test gets its own empty folder, so files that an earlier run leaves behind cannot
        ' change this one.
        Dim folder As String = NewFolder()
        For Each key As String In MenuKeys
            Registry.ClassesRoot.CreateSubKey(key).Close()
        Next
        SetValue("Software\Garlarix\Tray Folder\Settings", "tf04", "x")
        SetValue("Software\Microsoft\Windows\CurrentVersion\Settings\TS1Zone", "a", "1")
        SetValue("Software\Microsoft\Windows\CurrentVersion\Run", "TrayFolder2", "x")
        SetValue("Software\Microsoft\Windows\CurrentVersion\Run", "DTrayFolder", "x")
        SetValue("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "NoLowDiskSpaceChecks", 1)
        ' The drive-letter path is not rooted on this platform, so Path.Combine keeps the working
        ' folder in front. The Windows paths the program uses then land inside the folder given to
        ' Run.
        Dim users As String = Path.Combine(folder, "C:\Users\" & User & "\")
        For Each name As String In {"Secure Deletions", "Program Files\Tray Folder", "AppData\Cycling Folder"}
            Directory.CreateDirectory(users & name)
            File.WriteAllText(Path.Combine(users & name, "file.txt"), "data")
        Next

        ' The steps after "--" are handed to the runner, so "OKButton" clicks the OK button once
        ' the form is fully shown.
        Dim output As String = Run(folder, "A0.exe", "--", "OKButton")

        ' The runner prints the text of each message box as "MSG text", so this proves the warning
        ' was shown and closed before the uninstall went on.
        Assert.Contains("MSG In order to avoid the risk", output)
        Assert.Contains("DONE", output)
        For Each key As String In MenuKeys
            ' Backslash is not a path separator here, so it is swapped for "/" before
            ' GetDirectoryName and then swapped back. "*\shell\Secure Deletions\command" becomes
            ' "*\shell\Secure Deletions".
            Assert.Null(Registry.ClassesRoot.OpenSubKey(Path.GetDirectoryName(key.Replace("\", "/")).Replace("/", "\")))
        Next
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Garlarix"))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Settings\TS1Zone"))
        Assert.Null(GetValue("Software\Microsoft\Windows\CurrentVersion\Run", "TrayFolder2"))
        Assert.Null(GetValue("Software\Microsoft\Windows\CurrentVersion\Run", "DTrayFolder"))
        ' The policy value is set back to 0 and not deleted, so GetValue finds it.
        Assert.Equal(0, GetValue("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "NoLowDiskSpaceChecks"))
        Assert.False(Directory.Exists(users & "Secure Deletions"))
        Assert.False(Directory.Exists(users & "Program Files\Tray Folder"))
        ' The Cycling Folder is not deleted but moved under "<user>'s Tray Folder", and it keeps
        ' its file.
        Assert.True(File.Exists(Path.Combine(users & User & "'s Tray Folder\Cycling Folder", "file.txt")))
    End Sub

    ' A Secure Deletions folder that the shredder cannot finish (a link to nothing stands for a
    ' file it cannot open) is moved into the tray folder's Tools\Shredder and deleted there.
    <Fact>
    Public Sub AFolderTheShredderCannotFinishIsDeletedWhereItWasMoved()
        Dim folder As String = NewFolder()
        Dim users As String = Path.Combine(folder, "C:\Users\" & User & "\")
        Directory.CreateDirectory(users & "Secure Deletions")
        File.WriteAllText(Path.Combine(users & "Secure Deletions", "file.txt"), "data")
        ' A symbolic link to a path that does not exist leaves an entry that cannot be opened as a
        ' file.
        Process.Start("ln", "-s /nonexistent """ & Path.Combine(users & "Secure Deletions", "link") & """").WaitForExit()

        Assert.Contains("DONE", Run(folder, "A0.exe", "--", "OKButton"))

        Assert.False(Directory.Exists(users & "Secure Deletions"))
        ' The folder, moved and renamed with this braced suffix, must be gone as well, not just
        ' moved out of the user's folder.
        Assert.False(Directory.Exists(users & User & "'s Tray Folder\Tools\Shredder\Secure Deletions.{645FF040-5081-101B-9F08-00AA002F954E}"))
    End Sub

    <Fact>
    Public Sub TheShredderOverwritesEachFileBeforeItGoesWithTheSubfolders()
        Dim folder As String = Path.Combine(NewFolder(), "shred")
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        Dim secret As String = Path.Combine(folder, "sub", "secret.txt")
        File.WriteAllText(secret, "secret")
        Dim link As String = folder & ".link"
        ' Without -s, ln makes a hard link that shares the file's data. After the folder is
        ' deleted, the link still shows what the shredder wrote into that data.
        Process.Start("ln", """" & secret & """ """ & link & """").WaitForExit()

        Call New A0.Shredder().ShredFolder(folder, 1)

        Assert.False(Directory.Exists(folder))
        ' New Byte(5) {} is six zero bytes, the length of "secret", so the content was overwritten
        ' in place with zeros and not merely unlinked.
        Assert.Equal(New Byte(5) {}, File.ReadAllBytes(link))
    End Sub

    <Fact>
    Public Sub FolderSizeSumsTheSubfoldersAndGivesZeroForAMissingFolder()
        Dim folder As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        File.WriteAllText(Path.Combine(folder, "a.txt"), "12345")
        File.WriteAllText(Path.Combine(folder, "sub", "b.txt"), "123")
        Using form As New A0.MainForm
            ' 5 bytes in a.txt plus 3 in sub\b.txt gives 8, so files in subfolders are counted
            ' when the second argument is True.
            Assert.Equal(8L, form.FolderSize(folder, True))
            Assert.Equal(0L, form.FolderSize(Path.Combine(folder, "missing"), True))
        End Using
    End Sub

End Class
