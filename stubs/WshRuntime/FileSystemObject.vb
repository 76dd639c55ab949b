' Stand-in for the Windows Script Host object library (Scripting.FileSystemObject and the
' IWshRuntimeLibrary classes), which has no COM server off Windows. Only the members that the
' suite calls, doing the work with System.IO; a missing path raises an error as the real library
' does. A shortcut is saved as plain text: the Windows shell's binary link format is not rebuilt.
Imports System.IO

Namespace IWshRuntimeLibrary

    ''' <summary>
    ''' Folder.Files gives a list of full path strings in this stub, where the library's
    ''' Folder.Files is a collection of File objects with their own properties.
    ''' </summary>
    Public Class FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return File.Exists(FileSpec)
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            If Not Directory.Exists(FolderPath) Then Throw New DirectoryNotFoundException("Path not found: " & FolderPath)
            Return New Folder(FolderPath)
        End Function

        Public Function CreateFolder(ByVal Path As String) As Folder
            If Directory.Exists(Path) Then Throw New IOException("File already exists: " & Path)
            Directory.CreateDirectory(Path)
            Return New Folder(Path)
        End Function

        Public Sub MoveFolder(ByVal Source As String, ByVal Destination As String)
            Directory.Move(Source, Destination)
        End Sub

        Public Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False)
            If Not Directory.Exists(FolderSpec) Then Throw New DirectoryNotFoundException("Path not found: " & FolderSpec)
            If Force Then
                For Each name As String In Directory.GetFiles(FolderSpec, "*", SearchOption.AllDirectories)
                    File.SetAttributes(name, FileAttributes.Normal)
                Next
            End If
            Directory.Delete(FolderSpec, True)
        End Sub

        Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
            If Not File.Exists(FileSpec) Then Throw New FileNotFoundException("File not found", FileSpec)
            If Force Then File.SetAttributes(FileSpec, FileAttributes.Normal)
            File.Delete(FileSpec)
        End Sub

        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            File.Copy(Source, Destination, OverWriteFiles)
        End Sub

        ''' <summary>
        ''' This stub returns nothing and leaves the file empty, where the library's CreateTextFile
        ''' returns a TextStream for writing the new file.
        ''' </summary>
        Public Sub CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True)
            If File.Exists(FileName) AndAlso Not Overwrite Then Throw New IOException("File already exists: " & FileName)
            File.WriteAllText(FileName, "")
        End Sub

    End Class

    Public Class Folder
        Private ReadOnly Info As DirectoryInfo

        Public Sub New(ByVal Path As String)
            Info = New DirectoryInfo(Path)
        End Sub

        Public ReadOnly Property Files() As List(Of String)
            Get
                Return New List(Of String)(Directory.GetFiles(Info.FullName))
            End Get
        End Property

        Public ReadOnly Property SubFolders() As List(Of String)
            Get
                Return New List(Of String)(Directory.GetDirectories(Info.FullName))
            End Get
        End Property

        Public Property Attributes() As Integer
            Get
                Return Info.Attributes
            End Get
            Set(ByVal value As Integer)
                Info.Attributes = value
            End Set
        End Property
    End Class

    Public Class WshShell
        Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    Public Class IWshShortcut
        Public ReadOnly FullName As String
        Public TargetPath, Hotkey, Description, IconLocation As String
        Public WindowStyle As Integer

        Public Sub New(ByVal PathLink As String)
            FullName = PathLink
        End Sub

        Public Sub Save()
            File.WriteAllLines(FullName, New String() {"TargetPath=" & TargetPath, "Hotkey=" & Hotkey, "WindowStyle=" & WindowStyle, "Description=" & Description, "IconLocation=" & IconLocation})
        End Sub
    End Class

End Namespace

Namespace Scripting

    Public Class FileSystemObject
        Inherits IWshRuntimeLibrary.FileSystemObject

        Public Function GetDrive(ByVal DriveSpec As String) As Drive
            Return New Drive(DriveSpec)
        End Function
    End Class

    Public Class Drive
        Private ReadOnly Root As String

        Public Sub New(ByVal DriveSpec As String)
            Root = DriveSpec
        End Sub

        Public ReadOnly Property IsReady() As Boolean
            Get
                Return New DriveInfo(Root).IsReady
            End Get
        End Property
    End Class

End Namespace
