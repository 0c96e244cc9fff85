''' <summary>
''' Starts the main window under different settings and checks the language, button texts and
''' template it comes up with. Each test builds an empty library with NewLibrary before RunProgram.
''' The second test runs the program twice and reloads My.Settings in between, so the asserted
''' values come from what was saved at close rather than from memory. My.Settings and the default
''' thread UI culture are shared across the whole process. For that reason the tests that set a
''' language or a culture restore English and the default culture in Finally blocks, which run even
''' when an assertion fails.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowStartsInEnglishWithTheOriginsTemplate()
        NewLibrary(0)
        RunProgram(
            Sub(form)
                Assert.Equal("en", GetString("0"))
                Assert.Equal("Setup", form.SplitButtonSetup.Text)
                Assert.Equal("Process", form.SplitButtonProcess.Text)
                Assert.Equal("Movies", form.SplitButtonType.Text)
                Assert.Equal("Origins", CurrentTemplate.Name)
                Assert.True(form.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsSavedAtCloseLoadAtTheNextStart()
        NewLibrary(0)
        RunProgram(Sub(form) My.Settings.Template = "Origins")
        My.Settings.Reload()
        Assert.Equal("0", My.Settings.Status)
        Assert.Equal("90", My.Settings.JPGQuality)
        RunProgram(Sub(form) Assert.Equal("Origins", CurrentTemplate.Name))
    End Sub

    <Fact>
    Public Sub MainWindowStartsInTheChosenLanguage()
        NewLibrary(0)
        My.Settings.Language = "de"
        My.Settings.Save()
        Try
            RunProgram(
                Sub(form)
                    Assert.Equal("de", GetString("0"))
                    Assert.Equal("Einstellungen", form.SplitButtonSetup.Text)
                    Assert.Equal("Filme", form.SplitButtonType.Text)
                End Sub)
        Finally
            My.Settings.Language = "en"
            My.Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub TheFirstStartTakesTheSystemsLanguage()
        NewLibrary(0)
        Globalization.CultureInfo.DefaultThreadCurrentUICulture = New Globalization.CultureInfo("fr-FR")
        Try
            RunProgram(
                Sub(form)
                    Assert.Equal("fr", GetString("0"))
                    Assert.Equal("Réglages", form.SplitButtonSetup.Text)
                End Sub)
        Finally
            Globalization.CultureInfo.DefaultThreadCurrentUICulture = Nothing
        End Try
    End Sub

End Class
