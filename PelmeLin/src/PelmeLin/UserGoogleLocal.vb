' Reads per-trace values from a binary work file into the shared Weights, Prices, Thresholds and
' Ratios arrays. When the settings are flagged dirty, it then rebuilds Weights and Prices as a
' smoothed, interpolated track. The second pass keeps only the traces where the weight changes and
' averages those fixes over a four-point window. It then fills the traces between consecutive
' fixes with straight-line steps.
Namespace PelmeLin
Partial Public Class UserGoogle
    Inherits System.Windows.Forms.Form

    Private Sub LoadSignalFile()
        ' Any failing statement, such as an index out of range or an integer overflow, is skipped
        ' and execution continues with the next statement.
        On Error Resume Next

        Dim fnum As Integer, indx As Long
        Dim addr As Long
        Dim GL_Indx As Integer
        ' After the first pass, Vp1 and kk hold the last positive weight and its trace index, and
        ' Vp2 holds the last positive price; the tail ramp at the end aims at these.
        Dim Vp1 As Double, Vp2 As Double, Vp3 As Long, Valp As Double, VLp As Double, VLl As Double
        Dim LonPdd As Short
        Dim VBuf() As Single


        fnum = FreeFile()
        FileOpen(fnum, App.Globals.WorkFilePath, OpenMode.Binary)

        ' Each array gets an upper bound of TotalTraceCount, and traces that are never read stay
        ' at zero.
        ReDim App.AppSettings2.Weights(App.Globals.TotalTraceCount)
        ReDim App.AppSettings2.Prices(App.Globals.TotalTraceCount)
        ReDim App.AppSettings2.Ratios(App.Globals.TotalTraceCount)
        ReDim App.AppSettings2.Thresholds(App.Globals.TotalTraceCount)

        ProgressIndicator.Minimum = App.Globals.TotalTraceCount
        ProgressIndicator.Minimum = 0
        ProgressIndicator.Value = 0
        ProgressIndicator.Visible = True

        ' Each trace record holds SampleCount + 4 single-precision values, and this sum must fit in a
        ' Short.
        LonPdd = App.Globals.SampleCount + 4

        ReDim VBuf(LonPdd - 1)

        Dim i, kk As Long, Valor As Double
        Dim AvgCount As Integer = 4
        For i = 0 To App.Globals.TotalTraceCount - 1
            Application.DoEvents()

            ' FileGet offsets are 1-based and each value is 4 bytes. With SampleCount = 512, a record
            ' is 2064 bytes, so trace 2 starts at byte 4129.
            addr = (i * (App.Globals.SampleCount + 4) * 4) + 1
            ProgressIndicator.Value = i
            ' Reading stops at the first record that would run past the end of the file, so a
            ' short file leaves the remaining traces at zero.
            If addr + ((App.Globals.SampleCount + 4) * 4) - 1 > LOF(fnum) Then
                Exit For
            End If
            FileGet(fnum, VBuf, addr)

            ' The values used sit right after the samples: index SampleCount is the weight,
            ' SampleCount + 1 is the price, and SampleCount + 2 is copied to both Thresholds and
            ' Ratios.
            GL_Indx = App.Globals.SampleCount
            Valor = VBuf(GL_Indx)
            App.AppSettings2.Weights(i) = Valor
            If Valor > 0 Then
                Vp1 = App.AppSettings2.Weights(i)
                Vp2 = App.AppSettings2.Prices(i)
                kk = i
            End If
            GL_Indx = App.Globals.SampleCount + 1
            Valor = VBuf(GL_Indx)
            App.AppSettings2.Prices(i) = Valor
            If Valor > 0 Then
                Vp2 = App.AppSettings2.Prices(i)
                Vp3 = i
            End If

            GL_Indx = App.Globals.SampleCount + 2
            Valor = VBuf(GL_Indx)
            App.AppSettings2.Thresholds(i) = Valor
            App.AppSettings2.Ratios(i) = Valor

        Next i

        ProgressIndicator.Visible = False
        FileClose(fnum)

        If App.AppSettings2.IsDirty Then

            ProgressIndicator.Minimum = App.Globals.TotalTraceCount
            ProgressIndicator.Minimum = 0
            ProgressIndicator.Value = 0

            indx = 0

            ' _longBuffer restarts at index 0, holding 1 and then each trace from 2 on whose
            ' weight survives the duplicate check.
            ReDim Preserve _longBuffer(indx)
            _longBuffer(indx) = 1
            indx += 1

            Valp = App.AppSettings2.Weights(1)
            VLp = App.AppSettings2.Prices(1)

            Dim ii As Long
            For ii = 2 To App.Globals.TotalTraceCount - 1
                ProgressIndicator.Value = ii

                ' A weight equal to the last kept weight is zeroed. With 5, 5, 5, 7 from trace 1
                ' on, traces 2 and 3 become 0 and trace 4 is kept.
                If App.AppSettings2.Weights(ii) = Valp Then
                    Valp = App.AppSettings2.Weights(ii)
                    App.AppSettings2.Weights(ii) = 0
                End If
                If App.AppSettings2.Weights(ii) <> 0 Then
                    Valp = App.AppSettings2.Weights(ii)
                    ReDim Preserve _longBuffer(indx)
                    _longBuffer(indx) = ii
                    indx += 1
                End If
            Next ii

            indx = 0

            Dim Time() As Double, LON() As Double, LAt() As Double
            Dim VBL As Long = 0
            Dim LastIdx As Long
            ReDim Time(0), LON(0), LAt(0)

            ProgressIndicator.Maximum = App.Globals.TotalTraceCount
            ProgressIndicator.Minimum = 0
            ProgressIndicator.Value = 0

            Dim jj As Integer
            For ii = 0 To App.Globals.TotalTraceCount - 1
                ProgressIndicator.Value = ii
                ' Each surviving nonzero weight becomes a fix, stored in increasing trace order.
                If App.AppSettings2.Weights(ii) <> 0 Then

                    ReDim Preserve Time(indx)
                    Time(indx) = ii
                    LastIdx = ii
                    If VBL = 0 Then VBL = ii
                    ReDim Preserve LON(indx), LAt(indx)
                    LON(indx) = App.AppSettings2.Weights(ii)
                    LAt(indx) = App.AppSettings2.Prices(ii)
                    indx += 1
                End If
                ProgressIndicator.Value = ii
            Next

            Dim svLON As Double, svLate As Double, v As Integer
            Dim Delta As Double, StepLon As Double, StepLat As Double

            ' Each fix is averaged with the fixes after it, so overwriting LON(ii) in place never
            ' alters a later window. With 10 fixes, fixes 0 to 6 are averaged, the last three keep
            ' their raw values, and fewer than four fixes skip the loop.
            indx = indx - AvgCount
            For ii = 0 To indx
                VLp = 0
                VLl = 0
                For jj = 0 To AvgCount - 1
                    VLp = VLp + LON(jj + ii)
                    VLl = VLl + LAt(jj + ii)
                Next jj
                Valp = VLp / AvgCount
                LON(ii) = Valp
                Valp = VLl / AvgCount
                LAt(ii) = Valp
            Next ii

            addr = Time(0)

            ProgressIndicator.Maximum = UBound(Time, 1)
            ProgressIndicator.Minimum = 0
            ProgressIndicator.Value = 0

            ' For fixes at traces 10 and 14 with weights 100 and 108, v is 4 and StepLon is 2, so
            ' traces 10 to 13 get 100, 102, 104 and 106. The last fix itself is not written, and
            ' addr ends on its trace.
            For i = 0 To UBound(Time, 1) - 1
                ProgressIndicator.Value = i
                Delta = LON(i + 1) - LON(i)
                v = Time(i + 1) - Time(i)
                StepLon = Delta / v
                Delta = LAt(i + 1) - LAt(i)
                v = Time(i + 1) - Time(i)
                StepLat = Delta / v

                indx = 0
                ' Output is written consecutively from the first fix's trace, one entry per trace between
                ' fixes.
                For jj = 0 To v - 1
                    App.AppSettings2.Weights(addr) = LON(i) + (StepLon * jj)
                    App.AppSettings2.Prices(addr) = LAt(i) + (StepLat * jj)
                    svLON = App.AppSettings2.Weights(addr)
                    svLate = App.AppSettings2.Prices(addr)
                    addr = addr + 1
                Next jj
            Next i

            ' If the last positive raw weight lies past the last filled trace, values ramp from
            ' the last written point, starting at addr - 1. For example, with addr - 1 = 99, kk =
            ' 103 and weights 50 and 58, traces 99 to 102 get 50, 52, 54 and 56.
            If kk > addr - 1 Then
                Valor = Vp1 - App.AppSettings2.Weights(addr - 1)
                v = kk - (addr - 1)
                StepLon = Valor / v
                Delta = Vp2 - App.AppSettings2.Prices(addr - 1)
                v = kk - (addr - 1)
                StepLat = Delta / v
                indx = 0
                addr = addr - 1
                For jj = 0 To v - 1
                    App.AppSettings2.Weights(addr) = svLON + (StepLon * jj)
                    App.AppSettings2.Prices(addr) = svLate + (StepLat * jj)
                    addr = addr + 1
                Next jj
            End If

        End If

        ProgressIndicator.Visible = False

    End Sub
End Class
End Namespace
