' Keeps plot layout and drawing state as public module fields: margins, plot size, axis and grid
' colors and pens, zoom, and tick arrays. Pens and arrays stay Nothing until assigned. NoSelection
' starts at -1, while the other numeric fields start at 0.
Namespace App
Friend Module PlotSettings
    Public LeftMargin As Short
    Public TopMargin As Short
    Public RightMargin As Short
    Public PlotWidth As Integer
    Public PlotHeight As Integer
    Public GridCount As Integer
    Public AxisColor As Color
    Public MarkerSize As Short
    Public LineStyle As Short
    Public FontSize As Short
    Public MinX As Integer
    Public MaxX As Integer
    Public MinY As Integer
    Public GridColor As Color
    Public Precision As Short
    Public AxisPen As Pen
    Public GridPen As Pen
    Public ElapsedTicks As Long
    Public ZoomFactor As Single
    Public TickMarks As Long()
    Public LabelTicks As Long()
    Public CursorTime As Long
    Public IsZoomed As Boolean
    Public LastDrawTicks As Long = 0L
    Public StartTicks As Long = 0L
    Public IsDirty As Boolean = False
    Public NoSelection As Long = -1L
End Module
End Namespace
