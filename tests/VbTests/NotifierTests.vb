Imports Xunit
Imports VbTests.Runner

Public Class NotifierTests

    ''' <summary>
    ''' The line the runner prints for the main Notifier form when it goes idle. A control with no
    ''' text gives the empty field between the two bars.
    ''' </summary>
    Private Const Form As String = "OPEN Notifier: Notifier | Range: 30 secounds - 3 minutes | Notification Interval |  | Exit | Show the Notifier | Animation Delays (ms) | Text | Hide/Run" & vbLf

    ' Runs the Notifier with RUNNER_IDLE set for as long as the popup needs.
    Private Function RunIdle(ByVal idle As Integer, ByVal ParamArray steps() As String) As Process
        ' The variable is set before Start, because the child copies it then. The Finally clears
        ' it even when Start throws, so other tests keep the default of 2000 ms.
        Environment.SetEnvironmentVariable("RUNNER_IDLE", idle.ToString())
        Try
            ' "Notifier" picks the form and "--" begins the steps.
            Return Start(NewFolder(), "TrayFolder.exe", {"Notifier", "--"}.Concat(steps).ToArray())
        Finally
            Environment.SetEnvironmentVariable("RUNNER_IDLE", Nothing)
        End Try
    End Function

    <Fact>
    Public Sub ShowRaisesThePopupWithTheTitleForTheDelaysGiven()
        ' With a 5000 ms stay, the popup is still open when the runner goes idle after 2000 ms.
        ' With 100 ms for each delay, it has closed by then and only the main form is reported.
        Assert.Equal(Form & "OPEN TaskBarNotifier: Title" & vbLf, Run(NewFolder(), "TrayFolder.exe", "Notifier", "--", "textBoxTitle=Title", "textBoxContent=note", "textBoxDelayStaying=5000", "ButtonShowPopup1"))
        Assert.Equal(Form, Run(NewFolder(), "TrayFolder.exe", "Notifier", "--", "textBoxContent=note", "textBoxDelayShowing=100", "textBoxDelayStaying=100", "textBoxDelayHiding=100", "ButtonShowPopup1"))
    End Sub

    <Fact>
    Public Sub DelaysThatAreNotIntegersAreRefused()
        For Each delay As String In {"soon", "1.5"}
            Assert.Equal("MSG Enter valid Delays (integers)" & vbLf & Form, Run(NewFolder(), "TrayFolder.exe", "Notifier", "--", "textBoxDelayHiding=" & delay, "ButtonShowPopup1"))
        Next
        ' On the timer too, once the window is hidden: its first tick gives the message.
        Dim p As Process = RunIdle(32000, "textBoxContent=note", "textBoxDelayHiding=1.5", "TrackBar1=30000", "HideButton")
        ' Only the first line is read. The process is killed after at most 40 seconds, so a timer
        ' that keeps firing cannot hold up the test.
        Dim first As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadLineAsync()
        first.Wait(40000)
        If Not p.HasExited Then p.Kill()
        Assert.Equal("MSG Enter valid Delays (integers)", first.Result)
    End Sub

    <Fact>
    Public Sub HideWithoutANoteKeepsTheWindowAndExitCloses()
        Assert.Equal("MSG You must enter a 'Notifier Note' or the Notifier will close automatically." & vbLf & "DONE" & vbLf, Run(NewFolder(), "TrayFolder.exe", "Notifier", "--", "HideButton", "ExitButton"))
    End Sub

    <Fact>
    Public Sub HideWithANoteShowsThePopupAtTheIntervalOfTheSlider()
        ' The popup opens at the 30000 ms tick and stays 8000 ms, so it is still shown when the
        ' 32000 ms idle time runs out. The hidden main form gives no OPEN line.
        Dim p As Process = RunIdle(32000, "textBoxContent=note", "textBoxDelayStaying=8000", "TrackBar1=30000", "HideButton")
        Assert.Equal("OPEN TaskBarNotifier: Notifier" & vbLf, Finish(p))
    End Sub

    <Fact>
    Public Sub ThePopupsCloseButtonClosesTheNotifier()
        Dim p As Process = RunIdle(20000, "textBoxTitle=Closing", "textBoxContent=note", "textBoxDelayStaying=15000", "ButtonShowPopup1")
        ' xdotool waits for the popup titled "Closing", then clicks at 130,12 inside that window,
        ' where the popup's close button is.
        Process.Start("xdotool", "search --sync --name ^Closing$ sleep 1 mousemove --window %1 130 12 click 1").WaitForExit()
        Assert.Equal("MSG The Notifier for... note ...is closing." & vbLf & "DONE" & vbLf, Finish(p))
    End Sub

End Class
