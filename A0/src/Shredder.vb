Imports System.IO

''' <summary>
''' The shredder: ShredFolder overwrites every file under a folder the given number of passes,
''' then deletes the files, the subfolders and the folder itself.
''' </summary>
Public Class Shredder

    Public Sub ShredFolder(ByVal folder As String, ByVal passes As Integer)
        For Each fileName As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            File.SetAttributes(fileName, FileAttributes.Normal)
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Write)
                Dim zeros(CInt(Math.Min(stream.Length, 65536)) - 1) As Byte
                For pass As Integer = 1 To passes
                    stream.Position = 0
                    Do While stream.Position < stream.Length
                        stream.Write(zeros, 0, CInt(Math.Min(zeros.Length, stream.Length - stream.Position)))
                    Loop
                    stream.Flush(True)
                Next
            End Using
            File.Delete(fileName)
        Next
        Directory.Delete(folder, True)
    End Sub

End Class
