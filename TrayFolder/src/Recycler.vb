Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Form that asks for the stored password and then switches the per-user "Recycle" folder inside
''' the Tray Folder between two names. One is its plain name and the other is that name with Ext
''' appended. SecureFolder adds Ext by renaming the folder, and Unsecure removes it by renaming it
''' back.
''' </summary>
Friend Class Recycler
	''' <summary>
	''' Suffix that SecureFolder appends and Unsecure strips. Unsecure finds the cut point by
	''' searching for ".{", so the suffix has to begin with those two characters.
	''' </summary>
	Private Const Ext As String = ".{645FF040-5081-101B-9F08-00AA002F954E}"
	Private Windows As String
	''' <summary>
	''' Holds the folder object from fso that SecureFolder uses to set the attributes of the renamed
	''' folder.
	''' </summary>
	Private fldr As Object
	Private fso As New IWshRuntimeLibrary.FileSystemObject

	Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As _
	Integer, ByVal lpOperation As String, _
	ByVal lpFile As String, ByVal lpParameters As String, _
	ByVal lpDirectory As String, ByVal nShowCmd As _
	Integer) As Integer

	Private Const SW_SHOWNORMAL As Short = 1

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' If the plain "Recycle" folder exists, it is secured at once without a password prompt and
	''' the form closes. Otherwise the prompt is reset and faded in.
	''' </summary>
	Private Sub Recycler_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If fso.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle") Then
			SecureFolder(Trim("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle"))
			Me.Close()
		Else

			VerifyPassword.Visible = False
			Label1.Visible = True
			Label2.Visible = False
			CmdOK.Visible = True
			CmdOK2.Visible = False
			Password.Text = ""
			Password.Visible = True
			Me.Opacity = 0
			Me.Show()
			' Opacity rises from 0.01 to 0.99 in 50 steps of 0.02, with DoEvents repainting at
			' each step. The loop stops at 0.99, so full opacity is set afterwards.
			For index As Integer = 1 To 100 Step 2
				Me.Opacity = index / 100.0
				Application.DoEvents()
				Thread.Sleep(1)
			Next
			Me.Opacity = 1.0
		End If
	End Sub


	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		LoginSucceeded = False
		Me.Close()
	End Sub
	'=====================================================
	'array maps to convert a value from 0 to 63 to
	'Base-64 numerals without having to test/increment them
	'each time.
	'=====================================================
	Const BASE_64_MAP_INIT As String = _
	"ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
	Dim nl As Object
	''' <summary>
	''' Base64EncMap maps each value from 0 to 63 to its numeral. Base64DecMap is indexed by
	''' character code and maps each numeral back to its value. initCodecs fills both, and it must
	''' run before either codec is used.
	''' </summary>
	Dim Base64EncMap(63) As Object
	Dim Base64DecMap(127) As Object
	Private AppPath As String = Application.StartupPath

	''' <summary>
	''' The first loop takes position i of the map string, so 0 gives "A" and 63 gives "/". The
	''' second loop inverts that, so Base64DecMap(Asc("B")) = 1. Entries for any other character
	''' stay Nothing.
	''' </summary>
	Sub initCodecs()
		Dim i As Object
		Dim u As Object
		nl = "<P>" & vbCrLf
		For i = 0 To (Len(BASE_64_MAP_INIT) - 1)
			Base64EncMap(i) = Mid(BASE_64_MAP_INIT, i + 1, 1)
		Next i
		For i = 0 To (Len(BASE_64_MAP_INIT) - 1)
			Base64DecMap(Asc((Base64EncMap(i)))) = i
		Next i
	End Sub

	''' <summary>
	''' Each full 3-character group gives four numerals from its 24 bits. A leftover of 1 or 2
	''' characters gives 2 or 3 numerals, padded with "=" to four. Empty input returns "".
	''' </summary>
	Function base64Encode(ByRef plain As Object) As Object
		Dim c1 As Object
		Dim c2 As Object
		Dim c3 As Object
		Dim ix As Object
		Dim ceil As Object
		Dim cipher As Object

		If (Len(plain) = 0) Then
			base64Encode = ""
		Else
			' Rounds the length down to a multiple of 3. For example, a length of 7 gives 6, which
			' leaves one character for the tail branch.
			ceil = (Len(plain) \ 3) * 3
			ix = 1
			While (ix <= ceil)
				c1 = Asc((Mid(CStr(plain), ix + 0, 1)))
				c2 = Asc((Mid(CStr(plain), ix + 1, 1)))
				c3 = Asc((Mid(CStr(plain), ix + 2, 1)))
				' Example with "Man" (77, 97, 110): 77\4 = 19 gives "T". 16 + 97\16 = 22 gives
				' "W". (388 And 60) + 110\64 = 4 + 1 = 5 gives "F". 110 And 63 = 46 gives "u". The
				' result is "TWFu".
				cipher = cipher & Base64EncMap((c1 \ 4) And 63)
				cipher = cipher & Base64EncMap(((c1 * 16) And 48) + ((c2 \ 16) And 15))
				cipher = cipher & Base64EncMap(((c2 * 4) And 60) + ((c3 \ 64) And 3))
				cipher = cipher & Base64EncMap(c3 And 63)
				ix = ix + 3
			End While
			' One leftover character yields two numerals and "==". Two leftover characters yield
			' three numerals and "=".
			If (ceil < Len(plain)) Then
				c1 = Asc((Mid(CStr(plain), ix + 0, 1)))
				cipher = cipher & Base64EncMap((c1 \ 4) And 63)
				If ((Len(plain) Mod 3) = 2) Then
					c2 = Asc((Mid(CStr(plain), ix + 1, 1)))
					cipher = cipher & Base64EncMap(((c1 * 16) And 48) + ((c2 \ 16) And 15))
					cipher = cipher & Base64EncMap((c2 * 4) And 60)
				Else
					cipher = cipher & Base64EncMap((c1 * 16) And 48)
					cipher = cipher & "="
				End If
				cipher = cipher & "="
			End If
			base64Encode = cipher
		End If
	End Function

	Function base64Decode(ByRef scrambled As Object) As Object
		Dim p1 As Object
		Dim p2 As Object
		Dim p3 As Object
		Dim p4 As Object
		Dim ix As Object
		Dim ceil As Object
		Dim plain As Object
		Dim slen As Object
		If (Len(scrambled) = 0) Then
			base64Decode = ""
		Else
			slen = Len(scrambled)
			' Strips the trailing padding so that slen counts only data numerals.
			Do While (Mid(CStr(scrambled), slen, 1) = "=")
				slen = slen - 1
			Loop
			plain = ""
			' Example with "TWE=": slen becomes 3 and ceil becomes 0, so the loop is skipped and
			' the tail branch decodes everything.
			ceil = (slen \ 4) * 4
			ix = 1
			Do While (ix <= ceil)
				p1 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 0, 1))))
				p2 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 1, 1))))
				p3 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 2, 1))))
				p4 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 3, 1))))
				plain = plain & Chr(((p1 * 4) And 255) + ((p2 \ 16) And 3))
				plain = plain & Chr(((p2 * 16) And 255) + ((p3 \ 4) And 15))
				plain = plain & Chr(((p3 * 64) And 255) + (p4 And 63))
				ix = ix + 4
			Loop
			' Reaching this branch means at least two numerals remain. If slen Mod 4 = 3, a third
			' numeral gives a second character. For "TWE": 19*4 + 22\16 = 77 gives "M", and (352
			' And 255) + 4\4 = 97 gives "a".
			If (ix < slen) Then
				p1 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 0, 1))))
				p2 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 1, 1))))
				plain = plain & Chr(((p1 * 4) And 255) + ((p2 \ 16) And 3))
				If ((slen Mod 4) = 3) Then
					p3 = Base64DecMap(Asc((Mid(CStr(scrambled), ix + 2, 1))))
					plain = plain & Chr(((p2 * 16) And 255) + ((p3 \ 4) And 15))
				End If
			End If
			base64Decode = plain
		End If
	End Function

	Public LoginSucceeded As Boolean
	''' <summary>
	''' Reads tf04 from the current-user settings key, base64-decodes it and compares it with the
	''' typed password. An empty or mismatching entry only closes the form. On a match, the folder
	''' is secured if its suffixed name is absent and unsecured otherwise.
	''' </summary>
	Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
		Dim SubKey As String
		Dim d As String
		Dim fldr As Object
		Dim foldername As String
		Dim newname As String
		Dim PI As String
		Dim ia As Integer
		Dim onto As String
		Dim oldname As String
		' The decode map is empty until initCodecs has filled it.
		initCodecs()
		Me.Hide()
		Dim wKey As RegistryKey
		wKey = Registry.CurrentUser.OpenSubKey("Software\\Garlarix\\Tray Folder\\Settings")
		Dim tf04 As String = wKey.GetValue("tf04", 0.0)
		VerifyPassword.Text = tf04
		VerifyPassword.Text = CStr(Me.base64Decode(VerifyPassword.Text))
		VerifyPassword.Visible = False
		If Password.Text = "" Then
			Me.Close()
			Exit Sub
		End If
		If Not Password.Text = VerifyPassword.Text Then
			Me.Close()
			Exit Sub
		End If
		If Password.Text = VerifyPassword.Text Then
			Me.Visible = False
			Dim fso As Object
			fso = CreateObject("Scripting.FileSystemObject")
			' The Then branch is empty on purpose. MkDir runs only when neither the plain nor the
			' suffixed folder exists.
			If fso.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle") Or fso.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle" & Ext) Then

			Else
				MkDir("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle")
			End If
			' An absent suffixed name means the folder is currently plain and gets secured.
			' Otherwise, passing vbNullString to Unsecure makes it use the default Recycle path.
			If Not fso.FolderExists("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle" & Ext) Then
				Dim Rcy As String
				Rcy = "C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle"
				If Trim(Rcy) = vbNullString Then
					Exit Sub
				End If
				Dim di As New System.IO.DirectoryInfo(Rcy)
				If Not di.Exists Then
					MsgBox("Your folder is either missing or already has been secured.", MsgBoxStyle.Information, "Recycle was not found.")
				End If
				SecureFolder(Trim(Rcy))
			Else
				Unsecure(vbNullString)
			End If
		End If
		Me.Close()
	End Sub

	''' <summary>
	''' Builds the suffixed path from fPath, or from the default Recycle path when fPath is empty.
	''' It then cuts the last segment at its first ".{" and renames the folder to that. Any error
	''' before the On Error Resume Next jumps to badsec, which reports the failure and closes the
	''' form.
	''' </summary>
	Private Sub Unsecure(ByVal fPath As String)
		Dim sFexten As String
		Dim sFolder As String
		Dim sFolName As String
		Dim sNewName As String

		On Error GoTo badsec

		Dim di As System.IO.DirectoryInfo


		If fPath = vbNullString Then
			sFolder = "C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle"
		Else
			sFolder = fPath
			fPath = vbNullString
		End If
		If Trim(sFolder) = vbNullString Then
			Exit Sub
		End If
		di = New System.IO.DirectoryInfo(sFolder)
		If di.Exists Then
			MsgBox("Either the Recycle Folder does not exist or it has already been unsecured.", MsgBoxStyle.Information, "Unable to remove secutity.")
		End If

		sFolder = Trim(sFolder) & Ext

		' Example: for "...\Tray Folder\Recycle" & Ext, sname is "Recycle" & Ext and sFexten is
		' "Recycle". sFolName is the parent path ending in "\", so sNewName is the plain path.
		Dim sname As String = Mid(sFolder, InStrRev(sFolder, "\") + 1, Len(sFolder))
		sFexten = Strings.Left(sname, InStr(sname, ".{") - 1)
		sFolName = Strings.Left(sFolder, Len(sFolder) - Len(sname))
		sNewName = sFolName & sFexten


		Rename(sFolder, sNewName)
		Application.DoEvents()
		MsgBox("Unprotected.", MsgBoxStyle.Information, "Mode")
		' di points at the plain path, which exists again after the rename. Errors from resetting
		' its attributes no longer reach badsec.
		On Error Resume Next
		di.Attributes = 0

		Exit Sub

badsec:
		MsgBox("Unable to remove security. Security may already have been removed.")
		Me.Close()

	End Sub
	''' <summary>
	''' Splits the path into its parent, which keeps the trailing "\", and its last segment, then
	''' renames it to parent &amp; segment &amp; Ext. A path that already contains Ext is refused. A
	''' path excluded by the first test falls through to badSecure and shows that message.
	''' </summary>
	Private Sub SecureFolder(ByVal sFolderName As String)
		Dim i As Short
		Dim sExtension As String
		Dim sFolderName1 As String
		Dim sNewName As String
		Dim sname As String = sFolderName
		' Example: "C:\A\Recycle" gives sExtension "Recycle" and sFolderName1 "C:\A\".
		sExtension = Mid(sname, InStrRev(sname, "\") + 1, Len(sname))
		sFolderName1 = Strings.Left(sname, Len(sname) - Len(sExtension))

		If UCase(sFolderName) <> UCase(Windows) And UCase(sExtension) <> UCase("desktop") Then
			If InStr(UCase(sFolderName), UCase(Ext)) Then
				MsgBox("Unable to secure the Recycler." & vbCrLf & "The folder may be protected.", MsgBoxStyle.OkOnly, "Folder Security")
				Exit Sub
			End If

			sNewName = sFolderName1 & sExtension & Ext
			On Error GoTo badSecure
			Rename(sFolderName, sNewName)
			Application.DoEvents()
			Do
				i = i + 1
				sname = vbNullString
			Loop While Trim(sname) <> vbNullString
			MsgBox("Protected.", MsgBoxStyle.Information, "Mode")

			' Only a "vsfe" value of 1 sets the renamed folder's attributes to -1. A missing value
			' or any other value leaves them unchanged.
			Dim wKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Garlarix\Tray Folder\Settings", True)
			If wKey.GetValue("vsfe") = Nothing Or Not wKey.GetValue("vsfe") = 1 Then
			Else
				Dim b As Object = wKey.GetValue("vsfe", False)
				If b = 1 Then
					fldr = fso.GetFolder("C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder\" & "Recycle" & Ext)
					fldr.Attributes = -1
				End If
			End If
			' Exiting here keeps the success path from falling into badSecure.
			Me.Close()
			Exit Sub
		End If

badSecure:
		MsgBox("Your folder cannot be protected at this time." & vbCrLf & "     " & vbCrLf & "Make sure all files located in your 'Recycle' folder are closed and try again.", _
		MsgBoxStyle.Exclamation, Title:="Recycler Security...")
		Me.Close()
	End Sub
End Class
