Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Zip archives for Login's Cycling Folder, on SharpZipLib.
''' </summary>
Public Class Compression

    Public Sub ExtractArchive(ByVal zipFile As String, ByVal folder As String)
        Dim zip As New FastZip
        zip.ExtractZip(zipFile, folder, Nothing)
    End Sub

    Public Sub ZipFolder(ByVal folder As String, ByVal zipFile As String)
        Dim zip As New FastZip
        zip.CreateZip(zipFile, folder, True, Nothing)
    End Sub

End Class
