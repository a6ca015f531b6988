Imports System.IO
Imports MathLibX

Public Class MathLibXTests

    <Fact>
    Public Sub IIR_Filter_SplitsAStepIntoLowPassAndItsComplement()
        Dim sig As New SigProcX
        Dim low, high As Double
        Dim alpha As Double = 1 - Math.Exp(-2 * Math.PI * 1000000.0 / 100000000.0)
        sig.IIR_Filter(True, 1, 1000000.0, 100000000.0, low, high)
        Assert.Equal(alpha, low, 12)
        Assert.Equal(1 - alpha, high, 12)
        For i As Integer = 1 To 999
            sig.IIR_Filter(False, 1, 1000000.0, 100000000.0, low, high)
        Next
        Assert.Equal(1, low, 6)
        Assert.Equal(0, high, 6)
        ' A reset starts from zero again; cutoff 0 (Envelope's second pass) passes all as high-pass.
        sig.IIR_Filter(True, 5, 0, 100000000.0, low, high)
        Assert.Equal(0, low)
        Assert.Equal(5, high)
    End Sub

    <Fact>
    Public Sub FIR_Filter_IsLinearPhaseAndResetStartsAfresh()
        Dim sig As New SigProcX
        Dim bandPass() As Double = {0, 1, 1, 1, 0}
        Dim output As Double
        For n As Integer = 0 To 40
            sig.FIR_Filter(n = 0, Math.Cos(0.8 * Math.PI * n), 4, bandPass, output)
            ' Once the 14 outputs that fill the delay line are past: the tone whole, 7 samples late
            ' (the 2 * taps - 1 outputs that the callers drop).
            If n >= 14 Then Assert.Equal(Math.Cos(0.8 * Math.PI * (n - 7)), output, 0.001)
        Next
        ' A reset designs the new spectrum's filter (all-pass: the input 7 samples late) and starts
        ' from an empty delay line.
        For n As Integer = 0 To 7
            sig.FIR_Filter(n = 0, If(n = 0, 8, 0), 4, {1, 1, 1, 1, 1}, output)
            Assert.Equal(If(n = 7, 8, 0), output, 9)
        Next
    End Sub

    <Fact>
    Public Sub Spline_interpolate_PassesThroughTheNodesAndKeepsAStraightLine()
        Dim sig As New SigProcX
        Dim xs() As Double = {0, 2, 5, 9}
        Dim ys() As Double = {10, 30, 5, 40}
        For i As Integer = 0 To 3
            Assert.Equal(ys(i), sig.Spline_interpolate(True, 3, xs, ys, xs(i)), 9)
        Next
        Dim line() As Double = {1, 5, 11, 19}
        Assert.Equal(8, sig.Spline_interpolate(True, 3, xs, line, 3.5), 9)
        ' Between nodes the curve is smooth, not the straight line: (2,30)-(5,5) bends at x = 3.
        Assert.NotEqual(sig.interpolate(3, xs, ys, 3), sig.Spline_interpolate(True, 3, xs, ys, 3), 3)
    End Sub

    <Fact>
    Public Sub interpolate_IsLinearBetweenNodesAndExtendsTheEndLines()
        Dim sig As New SigProcX
        Dim xs() As Double = {1, 3, 7}
        Dim ys() As Double = {10, 20, 0}
        Assert.Equal(15, sig.interpolate(2, xs, ys, 2), 9)
        Assert.Equal(10, sig.interpolate(2, xs, ys, 5), 9)
        Assert.Equal(5, sig.interpolate(2, xs, ys, 0), 9)
        Assert.Equal(-5, sig.interpolate(2, xs, ys, 8), 9)
    End Sub

    <Fact>
    Public Sub CFFT_OfASineShowsItsBinAndTheMirror()
        Dim fft As New FFTX()
        Dim n As Integer = 16
        Dim re(n - 1), im(n - 1) As Double
        For i As Integer = 0 To n - 1
            re(i) = Math.Sin(2 * Math.PI * 3 * i / n)
        Next
        fft.CFFT(re, im, n)
        For k As Integer = 0 To n - 1
            Dim magnitude As Double = Math.Sqrt(re(k) ^ 2 + im(k) ^ 2)
            Assert.Equal(If(k = 3 Or k = n - 3, n / 2, 0), magnitude, 9)
        Next
    End Sub

    <Fact>
    Public Sub ICFFT_UndoesCFFT()
        Dim fft As New FFTX()
        Dim re() As Double = {1, -2, 3.5, 0, 7, -1, 2, 4}
        Dim im() As Double = {0, 1, 0, -3, 0, 2, 0, 0.5}
        Dim re0() As Double = CType(re.Clone(), Double())
        Dim im0() As Double = CType(im.Clone(), Double())
        fft.CFFT(re, im, 8)
        fft.ICFFT(re, im, 8)
        For i As Integer = 0 To 7
            Assert.Equal(re0(i), re(i), 9)
            Assert.Equal(im0(i), im(i), 9)
        Next
    End Sub

    ''' <summary>
    ''' Runs dlgFilters as a macro step does (FMacro; Style 0 is the IIR filter, 1 the FIR filter) on a
    ''' working file of 64-sample traces over 64 ns (1 GHz, Nyquist 500 MHz) and gives back its traces.
    ''' </summary>
    Private Shared Function RunFilterMacro(style As Integer, highPass As Single, lowPass As Single, ParamArray traces As Func(Of Integer, Double)()) As Single()()
        Dim source = Path.GetTempFileName()
        ' The step ends on the file's last record unread, so one more, empty, follows the traces.
        Using w As New BinaryWriter(File.Create(source))
            For Each trace In traces.Concat({Function(i) 0.0})
                For i = 0 To 67
                    w.Write(If(i < 64, CSng(trace(i)), 0.0F))
                Next
            Next
        End Using
        App.Globals.WorkFilePath = source
        App.Globals.SampleCount = 64
        App.Globals.TotalTraceCount = traces.Length + 1
        App.Globals.TimeRangeNs = 64
        App.Globals.AmplitudeMax = 10000
        App.Globals.ActiveScanForm = Nothing
        App.RunFlags.IsCancelled = False
        App.RunFlags.CancelRequested = False
        App.RunFlags.SuppressResult = False
        App.RunFlags.Macro_Params = False
        App.RunFlags.Style = style
        App.RunFlags.Width2 = highPass
        App.RunFlags.Height2 = lowPass
        Call New PelmeLin.dlgFilters().FMacro()
        Dim bytes = File.ReadAllBytes(App.Globals.WorkFilePath)
        File.Delete(source)
        File.Delete(App.Globals.WorkFilePath)
        Return traces.Select(Function(t, k) Enumerable.Range(0, 64).Select(Function(i) BitConverter.ToSingle(bytes, (k * 68 + i) * 4)).ToArray()).ToArray()
    End Function

    Private Shared Function Peak(trace As Single(), first As Integer, last As Integer) As Double
        Return trace.Skip(first).Take(last - first + 1).Max(Function(v) Math.Abs(v))
    End Function

    <Fact>
    Public Sub IirFilterStepKeepsTheBandBetweenItsCutoffs()
        ' High-pass 20 MHz, low-pass 100 MHz: DC dies away, 50 MHz stays, 500 MHz is cut down.
        Dim result = RunFilterMacro(0, 20, 100, Function(i) 100, Function(i) 100 * Math.Sin(2 * Math.PI * 0.05 * i), Function(i) If(i Mod 2 = 0, 100, -100))
        Assert.InRange(Peak(result(0), 40, 60), 0, 2)
        Assert.InRange(Peak(result(1), 40, 60), 70, 100)
        Assert.InRange(Peak(result(2), 40, 60), 0, 35)
    End Sub

    <Fact>
    Public Sub FftFilterStepKeepsTheBandBetweenItsCutoffs()
        ' The spectrum's bins at or below 20 MHz and above 100 MHz are zeroed (the inverse takes the
        ' upper half as the mirror of the lower), so DC dies away, 50 MHz comes back at its
        ' amplitude and 500 MHz is cut down.
        Dim result = RunFilterMacro(2, 20, 100, Function(i) 100, Function(i) 100 * Math.Sin(2 * Math.PI * 0.05 * i), Function(i) If(i Mod 2 = 0, 100, -100))
        Assert.InRange(Peak(result(0), 16, 48), 0, 10)
        Assert.InRange(Peak(result(1), 16, 48), 90, 110)
        Assert.InRange(Peak(result(2), 16, 48), 0, 35)
    End Sub

    <Fact>
    Public Sub FilterStepKeepsAnImpulseAtItsSample()
        ' A 1 to 100 MHz band by the FFT filter (Style 2) and the IIR filter (Style 0); the FIR
        ' filter (Style 1), whose points are 250 MHz apart, passes 10 to 450 MHz.
        For Each run In {(2, 1, 100), (0, 1, 100), (1, 10, 450)}
            Dim trace = RunFilterMacro(run.Item1, run.Item2, run.Item3, Function(i) If(i = 20, 1000, 0))(0)
            Assert.Equal(20, Array.IndexOf(trace, trace.Max()))
        Next
    End Sub

    <Fact>
    Public Sub FirFilterStepPassesItsBandAndNoDc()
        ' High-pass 10 MHz, low-pass 450 MHz ask the filter for its band at 250 MHz and for no DC.
        Dim result = RunFilterMacro(1, 10, 450, Function(i) 100, Function(i) 100 * Math.Cos(2 * Math.PI * i / 4))
        Assert.InRange(Peak(result(0), 8, 48), 0, 0.01)
        Assert.InRange(Peak(result(1), 8, 48), 90, 100)
    End Sub
End Class
