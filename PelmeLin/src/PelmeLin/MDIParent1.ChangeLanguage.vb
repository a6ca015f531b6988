' Chooses the language file from the selected language index, replacing a missing file with the
' index-0 file, then refreshes the menu text. Indexes 0 to 8 each join the install folder with
' their own file name.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits Form

#Region "LangChange"
    Public Sub ChangeLanguage()


        ' Each index is tested on its own, so an index outside 0 to 8 leaves LanguageFile at its
        ' earlier value, which the existence check below still tests.
        If StatusMessages.LanguageIndex = 0 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49701)
        End If


        If StatusMessages.LanguageIndex = 1 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49744)
        End If


        If StatusMessages.LanguageIndex = 2 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49787)
        End If

        If StatusMessages.LanguageIndex = 3 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49830)
        End If

        If StatusMessages.LanguageIndex = 4 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49871)
        End If

        If StatusMessages.LanguageIndex = 5 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49914)
        End If

        If StatusMessages.LanguageIndex = 6 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49957)
        End If

        If StatusMessages.LanguageIndex = 7 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50000)
        End If

        If StatusMessages.LanguageIndex = 8 Then
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50043)
        End If

        If Not File.Exists(StatusMessages.LanguageFile) Then
            StatusMessages.StatusText = StringTable.DecodeString(50175)
            StatusMessages.Show2()

            ' The message box text is read from Value2 after Show2 runs.
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkOnly, Nothing)
            ' The fallback file is not checked again, so a missing index-0 file still reaches
            ' LocalizeMenuText.
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49701)
        End If

        ' Runs whether the chosen file was found or replaced by the fallback.
        LocalizeMenuText()
    End Sub
#End Region

End Class
End Namespace
