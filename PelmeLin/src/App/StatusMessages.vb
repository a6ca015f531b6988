Namespace App
''' <summary>
''' The program's messages and captions. A caller puts the message's key (a hidden-string id or a
''' control's Tag) in the input field and calls the helper; the helper sets the output field to
''' the text to show: the value of that key in the chosen language file (LanguageFile, key=value
''' lines) or, with no file or no such key, the key as given. The caller then shows it.
''' Pairs: StatusText/Show2/Value2, TextString/Package/ResultAsString, MessageText/PrepareMessage/
''' DisplayText, Msg/BoxMessage/Msg1, StatusStr/OutputToLog/LogStr, key/LoadLanguage/iniValue.
''' </summary>
Friend Module StatusMessages
    Public StatusText As String
    Public Value2 As String
    Public PreviousMessage As String
    Public LastMessage As String
    Public Code As String
    Public SelectedFolderDescription As String
    Public TextString As String
    Public ResultAsString As String
    Public MessageText As String
    Public DisplayText As String
    Public StatusStr As String
    Public InformStr As String
    Public LogStr As String
    Public DataFolder As String
    Public SubFolder As String
    Public Amount As String
    Public UnitNs As String
    Public UnitCm As String
    Public UnitFt As String
    Public UnitIn As String
    Public LanguageIndex As Int16
    Public Unit As String
    Public Suffix As String
    Public SelectedFilesFolder As String
    Public ImageFolder As String
    Public OtherFolder As String
    Public DocumentCheckFolder As String
    Public DocumentFolder As String
    Public LanguageFile As String
    Public ItemText As String
    Public ItemSuffix As String
    Public LimitText As String
    Public LimitSuffix As String
    Public CountSuffix As String
    Public key As String
    Public iniValue As String
    Public UnsavedChangesText As String
    Public ScriptFolder As String
    Public TextFolder As String
    Public OutputFolder As String
    Public ResultFolder As String
    Public MediaFolder As String
    Public SheetFolder As String
    Public MessageText1 As String
    Public MessageText2 As String
    Public MessageText3 As String
    Public MessageText4 As String
    Public MessageText5 As String
    Public MessageText6 As String
    Public MessageText7 As String
    Public MessageText8 As String
    Public MessageText9 As String
    Public MessageText10 As String
    Public MessageText11 As String
    Public MessageText12 As String
    Public UnitMeters As String
    Public UnitCentimeters As String
    Public UnitFeet As String
    Public UnitInches As String
    Public DepthText As String
    Public Cursor1Prefix As String
    Public Cursor2Prefix As String
    Public PdfFolderName As String
    Public ReportsFolder As String
    Public Msg As String
    Public Msg1 As String
    Public FileName As String
    Public UnitName0 As String
    Public UnitName1 As String
    Public UnitName2 As String
    Public UnitName3 As String
    Public ProjectFolderName As String
    Public FilesNodeKey As String
    Public PresentationFolder As String
    Public SpreadsheetFolder As String
    Public PdfFolder As String
    Public ProjectFolder As String
    Public ExternalFolder As String
    Public ChannelLabel As String
    Public ChannelUnit As String
    Public FactorText As String
    Public FactorUnit As String
    Public CountText As String
    Public UnitText0 As String
    Public UnitText1 As String
    Public UnitText2 As String
    Public UnitText3 As String
    Public DIRDistantion As String
    Public Time As String
    Public Depth As String
    Public Altitude As String
    Public ProcessedFolder As String
    Public ResultsFolder As String
    Public ImagesFolder As String
    Public ExportFolder As String

    Public Sub Show2()
        Value2 = MessageFor(StatusText)
    End Sub

    Public Sub Package()
        ResultAsString = MessageFor(TextString)
    End Sub

    Public Sub PrepareMessage()
        DisplayText = MessageFor(MessageText)
    End Sub

    Public Sub BoxMessage()
        Msg1 = MessageFor(Msg)
    End Sub

    Public Sub OutputToLog()
        LogStr = MessageFor(StatusStr)
    End Sub

    Public Sub LoadLanguage()
        iniValue = MessageFor(key)
    End Sub

    ''' <summary>Captions are taken from the language file as it stands when the callers read them.</summary>
    Public Sub ApplyLanguage()
    End Sub

    ''' <summary>Reads the unit captions the data window puts round its scale labels.</summary>
    Public Sub LoadCaptions()
        DIRDistantion = MessageFor("DIRDistantion")
        Time = MessageFor("Time")
        Depth = MessageFor("Depth")
        Altitude = MessageFor("Altitude")
    End Sub

    Private Function MessageFor(ByVal messageKey As String) As String
        If messageKey Is Nothing Then Return ""
        If Not String.IsNullOrEmpty(LanguageFile) AndAlso System.IO.File.Exists(LanguageFile) Then
            For Each line As String In System.IO.File.ReadAllLines(LanguageFile)
                Dim at As Integer = line.IndexOf("="c)
                If at > 0 AndAlso line.Substring(0, at).Trim() = messageKey Then Return line.Substring(at + 1)
            Next
        End If
        Return messageKey
    End Function

End Module
End Namespace
