Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Application
Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Public Class InternationalDate

    ''' <summary>
    ''' Fields are laid out in Win32 RECT order (left, top, right, bottom), so theLeft receives the
    ''' right edge and theRight the top, which GetClientRect sets to 0; theLeft - theRight is
    ''' therefore the client width.
    ''' </summary>
    Public Structure RECT
        Dim theTop As Int32
        Dim theRight As Int32
        Dim theLeft As Int32
        Dim theBottom As Int32
    End Structure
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
    Dim tt3 As String
    Dim lent1 As Int16
    Dim lent2 As Int16
    Dim lent3 As Int16
    Dim rec As RECT
    Dim hwnd1 As Long
    Dim hwnd2 As Long
    Dim hwnd3 As Long
    Dim x As Integer
    Dim RegKey As RegistryKey
    Dim windowwidth As Integer

#Region "API Functions"

    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" _
    (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, _
     <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz1 As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) _
     As Integer
    Declare Function IsIconic Lib "user32" (ByVal hwnd As Int32) As Int32
    Declare Function GetClientRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

#End Region

    Private Sub InternationalDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Minimized
        ' GetWindowTextA writes into the string passed in, so each buffer must already hold at
        ' least the 256 characters given as cch.
        tex1 = New String(" ", 256)
        tex2 = New String(" ", 256)
        tex3 = New String(" ", 256)
        ' With no parent, child or names, FindWindowEx returns the first top-level window in Z
        ' order; a different result on a later tick means that order changed.
        hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt1 = Format(Now(), Format(Now, "yyyy-MM-dd"))
        x = 1
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt2 = Format(Now(), Format(Now, "yyyy-MM-dd"))
        ' x = 1 means Display runs on this tick to pick up the current foreground window.
        If x = 1 Then
            Display()
            x = 2
        End If
        Me.WindowState = FormWindowState.Minimized

        'the code below compares the international date with what is on the titlebar at the time date format change event occurs
        If tt1 <> tt2 Then
            If windowwidth >= 550 Then
                If lent1 <= 40 Then
                    lent2 = GetWindowText(h2, tex2, 256)
                    tm2 = Strings.Left(tex2, lent2)
                    ' A dated title always has the form original title, 20 spaces, date; every
                    ' check and restore matches this exact text.
                    If tm2 = tm1 & "                    " & tt3 Then
                        tt3 = Format(Now(), Format(Now, "yyyy-MM-dd"))
                        tm2 = tm3 & "                    " & tt3
                        SetWindowText(h1, tm2)
                    End If
                    tt1 = Format(Now(), Format(Now, "yyyy-MM-dd"))
                    tt2 = Format(Now(), Format(Now, "yyyy-MM-dd"))
                End If
            End If
        End If
        'this code closes this form if the settings requires it
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Titlebar\Tray Folder\Settings")
        Dim response
        response = If(RegKey Is Nothing, 0.0, RegKey.GetValue("id", 0.0))
        If RegKey IsNot Nothing Then RegKey.Close()
        ' A missing "id" value or key reads as 0, so the original title is restored and the form
        ' closes.
        If response = 0 Then
            SetWindowText(h1, tm1)
            Me.Hide()
            Me.Close()
        End If

        'this code checks if the foreground window is too narrow to permit date display
        'and if it is then too narrow it strips the date from that window
        CheckTheWidth()

        'this code discovers if window h1 is no longer in the foreground and if so it 
        'reinstates the international date and restarts the process of discovery/display
        If h1 <> h2 Then
            lent1 = GetWindowText(h1, tex1, 256)
            tm1 = Strings.Left(tex1, lent1)
            ' Only a window 550 or more wide has its stamp refreshed; a narrower one keeps the one
            ' Display wrote.
            If windowwidth >= 550 Then tt3 = Format(Now(), Format(Now, "yyyy-MM-dd"))
            If tm1 = tm3 & "                    " & tt3 Then
                SetWindowText(h1, tm3)
            End If
            h1 = 0
            x = 1
        End If
        'this code discovers if window h2 is no longer in the foreground and if so it 
        'captures the window name for the next window h1 to be displayed
        If hwnd1 <> hwnd2 Then
            h2 = GetForegroundWindow()
            ' A minimized foreground window ends the tick before x is set, so the check repeats on
            ' the next tick.
            If IsIconic(h2) Then
                Exit Sub
            End If
            lent2 = GetWindowText(h2, tex2, 256)
            tm2 = Strings.Left(tex2, lent2)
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
        If IsIconic(h1) Then
            Exit Sub
        End If
        lent1 = GetWindowText(h1, tex1, 256)
        GetClientRect(h1, rec)
        tm1 = Strings.Left(tex1, lent1)
        tm3 = tm1
        ' The date is added at 500 or wider here, refreshed on a new day only at 550 or wider, and
        ' stripped below 500.
        windowwidth = rec.theLeft - rec.theRight
        If windowwidth >= 500 Then
            ' Titles longer than 40 characters never get the date.
            If lent1 <= 40 Then
                tt3 = Format(Now(), Format(Now, "yyyy-MM-dd"))
                tm2 = tm1 & "                    " & tt3
                SetWindowText(h1, tm2)
                tm3 = tm1
                x = 2
            End If
        End If
        hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
        hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt1 = Format(Now(), Format(Now, "yyyy-MM-dd"))
        tt2 = Format(Now(), Format(Now, "yyyy-MM-dd"))
        h1 = GetForegroundWindow()
        h2 = GetForegroundWindow()
    End Sub
    Private Sub CheckTheWidth()
        h2 = GetForegroundWindow()
        If IsIconic(h2) Then
            Exit Sub
        End If
        lent2 = GetWindowText(h2, tex2, 256)
        GetClientRect(h2, rec)
        tm2 = Strings.Left(tex2, lent2)
        Dim i As Integer = rec.theLeft - rec.theRight
        ' A width of exactly 500 matches neither branch, so the title is left as it is.
        If i > 500 Then
            Exit Sub
        ElseIf i < 500 Then
            If tm2 = tm1 & "                    " & tt3 Then
                SetWindowText(h2, tm1)
                x = 1
            End If

        End If
    End Sub
End Class
