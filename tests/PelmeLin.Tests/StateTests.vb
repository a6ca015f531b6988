Imports System.IO

''' <summary>
''' The shared state: the messages' language lookup, the settings that MDIParent1 writes to and
''' reads from its INI file.
''' </summary>
Public Class StateTests
    Inherits FolderTest

    ''' <summary>
    ''' Clears the shared language file path so later tests don't look up messages in this test's
    ''' folder, which the base Dispose deletes.
    ''' </summary>
    Public Overrides Sub Dispose()
        App.StatusMessages.LanguageFile = Nothing
        MyBase.Dispose()
    End Sub

    <Fact>
    Public Sub Show2GivesTheLanguageFileTextForTheKeyOrTheKeyItself()
        Dim languageFile = Path.Combine(_folder, "lang.ini")
        ' One message key under a Messages section; key 10283 is deliberately absent.
        File.WriteAllLines(languageFile, {"[Messages]", "10222=Open a file first"})
        App.StatusMessages.LanguageFile = languageFile

        App.StatusMessages.StatusText = "10222"
        App.StatusMessages.Show2()
        Assert.Equal("Open a file first", App.StatusMessages.Value2)

        ' A key the file lacks makes Value2 fall back to the key text itself.
        App.StatusMessages.StatusText = "10283"
        App.StatusMessages.Show2()
        Assert.Equal("10283", App.StatusMessages.Value2)

        ' A language file that doesn't exist gives the same fallback, even for the key found
        ' above.
        App.StatusMessages.LanguageFile = Path.Combine(_folder, "missing.ini")
        App.StatusMessages.StatusText = "10222"
        App.StatusMessages.Show2()
        Assert.Equal("10222", App.StatusMessages.Value2)
    End Sub

    <Fact>
    Public Sub SettingsSavedToTheIniAreReadBackUnderTheSameNames()
        ' Points the INI into the test's own folder so that saving leaves the shipped settings
        ' file alone.
        App.Globals.IniFilePath = Path.Combine(_folder, "PelmeLin.ini")
        Using main As New PelmeLin.MDIParent1()
            ' Sets one nonzero value in each settings group, so the read-back can't pass on
            ' defaults.
            App.Globals.Int03 = 3
            App.Globals.WiggleFillMode = 7
            App.RuntimeOptions.Lookup(2) = 9
            App.DrawState.ObjectRed = 200
            App.HyperbolaState.ColorR1 = 12
            App.AppSettings.BackgroundRed = 33
            App.RunFlags.MacroPath = _folder
            main.SaveToINI()

            ' Zeroes every value before ReadINI, so the asserts pass only if ReadINI restores them
            ' from the file.
            App.Globals.Int03 = 0
            App.Globals.WiggleFillMode = 0
            App.RuntimeOptions.Lookup(2) = 0
            App.DrawState.ObjectRed = 0
            App.HyperbolaState.ColorR1 = 0
            App.AppSettings.BackgroundRed = 0
            App.RunFlags.MacroPath = ""
            main.ReadINI()
        End Using

        Assert.Equal(3, App.Globals.Int03)
        Assert.Equal(7S, App.Globals.WiggleFillMode)
        Assert.Equal(9S, App.RuntimeOptions.Lookup(2))
        Assert.Equal(200, App.DrawState.ObjectRed)
        Assert.Equal(12, App.HyperbolaState.ColorR1)
        Assert.Equal(33, App.AppSettings.BackgroundRed)
        Assert.Equal(_folder, App.RunFlags.MacroPath)
    End Sub

End Class
