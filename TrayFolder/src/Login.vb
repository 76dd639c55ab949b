Imports System.ComponentModel
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Environment

''' <summary>
''' Login dialog that checks the typed password against a stored Base64 value, then reopens the
''' Cycling Folder. The Cycling Folder is reopened from its renamed folder or its zipped "Cycling"
''' file. Typing "change" as the password switches the same controls into a change-password flow.
''' The hidden VerifyPassword text box holds the decoded stored password between the OK handlers.
''' </summary>
Friend Class Login
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' ANSI shell call, used only to open the reopened Cycling Folder in a shell window.
	''' </summary>
	Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
	''' <summary>
	''' Used both as the ShellExecute show mode and as the WindowStyle of the recreated Start Menu
	''' shortcut.
	''' </summary>
	Const SW_SHOWNORMAL As Short = 1
	''' <summary>
	''' Standard Base64 alphabet; a character's position here is its 6-bit value, so "T" is 19 and
	''' "W" is 22.
	''' </summary>
	Const BASE_64_MAP_INIT As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
    Dim nl As Object
	''' <summary>
	''' Filled by initCodecs: index 0 to 63 gives the alphabet character.
	''' </summary>
	Dim Base64EncMap(63) As Object
	''' <summary>
	''' Reverse table indexed by character code, so Base64DecMap(Asc("T")) is 19; only the 64
	''' alphabet codes are filled.
	''' </summary>
	Dim Base64DecMap(127) As Object
    ''' <summary>
    ''' Program folder, which holds the readme files, the shortcut icon source and the ProtectBackup
    ''' and StartBackup files.
    ''' </summary>
    Dim AppPath As String = Application.StartupPath
    ''' <summary>
    ''' Set True only after a matching password reopens the folder, and False on Cancel.
    ''' </summary>
    Public LoginSucceeded As Boolean

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		LoginSucceeded = False
		Me.Close()
	End Sub
	
	''' <summary>
	''' Must run before base64Encode or base64Decode, because both read the maps it fills; each
	''' handler that encodes or decodes calls it first.
	''' </summary>
	Sub initCodecs()
		Dim i As Object
		nl = "<P>" & vbCrLf
		' Mid is 1-based, hence i + 1 for a 0-based array.
		For i = 0 To Len(BASE_64_MAP_INIT) - 1
			Base64EncMap(i) = Mid(BASE_64_MAP_INIT, i + 1, 1)
		Next 
		' Built from the encoding map so the two tables are exact inverses.
		For i = 0 To Len(BASE_64_MAP_INIT) - 1
			Base64DecMap(Asc(Base64EncMap(i))) = i
		Next 
	End Sub
	
	''' <summary>
	''' Encodes each character code as a byte, three bytes to four characters. For "Man" (77, 97,
	''' 110) the four 6-bit groups are 19, 22, 5 and 46, giving "TWFu".
	''' </summary>
	Function base64Encode(ByRef plain As Object) As Object
		Dim ptr, by1, by2, by3, longer, shorter As Object
		If Len(plain) = 0 Then
			base64Encode = ""
			Exit Function
		End If
		' Length rounded down to a multiple of 3; for 5 characters this is 3, leaving 2 for the
		' tail.
		longer = (Len(plain) \ 3) * 3
		ptr = 1
		While ptr <= longer
			by1 = Asc(Mid(CStr(plain), CInt(ptr + 0), 1))
			by2 = Asc(Mid(CStr(plain), CInt(ptr + 1), 1))
			by3 = Asc(Mid(CStr(plain), CInt(ptr + 2), 1))
			' shorter starts as Nothing, which CStr turns into "", so the first append needs no
			' initial value.
			shorter = CStr(shorter) & CStr(Base64EncMap(CInt((by1 \ 4) And 63))) & CStr(Base64EncMap(CInt(((by1 * 16) And 48) + ((by2 \ 16) And 15)))) & CStr(Base64EncMap(CInt(((by2 * 4) And 60) + ((by3 \ 64) And 3)))) & CStr(Base64EncMap(CInt(by3 And 63)))
			ptr = ptr + 3
		End While
		' Tail of one or two bytes: two bytes give three characters and one "=", and one byte
		' gives two characters and "==". "Ma" becomes "TWE=" and "M" becomes "TQ==".
		If longer < Len(plain) Then
			by1 = Asc(Mid(CStr(plain), CInt(ptr + 0), 1))
			shorter = CStr(shorter) & CStr(Base64EncMap(CInt((by1 \ 4) And 63)))
			' With two bytes left, the last 6-bit group holds by2's low 4 bits shifted up by 2, so
			' "a" (97) gives 4, "E".
			If Len(plain) Mod 3 = 2 Then
				by2 = Asc(Mid(CStr(plain), CInt(ptr + 1), 1))
				shorter = CStr(shorter) & CStr(Base64EncMap(CInt(((by1 * 16) And 48) + ((by2 \ 16) And 15)))) & CStr(Base64EncMap(CInt((by2 * 4) And 60)))
			Else
				' With one byte left, only by1's low 2 bits remain, as 16 for "M", giving "Q";
				' this "=" and the one below make "==".
				shorter = CStr(shorter) & CStr(Base64EncMap(CInt((by1 * 16) And 48))) & "="
			End If
			shorter = CStr(shorter) & "="
		End If
		base64Encode = shorter
	End Function
	
	''' <summary>
	''' Reverses base64Encode, four characters to three bytes. Trailing "=" signs are skipped first,
	''' and the leftover two or three characters yield one or two bytes.
	''' </summary>
	Function base64Decode(ByRef scrambled As Object) As Object
		Dim ptr, padding, by1, by2, by3, by4, ip As Object
		If Len(scrambled) = 0 Then
			base64Decode = ""
			Exit Function
		End If
		' ip ends as the length without padding; "TWE=" gives 3.
		ip = Len(scrambled)
		While Mid(CStr(scrambled), CInt(ip), 1) = "="
			ip = ip - 1
		End While 
		base64Decode = ""
		' Characters in full 4-character groups; for ip = 3 this is 0, so only the tail code runs.
		padding = (ip \ 4) * 4
		ptr = 1
		While ptr <= padding
			by1 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 0), 1)))
			by2 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 1), 1)))
			by3 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 2), 1)))
			by4 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 3), 1)))
			' Each group packs 6+2, 4+4 and 2+6 bits; "And 255" drops bits shifted past one byte.
			base64Decode = CStr(base64Decode) & Chr(CInt(((by1 * 4) And 255) + ((by2 \ 16) And 3))) & Chr(CInt(((by2 * 16) And 255) + ((by3 \ 4) And 15))) & Chr(CInt(((by3 * 64) And 255) + (by4 And 63)))
			ptr = ptr + 4
		End While
		' A tail of 2 characters gives one byte and 3 characters give two. For "TWE", 19 and 22
		' give 76 + 1 = 77 "M", then 22 and 4 give 96 + 1 = 97 "a".
		If ptr < ip Then
			by1 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 0), 1)))
			by2 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 1), 1)))
			base64Decode = CStr(base64Decode) & Chr(CInt(((by1 * 4) And 255) + ((by2 \ 16) And 3)))
			' ip Mod 4 = 2 means one byte only, as in "TQ" decoding to "M".
			If ip Mod 4 = 3 Then
				by3 = Base64DecMap(Asc(Mid(CStr(scrambled), CInt(ptr + 2), 1)))
				base64Decode = CStr(base64Decode) & Chr(CInt(((by2 * 16) And 255) + ((by3 \ 4) And 15)))
			End If
		End If
	End Function
	
	''' <summary>
	''' Resets the controls to the login state: the first prompt, the OK button and an empty
	''' password box.
	''' </summary>
	Private Sub Login_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		VerifyPassword.Visible = False
		Label1.Visible = True
		Label2.Visible = False
		CmdOK.Visible = True
		CmdOK2.Visible = False
		Password.Text = ""
		Password.Visible = True
		Dim pctr As Integer
        ' Starts transparent so the loop below can fade the window in.
        Me.Opacity = 0

        ' The form is shown here so the opacity changes are visible while Load is still running.
        Me.Show()
        ' This loop will fade the window in.  If you would like a longer fade in, increase the sleep value
        For pctr = 1 To 100 Step 2
            Me.Opacity = pctr / 100
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Next pctr
        ' The loop stops at 0.99, so full opacity is set explicitly.
        Me.Opacity = 1
    End Sub
	
	''' <summary>
	''' Handles both a login and the request to change the password. A match reopens the folder and
	''' exits, "change" switches the controls, and anything else is rejected. The stored password
	''' stays decoded in VerifyPassword for CmdOK2_Click.
	''' </summary>
	Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
		Dim Result As Integer
		' The codec maps must be filled before the base64Decode call below.
		initCodecs()
		' Hidden while the folder is restored; the "change" and invalid branches show it again.
		Me.Hide()

		Dim FSO As IWshRuntimeLibrary.FileSystemObject
		Dim k As String
		Dim subKey As Microsoft.Win32.RegistryKey
		k = "Software\\Garlarix\\Tray Folder\\Settings"
		subKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(k)
		' A missing value reads as 0, which becomes "0" and decodes to "" because it has no full
		' group and no tail.
		Dim strSetting$ = subKey.GetValue("tf04", 0)
		VerifyPassword.Text = strSetting$
		' The hidden text box is the only place the decoded stored password is kept.
		VerifyPassword.Text = CStr(base64Decode(VerifyPassword.Text))

		VerifyPassword.Visible = False
		' An empty entry closes the dialog without comparing.
		If Password.Text = "" Then
			Me.Close()
			Exit Sub
		End If

		FSO = New IWshRuntimeLibrary.FileSystemObject
		' Checked before "change", so a stored password of "change" logs in rather than opening
		' the change flow.
		If Password.Text = VerifyPassword.Text Then

			' Both the Recycle.{...} folder and an open Cycling Folder exist. The open one must be
			' moved or deleted before the rename at SkipMove can use its name.
			If FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}") = True AndAlso FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder") = True Then
				Dim folderobj4 As IWshRuntimeLibrary.Folder
				folderobj4 = FSO.GetFolder("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder")
				Dim FileCt6 As Integer
				FileCt6 = folderobj4.Files.Count + folderobj4.SubFolders.Count
				' An empty leftover folder is deleted and the move and warning are skipped.
				If FileCt6 = 0 Then
					Dim ipath7 As Object = FSO.GetFolder("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder")
					Dim fc7 As Object = CBool(ipath7.Files.Count)
                    Dim scnt7 As Object = CBool(ipath7.SubFolders.Count)
                    If fc7 = False And scnt7 = False Then
                        FSO.DeleteFolder("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder")
                        GoTo SkipMove
                    End If
                End If
                ' A non-empty leftover folder goes into the user's Tray Folder as "Cycling2
                ' Delete", which frees the name for the rename below.
                FSO.MoveFolder("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder", "C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Cycling2 Delete")
                MsgBox("When your 'Cycling Folder' was being recreated, in order to unprotect and re-open" & vbNewLine & _
                  "your personal folders and files, a Cycling Folder was found to be already in place." & vbNewLine & _
                  "     " & vbNewLine & _
                  "The Cycling Folder that was already in place will be moved to your secure tray folder" & vbNewLine & _
                  "and renamed to 'Cycling2 Delete'." & vbNewLine & _
                  "     " & vbNewLine & _
                  "Please inspect the folder named 'Cycling2 Delete', when your secure tray folder opens." & vbNewLine & _
                  "If there is nothing in the 'Cycling2 Delete' folder you need, delete the folder." & vbNewLine & _
                  "     " & vbNewLine & _
                  "If you do have personal folders, or files, in the 'Cycling2 Delete' folder please secure" & vbNewLine & _
                  "your personal folders and/or files and then delete the 'Cycling2 Delete' folder." & vbNewLine & _
                  "     " & vbNewLine & _
                  "YOU WILL NOT BE ABLE PLACE YOUR SECURE TRAY FOLDER IN THE PROTECTED MODE UNTIL" & vbNewLine & _
                  "THE 'CYCLING2 DELETE' FOLDER HAS BEEN REMOVED.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If

SkipMove:
            ' Puts the Cycling Folder name back on the Recycle.{...} folder.
            If FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}") = True Then Rename("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Recycle.{645FF040-5081-101B-9F08-00AA002F954E}", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder")
            ' Only a warning; the files in Decrypted Files are neither moved nor deleted.
            Select Case FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Decrypted Files")
            Case Is = True
            Dim folderobj4 As IWshRuntimeLibrary.Folder
            folderobj4 = FSO.GetFolder("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Decrypted Files")
            Dim FileCt6 As Integer
            FileCt6 = folderobj4.Files.Count + folderobj4.SubFolders.Count
            If FileCt6 > 0 Then
            MsgBox("There are decrypted files located in your 'Decrypted Files' folder in your Launcher. This is very likely a security risk.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
			End If
			End Select
			' Moves any "Cycling2 Delete" folder from the Tray Folder into the reopened Cycling
			' Folder, so that folder must exist by now.
			If FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Cycling2 Delete") = True And FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Cycling2 Delete") = True Then
				FSO.MoveFolder("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Cycling2 Delete", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Cycling2 Delete")
			End If
			Dim k8 As String
			Dim mSubKey8, mSubKey88 As Microsoft.Win32.RegistryKey
			Dim semop8 As Object
			k8 = "Software\Garlarix\Tray Folder\Settings"
			' Opened writable, though the one-time flag is written through a separate key below.
			mSubKey8 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(k8, True)
			semop8 = mSubKey8.GetValue("install2", 0)
			' "install2" is stored as the string "1". This late-bound comparison converts it to
			' the number 1, so the first-run block runs only until that value is saved.
			If semop8 <> 1 Then
				' From here to the On Error GoTo 0 below, every failing step is skipped and the
				' next one runs.
				On Error Resume Next
				FileCopy("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Icon Control Readme.txt", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\" & "Cycling Folder\" & "Icon Control Readme.txt")
				On Error Resume Next
				FSO.DeleteFile("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Icon Control Readme.txt", False)
                ' Delete followed by CreateTextFile with overwrite leaves Readme.txt present but
                ' empty.
                FSO.DeleteFile(AppPath & "\" & "Readme.txt", False)
                FSO.CreateTextFile(AppPath & "\" & "Readme.txt", True)
                FSO.DeleteFile("C:\Documents and Settings\" & System.Environment.UserName & "\Start Menu\Programs\Tray Folder\" & "Readme.lnk")
                On Error Resume Next
                ' Copied under a .url name so the shell treats the copy as an internet shortcut.
                FileCopy(AppPath & "\" & "Website.txt", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\" & "Cycling Folder\" & "Website.url")
                FSO.DeleteFile(AppPath & "\" & "Website.txt", False)
                FSO.CreateTextFile(AppPath & "\" & "Website.txt", True)
                FSO.DeleteFile("C:\Documents and Settings\" & System.Environment.UserName & "\Start Menu\Programs\Tray Folder\" & "Tray Folder.lnk")
                Dim wss As New IWshRuntimeLibrary.WshShell
                ' The Start Menu shortcut deleted just above is rebuilt with a fixed target, the
                ' Ctrl+Alt+T hotkey and the icon from Tray Folder.exe.
                Dim scs As IWshRuntimeLibrary.IWshShortcut = wss.CreateShortcut("C:\Documents and Settings\" & System.Environment.UserName & "\Start Menu\Programs\Tray Folder\" & "Tray Folder.lnk")
                With scs
                    .TargetPath = "C:\Windows\tf2.exe"
                    .Hotkey = "CTRL+ALT+T"
                    .WindowStyle = SW_SHOWNORMAL
                    .Description = "Start Program"
                    .IconLocation = AppPath & "\" & "Tray Folder.exe"
                    .Save()
                End With
                MsgBox("The Tray Folder Manual is located in your secure tray folder, which is about to be opened." & vbNewLine & _
                "The manual has the information in it that is in the program's Readme. As a result, the Readme" & vbNewLine & _
                "has been blanked so there is no risk of someone reading it. The Readme's shortcut has also" & vbNewLine & _
                "been removed from the Start Menu's Program List. There is an extra copy of the Readme in" & vbNewLine & _
                "the Password Protect.zip located in your Launcher." & vbNewLine & _
                "     " & vbNewLine & _
                "The 'Icon Control Readme' has also been moved from your 'Launcher' to your secure tray folder.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                Dim ms8 As Microsoft.Win32.RegistryKey
                ms8 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Garlarix\Tray Folder", True)
                mSubKey88 = ms8.CreateSubKey("Settings")
                ' Saved last, so the first-run steps repeat on the next login if the code never
                ' reaches this line.
                mSubKey88.SetValue("install2", "1")
                ' The first-run steps above may fail and be skipped; a failure below is not ignored.
                On Error GoTo 0
            End If
            ' Runs only when neither the open folder nor its protected "Cycling" file exists. The
            ' user is offered an empty folder and then the file restored from a backup.
            If FSO.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder") = False And FSO.FileExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling") = False Then
                MsgBox("Your Cycling Folder does not exists! Nor does the 'Cycling' file which is comprised of your Cycling Folder's files in their protected form! You may need to go to your Application Data file and recreate the 'Cycling Folder' and use the backup files that have been created in Tray Folder's Program Files folder.", vbCritical + MsgBoxStyle.OkOnly)
                Dim body_text8, subject_text8 As String
                Dim response8 As System.Windows.Forms.DialogResult
                body_text8 = "Do you want Tray Folder to recreate the Cycling Folder for you now?"
                subject_text8 = "Recreate the Cycling Folder?"
                response8 = MessageBox.Show(Me, body_text8, subject_text8, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If response8 = DialogResult.Yes Then
                    ' Creates only the empty folder; its contents come from the "Cycling" file
                    ' restored next.
                    MkDir("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder")
                    MsgBox("Your Cycling Folder has been recreated.")
                End If
                Dim body_text9, subject_text9 As String
                Dim response9 As System.Windows.Forms.DialogResult
                body_text9 = "Do you want Tray Folder to recreate the 'Cycling' file from the last backup that was made so your files will be recreated in the protected mode and then opened for viewing in the Cycling Folder?"
                subject_text9 = "Recreate my Cycling Folder's files?"
                response9 = MessageBox.Show(Me, body_text9, subject_text9, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If response9 = DialogResult.Yes Then
                    ' ProtectBackup is preferred, and the copy overwrites any existing "Cycling"
                    ' file.
                    If FSO.FileExists(AppPath & "\" & "ProtectBackup") Then
                        FSO.CopyFile(AppPath & "\" + "ProtectBackup", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling", True)
                        If FSO.FileExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling") = True Then
                            MsgBox("Your Cycling Folder's files have been recreated. They are in the protected mode and will be opened when you click OK.")
                        End If
                    End If
                    ' StartBackup is used only when ProtectBackup is absent, not when copying
                    ' ProtectBackup failed.
                    If FSO.FileExists(AppPath & "\" & "ProtectBackup") = False Then
                        If FSO.FileExists(AppPath & "\" & "StartBackup") Then
                            FSO.CopyFile(AppPath & "\" & "StartBackup", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling", True)
                            If FSO.FileExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling") = True Then
                                MsgBox("Your Cycling Folder's files have been recreated. They are in the protected mode and will be opened when you click OK.")
                            End If
                        End If
                    End If
                    ' Reports failure whenever no "Cycling" file exists, whichever backup branch
                    ' ran.
                    If FSO.FileExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling") = False Then
                        MsgBox("There was a problem recreating your Cycling Folder's files. See if you can locate a backup file and recreate the 'Cycling' file manually")
                    End If
                End If
            End If
            ' The "Cycling" file is a zip archive under another name; it is renamed and then
            ' extracted into the Cycling Folder.
            If FSO.FileExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling") = True Then
                Dim rpt0 As New Compression
                Rename("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder.zip")
                ' Extracts into the Cycling Folder path, whether that folder was just renamed
                ' back, recreated or already open.
                rpt0.ExtractArchive(Path.GetFullPath("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder.zip"), Path.GetFullPath("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder"))
            End If
            Dim sFrom As String = "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder"
            ' The "Open" verb on a folder path shows that folder in a shell window.
            Result = ShellExecute(0, "Open", sFrom, vbNullString, "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder", SW_SHOWNORMAL)
            LoginSucceeded = True
            ' Both boxes are cleared, so the decoded stored password no longer stays in the hidden
            ' control.
            Password.Text = ""
            VerifyPassword.Text = ""
            On Error Resume Next
            ' Errors from here to the end are ignored, so a missing zip or readme does not stop
            ' the login.
            FSO.DeleteFile("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder.zip", False)
            ' Builds "Secure Delete.zip" in the Cycling Folder when it is missing. A temporary
            ' folder holding the readme is zipped and then removed.
            If FSO.FileExists("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete.zip") = False Then
                MkDir("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete")
                FileCopy(AppPath & "\" & "Secure Delete Readme.txt", "C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete\" & "Secure Delete Readme.txt")
                Dim wsdz As New Compression
                ' ZipFolder takes the folder first. The archive sits beside the folder, not inside
                ' it, so the zip does not include itself.
                wsdz.ZipFolder(Path.GetFullPath("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete"), Path.GetFullPath("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete.zip"))
                ' The file is deleted first so DeleteFolder removes an empty folder.
                Kill("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete\" & "Secure Delete Readme.txt")
                FSO.DeleteFolder("C:\Documents and Settings\" & System.Environment.UserName & "\Application Data" & "\Cycling Folder\" & "Secure Delete", False)
            End If
            ' Keeps the "change" and invalid-password code below from running after a successful
            ' login.
            Exit Sub
        End If

        ' Change mode hides the OK button and shows CmdOK2. The next entry must be the current
        ' password, and CmdOK2_Click checks it.
        If Password.Text = "change" Then
            VerifyPassword.Visible = False
            Label1.Visible = False
            Password.Text = ""
            Password.Visible = True
            CmdOK.Visible = False
            Label2.Visible = True
            CmdOK2.Visible = True
            ' Shown again because the form was hidden at the start of this handler.
            Me.Show()
            Exit Sub
        End If

        VerifyPassword.Visible = False
        Label2.Visible = True
        Label1.Visible = True
        Label2.Visible = True
        Password.Text = ""
        Me.Show()
        ' MsgBox is modal, so the key send below runs only after the user dismisses it.
        MsgBox("Invalid Password, try again!", , "Login")
        ' Home then Shift+End selects the whole text of the focused control.
        SendKeys.Send("{Home}+{End}")
    End Sub
	
	''' <summary>
	''' Second step of the change flow. The typed current password is compared with the decoded
	''' stored value that CmdOK_Click left in VerifyPassword. On a match, VerifyPassword is cleared
	''' and made editable so it becomes the new-password entry.
	''' </summary>
	Private Sub CmdOK2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK2.Click
		Dim k As String
		Dim mSubKey As Microsoft.Win32.RegistryKey
		Dim strSecR As String
		' A mismatch shows this message and then closes the form below.
		If Password.Text <> VerifyPassword.Text Then
			MsgBox("Invalid Password !!")
		End If
        If Password.Text <> VerifyPassword.Text Then
            Me.Close()
            Exit Sub
        End If
        ' Clears the copy left by CmdOK_Click; the stored password is reread from the registry
        ' just below.
        VerifyPassword.Text = ""
        VerifyPassword.Text = ""
        CmdOK2.Visible = False
        Label2.Visible = False
        NewPassword.Visible = True
        VerifyPassword.Visible = True
        SavePassword.Visible = True
        ' Needed before decoding, as in CmdOK_Click.
        initCodecs()
        k = "Software\\Garlarix\\Tray Folder\\Settings"
        mSubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(k)
        strSecR = mSubKey.GetValue("tf04", 0)
        ' A missing value reads as 0 and decodes to "".
        VerifyPassword.Text = CStr(base64Decode(strSecR))
        ' Compared against the fresh decode; already true here, since a mismatch closed the form
        ' above.
        If Password.Text = VerifyPassword.Text Then
            Password.Visible = False
            Label1.Visible = False
            VerifyPassword.Text = ""
            ' The box was read-only in the login step; now the new password is typed into it.
            VerifyPassword.ReadOnly = False
            VerifyPassword.Visible = True
        End If
    End Sub

	''' <summary>
	''' Stores the text in VerifyPassword as the new password, Base64-encoded, so "Man" is saved as
	''' "TWFu".
	''' </summary>
	Private Sub SavePassword_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SavePassword.Click
		Dim bc As Object
		' The encoder reads Base64EncMap, so the maps must be filled first.
		initCodecs()
		Password.Visible = False
		bc = base64Encode(VerifyPassword.Text)
        Dim mSubKey As Microsoft.Win32.RegistryKey
        Dim mSubKey2 As Microsoft.Win32.RegistryKey
		' Opened writable so CreateSubKey can open or create Settings beneath it.
		mSubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Garlarix\Tray Folder", True)
		mSubKey2 = mSubKey.CreateSubKey("Settings")
		' This is the value that CmdOK_Click and CmdOK2_Click read and decode.
		mSubKey2.SetValue("tf04", base64Encode(VerifyPassword.Text))
		' The new password is shown in plain text before the dialog closes.
		MsgBox("Your new password is...  " & VerifyPassword.Text & vbNewLine & "     " & vbNewLine & "You can use it to login now.", MsgBoxStyle.Information)
		Me.Close()
	End Sub
End Class
