' SigProcX: the program's signal processing, with the members that PelmeLin calls: a one-pole
' IIR filter, an FIR filter designed from a wanted spectrum, and spline and linear interpolation
' through a set of nodes.
Public Class SigProcX
    Private _iirState As Double
    Private _firDelay() As Double
    Private _firCoefficients() As Double
    Private _splineY2() As Double

    ' One-pole filter, one sample a call; reset starts a new run from zero. lowPass is the
    ' low-pass output for cutoff (Hz) at sampleRate (Hz), highPass its complement, input - lowPass.
    Public Function IIR_Filter(ByVal reset As Boolean, ByVal input As Double, ByVal cutoff As Double, ByVal sampleRate As Double, ByRef lowPass As Double, ByRef highPass As Double) As Long
        If reset Then _iirState = 0
        _iirState = _iirState + (1 - Math.Exp(-2 * Math.PI * cutoff / sampleRate)) * (input - _iirState)
        lowPass = _iirState
        highPass = input - _iirState
        Return 0
    End Function

    ' FIR filter, one sample a call. spectrum(0 To taps) is the gain wanted at k / taps of the
    ' sampling rate, on a straight line between those points; reset designs from it, by
    ' frequency sampling, the linear-phase filter of 4 * taps - 1 coefficients, whose delay is the
    ' 2 * taps - 1 samples that its callers drop, and empties the delay line. output is the input
    ' convolved with it.
    Public Function FIR_Filter(ByVal reset As Boolean, ByVal input As Double, ByVal taps As Long, ByVal spectrum() As Double, ByRef output As Double) As Long
        Dim n, k, length, delay, i As Long
        Dim f, gain As Double
        delay = 2 * taps - 1
        length = 2 * delay + 1
        If reset Then
            ReDim _firDelay(length - 1)
            ReDim _firCoefficients(length - 1)
            For n = 0 To length - 1
                _firCoefficients(n) = spectrum(0)
                For k = 1 To delay
                    ' The filter's frequency k / length of the sampling rate is f steps of spectrum.
                    f = taps * k / length
                    i = Fix(f)
                    gain = spectrum(i) + (spectrum(i + 1) - spectrum(i)) * (f - i)
                    _firCoefficients(n) += 2 * gain * Math.Cos(2 * Math.PI * k * (n - delay) / length)
                Next
                _firCoefficients(n) /= length
            Next
        End If
        For n = length - 1 To 1 Step -1
            _firDelay(n) = _firDelay(n - 1)
        Next
        _firDelay(0) = input
        output = 0
        For n = 0 To length - 1
            output += _firCoefficients(n) * _firDelay(n)
        Next
        Return 0
    End Function

    ' Natural cubic spline through the nodes xs(0 To n), ys(0 To n) (xs ascending), taken at x.
    ' recompute works the second derivatives out from the nodes; False reuses the last ones.
    Public Function Spline_interpolate(ByVal recompute As Boolean, ByVal n As Long, ByVal xs() As Double, ByVal ys() As Double, ByVal x As Double) As Double
        Dim i, k As Long
        Dim p, sig, h, a, b As Double
        Dim u() As Double
        If n < 1 Then Return ys(0)
        If recompute Then
            ReDim _splineY2(n)
            ReDim u(n)
            For i = 1 To n - 1
                sig = (xs(i) - xs(i - 1)) / (xs(i + 1) - xs(i - 1))
                p = sig * _splineY2(i - 1) + 2
                _splineY2(i) = (sig - 1) / p
                u(i) = (ys(i + 1) - ys(i)) / (xs(i + 1) - xs(i)) - (ys(i) - ys(i - 1)) / (xs(i) - xs(i - 1))
                u(i) = (6 * u(i) / (xs(i + 1) - xs(i - 1)) - sig * u(i - 1)) / p
            Next
            For k = n - 1 To 0 Step -1
                _splineY2(k) = _splineY2(k) * _splineY2(k + 1) + u(k)
            Next
        End If
        k = Segment(n, xs, x)
        h = xs(k + 1) - xs(k)
        a = (xs(k + 1) - x) / h
        b = (x - xs(k)) / h
        Return a * ys(k) + b * ys(k + 1) + ((a * a * a - a) * _splineY2(k) + (b * b * b - b) * _splineY2(k + 1)) * h * h / 6
    End Function

    ' Straight-line interpolation through the nodes xs(0 To n), ys(0 To n) (xs ascending), at x.
    Public Function interpolate(ByVal n As Long, ByVal xs() As Double, ByVal ys() As Double, ByVal x As Double) As Double
        Dim k As Long
        If n < 1 Then Return ys(0)
        k = Segment(n, xs, x)
        Return ys(k) + (ys(k + 1) - ys(k)) * (x - xs(k)) / (xs(k + 1) - xs(k))
    End Function

    ' The node interval k (0 To n - 1) that holds x, found by bisection; beyond the ends, the end
    ' interval, which then extends its line or curve.
    Private Function Segment(ByVal n As Long, ByVal xs() As Double, ByVal x As Double) As Long
        Dim lo, hi, m As Long
        hi = n
        Do While hi - lo > 1
            m = (lo + hi) \ 2
            If xs(m) > x Then hi = m Else lo = m
        Loop
        Return lo
    End Function
End Class
