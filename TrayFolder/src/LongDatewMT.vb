Imports Microsoft.Win32

''' <summary>
''' Hidden helper form: a 75 ms timer, zero opacity, minimized and kept off the taskbar, drives all
''' the title work.
''' </summary>
Public Class LongDatewMT
    Inherits System.Windows.Forms.Form
    'setwindowtext - sets the text in the title bar
    'getwindowtext - retrieves the text from the title bar
    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Declare Function GetForegroundWindow Lib "user32" () As Integer 'retrieves handle of the active window
    Private Declare Function FindWindowEx Lib "user32" _
                                          Alias "FindWindowExA" _
                                           (ByVal hWnd1 As Integer, _
                                           ByVal hWnd2 As Integer, _
                                          <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz1 As String, _
                                          <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Declare Function IsIconic Lib "user32" (ByVal hwnd As Integer) As Integer 'if minimized returns a > 0
    Declare Function GetClientRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer ' Returns the width & height of the client area of the window
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    '  Private Structures:
    Structure RECT
        ''' <summary>
        ''' Fields are filled by position, not name: GetClientRect writes left, top, right, bottom,
        ''' so theLeft receives right and theRight receives top.
        ''' </summary>
        Dim theTop As Integer
        Dim theRight As Integer
        Dim theLeft As Integer
        Dim theBottom As Integer
    End Structure

    'Window size/position
    'border
    Private h1 As Integer   'active window handle #1
    Private h2 As Integer   'active window handle #2
    Private h3 As Integer
    'text
    Private tm1 As String
    Private tm2 As String
    Private tm3 As String
    Private tex1 As String
    Private tex2 As String
    Private tex3 As String

    'Titlebar is not in focus variables
    Private tt1 As String
    Private tt2 As String
    Private tt3 As String
    'text length
    Private lent1 As Short
    Private lent2 As Short
    Private lent3 As Short

    Private rec As RECT     'hold the width of the window
    Private hwnd1 As Long
    Private hwnd2 As Long
    Private hwnd3 As Long
    ''' <summary>
    ''' 1 means Display runs on the next tick; Display or the tick then sets it to 2.
    ''' </summary>
    Private x As Integer     'a counter to call the sub Display
    Private RegKey As RegistryKey               ' Registry Key variable
    Dim windowwidth As Integer

    Private Sub LongDatewMT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Minimized
        ' GetWindowText writes into these 256-character buffers, so titles are cut at 255
        ' characters; Left then trims to the returned length.
        tex1 = New String(" ", 256)
        tex2 = New String(" ", 256)
        tex3 = New String(" ", 256)
        
        'watches for the window text changing
        hwnd1 = FindWindowEx(0, 0, Nothing, Nothing)

        ' The stamp changes once a minute, e.g. "…        09:41" becomes "…        09:42".
        tt1 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
        x = 1
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'watches for the window text changing
        hwnd2 = FindWindowEx(0, 0, Nothing, Nothing)

        tt2 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
        If x = 1 Then
            Display()
            x = 2
        End If
        Me.WindowState = FormWindowState.Minimized


        ' tt1 is the stamp at the last sync, so this is true only when the minute has rolled over.
        If tt1 <> tt2 Then
            ' Refreshing needs at least 550 pixels, more than the 500 needed to add the date.
            If windowwidth >= 550 Then
                'WATCHES SO THE DATE DOES NOT GET ADDED MORE & MORE EACH DAY
                If lent1 <= 40 Then
                    lent2 = GetWindowText(h2, tex2, 256)
                    tm2 = Microsoft.VisualBasic.Left(tex2, lent2)
                    ' The title is recognized as ours only when it is exactly the original, 20
                    ' spaces and the stamp.
                    If tm2 = tm1 & "                    " & tt3 Then
                        tt3 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
                        tm2 = tm3 & "                    " & tt3
                        SetWindowText(h1, tm2)
                    End If
                    'resets it so there are not many calls without the previous call finishing
                    tt1 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
                    tt2 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
                End If
            End If
        End If

        ' Read on every tick, so clearing the setting takes effect within about 75 ms.
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Titlebar\Tray Folder\Settings")
        Dim idState As Object = If(RegKey Is Nothing, 0.0, RegKey.GetValue("ldmt", 0.0))
        If RegKey IsNot Nothing Then RegKey.Close()
        ' A value of 0, or no value or key at all, restores the title and closes the helper.
        If idState = 0 Then
            SetWindowText(h1, tm1)  'sets the window back to its original state
            Me.Hide()
            Me.Close()
        End If

        CheckTheWidth()        'makes sure if the window is minimised then the window is resized the text is not sent 

        ' Focus moved off h1: its title is restored, and Display adopts the new window on the next
        ' tick.
        If h1 <> h2 Then

            lent1 = GetWindowText(h1, tex1, 256)    'gets the length of the original text
            tm1 = Microsoft.VisualBasic.Left(tex1, lent1)                 'crops the extra space off the original text
            ' Only a window 550 or more wide has its stamp refreshed; a narrower one keeps the one
            ' Display wrote.
            If windowwidth >= 550 Then tt3 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")    'for someone to minimize the app with the original text with the concated text on it
            If tm1 = tm3 & "                    " & tt3 Then 'compares current title bar text with the original text to see if it has changed
                SetWindowText(h1, tm3)  'sets the window back to its original state
            End If
            h1 = 0
            x = 1
        End If

        ' FindWindowEx with no parent and no names returns the first top-level window, which
        ' changes when the window order changes.
        If hwnd1 <> hwnd2 Then
            'this is the active window
            h2 = GetForegroundWindow()

            If IsIconic(h2) = 0 Then 'is not minimized
                lent2 = GetWindowText(h2, tex2, 256)    'gets the length of the original text
                tm2 = Microsoft.VisualBasic.Left(tex2, lent2)  'crops the extra space off the original text
                If h1 = h2 Then 'same window

                    If tm2 = tm1 & "                    " & tt3 Then
                        hwnd1 = FindWindowEx(0, 0, Nothing, Nothing)
                        hwnd2 = FindWindowEx(0, 0, Nothing, Nothing)
                        Exit Sub
                    ElseIf tm2 <> tm1 & "                    " & tt3 Then
                        tm2 = tm2 & "                    " & tt3
                        hwnd1 = FindWindowEx(0, 0, Nothing, Nothing)
                        hwnd2 = FindWindowEx(0, 0, Nothing, Nothing)
                    End If
                End If
                ' Forces Display to run again on the next tick.
                x = 1
            End If

        End If


    End Sub

    Private Sub Display()
        ' Minimized windows are skipped and keep their title.
        h1 = GetForegroundWindow()
        If IsIconic(h1) = 0 Then
            lent1 = GetWindowText(h1, tex1, 256)
            GetClientRect(h1, rec)                  'returns the width and heigth of the clientarea - hopefully we can get the height for the date to display on the second line
            tm1 = Microsoft.VisualBasic.Left(tex1, lent1)
            tm3 = tm1
            windowwidth = rec.theLeft - rec.theRight
            'if the window is open and is long enough to display then write the long date

            If windowwidth >= 500 Then
                ' Titles over 40 characters are left alone.
                If lent1 <= 40 Then
                    tt3 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
                    tm2 = tm1 & "                    " & tt3
                    SetWindowText(h1, tm2)
                    tm3 = tm1
                    x = 2
                End If

            End If
            ' Resyncs every compare pair so the next tick sees no change.
            hwnd1 = FindWindowEx(0, 0, Nothing, Nothing)
            hwnd2 = FindWindowEx(0, 0, Nothing, Nothing)
            tt1 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
            tt2 = Format(Now, "Long Date") & "        " & Format(Now, "HH:mm")
            h1 = GetForegroundWindow()
            h2 = GetForegroundWindow()
        End If
    End Sub

    Private Sub CheckTheWidth()
        h2 = GetForegroundWindow()
        If IsIconic(h2) = 0 Then
            lent2 = GetWindowText(h2, tex2, 256)
            GetClientRect(h2, rec)
            tm2 = Microsoft.VisualBasic.Left(tex2, lent2)
            Dim clientWidth As Integer = rec.theLeft - rec.theRight

            ' A narrowed window loses the suffix; x = 1 lets Display add it back once it is wide
            ' again.
            If clientWidth < 500 Then
                If tm2 = tm1 & "                    " & tt3 Then
                    SetWindowText(h2, tm1)
                    x = 1
                End If
            End If
        End If
    End Sub
End Class
