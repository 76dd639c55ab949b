Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Runs a program of the suite in a process of its own, as a person would use it:
''' "VbTests.exe PROGRAM.exe [ARGS] -- [STEPS]" calls the program's Main, prints the text of each
''' message box as "MSG text" and closes it, and carries out the steps in turn, those given and
''' then those read from standard input, each once no message is open, the step before has
''' returned and the form is shown in full: "Name=text" types into the control of that name (or
''' moves the slider), "Name" clicks it, "Key\Path\value=text" sets a value under HKCU. It prints
''' "DONE" when Main returns ("ERROR type" when a step fails); when nothing has happened for
''' RUNNER_IDLE ms (2000) it prints "OPEN name: texts" for each form still shown and ends.
''' </summary>
Public Module Runner

    Private LastEvent As Date = Now
    Private Busy As Boolean

    Public Sub Main(ByVal args() As String)
        Dim split As Integer = Array.IndexOf(args, "--")
        If split < 0 Then split = args.Length
        Dim programArgs() As String = args.Skip(1).Take(split - 1).ToArray()
        Dim steps As New Queue(Of String)(args.Skip(split + 1))
        Dim reader As New Thread(Sub() Read(steps))
        reader.IsBackground = True
        reader.Start()
        Dim entry As MethodInfo = Assembly.LoadFrom(args(0)).EntryPoint
        Dim watcher As New Thread(Sub() Watch(steps))
        watcher.IsBackground = True
        watcher.Start()
        entry.Invoke(Nothing, If(entry.GetParameters().Length = 0, Nothing, New Object() {programArgs}))
        Console.WriteLine("DONE")
    End Sub

    Private Sub Read(ByVal steps As Queue(Of String))
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            SyncLock steps
                steps.Enqueue(line)
            End SyncLock
            line = Console.ReadLine()
        Loop
    End Sub

    Private Sub Watch(ByVal steps As Queue(Of String))
        Dim idle As Integer = CInt(If(Environment.GetEnvironmentVariable("RUNNER_IDLE"), "2000"))
        Dim closed As New HashSet(Of Form)
        Do
            Thread.Sleep(100)
            Dim forms As Form() = Application.OpenForms.Cast(Of Form)().ToArray()
            ' A program busy on its own thread is not idle.
            Dim asked As Date = Now
            Try
                If forms.Length > 0 Then forms(0).Invoke(New MethodInvoker(Sub() LastEvent = LastEvent))
            Catch ex As Exception
            End Try
            If (Now - asked).TotalMilliseconds > 200 Then LastEvent = Now
            For Each f As Form In forms
                If f.GetType().Name = "MessageBoxForm" AndAlso closed.Add(f) Then
                    Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                    Console.WriteLine("MSG " & text.Replace(vbCr, "").Replace(vbLf, " "))
                    f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                    LastEvent = Now
                End If
            Next
            SyncLock steps
                Dim boxOpen As Boolean = forms.Any(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso Not f.IsDisposed)
                If boxOpen OrElse Busy Then
                    LastEvent = Now
                ElseIf steps.Count > 0 AndAlso TryStep(forms, steps.Peek()) Then
                    steps.Dequeue()
                    LastEvent = Now
                ElseIf steps.Count = 0 AndAlso (Now - LastEvent).TotalMilliseconds > idle Then
                    For Each f As Form In forms
                        If f.Visible Then Console.WriteLine("OPEN " & f.Name & ": " & f.Text & String.Concat(f.Controls.Cast(Of Control)().Select(Function(c) " | " & c.Text)))
                    Next
                    Environment.Exit(0)
                End If
            End SyncLock
        Loop
    End Sub

    ' Carries out one step on the first shown form that has a shown control of that name.
    Private Function TryStep(ByVal forms As Form(), ByVal [step] As String) As Boolean
        Dim name As String = [step].Split("="c)(0)
        If name.Contains("\") Then
            Dim cut As Integer = name.LastIndexOf("\"c)
            SetValue(name.Substring(0, cut), name.Substring(cut + 1), [step].Substring(name.Length + 1))
            Return True
        End If
        For Each f As Form In forms
            Dim done As Boolean = CBool(f.Invoke(New Func(Of Boolean)(
                Function()
                    Dim found As Control() = f.Controls.Find(name, True)
                    If Not f.Visible OrElse f.Opacity < 1 OrElse found.Length = 0 OrElse Not found(0).Visible Then Return False
                    Busy = True
                    f.BeginInvoke(New MethodInvoker(Sub() Act(found(0), [step].Substring(name.Length))))
                    Return True
                End Function)))
            If done Then Return True
        Next
        Return False
    End Function

    ' Run apart from the check, so that a modal message that the action opens does not hold up
    ' the watcher; the next step waits until this one has returned.
    Private Sub Act(ByVal control As Control, ByVal value As String)
        Try
            If TypeOf control Is TrackBar Then
                CType(control, TrackBar).Value = CInt(value.Substring(1))
                GetType(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
            ElseIf value.StartsWith("=") Then
                control.Text = value.Substring(1)
            Else
                CType(control, Button).PerformClick()
            End If
        Catch ex As Exception
            ' An error that the program leaves unhandled ends it, as a click does when it runs on
            ' its own.
            Console.WriteLine("ERROR " & ex.GetType().Name)
            Environment.Exit(1)
        End Try
        Busy = False
    End Sub

    ''' <summary>Starts a program through this runner in the folder given, in a new process.</summary>
    Public Function Start(ByVal folder As String, ByVal program As String, ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Assembly.GetExecutingAssembly().Location & """ """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.WorkingDirectory = folder
        Dim p As Process = Process.Start(info)
        p.BeginErrorReadLine()
        Return p
    End Function

    ''' <summary>Waits for a program started by Start to end and returns what it printed.</summary>
    Public Function Finish(ByVal p As Process) As String
        p.StandardInput.Close()
        Dim output As Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
        If Not p.WaitForExit(120000) Then p.Kill()
        Return output.Result
    End Function

    ''' <summary>Starts a program through this runner and returns what it printed when it ended.</summary>
    Public Function Run(ByVal folder As String, ByVal program As String, ParamArray args() As String) As String
        Return Finish(Start(folder, program, args))
    End Function

    ''' <summary>A new empty working folder.</summary>
    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Sets a value under HKCU (Nothing deletes the whole key), closing the key so
    ''' that other processes see it.</summary>
    Public Sub SetValue(ByVal key As String, ByVal name As String, ByVal value As Object)
        If value Is Nothing Then
            Registry.CurrentUser.DeleteSubKeyTree(key, False)
            Return
        End If
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(key)
            k.SetValue(name, value)
        End Using
    End Sub

    ''' <summary>Reads a value under HKCU afresh (Nothing where it is missing).</summary>
    Public Function GetValue(ByVal key As String, ByVal name As String) As Object
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(key)
            Return If(k Is Nothing, Nothing, k.GetValue(name))
        End Using
    End Function

End Module
