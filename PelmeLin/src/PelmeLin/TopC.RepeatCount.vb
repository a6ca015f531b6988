' Works out a repeat count from the run's repeat ratio, then opens the data file in binary mode
' and leaves it open under the file number kept in _bufferCount.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports PelmeLin.PSN
Imports PelmeLin.TopC
Imports System
Imports System.Runtime.Serialization.Formatters.Binary
Imports ICSharpCode.SharpZipLib
Imports System.IO.Compression

Namespace PelmeLin
Partial Public Class TopC
    Inherits System.Windows.Forms.Form


#Region " Private Data - Resources "
#End Region
#Region "Windows Form Designer generated code "

#End Region

    Public Sub SaveProgressFile()

        Dim jRWR As Single = App.RunFlags.RepeatRatio
        If App.RunFlags.IsCancelled = False Then
            App.RunFlags.IsInteractive = True
        End If
        ' This is the ratio times samples per nanosecond of the time range, rounded by CInt; for
        ' example, 0.5 × 1000 / 100 gives 5.
        App.SignalBuffers.RepeatCount = CInt(jRWR * App.Globals.SampleCount / App.Globals.TimeRangeNs)
        If App.SignalBuffers.RepeatCount <= 0 Then App.SignalBuffers.RepeatCount = 0
        ' A count at or above SampleCount drops to 1, not to SampleCount.
        If App.SignalBuffers.RepeatCount >= App.Globals.SampleCount Then App.SignalBuffers.RepeatCount = 1

        _bufferCount = FreeFile()
        FileOpen(_bufferCount, App.Globals.DataFilePath, OpenMode.Binary)

    End Sub

End Class
End Namespace
