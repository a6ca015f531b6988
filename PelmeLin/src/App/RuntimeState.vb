' Shared sample bookkeeping; its arrays stay Nothing until some routine sizes them.
Namespace App
Module RuntimeState

    Public SampleTimes() As Long
    Public SampleOffsets() As Long
    Public SampleNames() As String
    Public CurrentSampleName As String
    Public SampleStartTicks As Long
    Public SampleEndTicks As Long

End Module
End Namespace
