Imports System.IO

''' <summary>
''' The main window's project and start: the folders a new project is made with, and the language
''' the saved settings pick when the program starts.
''' </summary>
Public Class ProjectTests
    Inherits FolderTest

    Private ReadOnly _installed As String = _folder & Path.DirectorySeparatorChar

    <Fact>
    Public Sub ANewProjectIsMadeWithItsEightFolders()
        ' The program's folder holds the first language file and the dock layout the project reloads.
        App.Globals.InstallFolder = _installed
        StatusMessages.LanguageIndex = 0
        File.WriteAllText(_installed & "49701", "")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml"), _installed & "47451")
        TextSettings.DisplayTitle = _folder
        Using main As New PelmeLin.MDIParent1()
            main.ChangeLanguage()
            main.CreateProject()
        End Using
        Dim folders = Directory.GetDirectories(Path.Combine(_folder, "Prj1")).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n)
        Assert.Equal({"27022", "47237", "47252", "47267", "47282", "47297", "47312", "47342"}, folders)
    End Sub

    <Fact>
    Public Sub TheSavedLanguageIndexPicksTheLanguageAtStart()
        ' The program's folder, as the installer registers it, holds the settings file: language 3.
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(StringTable.DecodeString(23309))
        Dim registered = key.GetValue("23350")
        key.SetValue("23350", _installed)
        File.WriteAllText(_installed & "49496", "[50190]" & vbLf & "50197=3" & vbLf)
        Try
            Using main As New PelmeLin.MDIParent1()
                WithoutLoad(main, "HandleFormLoad")
                main.StartAplicationX()
            End Using
        Finally
            If registered Is Nothing Then key.DeleteValue("23350") Else key.SetValue("23350", registered)
            key.Close()
        End Try
        Assert.Equal(_installed & "49830", StatusMessages.LanguageFile)
    End Sub
End Class
