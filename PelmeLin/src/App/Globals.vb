' Holds the program's shared state as public module fields: file paths, header values read from
' data files, display colours and palette settings, report options, playback and cancel flags, and
' references to open forms. Because a VB module's members are promoted to the enclosing namespace,
' code can read and write these fields by bare name, with no instance to pass around. Nothing here
' guards or orders access, so whichever code writes a field last decides what every later reader
' sees. Field initializers run once, in declaration order, when the module is first used.
Namespace App
Module Globals
    ''' <summary>
    ''' A field without an initializer starts at its type's default: False for Boolean, 0 for
    ''' numbers, and Nothing for String, array and Form fields. A string field is therefore Nothing,
    ''' not an empty string, until something assigns it.
    ''' </summary>
    Public Flag01 As Boolean
    Public Short01 As Int16
    Public FileType As Int32
    Public Long01 As Int64
    Public IniFilePath As String
    Public TargetFolderPath As String
    Public OwnerName As String
    Public OwnerOrganization As String
    Public Text05 As String
    Public Flag02 As Boolean
    Public IsReversed As Boolean
    Public LastSavedPath As String
    Public OutputFilePath As String
    Public Factor01 As Single
    Public Text08 As String
    Public Short02 As Int16
    Public Int02 As Int32
    Public fileFilterIndex As Int32
    Public EndRecord As Int32
    Public Long02 As Int64
    Public Long03 As Int64
    Public AmScanPath As String
    Public SelectedFileName As String
    Public Flag04 As Boolean
    Public detectedFormat As Int32
    Public Short03 As Int16
    Public Factor02 As Single
    Public sourceParentPath As String
    Public Int06 As Int32
    Public LastPeakFrequency As Single
    Public DataFilePath As String
    Public CancelRequested As Boolean
    Public DataOffset As Int64
    Public Long05 As Int64
    ''' <summary>
    ''' Declared without a size, so this array is Nothing until some code assigns it or uses ReDim
    ''' on it; indexing it before then throws NullReferenceException. The other unsized arrays in
    ''' this module follow the same rule.
    ''' </summary>
    Public Factors01 As Single()
    Public FileLength As Int64
    Public Long07 As Int64
    Public SampleCount As Int64
    Public Precision01 As Double
    Public ChannelCount As Int16
    Public BitsPerSample As Int16
    Public RecordCount As Int32
    Public Factor04 As Single
    Public ScansDone As Int64
    Public Range As Single
    Public ClampLimit As Single
    Public Factor07 As Single
    ''' <summary>The open file's dielectric, the same value as Factor08.</summary>
    Public ReadOnly Property TraceCount As Single
        Get
            ' The getter reads Factor08 on every call and keeps no copy, so any write to Factor08
            ' shows up here at once. With no setter, the value can only be changed by assigning
            ' Factor08.
            Return Factor08
        End Get
    End Property
    Public RecordedMonth As String
    Public CreationYear As Int16
    Public RecordedDay As String
    Public RecordedHour As String
    Public RecordedMinute As String
    Public RecordedSecond As String
    Public Int08 As Int32
    Public DistanceFactor As Single
    Public SelectedPaletteName As String
    Public Text19 As String
    Public Int09 As Int32
    Public FrameCount As Int32
    Public Factor10 As Single
    Public FileFormat As Byte
    Public Short07 As Int16
    Public Long10 As Int64
    Public Long11 As Int64
    Public Factor11 As Single
    Public Factor12 As Single
    Public Factor13 As Single
    Public Factor14 As Single
    Public ByteCode02 As Byte
    Public Flag06 As Boolean
    Public HasUnitSuffix As Boolean
    Public Flag08 As Boolean
    Public Flag09 As Boolean
    Public Flag10 As Boolean
    Public Flag11 As Boolean
    Public Flag12 As Boolean
    Public Flag13 As Boolean
    Public Flag14 As Boolean
    Public Flag15 As Boolean
    Public HasData As Boolean
    Public Bytes01() As Byte
    Public Longs01() As Int64
    Public Short08 As Int16
    Public Flag17 As Boolean
    Public Flag18 As Boolean
    Public Text20 As String
    Public ExportCompleted As Boolean
    Public ReadOnlyCopyPath As String
    Public SourcePath As String
    Public SourcePath2 As String
    Public Text24 As String
    Public Flag20 As Boolean
    Public AscanVisible As Int16
    Public Factors02() As Single
    Public DataOffset2 As Int64
    Public Long13 As Int64
    ''' <summary>
    ''' Form references stay Nothing until assigned, and the module does nothing when a form closes,
    ''' so a caller should check for Nothing before using one.
    ''' </summary>
    Public LastOpenedChildForm As Form
    Public PlaybackStopRequested As Boolean
    Public Long14 As Int64
    Public ScaleFactor As Int64
    Public Long16 As Int64
    Public Long17 As Int64
    Public Flag22 As Boolean
    Public Flag23 As Boolean
    Public Flag24 As Boolean
    Public PlaybackStep As Int16
    Public RemainingScans As Int64
    Public FileLength2 As Int64
    Public Bytes02() As Byte
    Public SpectrumBuffer() As Single
    Public Int11 As Int32
    Public ScaleEnabled As Int16
    Public DepthValue As Single
    Public Mode As Int16
    Public LeftRulerMode As Int16
    Public RightRulerMode As Int16
    Public RulerRed As Int32
    Public RulerGreen As Int32
    Public RulerBlue As Int32
    ''' <summary>
    ''' Color is a structure that defaults to Color.Empty. Nothing in this module ties it to the
    ''' RulerRed, RulerGreen and RulerBlue integers above, so changing those integers does not
    ''' change this value. The same holds for the other Color fields and their component integers.
    ''' </summary>
    Public Color01 As System.Drawing.Color
    Public TraceBackRed As Int32
    Public TraceBackGreen As Int32
    Public TraceBackBlue As Int32
    Public Color02 As System.Drawing.Color
    Public AverageLineRed As Int32
    Public AverageLineGreen As Int32
    Public AverageLineBlue As Int32
    Public Color03 As System.Drawing.Color
    Public Color04 As System.Drawing.Color
    Public Form02 As Form
    Public ActiveChild As Form
    Public Form04 As Form
    Public HorizontalScaleMode As Int16
    Public LeftRulerHidden As Int16
    Public RightRulerHidden As Int16
    Public GridHidden As Int16
    Public Short19 As Int16
    Public Short20 As Int16
    Public Short21 As Int16
    Public Flag25 As Boolean
    Public Palette2 As String
    Public PaletteLayer1Name As String
    Public PaletteLayer2Name As String
    Public PaletteLayer3Name As String
    Public PaletteLayer4Name As String
    Public PaletteLayer5Name As String
    Public PaletteLayer6Name As String
    Public PaletteLayer7Name As String
    Public PaletteLayer8Name As String
    Public Palette1Transform As Int16
    Public Palette2Transform As Int16
    Public Palette3Transform As Int16
    Public Palette4Transform As Int16
    Public Palette5Transform As Int16
    Public Palette6Transform As Int16
    Public Palette7Transform As Int16
    Public Palette8Transform As Int16
    Public Flag26 As Boolean
    Public SelectedPaletteSlot As Int16
    Public NewPaletteFilePath As String
    Public NewPaletteFileName As String
    Public Text36 As String
    Public PaletteTransform As Int16
    Public Text37 As String
    Public PaletteColorCount As Int16
    Public Text38 As String
    Public Text39 As String
    Public Short33 As Int16
    Public RedrawRequest As Int64
    Public Text40 As String
    Public WiggleBackRed As Int32
    Public WiggleBackGreen As Int32
    Public WiggleBackBlue As Int32
    Public Color05 As System.Drawing.Color
    Public WiggleLineRed As Int32
    Public WiggleLineGreen As Int32
    Public WiggleLineBlue As Int32
    Public Color06 As System.Drawing.Color
    Public Factors04() As Single
    Public Short34 As Int16
    Public WiggleAmplitude As Int16
    Public ScaleDivisor As Int16
    Public WiggleFillMode As Int16
    Public Text41 As String
    Public PlaybackRunning As Boolean
    Public Flag28 As Boolean
    Public Long21 As Int64
    Public Short38 As Int16
    Public Text42 As String
    Public OpenedFileName As String
    Public BasePath As String
    Public Factor16 As Single
    Public Flag29 As Boolean
    Public Flag30 As Boolean
    Public StartupFolder As String
    Public RecentFileCount As Int32
    Public RecentFile1Path As String
    Public RecentFile2Path As String
    Public RecentFile3Path As String
    Public RecentFile4Path As String
    Public Text50 As String
    Public Text51 As String
    Public Text52 As String
    Public Text53 As String
    Public Short39 As Int16
    Public Short40 As Int16
    Public Short41 As Int16
    Public Short42 As Int16
    Public Text54 As String
    Public Text55 As String
    Public Int28 As Int32
    Public Short43 As Int16
    ''' <summary>
    ''' Palette01 and Palette02 are Nothing until assigned. Their entries pair with PixelFormat01,
    ''' whose 8-bit indexed format addresses at most 256 palette colours.
    ''' </summary>
    Public Palette01 As System.Drawing.Imaging.ColorPalette
    Public WiggleFillThreshold As Int16
    Public PdfOutputFolder As String
    Public Text57 As String
    Public Short45 As Int16
    Public ToolFlag As Boolean
    Public ViewRange As Single
    Public Text58 As String
    Public Factor18 As Single
    Public Factor19 As Single
    Public ProcessedFile As String
    Public Factors05() As Single
    Public Factors06() As Single
    Public Short46 As Int16
    Public Text60 As String
    Public Flag32 As Boolean
    Public PdfResolutionDpi As Int16
    Public ReversePolarity As Int16
    Public Factor20 As Single
    Public WaterfallMouseY As Int16
    Public GoogleEarthFolder As String
    Public DefaultDirectory As String
    Public FileFormatIndex As Int16
    Public ActiveTimerIndex As Int16
    Public Short52 As Int16
    Public Text63 As String
    Public Text64 As String
    Public IsProfileMode As Boolean
    Public GainPointCount As Int16
    Public Short54 As Int16
    Public Short55 As Int16
    Public Short56 As Int16
    Public Short57 As Int16
    Public Short58 As Int16
    Public Short59 As Int16
    Public Short60 As Int16
    Public Short61 As Int16
    Public Short62 As Int16
    Public Short63 As Int16
    Public Short64 As Int16
    Public Short65 As Int16
    Public Short66 As Int16
    Public Short67 As Int16
    Public Short68 As Int16
    Public Short69 As Int16
    Public Long22 As Int64
    Public Precision02 As Double
    Public Precision03 As Double
    Public Short70 As Int16
    Public Short71 As Int16
    Public Factor21 As Single
    Public Factor22 As Single
    Public Text65 As String
    Public Text66 As String
    Public Factor23 As Single
    Public Short72 As Int16
    Public GainFunctionMode As Int16
    Public ShownImagePath As String
    Public Short74 As Int16
    Public Flag34 As Boolean
    Public Text68 As String
    Public Short75 As Int16
    Public Text69 As String
    Public SampleCountInt As Int32
    Public Text70 As String
    Public Flag35 As Boolean
    Public Factor24 As Single
    Public Short76 As Int16
    Public Shorts01() As Int16
    Public Short77 As Int16
    Public Factors07() As Single
    Public StepSize As Int64
    Public Factor25 As Single
    Public Factor26 As Single
    Public ThicknessMode As Int16
    Public PalettePath As String
    Public Text72 As String
    Public Palette02 As System.Drawing.Imaging.ColorPalette
    Public Text73 As String
    Public Factor27 As Single
    Public Factor28 As Single
    Public Short79 As Int16
    Public Short80 As Int16
    Public Text74 As String
    Public Text75 As String
    Public Text76 As String
    Public Text77 As String
    Public Text78 As String
    Public Text79 As String
    Public Text80 As String
    Public Flag36 As Boolean
    Public PaletteVertEnabled As Byte
    Public ReportFormat As Int32
    Public Flag37 As Boolean
    Public Short81 As Int16
    Public Short82 As Int16
    Public ReportIncludeAmplitude As Int16
    Public ReportIncludeTravelTime As Int16
    Public ReportIncludeDepth As Int16
    Public ReportIncludeThickness As Int16
    Public Short87 As Int16
    Public ReportIncludeTimeInterval As Int16
    Public ReportIncludeMinMax As Int16
    Public ReportIncludeLatLon As Int16
    Public ReportIncludeXY As Int16
    Public Short92 As Int16
    Public ReportIncludeDistance As Int16
    Public CmmEnabled As Int16
    Public MaxCmm As Single
    Public MinCmm As Single
    Public Text81 As String
    Public Text82 As String
    Public Factor31 As Single
    Public MeasuredDistanceText As String
    Public MeasuredDistanceXText As String
    Public MeasuredDistanceYText As String
    Public ByteCode04 As Byte
    Public Flag38 As Boolean
    Public Loading As Boolean
    Public PrintCapturePath As String
    Public Ints01() As Int32
    Public Ints02() As Int32
    Public Text87 As String
    Public Text88 As String
    Public Factors08() As Single
    Public Factors09() As Single
    Public Factor32 As Single
    Public Ints03() As Int32
    Public Short95 As Int16
    Public Flag40 As Boolean
    Public Text89 As String
    Public Flag41 As Boolean
    Public Flag42 As Boolean
    ''' <summary>
    ''' From here on, fields carry explicit initializers, which run in the order written once the
    ''' module is first touched. The False and 0 values match the defaults the earlier fields
    ''' already get.
    ''' </summary>
    Public Flag43 As Boolean = False
    Public Flag44 As Boolean = False
    Public Int31 As Int32 = 0
    ''' <summary>
    ''' This initializer captures SampleCount once, when the module initializes. SampleCount has no
    ''' initializer of its own, so it is still 0 at that point, and Int32 starts at 0. Later
    ''' assignments to SampleCount do not update Int32; code that needs the two to agree must set
    ''' Int32 itself.
    ''' </summary>
    Public Int32 As Int32 = CInt(SampleCount)
    ''' <summary>
    ''' Starts at 0 on each run and is not persisted by anything in this module.
    ''' </summary>
    Public OpenViewCount As Int32 = 0
    Public Flag45 As Boolean = False
    Public Short96 As Int16 = 0
    ''' <summary>
    ''' DefaultRate starts at 45 and Short98 at 25. These are the only non-zero numeric defaults in
    ''' the module, so code that resets settings by clearing fields will not restore them.
    ''' </summary>
    Public DefaultRate As Int16 = 45
    Public Short98 As Int16 = 25
    Public Factor33 As Single = 0.0F
    ''' <summary>
    ''' New String(3) {} gives an upper bound of 3, not a length of 3, so this creates four slots,
    ''' indices 0 through 3, each Nothing. Strings02 has the same shape.
    ''' </summary>
    Public Strings01() As String = New String(3) {}
    Public Strings02() As String = New String(3) {}
    ''' <summary>
    ''' Four Int16 slots, indices 0 to 3, all starting at 0.
    ''' </summary>
    Public Shorts02() As Int16 = New Int16(3) {}
    Public Flag46 As Boolean = False
    Public isLoadingFiles As Boolean = False
    ''' <summary>
    ''' New Single(7) {} creates eight elements, indices 0 through 7, each 0.0. A loop over
    ''' GainValues.Length runs eight times, for example one pass per gain point.
    ''' </summary>
    Public GainValues() As Single = New Single(7) {}
    Public Flag48 As Boolean = False
    Public Short99 As Int16 = 0
    Public UseGoogleReport As Boolean = False
    ''' <summary>
    ''' In a declaration, (256) is an upper bound, so RedValues holds 257 bytes at indices 0 to 256.
    ''' Any Byte value from 0 to 255 is a valid index, with slot 256 left over. GreenValues and
    ''' BlueValues have the same size, so one index addresses the same entry in all three.
    ''' </summary>
    Public RedValues(256) As Byte
    Public GreenValues(256) As Byte
    Public BlueValues(256) As Byte
    ''' <summary>
    ''' Format8bppIndexed stores each pixel as a single byte that indexes a palette. A pixel value
    ''' of 200, for instance, draws whatever colour sits at palette entry 200, which is why
    ''' 256-entry colour tables fit this format.
    ''' </summary>
    Public PixelFormat01 As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed
    Public ByteCode01 As Byte
    Public ByteCode03 As Byte
    ''' <summary>
    ''' Bytes03, Bytes04 and Bytes05 have the same 257-element shape as the colour tables above,
    ''' indices 0 to 256.
    ''' </summary>
    Public Bytes03(256) As Byte
    Public Bytes04(256) As Byte
    Public Bytes05(256) As Byte
    Public Factor03 As Single
    Public TimeRangeNs As Single
    Public AmplitudeMax As Single
    Public Factor08 As Single
    Public ScansPerMeter As Single
    Public Factor15 As Single
    Public Factor17 As Single
    Public Factor29 As Single
    Public Factor30 As Single
    ''' <summary>
    ''' Factors03 and Factors10 have no initializer and stay Nothing until allocated.
    ''' </summary>
    Public Factors03() As Single
    Public Factors10() As Single
    Public UsesDecimalComma As Boolean
    Public StopRequested As Boolean
    Public Flag07 As Boolean
    Public Flag16 As Boolean
    Public LoadSucceeded As Boolean
    Public Flag31 As Boolean
    Public Flag33 As Boolean
    Public CaptureForPrint As Boolean
    Public IsOpeningFiles As Boolean
    Public Flag49 As Boolean
    ''' <summary>
    ''' ActiveScanForm is separate from ActiveChild and LastOpenedChildForm; nothing here keeps
    ''' these references in step.
    ''' </summary>
    Public ActiveScanForm As Form
    Public Int01 As Int32
    Public Int03 As Int32
    Public Int04 As Int32
    Public SourceFormatCode As Int32
    Public TotalTraceCount As Int32
    Public MarkerCount As Int32
    Public Int29 As Int32
    Public Long04 As Int64
    Public LoadedFileLength As Int64
    Public WrittenTraceCount As Int64
    Public Long12 As Int64
    Public Long15 As Int64
    Public TraceFileLength As Int64
    Public Long20 As Int64
    Public Long23 As Int64
    Public FileChannelCount As Int16
    Public SampleBitDepth As Int16
    Public ScanViewMode As Int16
    Public LengthUnitCode As Int16
    Public WiggleTraceSpacing As Int16
    Public ImageExportFormat As Int16
    Public Short51 As Int16
    Public GainSetPointCount As Int16
    Public Short78 As Int16
    Public Short94 As Int16
    Public Short97 As Int16
    Public LayerFolder As String
    Public Text06 As String
    Public FileToOpen As String
    Public Text09 As String
    Public ImageSavePath As String
    Public Text11 As String
    Public WorkFilePath As String
    Public InputFilePath As String
    Public OpenedFilePath As String
    Public ActivePaletteFilePath As String
    Public InstallFolder As String
    Public Text59 As String
    Public ImageSaveFolder As String
    Public Text71 As String
    ''' <summary>
    ''' Buffer(20) creates 21 string slots, indices 0 to 20, all Nothing. A loop that writes lines
    ''' into it must stop at Buffer.Length - 1, which is 20, or it throws IndexOutOfRangeException.
    ''' </summary>
    Public Buffer(20) As String
    Public ColumnCount As Int32
    ''' <summary>
    ''' ColumnValues, FieldNames, FooterLabels and HeaderLabels are unsized and Nothing until
    ''' assigned. Nothing in this module forces their lengths to match ColumnCount.
    ''' </summary>
    Public ColumnValues() As String
    Public FieldNames() As String
    Public FileName As String
    Public FontSize As Int16
    Public FooterLabels() As String
    ''' <summary>
    ''' Grid is two-dimensional and Nothing until ReDim sets both bounds. ReDim Preserve can only
    ''' change its last dimension; changing the first discards the contents, so the row count is
    ''' best set before any data goes in.
    ''' </summary>
    Public Grid(,) As String
    Public HeaderLabels() As String
    Public Height As Single
    ''' <summary>
    ''' There is one shared StreamReader for the whole program, Nothing until some code opens one.
    ''' The file it reads stays open until Close or Dispose is called on it. Assigning a new reader
    ''' without closing the old one leaves the old file open.
    ''' </summary>
    Public InputReader As System.IO.StreamReader
    ''' <summary>
    ''' IsDirty, IsInitialized, IsPrinting, IsReadOnly and IsSaved all start False. Nothing in this
    ''' module links them to each other or to IsSaved's opposite.
    ''' </summary>
    Public IsDirty As Boolean
    Public IsInitialized As Boolean
    Public IsPrinting As Boolean
    Public IsReadOnly As Boolean
    Public IsSaved As Boolean
    ''' <summary>
    ''' LineNumber and ReadStatus start at 0 and change only when other code assigns them.
    ''' </summary>
    Public LineNumber As Int32
    Public LineSpacing As Int16
    Public MarginLeft As Single
    Public MarginTop As Single
    Public PageIndex As Int16
    Public ReadStatus As Int32
    Public TabStop As Int16
    ''' <summary>
    ''' Width, Height, MarginLeft and MarginTop are Single and start at 0.0; this module records no
    ''' unit for them.
    ''' </summary>
    Public Width As Single
End Module
End Namespace
