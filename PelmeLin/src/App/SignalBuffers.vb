' Holds the shared signal-processing state as module fields: recording and filter switches,
' channel choice, sample ranges, cutoffs, gain, display scaling, and the arrays that pass data
' between steps, such as input samples, real and imaginary outputs, magnitudes, phases, power and
' decibel values. Every array starts as Nothing, so code must ReDim it before indexing it. With
' Option Strict Off, assigning a Long count such as SampleCount to an Int32 or Short field narrows
' implicitly and raises an OverflowException when the value does not fit.
Option Strict Off
Option Explicit On

Namespace App
Module SignalBuffers

    ''' <summary>
    ''' Sample positions and counts are 64-bit Long values, but ChannelIndex, PeakIndex and
    ''' SegmentIndex are Short, so they cannot hold an index above 32767.
    ''' </summary>
    Public SampleCount As Long
    Public IsRecording As Boolean
    Public FileTitle As String
    Public ChannelCount As Short
    Public ChannelNames() As String
    Public ChannelIndex As Short
    Public IsFiltered As Boolean
    Public WindowType As Int32
    Public IsNormalized As Boolean
    Public StartSample As Long
    Public EndSample As Long
    Public LowCutIndex As Short
    Public HighCutIndex As Short
    Public BlockSize As Long
    Public OverlapCount As Int32
    ''' <summary>
    ''' The spectrum buffers are Single, so passing their first elements to the eofft EoFFT
    ''' overloads selects the Single binding.
    ''' </summary>
    Public InputSamples() As Single
    Public OutputReal() As Single
    Public OutputImaginary() As Single
    Public Magnitudes() As Single
    Public Phases() As Single
    Public PowerValues() As Single
    Public DecibelValues() As Single
    ''' <summary>
    ''' WindowCoefficients is the only Double array here, so passing it picks the Double overloads,
    ''' such as CopyWindowData's Double form.
    ''' </summary>
    Public WindowCoefficients() As Double
    Public SmoothedValues() As Single
    Public MinValue As Single
    ''' <summary>
    ''' SampleRate is a Long and SampleRate2 a Single; they are separate fields and nothing here
    ''' keeps them equal.
    ''' </summary>
    Public SampleRate As Long
    Public MaxValue As Single
    Public MeanValue As Single
    Public RmsValue As Single
    Public PeakIndex As Short
    Public LowCutHz As Single
    Public HighCutHz As Single
    Public FilterOrder As Int32
    Public GainDb As Single
    Public IsInverted As Boolean
    Public FilterCoefficients() As Single
    Public Offset As Single
    Public SourceFileName As String
    Public TotalSamples As Long
    Public ScaleShift As Short
    Public XMin As Single
    Public XMax As Single
    Public YMin As Single
    Public YMax As Single
    Public ZoomFactor As Single
    Public PanOffset As Single
    Public CursorSample As Long
    Public MarkerSample As Long
    Public AverageDelta As Single
    Public ThresholdValue As Single
    Public NoiseFloor As Single
    Public FirstIndex As Long
    Public LastIndex As Long
    Public OutputFileName As String
    Public OutputFolder As String
    Public ElapsedSamples As Long
    Public SampleIndices() As Long
    Public ScaledValues() As Single
    ''' <summary>
    ''' RawShorts and PackedShorts hold 16-bit integers, separate from the Single buffers, so moving
    ''' data between them needs a conversion.
    ''' </summary>
    Public RawShorts() As Short
    Public PackedShorts() As Short
    Public IsValid As Boolean
    Public BinCounts() As Long
    Public IsSmoothed As Boolean
    Public LeftChannel As Short
    Public RightChannel As Short
    Public UseDecibels As Boolean
    Public UseLogScale As Boolean
    Public ShowPeaks As Boolean
    Public ColorIndex As Short
    Public LineWidth As Single
    Public IsLooped As Boolean
    Public RepeatCount As Int32
    Public IsPaused As Boolean
    Public Gain As Single
    Public Label As String
    Public SegmentCount As Int32
    Public SegmentIndex As Short
    Public SegmentStarts() As Long
    Public GridColumns As Int32
    Public GridRows As Int32
    Public GridSpacing As Int32
    Public PlotColor As Color
    Public PlotStyle As Short

    Public RealParts() As Single
    Public FrequencyResolution As Single
    Public HalfLength As Int32
    Public SampleRate2 As Single

End Module
End Namespace
