' Builds the report data for one layer, the matrix row selected by EncoderState.Short77, over the
' traces from TextSettings.TextMarginLeft up to TextMarginTop. A first loop turns each trace's
' matrix value into a volume, a rate and a difference value (Prov), together with per-trace
' position and coordinate arrays, while it advances the CustomReport progress bar. When the layer
' equals Short76, the positive values are copied into the Factors07 and AppSettings2 arrays, their
' extremes go to Factor25/Factor26, and picIcon is saved as a PNG. A second pass then gathers
' minimum, maximum and sum statistics with the stride RuntimeOptions.Decay. Results go only into
' shared RuntimeOptions, EncoderState and AppSettings2 state.
Option Strict Off
Option Explicit On
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTree
Imports System.IO
Imports App
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form
#Region "Создать отчет"
    Public Sub CreatereportNoText()
        ' Создать отчет
        Dim ss0 As String
        ss0 = ""
        Dim bbbb As Long
        Dim rr As Single = 0
        ' From here on, any failing statement, such as a CSng on bad text or an index out of
        ' range, is skipped and execution continues with the next line, so array elements can
        ' silently keep their default values.
        On Error Resume Next
        Dim itt As Long
        ' These per-iteration arrays start with one element and grow by ReDim Preserve inside the
        ' first loop; NumTau starts at -1 so the first trace lands at index 0.
        Dim Scan(0) As Single
        Dim Prov(0) As Single
        Dim freg(0) As Long
        Dim Sreg(0) As Single
        Dim Dreg(0) As Single
        Dim SystemTimeSeconds(0) As Double
        Dim SystemTimeMiliSeconds(0) As Double
        Dim ShT(0) As Double
        Dim NumTau As Long = -1
        Dim SumRates As Single = 0, SumProv As Single = 0, SumVol As Single = 0
        Dim ifr_max_osn As Long, ifr_min_osn As Long
        Dim ifr_max_u As Long, ifr_min_u As Long, ifr_max_d As Long, ifr_min_d As Long
        Dim dVal As Double
        Dim maxRates As Single, minRates As Single, maxVol As Single, minVol As Single, maxProv As Single, minProv As Single
        Dim indexofperiods As Integer = 0
        Dim deltaTau As Single = 0, Dvg As Single = 0, STau0 As Single = 0, STaud As Single = 0
        ' Time per sample: for example, TimeRangeNs 50 and SampleCount 500 give 0.1, and a matrix
        ' value of 40 then becomes a volume of 4.
        Dim VpsrTP As Single = EncoderState.TimeRangeNs / EncoderState.SampleCount
        Dim reas_sh70 As Single, pogint As Single, prv As Single, tmp As Single, reas_sh70znam As Single, pogintznam As Single
        Dim slref As String = Nothing
        Dim i As Long
        Dim replStr As String, ElemInARowStr As String
        Dim bufstr As String = ""
        ' The level goes through text so that, when UsesDecimalComma is False, one decoded string can be
        ' swapped for another before CSng parses it back.
        ElemInARowStr = CStr(RuntimeOptions.Levels(EncoderState.Short77))
        If EncoderState.UsesDecimalComma = False Then
            If ElemInARowStr.Contains(StringTable.DecodeString(4852)) = True Then
                replStr = ElemInARowStr.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
                ElemInARowStr = replStr
            End If
        End If
        RuntimeOptions.Levels(EncoderState.Short77) = CSng(ElemInARowStr)
        Dim Vpsrad As Single = HyperbolaState.Wavelength * 0.000000001 / ((RuntimeOptions.Damping) ^ 0.5)
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        Dim fr As MainForm
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            fr = CType(EncoderState.ActiveScanForm, MainForm)
            ' ScansPerMeter is refreshed only when the active child is a MainForm; otherwise the
            ' previous value is kept.
            EncoderState.ScansPerMeter = CSng(fr.lblScMet.Text)
        End If
        ' Taking the square root of the square gives back Wavelength*1e-9/level, so pogint equals
        ' 0.3*level/(2*Wavelength*1e-9). For example, a wavelength of 1e8 and a level of 2 give a
        ' ratio of 0.05 and a pogint of 0.3/0.1 = 3.
        reas_sh70 = (HyperbolaState.Wavelength * 0.000000001 / RuntimeOptions.Levels(EncoderState.Short77)) ^ 2
        pogint = 0.3 / (2 * reas_sh70 ^ 0.5)
        reas_sh70znam = (HyperbolaState.Wavelength * 0.000000001 / RuntimeOptions.Levels(EncoderState.Short77)) ^ 2
        pogintznam = 0.3 / (2 * reas_sh70znam ^ 0.5)

        ' Decay is the stride of the statistics loop below, and it defaults to 1. Paused with
        ' Armed overrides Looping: Gamma 2 and ScansPerMeter 10 give 20, so every 20th trace is
        ' counted. CLng rounds to the nearest integer.
        RuntimeOptions.Decay = 1
        If RuntimeOptions.Muted = False Then
            If RuntimeOptions.Looping = True Then
                RuntimeOptions.Decay = CLng(RuntimeOptions.Gamma)
            End If
            If RuntimeOptions.Paused = True Then
                If RuntimeOptions.Armed = True Then
                    RuntimeOptions.Decay = CLng(RuntimeOptions.Gamma * EncoderState.ScansPerMeter)
                End If
            End If
        End If

        ' pb.Value is set to each sample index, so the indices are expected to lie within
        ' 0..TotalTraceCount.
        My.Forms.CustomReport.ProgressBar.Maximum = EncoderState.TotalTraceCount
        My.Forms.CustomReport.ProgressBar.Minimum = 0
        My.Forms.CustomReport.ProgressBar.Value = 0

        ' Prov and Rates hold TotalTraceCount+1 elements and are indexed by the absolute trace
        ' number, not by NumTau. ReDim without Preserve clears earlier values, so traces the loop
        ' does not visit stay at 0.
        ReDim Prov(EncoderState.TotalTraceCount)
        ReDim RuntimeOptions.Rates(EncoderState.TotalTraceCount)
        Dim bbVR As Boolean

        ' With TextMarginLeft 100 and TextMarginTop 103, i runs 100..102 while NumTau runs 0..2.
        ' DoEvents lets the progress bar repaint and keeps the UI responsive during the loop.
        For i = TextSettings.TextMarginLeft To TextSettings.TextMarginTop - 1
            My.Forms.CustomReport.ProgressBar.Value = i
            System.Windows.Forms.Application.DoEvents()
            NumTau = NumTau + 1
            ReDim Preserve freg(NumTau)
            ReDim Preserve Sreg(NumTau)
            ReDim Preserve Dreg(NumTau)
            ReDim Preserve SystemTimeSeconds(NumTau)
            ReDim Preserve SystemTimeMiliSeconds(NumTau)
            ReDim Preserve ShT(NumTau)
            ReDim Preserve Scan(NumTau)

            freg(NumTau) = i
            ' Position in meters, rounded by formatting to text and parsing it back: trace 150 at
            ' 50 scans per meter gives 3.
            tmp = i / EncoderState.ScansPerMeter
            ss0 = Format(tmp, StringTable.DecodeString(55272))
            Scan(NumTau) = CSng(ss0)
            tmp = RuntimeOptions.Matrix(EncoderState.Short77, i) * VpsrTP
            RuntimeOptions.Volumes(i) = tmp
            ' The rate is pogint times the volume. Non-positive results are stored as 0, so they
            ' are later ignored by the positive-only minimums and sums.
            tmp = pogint * (RuntimeOptions.Matrix(EncoderState.Short77, i) * VpsrTP)
            If tmp > 0.0# Then
                ss0 = Format(tmp, StringTable.DecodeString(55272))
                RuntimeOptions.Rates(i) = CSng(ss0)
            Else
                RuntimeOptions.Rates(i) = 0.0#
            End If
            ' -1 marks a trace with no difference value. With Gain >= 0 the value is the rate
            ' minus Ramp, and only for positive rates; with Gain < 0 it is the rate itself. Only a
            ' positive result replaces the -1.
            Prov(i) = -1.0#
            If RuntimeOptions.Gain >= 0 Then
                If RuntimeOptions.Rates(i) > 0.0# Then prv = RuntimeOptions.Rates(i) - RuntimeOptions.Ramp(i)
            End If

            If RuntimeOptions.Gain < 0 Then prv = RuntimeOptions.Rates(i)
            If prv > 0.0# Then
                ss0 = Format(prv, StringTable.DecodeString(55272))
                Prov(i) = CSng(ss0)
            End If

            If RuntimeOptions.Gain >= 0 Then
                tmp = RuntimeOptions.Volumes(i) - RuntimeOptions.Curve(i)
            Else
                tmp = RuntimeOptions.Volumes(i)
            End If

            ' Coordinates are stored by iteration index, not by trace index, and only when
            ' AppSettings3 is ready; otherwise these elements stay 0.
            If AppSettings3.IsReady Then
                tmp = RuntimeOptions.Xs(i)
                ss0 = Format(tmp, StringTable.DecodeString(55601))
                SystemTimeSeconds(NumTau) = CSng(ss0)
                tmp = RuntimeOptions.Ys(i)
                ss0 = Format(tmp, StringTable.DecodeString(55601))
                SystemTimeMiliSeconds(NumTau) = CSng(ss0)
                tmp = RuntimeOptions.Zs(i)
                ss0 = Format(tmp, StringTable.DecodeString(55601))
                ShT(NumTau) = CSng(ss0)
            End If

            ' Base and offset values are copied only when XY output is requested and AppSettings3
            ' is ready.
            If EncoderState.ReportIncludeXY = 1 Then
                If AppSettings3.IsReady Then
                    dVal = AppSettings3.BaseValues(i)
                    Sreg(NumTau) = dVal
                    dVal = AppSettings3.OffsetValues(i)
                    Dreg(NumTau) = dVal
                End If
            End If
        Next i

        Dim r1c As Double, dT As Double
        Dim bitmapImage As Bitmap
        ' The export runs only for the layer equal to Short76. Its arrays get indices 0..NumTau-1,
        ' one fewer than the traces collected: with three traces, NumTau is 2 and the arrays cover
        ' 0..1.
        If EncoderState.Short77 = EncoderState.Short76 Then
            maxProv = 0
            minProv = 32000.0!
            i = NumTau - 1
            ReDim EncoderState.Factors07(i)
            ReDim AppSettings2.Weights(i)
            ReDim AppSettings2.Prices(i)
            ReDim AppSettings2.Ratios(i)
            ReDim AppSettings2.Thresholds(i)

            r1c = 0.0#
            dT = 0.0#
            ' Short78 selects the source, 0 for Prov and 1 for Rates. Only values strictly between
            ' 0 and 32000 are copied; itt maps the export index back to the absolute trace. If
            ' nothing qualifies, Factor25 stays 0 and Factor26 stays 32000.
            If EncoderState.Short78 = 0 Then
                For bbbb = 0 To i
                    itt = bbbb + TextSettings.TextMarginLeft
                    If Prov(itt) < 32000 And Prov(itt) > 0.0# Then
                        EncoderState.Factors07(bbbb) = Prov(itt)
                        AppSettings2.Weights(bbbb) = CDbl(Format(SystemTimeSeconds(bbbb), StringTable.DecodeString(55478)))
                        AppSettings2.Prices(bbbb) = CDbl(Format(SystemTimeMiliSeconds(bbbb), StringTable.DecodeString(55478)))
                        AppSettings2.Ratios(bbbb) = CDbl(Format(ShT(bbbb), StringTable.DecodeString(55272)))
                        If maxProv < Prov(itt) Then maxProv = Prov(itt)
                        If Prov(itt) > 0.0! Then
                            If minProv > Prov(itt) Then minProv = Prov(itt)
                        End If
                    End If
                    r1c = AppSettings2.Weights(bbbb)
                    dT = AppSettings2.Prices(bbbb)
                Next
            End If
            If EncoderState.Short78 = 1 Then
                For bbbb = 0 To i
                    itt = bbbb + TextSettings.TextMarginLeft
                    If RuntimeOptions.Rates(itt) < 32000 And RuntimeOptions.Rates(itt) > 0.0# Then
                        EncoderState.Factors07(bbbb) = RuntimeOptions.Rates(itt)
                        AppSettings2.Weights(bbbb) = CDbl(Format(SystemTimeSeconds(bbbb), StringTable.DecodeString(55478)))
                        AppSettings2.Prices(bbbb) = CDbl(Format(SystemTimeMiliSeconds(bbbb), StringTable.DecodeString(55478)))
                        AppSettings2.Ratios(bbbb) = CDbl(Format(ShT(bbbb), StringTable.DecodeString(55272)))
                        If maxProv < RuntimeOptions.Rates(itt) Then maxProv = RuntimeOptions.Rates(itt)
                        If RuntimeOptions.Rates(itt) > 0.0! Then
                            If minProv > RuntimeOptions.Rates(itt) Then minProv = RuntimeOptions.Rates(itt)
                        End If
                    End If
                    r1c = AppSettings2.Weights(bbbb)
                    dT = AppSettings2.Prices(bbbb)
                Next
            End If
            EncoderState.Factor25 = maxProv
            EncoderState.Factor26 = minProv
            ' The PNG path is AppSettings3.Comment plus a fixed suffix. Any existing file is
            ' deleted first, then the control is drawn into a bitmap of its own size and saved in
            ' its place.
            picIcon.Refresh()
            If File.Exists(AppSettings3.Comment & StringTable.DecodeString(55616)) Then
                Kill(AppSettings3.Comment & StringTable.DecodeString(55616))
            End If
            bitmapImage = New Bitmap(picIcon.Width, picIcon.Height)
            picIcon.DrawToBitmap(bitmapImage, New Rectangle(0, 0, bitmapImage.Width, bitmapImage.Height))
            bitmapImage.Save(AppSettings3.Comment & StringTable.DecodeString(55616), System.Drawing.Imaging.ImageFormat.Png)
        End If

        ' The range here includes TextMarginTop, which the filling loop did not visit, so that
        ' element contributes the values it already held. A maximum records the first index where
        ' it occurs because of the strict comparison. Only positive values count toward minimums
        ' and sums; SumVol and SumProv start from their declared 0.
        maxRates = 0.0#
        minRates = 3200.0#
        maxVol = 0.0#
        minVol = 32000.0#
        maxProv = 0.0#
        minProv = 32000.0#
        SumRates = 0
        For i = TextSettings.TextMarginLeft To TextSettings.TextMarginTop Step RuntimeOptions.Decay
            If maxRates < RuntimeOptions.Rates(i) Then
                maxRates = RuntimeOptions.Rates(i)
                ifr_max_osn = i
            End If
            If RuntimeOptions.Rates(i) > 0.0# Then
                If minRates > RuntimeOptions.Rates(i) Then
                    minRates = RuntimeOptions.Rates(i)
                    ifr_min_osn = i
                End If
                SumRates = SumRates + RuntimeOptions.Rates(i)
            End If
            If maxVol < RuntimeOptions.Volumes(i) Then
                maxVol = RuntimeOptions.Volumes(i)
                ifr_max_u = i
            End If
            If RuntimeOptions.Volumes(i) > 0.0# Then
                If minVol > RuntimeOptions.Volumes(i) Then
                    minVol = RuntimeOptions.Volumes(i)
                    ifr_min_u = i
                End If
                SumVol = SumVol + RuntimeOptions.Volumes(i)
            End If
            If maxProv < Prov(i) Then
                maxProv = Prov(i)
                ifr_max_d = i
            End If
            If Prov(i) > 0.0# Then
                If minProv > Prov(i) Then
                    minProv = Prov(i)
                    ifr_min_d = i
                End If
                SumProv = SumProv + Prov(i)
            End If
        Next

        ' When Short94 is 1, Factor29/Factor30 replace the extremes computed by the export block.
        If EncoderState.Short94 = 1 Then
            EncoderState.Factor25 = EncoderState.Factor29
            EncoderState.Factor26 = EncoderState.Factor30
        End If
        ' bbVR becomes True when the current layer appears in Shorts01, and the loop stops at the
        ' first match.
        bbVR = False
        For i = 0 To UBound(EncoderState.Shorts01)
            If EncoderState.Short77 = EncoderState.Shorts01(i) Then bbVR = True : Exit For
        Next i
    End Sub
#End Region
End Class
End Namespace
