' Holds shared application state as public fields of a module, so any code that imports App reads
' and writes the same values without creating an instance. Arrays, strings, colors and numbers
' start at their type defaults, such as Nothing and 0. DefaultLabel and DefaultTitle are the
' exception: both are filled from the same StringTable entry when the module is initialised. The
' GPS dialog writes FilterMode, ChannelMode, ModeCode and the data and grid selection fields here.
Namespace App
Friend Module AppSettings3
    Public ScaleFactor As Single
    Public IsReady As Boolean
    Public PowerValues As Double()
    Public PowerSamples As Double()
    Public FrequencyValues As Double()
    Public PhaseValues As Double()
    Public GridXValues As Double()
    Public GridYValues As Double()
    Public TimeValues As Double()
    Public SpectrumValues As Double()
    Public WindowValues As Double()
    Public ResultValues As Double()
    Public ScratchValues As Double()
    ''' <summary>
    ''' The GPS dialog fills this from a list item's text, and VB converts that text to Integer on
    ''' assignment.
    ''' </summary>
    Public DataIndexValue As Integer
    Public SampleCount As Integer
    Public SelectedDataIndex As Integer
    ''' <summary>
    ''' The GPS dialog resets this to 0 when it points past the end of the rebuilt grid-name list.
    ''' </summary>
    Public SelectedGridNameIndex As Integer
    Public Offset1 As Single
    Public ShortBuffer As Short()
    Public IsRecording As Boolean
    Public IsCalibrated As Boolean
    Public IsLogging As Boolean
    Public StatusCode As Short
    Public Threshold As Single
    Public BaseValues As Double()
    Public OffsetValues As Double()
    Public StartIndex As Integer
    Public EndIndex As Integer
    Public StepCount As Integer
    Public HighlightColor As Color
    Public LineWidth As Single
    Public FilePath As String
    Public ReportPath As String
    Public ExportPath As String
    Public ModeCode As Short
    Public ChannelMode As Short
    Public Channel As Short
    Public FilterMode As Short
    Public Range As Short
    Public ChannelA As Single()
    Public ChannelB As Single()
    Public ChannelC As Single()
    Public ChannelD As Single()
    Public Timestamps As Long()
    Public Gain As Single
    Public Bias As Double
    Public LabelText As String
    Public NameText As String
    Public UnitText As String
    Public Tolerance As Single
    Public Title As String
    Public Comment As String
    Public Description As String
    Public DefaultLabel As String = StringTable.DecodeString(11825)
    Public DefaultTitle As String = StringTable.DecodeString(11825)
    Public HasExtendedFields As Boolean
End Module
End Namespace
