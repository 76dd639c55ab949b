Imports Microsoft.Win32
Friend Class LoginForm
    Public Sub New()

        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Private Const MapStart As Short = 1
    ''' <summary>
    ''' The Base64 alphabet in index order; InitializeEncodeTable builds both lookup maps from it.
    ''' </summary>
    Private Const Base64Chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"

    <STAThread()> Shared Sub Main()
        Application.Run(New LoginForm)
    End Sub

    Private Sub Login_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim RegKey As RegistryKey
        Me.Hide()
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            MsgBox("This program is already running !", MsgBoxStyle.Critical, "Fallout[tf2]")
            End
        End If
        ' A missing Settings key makes OpenSubKey return Nothing, and the call on it then fails;
        ' that error and any other jump to Nosettings.
        On Error GoTo Nosettings
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Titlebar\Tray Folder\Settings", True)
        ' A missing value returns Nothing, and an empty string also equals Nothing in Visual
        ' Basic, so both count as having no password.
        If RegKey.GetValue("tf04") = Nothing Then
            MsgBox("You need to create a password before using the 'Run' commands.", MsgBoxStyle.Information)
            End
        End If
        If Not RegKey.GetValue("tf04") = Nothing Then
            Me.VerifyPasswordBox.Visible = False
            Me.PasswordLabel.Visible = True
            Me.CurrentPasswordLabel.Visible = False
            Me.OkButton.Visible = True
            Me.ChangeButton.Visible = False
            Me.PasswordBox.Text = ""
            Me.PasswordBox.Visible = True
        End If
        Exit Sub
Nosettings:
        MsgBox("On the program's first run use the Start Menu's Tray Folder shortcut.", MsgBoxStyle.Information)
        End
    End Sub
    Dim nl
    ''' <summary>
    ''' Base64EncMap turns a 6-bit value into its symbol, and Base64DecMap turns a character code
    ''' from 0 to 127 back into that value.
    ''' </summary>
    Dim Base64EncMap(0 To 63) As Object
    Dim Base64DecMap(0 To 127) As Object
    Dim AppPath As String = Application.StartupPath
    Public IsAccepted As Boolean

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DismissButton.Click
        IsAccepted = False
        Application.Exit()
    End Sub
    ''' <summary>
    ''' This must run before Base64Encode or Base64Decode; for example, Base64DecMap(Asc("a")),
    ''' which is Base64DecMap(97), becomes 26.
    ''' </summary>
    Public Sub InitializeEncodeTable()
        Dim i As Object
        Dim alf As Object
        nl = "<P>" & vbNewLine
        alf = Len(Base64Chars)
        For i = 0 To alf - 1
            Base64EncMap(i) = Mid$(Base64Chars, i + 1, 1)
        Next i
        For i = 0 To alf - 1
            Base64DecMap(Asc(Base64EncMap(i))) = i
        Next
    End Sub
    Public Function Base64Encode(ByRef plain) As Object
        Dim aa
        Dim bb
        Dim cc
        Dim ii
        If Len(plain) = 0 Then
            Base64Encode = ""
            Exit Function
        End If
        Dim temp2 As Object
        ' bb is the length rounded down to a multiple of 3, so each loop pass packs three
        ' characters into four symbols; "Man" (77, 97, 110) gives 19, 22, 5, 46, which is "TWFu".
        bb = (Len(plain) \ 3) * 3
        Dim u
        For ii = 1 To bb Step 3
            aa = Asc(Mid(plain, ii + 0, 1))
            u = Asc(Mid(plain, ii + 1, 1))
            cc = Asc(Mid(plain, ii + 2, 1))
            temp2 = temp2 & Base64EncMap(aa \ 4 And 63)
            temp2 = temp2 & Base64EncMap(((aa * 16) And 48) + ((u \ 16) And 15))
            temp2 = temp2 & Base64EncMap(((u * 4) And 60) + ((cc \ 64) And 3))
            temp2 = temp2 & Base64EncMap(cc And 63)
        Next
        ' After the loop ii is bb + 1, so the 1 or 2 leftover characters become 2 symbols plus
        ' "==" or 3 symbols plus "=".
        If bb < Len(plain) Then
            aa = Asc(Mid(plain, ii + 0, 1))
            temp2 = temp2 & Base64EncMap(aa \ 4 And 63)
            If (Len(plain) Mod 3 = 2) Then
                u = Asc(Mid(plain, ii + 1, 1))
                temp2 = temp2 & Base64EncMap(((aa * 16) And 48) + ((u \ 16) And 15))
                temp2 = temp2 & Base64EncMap((u * 4) And 60)
            Else
                temp2 = temp2 & Base64EncMap(((aa * 16) And 48))
                temp2 = temp2 & "="
            End If
            temp2 = temp2 & "="
        End If
        Base64Encode = temp2
    End Function
    Public Function Base64Decode(ByRef scrambled) As Object
        Dim a
        Dim b
        Dim mods
        Dim i
        If Len(scrambled) = 0 Then
            Base64Decode = ""
            Exit Function
        End If
        mods = Len(scrambled)
        ' Trailing "=" padding is dropped, so mods counts only the data symbols.
        Do While (Mid(scrambled, mods, 1) = "=")
            mods = mods - 1
        Loop
        Dim temp2 As Object = ""
        Dim c
        Dim d
        ' For example "TWE=" gives mods 3 and a 0, so the loop is skipped and the tail decodes
        ' T=19 and W=22 to 77 ("M"), then E=4 to 97 ("a").
        a = (mods \ 4) * 4
        For i = 1 To a Step 4
            b = Base64DecMap(Asc(Mid(scrambled, i + 0, 1)))
            c = Base64DecMap(Asc(Mid(scrambled, i + 1, 1)))
            d = Base64DecMap(Asc(Mid(scrambled, i + 2, 1)))
            Dim temp3
            temp3 = Base64DecMap(Asc(Mid(scrambled, i + 3, 1)))
            temp2 = temp2 & Chr(((b * 4) And 255) + ((c \ 16) And 3))
            temp2 = temp2 & Chr(((c * 16) And 255) + ((d \ 4) And 15))
            temp2 = temp2 & Chr(((d * 64) And 255) + (temp3 And 63))
        Next
        ' i is a + 1 here, so a single leftover symbol, which is too few bits for a character, is
        ' ignored.
        If i < mods Then
            b = Base64DecMap(Asc(Mid(scrambled, i + 0, 1)))
            c = Base64DecMap(Asc(Mid(scrambled, i + 1, 1)))
            temp2 = temp2 & Chr(((b * 4) And 255) + ((c \ 16) And 3))
            If (mods Mod 4 = 3) Then
                d = Base64DecMap(Asc(Mid(scrambled, i + 2, 1)))
                temp2 = temp2 & Chr(((c * 16) And 255) + ((d \ 4) And 15))
            End If
        End If
        Base64Decode = temp2
    End Function

    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        Dim regkey As RegistryKey
        InitializeEncodeTable()
        Me.Hide()
        Dim savedpassword As String
        regkey = Registry.CurrentUser.OpenSubKey("Software\Titlebar\Tray Folder\Settings")
        ' The stored value is Base64 text, and an absent value gives the default 0.0, which
        ' becomes "0" in this string.
        savedpassword = regkey.GetValue("tf04", 0.0)
        VerifyPasswordBox.Text = savedpassword
        ' The hidden VerifyPasswordBox only holds the decoded password for the comparison.
        Me.VerifyPasswordBox.Text = Base64Decode(Me.VerifyPasswordBox.Text)
        Me.VerifyPasswordBox.Visible = False
        ' An empty or wrong entry ends the process at once, with no retry.
        If Me.PasswordBox.Text = "" Then End
        If Not Me.PasswordBox.Text = Me.VerifyPasswordBox.Text Then End
        If Me.PasswordBox.Text = Me.VerifyPasswordBox.Text Then
            ' The program's folder in the per-user layout, else the folder this gate runs from.
            Dim program As String = "C:\Documents and Settings\" & Environment.UserName & "\Program Files\Tray Folder\Tray Folder.exe"
            If Not IO.File.Exists(program) Then program = AppPath & "\Tray Folder.exe"
            ' The quotes keep a path with spaces as one argument, and the gate exits once the
            ' program has started.
            Shell("""" & program & """", AppWinStyle.NormalFocus)
            Application.Exit()
        End If
    End Sub
End Class
