' Builds a per-trace text report for one layer and appends it to the file named by
' RuntimeOptions.Header. Createreport first takes five answers through StatusMessages, picks a
' unit suffix and turns the chosen Levels entry into a number. When Short76 equals Short77, it
' then writes title lines and a column header. A loop over the trace range derives volume, rate,
' difference and interval values, stores them in the shared Volumes and Rates arrays and a local
' VWD_1 array, and writes one row per trace. An optional pass then finds minima and maxima for
' summary blocks, after which the file is closed and either opened through Shell or deleted.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and reads and writes shared state in App.Globals, App.RuntimeOptions,
    ''' App.AppSettings3 and My.Forms.CustomReport, so those must hold the layer's data before the
    ''' call.
    ''' </summary>
    Public Sub Createreport()
        Dim V1, V2, v3 As String
        Dim V As String = ""
        Dim vv As Single = 0.0
        Dim ttext As String, S As String
        ' Under On Error Resume Next a statement that raises an error is skipped and execution
        ' continues with the next one, so a failed conversion or assignment leaves its target
        ' holding its previous value.
        On Error Resume Next
        Dim DP(0) As Single
        Dim VPGF(0) As Single
        Dim RTM(0) As Long
        Dim VWD(0) As Single
        Dim VWD_1(0) As Single
        Dim MUU(0) As Double
        Dim MUW(0) As Double
        Dim MU(0) As Double
        Dim i As Long
        Dim ctr As Long = -1
        Dim act As Single = 0.0
        Dim acg As Single = 0.0
        Dim acv As Single = 0.0
        ' These receive the trace indexes of the extreme values found in the summary pass.
        Dim K, mist, annu, stsl, kgam, mgam As Long
        Dim sao As Single = 0.0#
        Dim sap As Single = 0.0#
        Dim saf As Single = 0.0#
        Dim sag As Single = 0.0#
        Dim sah, sai, SAMC As Single

        ' Time per sample: a TimeRangeNs of 100 over a SampleCount of 500 gives 0.2, and each
        ' Matrix value is multiplied by it to give that trace's volume.
        SAMC = App.Globals.TimeRangeNs / App.Globals.SampleCount

        Dim mSW As StreamWriter
        ' AppendText creates the file if it does not exist and otherwise writes after its end, so
        ' text from an earlier run stays ahead of this report.
        mSW = File.AppendText(App.RuntimeOptions.Header)

        Dim ss1 As String, ss2 As String
        Dim Ftxtout As String = ""
        Dim thks, thks2 As String
        Dim DISCHARGE As Boolean = False
        Dim DISCHARGE_his As Boolean = False
        ' Each prompt sets StatusText, calls Show2 and then reads Value2, so each answer is taken
        ' before the next prompt's text replaces StatusText.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(55162)
        App.StatusMessages.Show2()
        V1 = App.StatusMessages.Value2
        App.StatusMessages.StatusText = App.StringTable.DecodeString(55177)
        App.StatusMessages.Show2()
        V2 = App.StatusMessages.Value2
        App.StatusMessages.StatusText = App.StringTable.DecodeString(55192)
        App.StatusMessages.Show2()
        v3 = App.StatusMessages.Value2
        App.StatusMessages.StatusText = App.StringTable.DecodeString(47484)
        App.StatusMessages.Show2()
        ' thks and thks2 become the header text of the ReportIncludeDepth and ReportIncludeThickness columns.
        thks = App.StatusMessages.Value2
        App.StatusMessages.StatusText = App.StringTable.DecodeString(13382)
        App.StatusMessages.Show2()
        thks2 = App.StatusMessages.Value2
        ' LengthUnitCode values 0 and 1 pick one unit suffix, and 2 and 3 pick the other. Any other value
        ' leaves the suffix empty in every header.
        If App.Globals.LengthUnitCode = 0 Or App.Globals.LengthUnitCode = 1 Then Ftxtout = App.StringTable.DecodeString(55207)
        If App.Globals.LengthUnitCode = 2 Or App.Globals.LengthUnitCode = 3 Then Ftxtout = App.StringTable.DecodeString(55210)


        ' The replacement text is the same string that joins columns when ReportFormat is 1.
        ss2 = App.RuntimeOptions.Levels(App.Globals.Short77)
        If App.Globals.UsesDecimalComma = False Then
            If ss2.Contains(App.StringTable.DecodeString(4852)) Then
                ss1 = ss2.Replace(App.StringTable.DecodeString(4852), App.StringTable.DecodeString(6080))
                ss2 = ss1
            End If
        End If
        ' Levels is stored back as a number. The separator replacement above is done on the text
        ' first, so that CSng can parse it under the current culture when UsesDecimalComma is False.
        App.RuntimeOptions.Levels(App.Globals.Short77) = CSng(ss2)

        ' Title and header lines are written only when Short76 equals Short77. The same test gates
        ' every data row and the summary blocks, so otherwise the file gets no new text and is
        ' left on disk at the end.
        If App.Globals.Short76 = App.Globals.Short77 Then
            If Not App.Globals.Short77 = -1 Then
                ttext = App.RuntimeOptions.Names(App.Globals.Short77)
                mSW.WriteLine(ttext)
                ' The title carries the Levels value, now numeric, turned back into text by
                ' concatenation and followed by the unit suffix.
                ttext = App.StringTable.DecodeString(3010) & App.RuntimeOptions.Levels(App.Globals.Short77) & Ftxtout & App.StringTable.DecodeString(55223)
                mSW.WriteLine(ttext)
            Else
                ttext = App.StringTable.DecodeString(55230)
                mSW.WriteLine(ttext)
                ' With Short77 at -1 the title value comes from Wavelength and Damping instead: a
                ' Wavelength of 400 and a Damping of 4 give 400e-9 / 2 = 2e-7, formatted with
                ' pattern 55272.
                Dim ff As Single = CSng(App.HyperbolaState.Wavelength * 1.0E-9 / Pow(App.RuntimeOptions.Damping, 0.5))
                ttext = App.StringTable.DecodeString(55253) & Format(ff, App.StringTable.DecodeString(55272)) & Ftxtout & App.StringTable.DecodeString(55223)
                mSW.WriteLine(ttext)
            End If

            ' VB compares Nothing equal to an empty string, so in delimited mode the first column
            ' added is not preceded by the delimiter.
            ttext = Nothing
            ' Columns follow a fixed order that the data rows repeat: 92, 93, 83, 84, 85, 86, 88,
            ' 90 (three), 91 (two). With ReportFormat = 0 each column is 3 spaces plus 15 padded
            ' characters. With ReportFormat = 1 columns are joined by the delimiter with none in front of
            ' the first. Any other ReportFormat value omits the column.
            If App.Globals.Short92 = 1 Then
                V = App.StringTable.DecodeString(55283)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If
            If App.Globals.ReportIncludeDistance = 1 Then
                V = App.StringTable.DecodeString(55300) & Ftxtout
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If
            If App.Globals.ReportIncludeAmplitude = 1 Then
                V = App.StringTable.DecodeString(55319)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If

            If App.Globals.ReportIncludeTravelTime = 1 Then
                V = App.StringTable.DecodeString(55340)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If

            If App.Globals.ReportIncludeDepth = 1 Then
                V = thks & App.StringTable.DecodeString(3773) & Ftxtout
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If

            If App.Globals.ReportIncludeThickness = 1 Then
                V = thks2 & App.StringTable.DecodeString(3773) & Ftxtout
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If

            If App.Globals.ReportIncludeTimeInterval = 1 Then
                V = App.StringTable.DecodeString(55361)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If

            If App.Globals.ReportIncludeLatLon = 1 Then
                V = App.StringTable.DecodeString(55390)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
                V = App.StringTable.DecodeString(55407)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
                V = App.StringTable.DecodeString(55426)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If

            If App.Globals.ReportIncludeXY = 1 Then
                V = App.StringTable.DecodeString(55443)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
                V = App.StringTable.DecodeString(55456)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    ttext += Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If ttext = "" Then ttext = V Else ttext += App.StringTable.DecodeString(6080) & V
                End If
            End If
            ' With every column flag off, ttext is still Nothing and WriteLine writes an empty
            ' line.
            mSW.WriteLine(ttext)
        End If

        ' ScansPerMeter is the divisor for trace depth below. It is refreshed only when the active MDI
        ' child is a MainForm and otherwise keeps its previous value.
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim nf As MainForm
            nf = DirectCast(App.Globals.ActiveScanForm, MainForm)
            ' The label text is converted implicitly to a number, and if that fails the statement
            ' is skipped and ScansPerMeter keeps its old value.
            App.Globals.ScansPerMeter = nf.lblScMet.Text
        End If

        Dim sw, f, do1, dd, V0, dg As Single
        ' sw is the square of Wavelength*1e-9 over Levels, and f is 0.3 over twice its square
        ' root, so f equals 0.15 divided by that ratio. A ratio of 0.3 gives sw = 0.09 and f = 0.3
        ' / 0.6 = 0.5.
        sw = ((App.HyperbolaState.Wavelength * 1.0E-9) / App.RuntimeOptions.Levels(App.Globals.Short77)) ^ 2
        f = 0.3 / (2 * sw ^ 0.5)
        'For Test Only:
        V0 = ((App.HyperbolaState.Wavelength * 1.0E-9) / App.RuntimeOptions.Levels(App.Globals.Short77)) ^ 2
        dd = 0.3 / (2 * (V0) ^ 0.5)
        ' The progress bar's range is the trace index range, because its Value is set to the trace
        ' number i and not to the row counter.
        My.Forms.CustomReport.ProgressBar.Maximum = App.Globals.TotalTraceCount
        My.Forms.CustomReport.ProgressBar.Minimum = 0
        My.Forms.CustomReport.ProgressBar.Value = 0
        ' VWD_1 and Rates are indexed by trace number i, not by row counter, so every i visited by
        ' the loop must lie in 0 to TotalTraceCount. The ReDim also clears any rates left from an earlier
        ' report.
        ReDim VWD_1(App.Globals.TotalTraceCount)
        ReDim App.RuntimeOptions.Rates(App.Globals.TotalTraceCount)

        ' Traces run from TextMarginLeft to TextMarginTop in steps of Decay. ctr counts rows from
        ' 0, so each local array gets one entry per visited trace, while the shared arrays are
        ' indexed by i.
        For i = App.TextSettings.TextMarginLeft To App.TextSettings.TextMarginTop Step App.RuntimeOptions.Decay
            My.Forms.CustomReport.ProgressBar.Value = i
            S = Nothing
            ttext = Nothing
            ctr = ctr + 1
            ' ReDim Preserve grows each per-row array by one and keeps earlier entries. RTM(ctr)
            ' records which trace the row came from.
            ReDim Preserve RTM(ctr)
            ReDim Preserve VWD(ctr)
            ReDim Preserve MU(ctr)
            ReDim Preserve MUU(ctr)
            ReDim Preserve MUW(ctr)
            ReDim Preserve DP(ctr)
            ReDim Preserve VPGF(ctr)
            RTM(ctr) = i
            If App.Globals.Short92 = 1 Then
                V = CStr(i)
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    S = S & Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                End If
            End If

            ' Distance is the trace number over ScansPerMeter: trace 250 at 50 gives 5. The
            ' formatted text is converted back with CSng, so DP holds the same rounded value that
            ' the report shows.
            do1 = i / App.Globals.ScansPerMeter
            V = Format(do1, App.StringTable.DecodeString(55272))
            DP(ctr) = CSng(V)
            If App.Globals.ReportIncludeDistance = 1 Then
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    S = S & Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                End If
            End If
            If App.Globals.ReportIncludeAmplitude = 1 Then
                If Not App.Globals.Short77 = -1 Then
                    ' The amplitude text is taken as stored in Grid, without a format pattern.
                    V = App.RuntimeOptions.Grid(App.Globals.Short77, i)
                    If App.Globals.ReportFormat = 0 Then
                        V = V.PadRight(15)
                        S = S & Space(3) & V
                    End If
                    If App.Globals.ReportFormat = 1 Then
                        If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                    End If
                End If
            End If

            ' V is reset before each computed value, so a value that fails to format leaves the
            ' reset text, which the flag tests below compare against.
            V = App.StringTable.DecodeString(29280)
            ' The volume is Matrix(Short77, i) times SAMC, kept in Volumes(i) for the summary
            ' pass: a Matrix value of 150 with SAMC 0.2 gives 30.
            do1 = App.RuntimeOptions.Matrix(App.Globals.Short77, i) * SAMC
            App.RuntimeOptions.Volumes(i) = do1
            V = Format(do1, App.StringTable.DecodeString(55469))

            ' A zero volume, or text still equal to the reset value, marks the row so it is not
            ' written. The volume stays in Volumes(i) and still counts in the summary pass.
            If V = App.StringTable.DecodeString(29280) Or do1 = 0.0 Then DISCHARGE_his = True
            If App.Globals.ReportIncludeTravelTime = 1 Then
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    S = S & Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                End If
            End If
            V = App.StringTable.DecodeString(29280)
            ' The rate is f times the same volume, so f = 0.5 and a volume of 30 give 15. Only a
            ' positive rate replaces V and is stored, rounded, in Rates(i). Otherwise Rates(i)
            ' keeps the 0 from the ReDim, and V keeps the reset text, which sets DISCHARGE and
            ' drops the row.
            do1 = f * (App.RuntimeOptions.Matrix(App.Globals.Short77, i) * SAMC)
            If do1 > 0.0 Then
                V = Format(do1, App.StringTable.DecodeString(55272))
                App.RuntimeOptions.Rates(i) = CSng(V)
            End If
            If V = App.StringTable.DecodeString(29280) Then DISCHARGE = True
            If App.Globals.ReportIncludeDepth = 1 Then
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    S = S & Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                End If
            End If
            V = App.StringTable.DecodeString(29280)
            ' Starting VWD_1(i) at -1 means a trace without a positive difference never raises the
            ' maximum and is left out of the minimum and sum in the summary pass.
            VWD_1(i) = -1.0
            ' A trace without a positive rate has no difference, not the previous trace's one.
            dg = 0.0
            ' With Gain not negative, the difference is Rates(i) minus Ramp(i), for example 15 -
            ' 12 = 3. With Gain negative it is the rate itself. A zero or negative result leaves
            ' the reset text in the column and -1 in VWD_1(i), but does not drop the row.
            If Not App.RuntimeOptions.Gain < 0 Then
                If App.RuntimeOptions.Rates(i) > 0.0 Then
                    dg = (App.RuntimeOptions.Rates(i) - App.RuntimeOptions.Ramp(i))
                End If
            End If
            If App.RuntimeOptions.Gain < 0 Then dg = App.RuntimeOptions.Rates(i)
            If dg > 0.0 Then
                V = Format(dg, App.StringTable.DecodeString(55272))
                VWD_1(i) = CSng(V)
            End If
            If App.Globals.ReportIncludeThickness = 1 Then
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    S = S & Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                End If
            End If
            ' The interval value is the volume minus Curve(i), or the volume alone when Gain is
            ' negative. A zero or negative result is still written here and does not drop the row.
            If Not App.RuntimeOptions.Gain < 0 Then
                do1 = App.RuntimeOptions.Volumes(i) - App.RuntimeOptions.Curve(i)
            Else
                do1 = App.RuntimeOptions.Volumes(i)
            End If
            V = Format(do1, App.StringTable.DecodeString(55469))

            If App.Globals.ReportIncludeTimeInterval = 1 Then
                If App.Globals.ReportFormat = 0 Then
                    V = V.PadRight(15)
                    S = S & Space(3) & V
                End If
                If App.Globals.ReportFormat = 1 Then
                    If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                End If
            End If

            ' The X, Y and Z columns and the two columns of ReportIncludeXY have values only while
            ' AppSettings3 is ready. Otherwise their per-row arrays keep 0.
            If App.AppSettings3.IsReady = True Then
                V = App.StringTable.DecodeString(29280)
                ' Each coordinate is formatted and converted back with CDbl, so MUU, MUW and MU
                ' hold the same rounded values the report shows. X and Y share one pattern, and Z
                ' uses another.
                Dim do2 As Double = App.RuntimeOptions.Xs(i)
                V = Format(do2, App.StringTable.DecodeString(55478))
                MUU(ctr) = CDbl(V)
                If App.Globals.ReportIncludeLatLon = 1 Then
                    If App.Globals.ReportFormat = 0 Then
                        V = V.PadRight(15)
                        S = S & Space(3) & V
                    End If
                    If App.Globals.ReportFormat = 1 Then
                        If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                    End If
                End If
                V = App.StringTable.DecodeString(29280)
                do2 = App.RuntimeOptions.Ys(i)
                V = Format(do2, App.StringTable.DecodeString(55478))
                MUW(ctr) = CDbl(V)
                If App.Globals.ReportIncludeLatLon = 1 Then
                    If App.Globals.ReportFormat = 0 Then
                        V = V.PadRight(15)
                        S = S & Space(3) & V
                    End If
                    If App.Globals.ReportFormat = 1 Then
                        If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                    End If
                End If
                V = App.StringTable.DecodeString(29280)
                do2 = App.RuntimeOptions.Zs(i)
                V = Format(do2, App.StringTable.DecodeString(55507))
                MU(ctr) = CDbl(V)
                If App.Globals.ReportIncludeLatLon = 1 Then
                    If App.Globals.ReportFormat = 0 Then
                        V = V.PadRight(15)
                        S = S & Space(3) & V
                    End If
                    If App.Globals.ReportFormat = 1 Then
                        If S = "" Then S = V Else S = S & App.StringTable.DecodeString(17908) & V
                    End If
                End If
            End If
            If App.Globals.ReportIncludeXY = 1 Then
                If App.AppSettings3.IsReady = True Then
                    V = App.StringTable.DecodeString(29280)
                    ' These two values are written with ToString rather than a format pattern, so
                    ' their digits and decimal separator follow the current culture.
                    Dim do2D As Double = App.AppSettings3.BaseValues(i)
                    VWD(ctr) = do2D

                    V = do2D.ToString
                    If App.Globals.ReportFormat = 0 Then
                        V = V.PadRight(15)
                        S = S & Space(3) & V
                    End If
                    If App.Globals.ReportFormat = 1 Then
                        If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                    End If
                    V = App.StringTable.DecodeString(29280)
                    Dim DFD As Double = App.AppSettings3.OffsetValues(i)
                    VPGF(ctr) = DFD
                    V = DFD.ToString
                    If App.Globals.ReportFormat = 0 Then
                        V = V.PadRight(15)
                        S = S & Space(3) & V
                    End If
                    If App.Globals.ReportFormat = 1 Then
                        If S = "" Then S = V Else S = S & App.StringTable.DecodeString(6080) & V
                    End If
                End If
            End If


            ' A row is written only when neither flag was raised for this trace and Short76 equals
            ' Short77. Both flags are then cleared, so one dropped row has no effect on the next.
            If DISCHARGE Or DISCHARGE_his Then
            Else
                If App.Globals.Short76 = App.Globals.Short77 Then
                    ttext = S & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)
                End If
            End If
            DISCHARGE = False
            DISCHARGE_his = False
        Next i

        ' This pass covers the same trace range as the report loop. Maxima start at 0. Minima
        ' start at 3200 for rates and 32000 for volumes and differences, and take only positive
        ' values. With no positive value at all, or none below the start, the start value is what
        ' gets reported.
        If App.Globals.ReportIncludeMinMax = 1 Then
            sao = 0.0
            sap = 3200.0
            saf = 0.0
            sag = 32000.0
            sah = 0.0
            sai = 32000.0
            act = 0.0
            For i = App.TextSettings.TextMarginLeft To App.TextSettings.TextMarginTop Step App.RuntimeOptions.Decay
                ' K and mist keep the trace indexes of the largest rate and the smallest positive
                ' rate, and act sums the positive rates.
                If sao < App.RuntimeOptions.Rates(i) Then
                    sao = App.RuntimeOptions.Rates(i)
                    K = i
                End If
                If App.RuntimeOptions.Rates(i) > 0.0 Then
                    If sap > App.RuntimeOptions.Rates(i) Then
                        sap = App.RuntimeOptions.Rates(i)
                        mist = i
                    End If
                    act = act + App.RuntimeOptions.Rates(i)
                End If

                ' The volume extremes go into saf and sag with their indexes in annu and stsl. acv
                ' sums the positive volumes, counting traces whose rows were dropped.
                If saf < App.RuntimeOptions.Volumes(i) Then
                    saf = App.RuntimeOptions.Volumes(i)
                    annu = i
                End If
                If App.RuntimeOptions.Volumes(i) > 0.0 Then
                    If sag > App.RuntimeOptions.Volumes(i) Then
                        sag = App.RuntimeOptions.Volumes(i)
                        stsl = i
                    End If
                    acv = acv + App.RuntimeOptions.Volumes(i)
                End If

                ' The difference extremes go into sah and sai with indexes kgam and mgam. Entries
                ' left at -1 are skipped by both tests.
                If sah < VWD_1(i) Then
                    sah = VWD_1(i)
                    kgam = i
                End If
                If VWD_1(i) > 0.0 Then
                    If sai > VWD_1(i) Then
                        sai = VWD_1(i)
                        mgam = i
                    End If
                    acg = acg + VWD_1(i)
                End If

            Next i
        End If


        ' Summary blocks appear in the order volume (84), difference (86), rate (85), each needing
        ' both ReportIncludeMinMax and its own column flag.
        If App.Globals.Short76 = App.Globals.Short77 Then
            ' Each block writes a title line, a header row of three padded columns, and a value
            ' row holding the minimum, the maximum and their midpoint.
            If App.Globals.ReportIncludeMinMax = 1 Then
                If App.Globals.ReportIncludeTravelTime = 1 Then
                    S = ""
                    V = App.StringTable.DecodeString(55530)
                    ttext = V & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)
                    ttext = ""
                    V = App.StringTable.DecodeString(55537)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    V = App.StringTable.DecodeString(55552)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    V = App.StringTable.DecodeString(55567)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    mSW.WriteLine(ttext)

                    ' The minimum and maximum become text by plain assignment, without Format,
                    ' while the midpoint uses pattern 55469. A minimum of 10 and a maximum of 30
                    ' give (30 - 10) / 2 + 10 = 20.
                    V = sag
                    S = S & Space(6) & V
                    V = saf
                    S = S & Space(4) & V
                    do1 = (saf - sag) / 2.0F + sag
                    V = Format(do1, App.StringTable.DecodeString(55469))
                    S = S & Space(4) & V
                    ttext = S & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)
                End If
                If App.Globals.ReportIncludeThickness = 1 Then
                    S = ""
                    V = App.StringTable.DecodeString(55584)
                    ttext = V & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)

                    ttext = ""
                    V = App.StringTable.DecodeString(55537)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    V = App.StringTable.DecodeString(55552)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    V = App.StringTable.DecodeString(55567)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    mSW.WriteLine(ttext)

                    ' The difference block takes its extremes from sai and sah, which only ever
                    ' took values from VWD_1 entries above 0.
                    V = sai
                    S = S & Space(6) & V
                    V = sah
                    S = S & Space(4) & V
                    do1 = (sah - sai) / 2.0F + sai
                    V = Format(do1, App.StringTable.DecodeString(55469))
                    S = S & Space(4) & V
                    ttext = S & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)
                End If
                If App.Globals.ReportIncludeDepth = 1 Then
                    S = ""
                    V = App.StringTable.DecodeString(13446)
                    ttext = V & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)

                    ttext = ""
                    V = App.StringTable.DecodeString(55537)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    V = App.StringTable.DecodeString(55552)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    V = App.StringTable.DecodeString(55567)
                    V = V.PadRight(15)
                    ttext = ttext & Space(3) & V
                    mSW.WriteLine(ttext)

                    ' The rate block uses the same layout and midpoint formula, here with sap as
                    ' the minimum and sao as the maximum.
                    V = sap
                    S = S & Space(6) & V
                    V = sao
                    S = S & Space(4) & V
                    do1 = (sao - sap) / 2.0F + sap
                    V = Format(do1, App.StringTable.DecodeString(55469))
                    S = S & Space(4) & V
                    ttext = S & App.StringTable.DecodeString(6616)
                    mSW.WriteLine(ttext)
                End If
            End If
        End If

        Dim xi As Boolean = False
        ' xi records whether Short77 appears in Shorts01. Below, it decides whether the finished
        ' file is shown or deleted.
        For i = 0 To UBound(App.Globals.Shorts01)
            If App.Globals.Short77 = App.Globals.Shorts01(i) Then
                xi = True
                Exit For
            End If
        Next i

        ' Flushing and closing before Shell or Kill puts the complete text on disk and releases
        ' the writer's handle on the file.
        mSW.Flush()
        mSW.Close()


        If App.Globals.Short76 = App.Globals.Short77 Then
            If xi = True Then
                ' Runs command text 29234 followed by the report path in a maximized, focused
                ' window. Shell starts the process and returns without waiting for it.
                Shell(App.StringTable.DecodeString(29234) & App.RuntimeOptions.Header, AppWinStyle.MaximizedFocus)
            Else
                ' Kill removes the whole file, including any text appended to it by earlier runs.
                Kill(App.RuntimeOptions.Header)
            End If
        End If
        ' The progress bar is hidden once the report is closed and has been either opened or
        ' deleted.
        My.Forms.CustomReport.ProgressBar.Visible = False
    End Sub

End Class
End Namespace
