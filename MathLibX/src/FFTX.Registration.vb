' FFTX's registration check of the component. No key is made for it: registercheck always
' refuses, and FFT and CFFT go on as they do when it refuses, after popupwarning.
Partial Class FFTX
    Private iseed As Long

    Private Function registercheck(ByVal inDesignMode As Boolean, ByRef reg As Long) As Boolean
        reg = 0
        Return False
    End Function

    Private Sub popupwarning(ByVal seed As Long)
        Trace.WriteLine("FFTX: the component is not registered (" & seed & ").")
    End Sub
End Class
