' Ensures the per-user "receive" setting exists, defaulting it to "1", then opens the main form
' with the first command-line argument expanded from a short 8.3 path to its long form, or an
' empty path when no argument is given.
Imports System.Windows.Forms
Imports Microsoft.Win32

Module StartModule

    Public Declare Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Integer) As Integer

    <STAThread>
    Public Sub Main(ByVal args() As String)


        'load registry values.
        Dim x As RegistryKey
        ' Opened writable, and created where missing, so the default below can be stored.
        x = Registry.CurrentUser.CreateSubKey("Software\Garlarix\Tray Folder\Settings")

        Dim t As Object
        t = x.GetValue("receive")
        ' A missing value gets the default, while an existing setting is kept.
        If t = Nothing Then
            x.SetValue("receive", "1")
        End If
        x.Close()

        Application.EnableVisualStyles()
        Application.DoEvents()
        Dim z As New MainForm(True, a.StartModule.ConvertToLongFileName(If(args.Length > 0, args(0), "")))
        Application.Run(z)
        z = Nothing

    End Sub


    Public Function ConvertToLongFileName(ByVal sShortFileName As String) As String

        Dim sPadString As String
        Dim iLenPad As Integer
        Dim iLenReturned As Long
        sPadString = Space(255)
        iLenPad = Len(sPadString)
        ' The API returns the long path's length, or 0 on failure, so Left trims the space padding
        ' or yields an empty string.
        iLenReturned = GetLongPathName(sShortFileName, sPadString, iLenPad)
        Return Left(sPadString, CInt(iLenReturned))
    End Function

End Module
