Imports System.IO
Imports Xunit
Imports VbTests.Runner

Public Class aTests

    ''' <summary>
    ''' TrayFolderTests seeds this same key, so receive and other values are shared between the two
    ''' classes.
    ''' </summary>
    Private Const Settings As String = "Software\Garlarix\Tray Folder\Settings"

    <Fact>
    Public Sub AnExistingPathOpensTheWindowAndReceiveDefaultsToOne()
        ' With the settings key there, and on a first start without it.
        For Each seeded As Boolean In {True, False}
            SetValue(Settings, Nothing, Nothing)
            ' The unrelated value only makes the key exist; receive is left unset in both passes.
            If seeded Then SetValue(Settings, "other", "1")
            Dim folder As String = NewFolder()
            Dim item As String = Path.Combine(folder, "item.txt")
            File.WriteAllText(item, "")
            Assert.Equal("OPEN MainForm: Tray Folder | " & item & vbLf, Run(folder, "a.exe", item))
            ' receive defaults to 1 whether or not the key existed before the run.
            Assert.Equal("1", GetValue(Settings, "receive"))
        Next
    End Sub

    <Fact>
    Public Sub AReceiveAlreadySetStays()
        SetValue(Settings, "receive", "0")
        Run(NewFolder(), "a.exe", "/")
        ' A receive value that is already set is not overwritten by the default.
        Assert.Equal("0", GetValue(Settings, "receive"))
    End Sub

    <Fact>
    Public Sub APathThatDoesNotExistOrNoneGivesAnEmptyName()
        SetValue(Settings, "receive", "1")
        ' A path that does not exist and a run with no argument both leave the form's name field
        ' empty.
        Assert.Equal("OPEN MainForm: Tray Folder | " & vbLf, Run(NewFolder(), "a.exe", "/no/such/item"))
        Assert.Equal("OPEN MainForm: Tray Folder | " & vbLf, Run(NewFolder(), "a.exe"))
    End Sub

End Class
