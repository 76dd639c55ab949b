Imports System.IO
Imports Xunit
Imports VbTests.Runner

Public Class PasswordGateTests

    Private Const Settings As String = "Software\Titlebar\Tray Folder\Settings"

    ''' <summary>
    ''' The per-user place of the program, written with backslashes as the program itself writes it.
    ''' </summary>
    Private ReadOnly PerUser As String = "C:\Documents and Settings\" & Environment.UserName & "\Program Files\Tray Folder\Tray Folder.exe"
    ' Beside the gate, which is the runner's folder here.
    Private ReadOnly BesideTheGate As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "\Tray Folder.exe"

    ' A working folder with a stand-in of the program that the right password starts, at the name
    ' given; Mono checks the name as written and runs it with its backslashes turned into slashes.
    Private Function FolderWithProgram(ByVal program As String) As String
        Dim folder As String = NewFolder()
        Dim target As String = Path.Combine(folder, program.Replace("\", "/"))
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        ' The script proves it was started by creating "started" in its working folder, which is
        ' the test's folder.
        File.WriteAllText(target, "#!/bin/sh" & vbLf & "touch started" & vbLf)
        Process.Start("chmod", "+x """ & target & """").WaitForExit()
        Process.Start("ln", "-s """ & target & """ """ & Path.Combine(folder, program) & """").WaitForExit()
        SetValue(Settings, Nothing, Nothing)
        ' Starts from a fresh settings key that holds only a saved password under tf04.
        SetValue(Settings, "tf04", "c2VjcmV0")
        Return folder
    End Function

    <Fact>
    Public Sub TheRightPasswordStartsTheProgramAndExits()
        For Each program As String In {PerUser, BesideTheGate}
            Dim folder As String = FolderWithProgram(program)
            Try
                Assert.Contains("DONE", Run(folder, "PasswordGate.exe", "--", "Password=secret", "CmdOK"))
                ' The started script runs apart from the gate, so it is given time to create its
                ' file.
                Threading.Thread.Sleep(500)
                Assert.True(File.Exists(Path.Combine(folder, "started")))
            Finally
                ' For BesideTheGate, both names lie in the runner's own folder, not in the test
                ' folder, so both are removed after each try.
                File.Delete(BesideTheGate)
                File.Delete(BesideTheGate.Replace("\", "/"))
            End Try
        Next
    End Sub

    <Fact>
    Public Sub AWrongOrEmptyPasswordEndsWithoutStartingIt()
        For Each password As String In {"wrong", ""}
            Dim folder As String = FolderWithProgram(PerUser)
            ' Nothing is printed, not even DONE, which the runner writes only when Main returns.
            ' The program is not started either.
            Assert.Equal("", Run(folder, "PasswordGate.exe", "--", "Password=" & password, "CmdOK"))
            Assert.False(File.Exists(Path.Combine(folder, "started")))
        Next
    End Sub

    <Fact>
    Public Sub NoSavedPasswordAsksForOneAndEnds()
        SetValue(Settings, Nothing, Nothing)
        ' The settings key exists but holds no tf04, which gives a different message from a
        ' missing key.
        SetValue(Settings, "other", "1")
        Assert.Equal("MSG You need to create a password before using the 'Run' commands." & vbLf, Run(NewFolder(), "PasswordGate.exe"))
    End Sub

    <Fact>
    Public Sub NoSettingsKeyShowsTheFirstRunMessageAndEnds()
        ' With the whole key deleted, the first-run message is shown and the gate ends without
        ' DONE.
        SetValue(Settings, Nothing, Nothing)
        Assert.Equal("MSG On the program's first run use the Start Menu's Tray Folder shortcut." & vbLf, Run(NewFolder(), "PasswordGate.exe"))
    End Sub

    <Fact>
    Public Sub CancelExits()
        ' Cancel lets Main return, so DONE is printed, even when a saved password and the program
        ' are both there.
        Assert.Equal("DONE" & vbLf, Run(FolderWithProgram(PerUser), "PasswordGate.exe", "--", "CmdCancel"))
    End Sub

End Class
