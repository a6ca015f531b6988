' Holds the chart's appearance settings as module fields shared across the App namespace: palette
' indices, line, dash and font styles, widths, colors and the placement of the legend and title.
' Nothing here assigns them, so until other code does, numbers read as zero, strings as Nothing
' and Color fields as an empty color.
Option Strict Off
Option Explicit On

Namespace App
Module ColorSettings

    Public BackgroundName As String
    Public BackgroundIndex As Short
    Public GridIndex As Short
    Public AxisIndex As Short
    Public TickIndex As Short
    Public LabelIndex As Short
    Public MarkerIndex As Short
    Public BackgroundLabel As String
    Public GridLabel As String
    Public AxisLabel As String
    Public GridStyle As Short
    Public AxisStyle As Short
    Public GridWidth As Int32
    Public AxisWidth As Int32

    Public TickStyle As Short
    Public LabelStyle As Short
    Public MarkerStyle As Short
    Public LegendStyle As Short

    ''' <summary>
    ''' Colors appear both as packed Int32 ARGB values and as Color structures, such as
    ''' BackgroundArgb and BackgroundColor, and nothing here links the two forms, so a change to one
    ''' does not update the other.
    ''' </summary>
    Public BackgroundArgb As Int32
    Public GridArgb As Int32
    Public AxisArgb As Int32
    Public BackgroundColor As Color
    Public TextArgb As Int32
    Public PlotArgb As Int32
    Public SignalArgb As Int32
    Public GridColor As Color
    Public GridDash As Short

    Public AxisDash As Short

    Public TickDash As Short
    Public LabelDash As Short
    Public TickLength As Int32
    Public LabelOffset As Int32
    Public MarkerSize As Int32
    Public MarkerColor As Color

    Public LegendX As Int32
    Public LegendY As Int32
    Public LegendWidth As Int32
    Public LegendColor As Color
    Public LegendHeight As Int32
    Public TitleX As Int32
    Public TitleY As Int32
    Public TitleColor As Color
    Public SubtitleColor As Color

    Public TitleFontStyle As Short
    Public SubtitleFontStyle As Short

    Public TitleText As String

    Public TitleSize As Short

End Module
End Namespace
