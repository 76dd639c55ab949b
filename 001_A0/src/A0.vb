Imports System.IO

''' <summary>
''' The shredder: B0 overwrites every file under a folder the given number of passes, then
''' deletes the files, the subfolders and the folder itself.
''' </summary>
Public Class A0

    Public Sub B0(ByVal A1 As String, ByVal B1 As Integer)
        For Each C1 As String In Directory.GetFiles(A1, "*", SearchOption.AllDirectories)
            File.SetAttributes(C1, FileAttributes.Normal)
            Using D1 As New FileStream(C1, FileMode.Open, FileAccess.Write)
                Dim E1(CInt(Math.Min(D1.Length, 65536)) - 1) As Byte
                For F1 As Integer = 1 To B1
                    D1.Position = 0
                    Do While D1.Position < D1.Length
                        D1.Write(E1, 0, CInt(Math.Min(E1.Length, D1.Length - D1.Position)))
                    Loop
                    D1.Flush(True)
                Next
            End Using
            File.Delete(C1)
        Next
        Directory.Delete(A1, True)
    End Sub

End Class
