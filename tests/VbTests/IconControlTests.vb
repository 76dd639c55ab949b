Imports Xunit
Imports VbTests.Runner

Public Class IconControlTests

    Private Const Settings As String = "Software\Titlebar\Tray Folder\Settings"

    <Fact>
    Public Sub EnableAndDisableSetTheIconsOnAndOff()
        ' Deleting the whole Titlebar key makes the program create the settings key itself.
        SetValue("Software\Titlebar", Nothing, Nothing)
        Run(NewFolder(), "IconControl.exe", "--", "Enable")
        ' Enable stores "0" and Disable stores "1" under icnc.
        Assert.Equal("0", GetValue(Settings, "icnc"))
        Run(NewFolder(), "IconControl.exe", "--", "Disable")
        Assert.Equal("1", GetValue(Settings, "icnc"))
    End Sub

    ' The older form, which IconControl.Main runs, where the key is not there yet.
    <Fact>
    Public Sub TheOlderFormsButtonsCreateTheMissingKey()
        Using form As New IconControl.IconControl
            form.Show()
            SetValue("Software\Titlebar", Nothing, Nothing)
            CType(form.Controls("Enable"), Button).PerformClick()
            Assert.Equal("0", GetValue(Settings, "icnc"))
            SetValue("Software\Titlebar", Nothing, Nothing)
            CType(form.Controls("Disable"), Button).PerformClick()
            Assert.Equal("1", GetValue(Settings, "icnc"))
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowFadesInAndShows()
        ' The OPEN line appears only if the form is still shown when the runner goes idle. It
        ' lists the form's name, its title and each control's text in order.
        Assert.Equal("OPEN IconControl: IconControl | Disable | Enable" & vbLf, Run(NewFolder(), "IconControl.exe"))
    End Sub

End Class
