Imports System.IO
Imports System.IO.Compression
Imports Xunit
Imports VbTests.Runner

''' <summary>
''' Each test starts from a fresh folder and, where a stored password is needed, from the settings
''' key seeded by Saved. It then drives TrayFolder.exe through Run with scripted form actions after
''' "--": name=value fills a field and a bare name presses a button. The returned transcript and the
''' files left under the folder are what get checked.
''' </summary>
Public Class TrayFolderTests

    ''' <summary>
    ''' aTests uses this same key, so values such as receive or install2 are shared between the two
    ''' test classes.
    ''' </summary>
    Private Const Settings As String = "Software\Garlarix\Tray Folder\Settings"
    ''' <summary>
    ''' This suffix is added to a Recycle folder's name in the protected state, so the Recycler
    ''' tests tell protected from unprotected by the plain name versus the suffixed one.
    ''' </summary>
    Private Const Ext As String = ".{645FF040-5081-101B-9F08-00AA002F954E}"
    Private ReadOnly User As String = Environment.UserName
    Private ReadOnly AppData As String = "C:\Documents and Settings\" & User & "\Application Data\"
    ''' <summary>
    ''' Both paths end in a backslash so folder names can be appended by plain concatenation; the
    ''' GetPassword test trims it because the opened path is reported without it.
    ''' </summary>
    Private ReadOnly TrayFolder As String = "C:\Documents and Settings\" & User & "\" & User & "'s Tray Folder\"

    ' The saved password "pw", base64-encoded in tf04.
    Private Function Saved() As String
        ' Passing Nothing for name and value is how these tests start without the settings key, so
        ' values left by other tests are dropped before tf04 is set.
        SetValue(Settings, Nothing, Nothing)
        SetValue(Settings, "tf04", "cHc=")
        Return NewFolder()
    End Function

    <Fact>
    Public Sub GetPasswordCreatesTheEmptyPasswordOnFirstRunAndOpensTheTrayFolderWithIt()
        Dim folder As String = NewFolder()
        ' With no password file yet, the first run explains that the entry must stay blank and
        ' shows the GetPassword form; that run also writes the file the second run relies on.
        Assert.Equal("MSG Leave the entry box for the password blank." & vbLf & "OPEN GetPassword: Password | OK | " & vbLf, Run(folder, "TrayFolder.exe", "GetPassword"))
        ' The created file is empty, matching the blank entry the message asks for.
        Assert.Equal("", File.ReadAllText(Path.Combine(folder, "\pltQr01w.sys")))
        ' Pressing Button1 without typing sends an empty entry, which matches the empty file and
        ' opens the tray folder.
        Assert.Equal("ShellExecute Open " & TrayFolder.TrimEnd("\"c) & vbLf, Run(folder, "TrayFolder.exe", "GetPassword", "--", "Button1"))
    End Sub

    <Fact>
    Public Sub GetPasswordRefusesAWrongPassword()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "\pltQr01w.sys"), "secret")
        ' Contains is used, so only the refusal message is pinned and any other output is ignored.
        Assert.Contains("MSG Invalid Password" & vbLf, Run(folder, "TrayFolder.exe", "GetPassword", "--", "txtPassword=wrong", "Button1"))
    End Sub

    <Fact>
    Public Sub LoginRestoresTheCyclingFolderAndOpensIt()
        Dim folder As String = Saved()
        Directory.CreateDirectory(Path.Combine(folder, AppData & "Recycle" & Ext))
        File.WriteAllText(Path.Combine(folder, AppData & "Recycle" & Ext, "kept.txt"), "kept")
        ' The archive is named Cycling with no extension and holds one empty entry, so a
        ' successful login should extract inside.txt next to the kept file.
        Using archive As ZipArchive = ZipFile.Open(Path.Combine(folder, AppData & "Cycling"), ZipArchiveMode.Create)
            archive.CreateEntry("inside.txt").Open().Close()
        End Using

        Dim output As String = Run(folder, "TrayFolder.exe", "Login", "--", "Password=pw", "CmdOK")

        Assert.Contains("MSG The Tray Folder Manual is located in your secure tray folder", output)
        Assert.Contains("ShellExecute Open " & AppData & "Cycling Folder" & vbLf, output)
        Dim cycling As String = Path.Combine(folder, AppData & "Cycling Folder")
        ' kept.txt comes from the suffixed Recycle folder and inside.txt from the archive, so both
        ' sources end up merged in Cycling Folder.
        Assert.True(File.Exists(Path.Combine(cycling, "kept.txt")))
        Assert.True(File.Exists(Path.Combine(cycling, "inside.txt")))
        Assert.True(File.Exists(cycling & "\Secure Delete.zip"))
        ' Cycling Folder.zip remains when extraction fails, as the next test shows, so its absence
        ' here shows the archive was extracted and then removed.
        Assert.False(File.Exists(Path.Combine(folder, AppData & "Cycling Folder.zip")))
        ' The shortcut is read as text and checked for its TargetPath line.
        Assert.Contains("TargetPath=C:\Windows\tf2.exe", File.ReadAllText(Path.Combine(folder, "C:\Documents and Settings\" & User & "\Start Menu\Programs\Tray Folder\Tray Folder.lnk")))
        ' Readme.txt is looked up beside the test assembly rather than under folder; the trailing
        ' '/' is trimmed before the backslash name is appended.
        Assert.Equal("", File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "\Readme.txt"))
        ' install2 is written as "1" even though Saved seeded only tf04.
        Assert.Equal("1", GetValue(Settings, "install2"))
    End Sub

    <Fact>
    Public Sub LoginKeepsTheArchiveThatItCannotExtract()
        Dim folder As String = Saved()
        ' A plain text file under the archive's name makes extraction fail.
        File.WriteAllText(Path.Combine(folder, AppData & "Cycling"), "not a zip")
        Run(folder, "TrayFolder.exe", "Login", "--", "Password=pw", "CmdOK")
        Assert.True(File.Exists(Path.Combine(folder, AppData & "Cycling Folder.zip")))
    End Sub

    <Fact>
    Public Sub LoginChangesThePasswordAfterCheckingTheOldOne()
        ' Entering change and pressing CmdOK switches to change mode; pw confirms the old password
        ' at CmdOK2, then new is saved. The message echoes the new password before the form
        ' closes.
        Dim output As String = Run(Saved(), "TrayFolder.exe", "Login", "--", "Password=change", "CmdOK", "Password=pw", "CmdOK2", "VerifyPassword=new", "SavePassword")
        Assert.Equal("MSG Your new password is...  new       You can use it to login now." & vbLf & "DONE" & vbLf, output)
        ' tf04 now holds the new password in the same base64 form as the seeded one.
        Assert.Equal("bmV3", GetValue(Settings, "tf04"))
        ' A wrong old password at CmdOK2 ends the run without reaching the save step.
        Assert.Equal("MSG Invalid Password !!" & vbLf & "DONE" & vbLf, Run(Saved(), "TrayFolder.exe", "Login", "--", "Password=change", "CmdOK", "Password=old", "CmdOK2"))
    End Sub

    <Fact>
    Public Sub LoginRefusesAWrongPasswordThenOpensWithTheRightOneOrCancelCloses()
        ' A wrong entry leaves the form open, so a second attempt in the same run can still
        ' succeed.
        Dim output As String = Run(Saved(), "TrayFolder.exe", "Login", "--", "Password=wrong", "CmdOK", "Password=pw", "CmdOK")
        Assert.Contains("MSG Invalid Password, try again!" & vbLf, output)
        Assert.Contains("ShellExecute Open " & AppData & "Cycling Folder" & vbLf, output)
        Assert.Equal("MSG Invalid Password, try again!" & vbLf & "DONE" & vbLf, Run(Saved(), "TrayFolder.exe", "Login", "--", "Password=wrong", "CmdOK", "CmdCancel"))
        ' An empty one closes the form.
        Assert.Equal("DONE" & vbLf, Run(Saved(), "TrayFolder.exe", "Login", "--", "Password=", "CmdOK"))
    End Sub

    <Fact>
    Public Sub RecyclerSecuresTheRecycleFolderThenUnsecuresIt()
        Dim folder As String = Saved()
        ' Both runs use one folder, so the second run finds the suffixed folder the first run made
        ' and turns it back into plain Recycle.
        Assert.Equal("MSG Protected." & vbLf & "DONE" & vbLf, Run(folder, "TrayFolder.exe", "Recycler", "--", "Password=pw", "CmdOK"))
        Assert.True(Directory.Exists(Path.Combine(folder, TrayFolder & "Recycle" & Ext)))
        Assert.Equal("MSG Unprotected." & vbLf & "DONE" & vbLf, Run(folder, "TrayFolder.exe", "Recycler", "--", "Password=pw", "CmdOK"))
        Assert.True(Directory.Exists(Path.Combine(folder, TrayFolder & "Recycle")))
        Assert.False(Directory.Exists(Path.Combine(folder, TrayFolder & "Recycle" & Ext)))
    End Sub

    <Fact>
    Public Sub RecyclerClosesOnAWrongOrEmptyPassword()
        For Each password As String In {"wrong", ""}
            Dim folder As String = Saved()
            ' A wrong and an empty password both close the form with no message and create no
            ' Recycle folder.
            Assert.Equal("DONE" & vbLf, Run(folder, "TrayFolder.exe", "Recycler", "--", "Password=" & password, "CmdOK"))
            Assert.False(Directory.Exists(Path.Combine(folder, TrayFolder & "Recycle")))
        Next
    End Sub

    <Fact>
    Public Sub RecyclerSecuresARecycleFolderFoundAtLoad()
        Dim folder As String = Saved()
        Directory.CreateDirectory(Path.Combine(folder, TrayFolder & "Recycle"))
        ' No scripted actions are given here: a plain Recycle folder found at load is protected
        ' without asking for the password.
        Assert.Equal("MSG Protected." & vbLf & "DONE" & vbLf, Run(folder, "TrayFolder.exe", "Recycler"))
        Assert.True(Directory.Exists(Path.Combine(folder, TrayFolder & "Recycle" & Ext)))
    End Sub

End Class
