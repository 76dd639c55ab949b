Imports System.Runtime.InteropServices

''' <summary>
''' Opens the user's tray folder, which GetPassword does after the right password.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declares the ANSI ShellExecute entry point, which opens a path with its registered handler.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Const SW_SHOWNORMAL As Short = 1

    Public Sub OpenTrayFolder()
        ' Builds the path from the user name twice, so for user "ann" it gives C:\Documents and
        ' Settings\ann\ann's Tray Folder.
        Dim sFolder As String = "C:\Documents and Settings\" & System.Environment.UserName & "\" & System.Environment.UserName & "'s Tray Folder"
        ' Passes the folder as both target and working directory and ignores the return value, so
        ' a missing folder raises no error here.
        ShellExecute(0, "Open", sFolder, vbNullString, sFolder, SW_SHOWNORMAL)
    End Sub

End Class
