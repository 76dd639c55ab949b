Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class LongDate

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim h1, h2, h3 As Integer
    Dim tm1, tm2, tm3 As String
    Dim tex1, tex2, tex3 As String
    Dim tt1, tt2, tt3 As String
    Dim lent1, lent2, lent3 As Short
    Dim rec As RECT
    Dim hwnd1, hwnd2, hwnd3 As Long
    Private x As Integer
    Dim RegKey As RegistryKey

    ''' <summary>
    ''' Fields are filled by position, not by name: GetClientRect writes left, top, right,
    ''' bottom, so theTop gets left, theRight gets top, theLeft gets right and theBottom gets
    ''' bottom.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Dim theTop As Integer
        Dim theRight As Integer
        Dim theLeft As Integer
        Dim theBottom As Integer
    End Structure

    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Declare Function GetForegroundWindow Lib "user32" () As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz1 As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Declare Function IsIconic Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function GetClientRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private windowwidth As Integer 'the width of the active windows

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    Private Sub LongDate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowState = FormWindowState.Minimized 'hides the form
        ' The 256-space buffers match the cch passed to GetWindowText; Left trims them to the
        ' returned length, and a return of 0 gives an empty title.
        tex1 = New String(" "c, 256)
        tex2 = New String(" "c, 256)
        tex3 = New String(" "c, 256)

        ' With parent and child-after both 0 this returns the top-most top-level window; a
        ' different result on a later tick means another window came to the front.
        hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)

        tt1 = Format(Now, "Long Date") 'time 1 is set to the time of the first window focus

        ' Makes the first tick call Display.
        x = 1 'so that time display activates
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt2 = Format(Now, "Long Date")

        If x = 1 Then
            Display() 'places  the current timer in the titlebar
            x = 2 'does not allow proceed to next line
        End If

        WindowState = FormWindowState.Minimized 'keeps the form minimized

        ' The day has rolled over since the last Display, so the date in the title is
        ' rewritten in place.
        If tt1 <> tt2 Then

            If windowwidth >= 550 Then
                If lent1 <= 40 Then
                    lent2 = CShort(GetWindowText(h2, tex2, 256)) 'stores the length of tex2
                    tm2 = Microsoft.VisualBasic.Left(tex2, lent2) 'stores the retrieved text of lenght = lent2 to tm2
                    ' Only when the title still ends with the date written earlier, so a title
                    ' the window has changed itself is left alone.
                    If tm2 = tm1 & "                    " & tt3 Then '3 if changes the 'normal' titlebar
                        tt3 = Format(Now, "Long Date")
                        tm2 = tm3 & "                    " & tt3
                        SetWindowText(h1, tm2)
                    End If 'otherwise the new time is identical to the previous one
                    'and there is no need to change anything in the titlebar of h1
                    tt1 = Format(Now, "Long Date") 'sets tt1 to the new value
                    ' This is necessary so that this loop is ignored in the next tick since there's no need to make any changes
                    tt2 = Format(Now, "Long Date") 'this assignnment is performed so that the only line of code that follow get executed'
                End If
            End If
        End If

        ' A missing key or "ld" value reads as 0 and stops the program.
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Titlebar\Tray Folder\Settings") 'the registry key
        Dim value As Object
        value = If(RegKey Is Nothing, 0.0, RegKey.GetValue("ld", 0.0)) 'obtaining the value of the key
        If RegKey IsNot Nothing Then RegKey.Close()
        If value = 0 Then
            ' Puts the saved title back before exit; the rest of this tick still runs after
            ' Close.
            SetWindowText(h1, tm1)
            Me.Hide()
            Me.Close()
        End If

        CheckTheWidth()

        If h1 <> h2 Then 'when focus has shifted to h2 from h1

            lent1 = CShort(GetWindowText(h1, tex1, 256)) 'stores the length of tex1
            tm1 = Microsoft.VisualBasic.Left(tex1, lent1) 'stores the retrieved text of lenght = lent1 to tm1
            ' Only a window 550 or more wide has its stamp refreshed; a narrower one keeps the one
            ' Display wrote.
            If windowwidth >= 550 Then tt3 = Format(Now, "Long Date")
            If tm1 = tm3 & "                    " & tt3 Then 'removes the time if h2 was the active widow before focus shifted from it
                SetWindowText(h1, tm3)
            End If
            ' Cleared so the next Display takes the new foreground window, which x = 1
            ' triggers.
            h1 = 0
            x = 1
        End If

        If hwnd1 <> hwnd2 Then 'from i.e explorer to tray folder
            h2 = GetForegroundWindow()
            ' Leaves the whole tick and skips the x = 1 below until a non-minimized window is
            ' in front.
            If IsIconic(h2) Then Exit Sub 'does not process the current instance if an icon was clicked, instead waits for the next tick
            lent2 = CShort(GetWindowText(h2, tex2, 256)) 'stores the length of tex2
            tm2 = Microsoft.VisualBasic.Left(tex2, lent2) 'stores the retrieved text of lenght = lent2 to tm2
            If h1 = h2 Then
                If tm2 = tm1 & "                    " & tt3 Then 'checks if the program name in h2 equals the name in h1, hence was clicked to restore it
                    hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString) 'removes the time from the windowtitle first if the program is clicked from the tray
                    hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
                    Exit Sub
                ElseIf tm2 <> tm1 & "                    " & tt3 Then 'a different program was clicked, hence h1 <> h2
                    tm2 = tm2 & "                    " & tt3
                    hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString) 'these two lines get the current titlebar text
                    hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
                End If
            End If
            x = 1

        End If
    End Sub

    Private Sub Display()
        h1 = GetForegroundWindow()
        If IsIconic(h1) Then Exit Sub 'does not process the current instance if an icon was clicked, instead waits for the next tick
        lent1 = CShort(GetWindowText(h1, tex1, 256)) 'stores the length of tex1
        GetClientRect(h1, rec)

        tm1 = Microsoft.VisualBasic.Left(tex1, lent1) 'stores the retrieved text of lenght = lent1 to tm1
        tm3 = tm1
        ' A client rect has left and top at 0, so this is right minus 0; an 800 by 600 client
        ' area gives 800.
        windowwidth = rec.theLeft - rec.theRight 'stores the width, theRight and theLeft have negative values when subtracted the width results in negative values

        ' Wider than 500 pixels and at most 40 title characters; the rollover path uses 550
        ' instead.
        If windowwidth >= 500 Then
            If lent1 <= 40 Then 'allows for only known programs to be modified
                tt3 = Format(Now, "Long Date")
                ' Title, 20 spaces, long date; every restore and rollover check compares
                ' against exactly this string, so the separator must match everywhere.
                tm2 = tm1 & "                    " & tt3

                SetWindowText(h1, tm2)
                tm3 = tm1
                x = 2
            End If
        End If
        ' Resyncs every snapshot to now so the next tick sees no focus, window or date change.
        hwnd1 = FindWindowEx(0, 0, vbNullString, vbNullString)
        hwnd2 = FindWindowEx(0, 0, vbNullString, vbNullString)
        tt1 = Format(Now, "Long Date")
        tt2 = Format(Now, "Long Date")
        h1 = GetForegroundWindow()
        h2 = GetForegroundWindow()
    End Sub

    Private Sub CheckTheWidth()
        h2 = GetForegroundWindow()
        If IsIconic(h2) Then Exit Sub 'does not process the current instance if an icon was clicked, instead waits for the next tick
        lent2 = CShort(GetWindowText(h2, tex2, 256)) 'stores the length of tex2
        GetClientRect(h2, rec)
        tm2 = Microsoft.VisualBasic.Left(tex2, lent2) 'stores the retrieved text of lenght = lent2 to tm2
        Dim windowwidthtwo As Integer = rec.theLeft - rec.theRight
        ' At exactly 500 neither branch runs, so the date stays.
        If windowwidthtwo > 500 Then
            Exit Sub
        Else
            If windowwidthtwo < 500 Then
                If tm2 = tm1 & "                    " & tt3 Then 'checks if the program name in h2 equals the name in h1, hence was clicked to restore it
                    SetWindowText(h2, tm1)
                    x = 1
                End If
            End If
        End If
    End Sub

End Class
