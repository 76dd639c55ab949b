''' <summary>
''' A minimized timer form that appends a stamp (20 spaces, the short date, 8 spaces and the
''' culture's Short Time) to the foreground window's title, and removes it later. Each Timer1_Tick
''' may call Display to stamp, refresh the stamp when the formatted time string changes, restore the
''' title and close when the sdt registry value reads 0, and call CheckTheWidth. Losing focus, a
''' change in the top window or narrowing below 500 sets x to 1, so the next tick stamps again. h1,
''' tm1, tm3 and tt3 together record which window was stamped, its original title and the stamp
''' itself.
''' </summary>
Public Class ShortDatewT
    Dim h1 As Integer
    Dim h2 As Integer
    Dim h3 As Integer
    Dim tm1 As String
    Dim tm2 As String
    Dim tm3 As String
    Dim tex1 As String
    Dim tex2 As String
    Dim tex3 As String
    Dim tt1 As String
    Dim tt2 As String
    ''' <summary>
    ''' tt3 is the stamp currently on screen; tt1 and tt2 hold the same text sampled at different
    ''' times, so a mismatch means the shown time would change.
    ''' </summary>
    Dim tt3 As String
    Dim lent1 As Short
    Dim lent2 As Short
    Dim lent3 As Short
    Dim rec As RECT
    Dim hwnd1 As Long
    Dim hwnd2 As Long
    Dim hwnd3 As Long
    Dim x As Integer

    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz1 As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Declare Function IsIconic Lib "user32" Alias "IsIconic" (ByVal hwnd As Integer) As Integer
    Declare Function GetClientRect Lib "user32" Alias "GetClientRect" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)

    Dim RegKey As Microsoft.Win32.RegistryKey
    Dim windowwidth As Integer
    Public Structure RECT
        Public theTop As Integer
        Public theRight As Integer
        Public theLeft As Integer
        Public theBottom As Integer
    End Structure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ShortDatewT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized

        ' GetWindowTextA writes into this 256-space buffer and returns the character count, which
        ' Left uses to cut the title out.
        tex1 = New String(" "c, 256)
        tex2 = New String(" "c, 256)
        tex3 = New String(" "c, 256)
        hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt1 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
        x = 1
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt2 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
        ' Display runs once per request; x becomes 2 afterwards, so later ticks only watch for
        ' changes.
        If x = 1 Then
            Call Display()
            x = 2
        End If
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized

        If tt1 <> tt2 Then
            If windowwidth >= 550 AndAlso lent1 <= 40 Then
                lent2 = GetWindowText(h2, tex2, 256)
                tm2 = Microsoft.VisualBasic.Strings.Left(tex2, lent2)
                If tm2 = tm1 & "                    " & tt3 Then
                    tt3 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
                    tm2 = tm3 & "                    " & tt3
                    SetWindowText(h1, tm2)
                End If
                ' Resyncing tt1 and tt2 stops the refresh until the next change; if the width test
                ' fails they stay unequal and the test repeats each tick.
                tt1 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
                tt2 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
            End If
        End If
        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Garlarix\Tray Folder\Settings")
        ' A missing value or key defaults to 0.0, so an absent setting also turns the feature off.
        Dim regValue As Object = If(RegKey Is Nothing, 0.0, RegKey.GetValue("sdt", 0.0))
        If RegKey IsNot Nothing Then RegKey.Close()
        If regValue = 0 Then
            ' The last window that Display stamped gets its unstamped title back before the form
            ' closes.
            SetWindowText(h1, tm1)
            Me.Hide()
            Me.Close()
        End If
        Call CheckTheWidth()
        If h1 <> h2 Then
            lent1 = GetWindowText(h1, tex1, 256)
            tm1 = Microsoft.VisualBasic.Strings.Left(tex1, lent1)
            ' Only a window 550 or more wide has its stamp refreshed; a narrower one keeps the one
            ' Display wrote.
            If windowwidth >= 550 Then tt3 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
            ' tm1 was just reread from the old window, so it equals tm3 plus the stamp only if the
            ' stamp is still there.
            If tm1 = tm3 & "                    " & tt3 Then
                SetWindowText(h1, tm3)
            End If
            h1 = 0
            x = 1
        End If
        If hwnd1 <> hwnd2 Then
            h2 = GetForegroundWindow()
            ' A minimized foreground window ends the tick before x is reset, so nothing is stamped
            ' while it is in front.
            If IsIconic(h2) Then Exit Sub
            lent2 = GetWindowText(h2, tex2, 256)
            tm2 = Microsoft.VisualBasic.Strings.Left(tex2, lent2)
            If h1 = h2 Then
                If tm2 = tm1 & "                    " & tt3 Then
                    hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
                    hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
                    Exit Sub
                ElseIf tm2 <> tm1 & "                    " & tt3 Then
                    tm2 = tm2 & "                    " & tt3
                    hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
                    hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
                End If
            End If
            x = 1
        End If
    End Sub
    Private Sub Display()
        h1 = GetForegroundWindow()
        If IsIconic(h1) Then Exit Sub
        lent1 = GetWindowText(h1, tex1, 256)
        GetClientRect(h1, rec)
        tm1 = Microsoft.VisualBasic.Strings.Left(tex1, lent1)
        tm3 = tm1
        ' By field position, theLeft holds the client right edge and theRight the top, which is 0,
        ' so this difference is the client width.
        windowwidth = rec.theLeft - rec.theRight
        If windowwidth >= 500 AndAlso lent1 <= 40 Then
            tt3 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
            tm2 = tm1 & "                    " & tt3
            SetWindowText(h1, tm2)
            tm3 = tm1
            x = 2
        End If
        ' Sampling the top window, the time and the foreground handle after stamping makes the
        ' next tick's comparisons start from the state just produced.
        hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
        hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt1 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
        tt2 = Format(Now, "Short Date") & "        " & Format(Now, "Short Time")
        ' h1 is set again even when the size test skipped the stamp, so the focus test tracks this
        ' window either way.
        h1 = GetForegroundWindow()
        h2 = GetForegroundWindow()
    End Sub
    ''' <summary>
    ''' CheckTheWidth restores tm1 to the foreground window when its client width falls below 500
    ''' and its title still equals tm1 plus tt3, then resets x. Example: a width of 450 with a
    ''' stamped title is restored, while a width of 500 or 700 leaves the title as it is.
    ''' </summary>
    Private Sub CheckTheWidth()
        h2 = GetForegroundWindow()
        If IsIconic(h2) Then Exit Sub
        lent2 = GetWindowText(h2, tex2, 256)
        GetClientRect(h2, rec)
        tm2 = Microsoft.VisualBasic.Strings.Left(tex2, lent2)
        Dim l As Integer = rec.theLeft - rec.theRight
        If l > 500 Then Exit Sub
        If l < 500 Then
            If tm2 = tm1 & "                    " & tt3 Then
                SetWindowText(h2, tm1)
                x = 1
            End If
        End If
    End Sub
End Class
