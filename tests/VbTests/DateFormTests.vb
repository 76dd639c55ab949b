Imports Xunit
Imports VbTests.Runner

Public Class DateFormTests

    ''' <summary>
    ''' Runs a command without the shell and returns its trimmed standard output. For "xdotool
    ''' search" that output is the window id.
    ''' </summary>
    Private Shared Function Sh(ByVal command As String, ByVal args As String) As String
        Dim info As New ProcessStartInfo(command, args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ' Waits up to ten seconds for the window's title to be the one expected.
    Private Shared Sub WaitTitle(ByVal window As String, ByVal expected As Func(Of String))
        Dim title As String = ""
        For i As Integer = 1 To 100
            title = Sh("xdotool", "getwindowname " & window)
            ' expected is called again on each try, so a stamp built from Now still matches if the
            ' clock moves on while the test waits.
            If title = expected() Then Return
            Threading.Thread.Sleep(100)
        Next
        ' Reached only after all 100 tries, so that the failure shows the expected title next to
        ' the last one read.
        Assert.Equal(expected(), title)
    End Sub

    ' Opens an xlogo window named first, of the width given, and one named second, focuses the
    ' first, starts the form and runs the steps on the two windows; then ends them all.
    Private Shared Sub WithWindows(ByVal form As String, ByVal firstWidth As Integer, ByVal steps As Action(Of List(Of String), Process))
        Dim logos As New List(Of Process)
        Dim windows As New List(Of String)
        Dim p As Process = Nothing
        Try
            For Each name As String In {"first", "second"}
                ' Only the first window takes firstWidth; the second is always 600 wide.
                logos.Add(Process.Start("xlogo", "-name " & name & " -geometry " & If(name = "first", firstWidth, 600) & "x400"))
                ' --sync makes xdotool wait until the window exists, and ^name$ matches the exact
                ' title, so each id belongs to one window.
                windows.Add(Sh("xdotool", "search --sync --name ^" & name & "$"))
            Next
            ' The first window is focused before the form starts, so the form finds it already in
            ' the foreground.
            Sh("xdotool", "windowfocus --sync " & windows(0))
            ' The child process takes its environment when it starts, so a ten-minute idle time is
            ' set only around Start. Without it, the runner could end the form while the steps are
            ' still running.
            Environment.SetEnvironmentVariable("RUNNER_IDLE", "600000")
            p = Start(NewFolder(), "TrayFolder.exe", form)
            Environment.SetEnvironmentVariable("RUNNER_IDLE", Nothing)
            steps(windows, p)
        Finally
            ' Runs even when an assertion fails, so no xlogo window or form is left behind for the
            ' next test.
            logos.ForEach(Sub(l) l.Kill())
            If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill()
        End Try
    End Sub

    <Theory>
    <InlineData("InternationalDate", "Software\Titlebar\Tray Folder\Settings", "id", "yyyy-MM-dd", "")>
    <InlineData("LongDate", "Software\Titlebar\Tray Folder\Settings", "ld", "Long Date", "")>
    <InlineData("LongDatewMT", "Software\Titlebar\Tray Folder\Settings", "ldmt", "Long Date", "HH:mm")>
    <InlineData("ShortDatewT", "Software\Garlarix\Tray Folder\Settings", "sdt", "Short Date", "Short Time")>
    <InlineData("ShortDatewMT", "Software\Garlarix\Tray Folder\Settings", "sdmt", "Short Date", "HH:mm")>
    Public Sub TheDateStampsTheForegroundTitleAndComesOffAgain(ByVal form As String, ByVal key As String, ByVal value As String, ByVal dateFormat As String, ByVal timeFormat As String)
        ' Builds the expected title: the plain title, 20 spaces, the date and, where a time format
        ' is given, 8 spaces and the time. Example: "first" + 20 spaces + "2024-01-31" for
        ' InternationalDate.
        Dim stamped As Func(Of String, Func(Of String)) = Function(title) Function() title & New String(" "c, 20) & Format(Now, dateFormat) & If(timeFormat = "", "", "        " & Format(Now, timeFormat))
        ' Without the settings key the form ends, as it does without the value.
        SetValue(key, Nothing, Nothing)
        ' Only DONE is printed, with no message and no OPEN line, so the form ends as soon as it
        ' finds the key missing.
        Assert.Equal("DONE" & vbLf, Run(NewFolder(), "TrayFolder.exe", form))
        SetValue(key, value, "1")
        WithWindows(form, 600,
            Sub(windows, p)
                WaitTitle(windows(0), stamped("first"))

                ' Moving focus to the second window moves the stamp: the second window gains it
                ' and the first gets its plain title back.
                Sh("xdotool", "windowfocus --sync " & windows(1))
                WaitTitle(windows(1), stamped("second"))
                WaitTitle(windows(0), Function() "first")

                ' At 400 wide, the focused window loses its stamp.
                Sh("xdotool", "windowsize --sync " & windows(1) & " 400 300")
                WaitTitle(windows(1), Function() "second")

                Sh("xdotool", "windowfocus --sync " & windows(0))
                WaitTitle(windows(0), stamped("first"))
                ' A line on standard input becomes a step that sets this registry value to 0. The
                ' form then takes the stamp off and ends, which Finish sees as DONE.
                p.StandardInput.WriteLine(key & "\" & value & "=0")
                WaitTitle(windows(0), Function() "first")
                Assert.Equal("DONE" & vbLf, Finish(p))
            End Sub)
    End Sub

    ' A window 500 to 549 wide is stamped but not refreshed: once the minute has passed, the
    ' stamp it still shows comes off when focus leaves it.
    <Fact>
    Public Sub AStampThatTheMinuteHasPassedComesOffANarrowWindow()
        SetValue("Software\Garlarix\Tray Folder\Settings", "sdt", "1")
        WithWindows("ShortDatewT", 520,
            Sub(windows, p)
                WaitTitle(windows(0), Function() "first" & New String(" "c, 20) & Format(Now, "Short Date") & "        " & Format(Now, "Short Time"))
                ' Waits until the shown time moves to the next minute, then 500 ms more, so the
                ' stamp on the 520-wide window is out of date when focus leaves it.
                Dim minute As String = Format(Now, "Short Time")
                Do While Format(Now, "Short Time") = minute
                    Threading.Thread.Sleep(200)
                Loop
                Threading.Thread.Sleep(500)
                Sh("xdotool", "windowfocus --sync " & windows(1))
                WaitTitle(windows(0), Function() "first")
            End Sub)
    End Sub

End Class
