' Inserts distance markers into the active scan's temporary trace file and writes the result as a
' new file. Button3_Click validates the distance and interval, counts the traces and derives
' traces per distance unit into FlgTimeS. It copies each record to a temporary file, turns
' existing markers into end markers, places start markers every n traces and flags each one in
' App.SignalBuffers.SegmentStarts. OpenRawData asks for an output name, and SaveNfilter writes a
' header, converts Single samples to Int16 records, then stamps marker codes and three per-trace
' values before the MDI parent opens the new file.
Imports System.Math
Imports System.IO
Imports System.Globalization
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Shared
Imports Infragistics.Win
Namespace PelmeLin
Public Class dlgTimeDist
    ''' <summary>
    ''' Path of the temporary marked copy. Button3_Click creates it, SaveNfilter reads it as its
    ''' source, and Button3_Click deletes it after OpenRawData returns.
    ''' </summary>
    Dim TmpFilter As String
    ''' <summary>
    ''' Buffer for one temp record of SampleCount + 4 Singles. SaveNfilter declares its own local of
    ''' the same name, so this field is only used by Button3_Click.
    ''' </summary>
    Dim ArrPr() As Single
    ''' <summary>
    ''' Traces per distance unit. It is set in Button3_Click and later written into the header at
    ''' byte 32 and used to trim the output by distance.
    ''' </summary>
    Dim FlgTimeS As Short
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Localizes the dialog's texts through StatusMessages, which takes a key in StatusText and
    ''' returns the translated text in Value2 after Show2.
    ''' </summary>
    Private Sub dlgTimeDist_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PrBar.Maximum = TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0

        Dim ctrlText As String

        Dim C As System.Globalization.CultureInfo = New  _
    CultureInfo("en-US")

        ' Sets the default culture of new threads to English (US).
        CultureInfo.DefaultThreadCurrentCulture = C
        Dim ctrl As Control
        StatusMessages.StatusText = "dlgTimeDist"
        Call StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        ' Only controls in GroupBox1 whose Tag contains "<name>" are retranslated, using the Tag
        ' itself as the key.
        For Each ctrl In Me.GroupBox1.Controls
            ' Any error while reading a Tag or setting a Text skips to the next statement instead
            ' of aborting the load.
            On Error Resume Next
            ctrlText = CStr(ctrl.Tag)
            ' A control with no Tag gives Nothing, which VB compares equal to vbNullString, so it
            ' is skipped.
            If ctrlText = vbNullString Then Continue For
            If ctrlText.Contains("<name>") Then
                StatusMessages.StatusText = CStr(ctrl.Tag)
                Call StatusMessages.Show2()
                ctrl.Text = StatusMessages.Value2
            End If
        Next
        ' Unit codes 0 and 1 look up the English key, and any other code looks up the Italian one.
        ' The result is appended under Label1's existing text.
        If LengthUnitCode = 0 Or LengthUnitCode = 1 Then
            StatusMessages.StatusText = "Distance or time for scan"
        Else
            StatusMessages.StatusText = "Distanza o tempo per scan"
        End If
        Call StatusMessages.Show2()
        Label1.Text = Label1.Text & vbCrLf & StatusMessages.Value2 & ""
        lblFname.Text = My.Computer.FileSystem.GetName(OpenedFilePath)
    End Sub

    ''' <summary>
    ''' Builds the marked temp file from the distance (txtDist) and the marker interval in distance
    ''' units (txtUM), then hands off to OpenRawData.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim Dist As Single
        Dim dzt As String

        ' The same prompt text is fetched once and shown for every failure of the first validation
        ' pass.
        StatusMessages.StatusText = "Impostare parametro Metro/n/Intervallo Tempo/n"
        Call StatusMessages.Show2()

        If txtDist.Text = "" Then
            MsgBox(StatusMessages.Value2)
            txtDist.Focus()
            Exit Sub
        End If

        ' Each field must be non-empty, numeric and above zero. A failed check clears the field
        ' and returns before any file is touched.
        dzt = txtDist.Text
        If NOT IsNumeric(dzt) Then
            MsgBox(StatusMessages.Value2)
            txtDist.Text = ""
            txtDist.Focus()
            Exit Sub
        Else
            If Val(txtDist.Text) <= 0 Then
                MsgBox(StatusMessages.Value2)
                txtDist.Text = ""
                txtDist.Focus()
                Exit Sub
            End If
        End If

        ' An empty txtUM only shows the prompt and does not move focus, unlike the other failures.
        If txtUM.Text = "" Then
            MsgBox(StatusMessages.Value2)
            Exit Sub
        Else
            dzt = txtUM.Text
            If NOT IsNumeric(dzt) Then
                MsgBox(StatusMessages.Value2)
                txtUM.Text = ""
                txtUM.Focus()
                Exit Sub
            Else
                If Val(txtUM.Text) <= 0 Then
                    MsgBox(StatusMessages.Value2)
                    txtUM.Text = ""
                    txtUM.Focus()
                    Exit Sub
                End If
            End If
        End If

        Dim n As Integer
        Dim Nlin As Integer
        Dim retVal As Long
        retVal = 0

        'active frame
        Dim formCorr As System.Windows.Forms.Form
        Dim frm As MainForm

        ' When the active MDI child is not a MainForm, nothing further happens and the dialog
        ' stays open.
        formCorr = MDIParent1.ActiveMdiChild
        ActiveScanForm = formCorr

        If TypeOf ActiveScanForm Is MainForm Then
            frm = DirectCast(formCorr, MainForm)

            If txtDist.Text = "" Or Val(txtDist.Text) < 0 Then
                StatusMessages.StatusText = "Attenzione: impostare valore corretto"
                Call StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "Impostare <name> distanza="
                Call StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                MsgBox(StatusMessages.PreviousMessage & vbCrLf & StatusMessages.LastMessage)
                Exit Sub

            ElseIf CSng(txtDist.Text) = 0 Then
                StatusMessages.StatusText = "Attenzione: impostare valore corretto"
                Call StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "Impostare <name> distanza="
                Call StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                MsgBox(StatusMessages.PreviousMessage & vbCrLf & StatusMessages.LastMessage)
                Exit Sub
            ElseIf Not IsNumeric(txtDist.Text) Then
                txtDist.BackColor = System.Drawing.Color.Red
                txtDist.Text = ""
                StatusMessages.StatusText = "Attenzione: impostare valore corretto"
                Call StatusMessages.Show2()
                MsgBox(StatusMessages.Value2)
                Exit Sub
            ElseIf txtUM.Text = "" Or Val(txtUM.Text) < 0 Then
                StatusMessages.StatusText = "Attenzione: impostare valore corretto"
                Call StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "Impostare <name> tempo="
                Call StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                MsgBox(StatusMessages.PreviousMessage & vbCrLf & StatusMessages.LastMessage)
                Exit Sub
            ElseIf Not IsNumeric(txtUM.Text) Then
                txtUM.BackColor = System.Drawing.Color.Red
                txtUM.Text = ""
                StatusMessages.StatusText = "Attenzione: impostare valore corretto"
                Call StatusMessages.Show2()
                MsgBox(StatusMessages.Value2)
                Exit Sub
            Else
                ' Swaps the decimal separator to match UsesDecimalComma before converting. With
                ' UsesDecimalComma False, "2,5" becomes "2.5", and writing the parsed Single back
                ' rewrites the box in one consistent format.
                dzt = txtDist.Text
                If UsesDecimalComma = False Then
                    If dzt.Contains(",") Then
                        dzt = dzt.Replace(",", ".")
                    End If
                End If
                If UsesDecimalComma = True Then
                    If dzt.Contains(".") Then
                        dzt = dzt.Replace(".", ",")
                    End If
                End If
                txtDist.Text = CStr(CType(dzt, Single))
                dzt = txtUM.Text
                If UsesDecimalComma = False Then
                    If dzt.Contains(",") Then
                        dzt = dzt.Replace(",", ".")
                    End If
                End If
                If UsesDecimalComma = True Then
                    If dzt.Contains(".") Then
                        dzt = dzt.Replace(".", ",")
                    End If
                End If
                txtUM.Text = CStr(CType(dzt, Single))

                ' ReDim without Preserve clears every flag to 0. In this array 1 marks a start
                ' marker and 2 an end marker.
                ReDim App.SignalBuffers.SegmentStarts(TotalTraceCount)

                Dist = CType((txtDist.Text), Single)

                Dim NumTInc As Long
                ' CLng rounds to the nearest whole number, so a distance of 10.6 gives 11 units
                ' for the per-unit trace count.
                NumTInc = CLng(Dist)

                Nlin = FreeFile()
                WorkFilePath = frm.lblTempF.Text

                FileOpen(Nlin, WorkFilePath, OpenMode.Binary)

                If NumTInc > 0 Then
                    Dim FileLength As Long
                    FileLength = LOF(Nlin)
                    ' Each temp record is SampleCount + 4 Singles of 4 bytes. With SampleCount = 512, a
                    ' 2,064,000-byte file gives 1000 traces.
                    TotalTraceCount = CInt(FileLength / 4 / (App.Globals.SampleCount + 4))
                    ' FlgTimeS is traces per distance unit, floored: 1005 traces over distance 10
                    ' gives 100. When CLng(Dist) is 0 (Dist below 0.5), neither TotalTraceCount nor FlgTimeS
                    ' is recomputed, and the previous values are used.
                    FlgTimeS = CShort(Math.Floor(TotalTraceCount / NumTInc))
                End If

                ' n is the number of traces between start markers. With FlgTimeS = 100 and txtUM =
                ' 2.5, n is 250.
                n = CInt(FlgTimeS * CSng(txtUM.Text))
                PrBar.Maximum = TotalTraceCount
                PrBar.Minimum = 0
                PrBar.Value = 0
                Dim Rec As Long
                Rec = 0
                Dim retRec As Long

                ' The copy gets every record unchanged except the first Single of marked traces.
                ' It uses the same byte offsets as the source.
                TmpFilter = My.Computer.FileSystem.GetTempFileName() 'Creates a temporary file and gets its name
                Dim NLin1 As Integer = FreeFile()

                FileOpen(NLin1, TmpFilter, OpenMode.Binary)

                Dim ValP1 As Single
                Dim StartM As Single
                Dim EndM As Single
                Dim NLoc1 As Long
                Dim ValT As Int16
                ' A marker is stored as the first sample of a trace set to +AmplitudeMax for a
                ' start or -AmplitudeMax for an end.
                StartM = AmplitudeMax
                EndM = AmplitudeMax * -1
                retRec = 0
                ' Record length in Singles, so FileGet fills the whole record at once.
                ValT = App.Globals.SampleCount + 4

                ReDim ArrPr(ValT - 1)

                For Rec = 0 To TotalTraceCount - 1
                    PrBar.Value = Rec
                    Application.DoEvents()
                    ' FileGet and FilePut positions are 1-based. With SampleCount = 512 a record is
                    ' 2064 bytes, and trace 1 starts at byte 2065.
                    NLoc1 = Rec * (App.Globals.SampleCount + 4) * 4 + 1
                    ' Stops before a record that would run past the end of the source file, so a
                    ' partial last trace is never copied.
                    If NLoc1 + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(Nlin) Then Exit For

                    ' Copies the full record to the same offset in the temp file.
                    FileGet(Nlin, ArrPr, NLoc1)
                    FilePut(NLin1, ArrPr, NLoc1)


                    ' Existing markers are found by the first Single of a trace equalling
                    ' +AmplitudeMax or -AmplitudeMax exactly. Both kinds are rewritten as end markers and
                    ' flagged 2. This must follow the record FilePut above, which would otherwise
                    ' overwrite the rewrite.
                    If frm.lblMarkerAm.Text > 0 Then
                        NLoc1 = Rec * ((App.Globals.SampleCount + 4) * 4) + 1
                        FileGet(Nlin, ValP1, NLoc1)
                        If ValP1 = StartM Or ValP1 = EndM Then
                            FilePut(NLin1, EndM, NLoc1)
                            retRec = retRec + 1
                            App.SignalBuffers.SegmentStarts(Rec) = 2
                        End If
                    End If
                Next
                ' When n is 0 or less, for example when FlgTimeS floors to 0, no start markers are
                ' placed and retVal stays 0.
                If n > 0 Then

                    ' retVal is 0 here, and VB evaluates For bounds once, so start markers go on
                    ' traces 0, n, 2n and so on up to TotalTraceCount - 1. A flag of 1 replaces any flag of 2
                    ' already set on the same trace.
                    For Rec = 0 To TotalTraceCount - 1 - retVal Step n
                        Application.DoEvents()
                        PrBar.Value = Rec
                        NLoc1 = Rec * ((App.Globals.SampleCount + 4) * 4) + 1

                        FilePut(NLin1, StartM, NLoc1)
                        App.SignalBuffers.SegmentStarts(Rec) = 1
                        retVal = retVal + 1
                    Next
                End If

                FileClose(Nlin)
                FileClose(NLin1)
                PrBar.Value = 0
                ' The marker total is the end-marker count plus the start-marker count.
                ' SaveNfilter writes it at header byte 71 and uses it to decide whether to stamp
                ' marker codes.
                MarkerCount = retRec + retVal

                App.PlotSettings.MarkerSize = 1
                App.PlotSettings.LeftMargin = 0

                App.PlotSettings.Precision = 1

                ' SaveNfilter, called from here, must finish reading TmpFilter before returning,
                ' because the file is deleted right after.
                OpenRawData()
                File.Delete(TmpFilter)
                Me.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for a .dztf output path. Only a confirmed, non-empty name leads to SaveNfilter. On
    ''' cancel, Button3_Click still deletes the temp file and closes, so the marking is discarded.
    ''' </summary>
    Private Sub OpenRawData()
        ' A depth of 16 selects the branch in SaveNfilter that rounds samples without scaling.
        SampleBitDepth = 16
        SF.Filter = "Filtered DZT files(*.dztf)|*.dztf"
        If SF.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If NOT SF.FileName = "" Then
                SaveNfilter()
                Exit Sub

            End If
        End If
        PrBar.Maximum = TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0

    End Sub

    ''' <summary>
    ''' Writes the output in two phases. First a header at fixed 1-based byte positions, then, with
    ''' both files reopened, the Int16 trace records followed by the per-trace marker and value
    ''' blocks.
    ''' </summary>
    Private Sub SaveNfilter()
        Dim Rec As Long
        Dim n As Long
        Dim nHead As Integer
        Dim Nlin As Integer
        Dim NLin1 As Integer
        Dim ValT As Int16
        Dim ArrPr() As Single
        Dim ArrDataI() As Int16

        Dim zer As String
        Dim NLoc As Long
        zer = Space(250)
        Dim HeaderTemp(6) As Int16
        Dim TmpData As Integer
        Dim n1 As Single
        Dim TmpArr As Int64
        Dim etxt As String
        ' An existing file with the chosen name is deleted first, so nothing from it remains past
        ' the new data.
        etxt = SF.FileName
        If System.IO.File.Exists(etxt) Then
            Kill(etxt)
        End If

        Dim CurrTime As New DateTime
        CurrTime = System.DateTime.Now
        ' The title field is the current time of day formatted as hours, minutes and seconds.
        App.BinaryDataLoader.DataTitle = CurrTime.ToString("HH:mm.ss")

        TmpArr = 1
        Nlin = FreeFile()
        FileOpen(Nlin, etxt, OpenMode.Binary)
        WorkFilePath = TmpFilter
        NLin1 = FreeFile()

        FileOpen(NLin1, WorkFilePath, OpenMode.Binary)

        ValT = App.Globals.SampleCount + 4

        ReDim ArrPr(ValT - 1)

        ' This nHead and the first ArrDataI sizing are replaced before the data pass, which uses
        ' SampleCount + 20.
        nHead = App.BinaryDataLoader.ChannelMode + 20
        ReDim ArrDataI(nHead)

        App.AppSettings3.IsReady = True
        If App.AppSettings3.IsReady Then
            ByteCode02 = 1
        Else
            ByteCode02 = 0
        End If

        ' Each FilePut position below is a 1-based byte offset into the output header.
        App.BinaryDataLoader.Tolerance = 0.1F
        FilePut(Nlin, App.BinaryDataLoader.Signature, 1)
        FilePut(Nlin, App.BinaryDataLoader.Tolerance, 5)
        FilePut(Nlin, App.BinaryDataLoader.DataTitle, 9)

        ' Overwrites the shared ChannelMode with SampleCount before writing it, so later readers
        ' of App.BinaryDataLoader see the new value.
        App.BinaryDataLoader.ChannelMode = App.Globals.SampleCount
        FilePut(Nlin, App.BinaryDataLoader.ChannelMode, 30)
        ' FlgTimeS is widened to Integer before being written at byte 32.
        TmpData = FlgTimeS
        FilePut(Nlin, TmpData, 32)
        App.BinaryDataLoader.FrameCount = Long07
        FilePut(Nlin, App.BinaryDataLoader.FrameCount, 34)
        App.BinaryDataLoader.GainLeft = TimeRangeNs
        FilePut(Nlin, App.BinaryDataLoader.GainLeft, 36)
        FilePut(Nlin, App.BinaryDataLoader.GainRight, 40)
        FilePut(Nlin, App.BinaryDataLoader.MinLevel, 44)
        App.BinaryDataLoader.TimeOffset = Factor08
        FilePut(Nlin, App.BinaryDataLoader.TimeOffset, 48)
        FilePut(Nlin, App.BinaryDataLoader.MaxLevel, 52)
        App.BinaryDataLoader.RecordType = CShort(Factor11)

        FilePut(Nlin, App.BinaryDataLoader.RecordType, 56)
        ' The trace count and the Single fields from HeaderTemp are written only when
        ' SampleFileConverter reports a positive trace count.
        If App.SampleFileConverter.TraceCount > 0 Then
            FilePut(Nlin, App.SampleFileConverter.TraceCount, 58)

            n1 = HeaderTemp(0)
            FilePut(Nlin, n1, 60)

            n1 = HeaderTemp(1)
            FilePut(Nlin, n1, 64)

            n1 = HeaderTemp(2)
            FilePut(Nlin, n1, 81)

            n1 = HeaderTemp(3)
            FilePut(Nlin, n1, 86)

            n1 = HeaderTemp(4)
            FilePut(Nlin, n1, 91)

            n1 = HeaderTemp(5)
            FilePut(Nlin, n1, 96)
        End If
        FilePut(Nlin, App.BinaryDataLoader.Stride, 69)
        FilePut(Nlin, MarkerCount, 71)
        ' When ByteCode01 is 255, the text "30" from WaveformName goes to byte 76 instead of the
        ' byte code.
        If ByteCode01 = 255 Then
            App.BinaryDataLoader.WaveformName = CStr(30)
            FilePut(Nlin, App.BinaryDataLoader.WaveformName, 76, 0)
        Else
            FilePut(Nlin, ByteCode01, 76)
        End If
        FilePut(Nlin, ByteCode02, 78)
        ' Writes 250 spaces starting at byte 100.
        If zer <> vbNullString Then
            FilePut(Nlin, zer, 100, 0)
        End If
        ' The header is complete. Both files are closed and reopened for the data pass.
        FileClose(Nlin)
        FileClose(NLin1)

        Me.Cursor = Cursors.WaitCursor

        Dim NLin2 As Integer
        Dim NLin3 As Integer
        NLin2 = FreeFile()
        FileOpen(NLin2, WorkFilePath, OpenMode.Binary)

        NLin3 = FreeFile()
        FileOpen(NLin3, etxt, OpenMode.Binary)

        ' Each output record holds SampleCount Int16 samples plus 20 trailing words, which is
        ' SampleCount × 2 + 40 bytes.
        nHead = CInt(App.Globals.SampleCount + 20)
        ReDim ArrDataI(nHead)

        PrBar.Maximum = TotalTraceCount + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        PrBar.Visible = True

        Dim NumR As Long
        Dim valNum As Double

        Dim NumSamp2 As Integer

        Dim ValRec As Long = 0
        Dim ValDzt As Long = 0
        ' Converts each temp record to Int16 samples. Only the first SampleCount Singles are used
        ' here, and the trailing values are handled in the last loop.
        For Rec = 0 To TotalTraceCount - 1
            Application.DoEvents()
            PrBar.Value = Rec
            NLoc = Rec * (App.Globals.SampleCount + 4) * 4 + 1
            ' Same end-of-file guard as in Button3_Click, stopping before a partial record.
            If NLoc + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(NLin2) Then Exit For
            ' Trims the output at Dist × FlgTimeS traces. With TotalTraceCount = 1005 and Dist = 10,
            ' FlgTimeS is 100, so the loop stops at Rec 1000 and the last 5 traces are dropped.
            ' ValDzt records that cut.
            If Rec / FlgTimeS >= CSng(txtDist.Text) Then
                ValDzt = Rec
                Exit For
            End If
            FileGet(NLin2, ArrPr, NLoc)
            'da dft a short
            If SampleBitDepth = 32 Then
                Dim x As Single

                ' Scales so that AmplitudeMax maps to 32767. Every branch clamps to ±32767, so -32768
                ' is never written.
                x = AmplitudeMax / 32767.0F
                ' Example: with AmplitudeMax = 1.0, a sample of 0.25 gives 8191.75, which rounds
                ' to 8192.
                For n = 0 To (App.Globals.SampleCount - 1)

                    NumR = CLng(ArrPr(n) / x)
                    If NumR > 32767 Then NumR = 32767
                    If NumR < -32767 Then NumR = -32767
                    ArrDataI(n) = NumR
                Next
            End If
            If SampleBitDepth = 16 Then

                For n = 0 To (App.Globals.SampleCount - 1)

                    NumR = CLng(ArrPr(n))
                    If NumR > 32767 Then NumR = 32767
                    If NumR < -32767 Then NumR = -32767
                    ArrDataI(n) = NumR
                Next
            End If
            ' 8-bit samples are stretched so that 127 becomes 32767.
            If SampleBitDepth = 8 Then
                For n = 0 To (App.Globals.SampleCount - 1)

                    NumR = CLng(ArrPr(n) * 32767.0F / 127.0F)
                    If NumR > 32767 Then NumR = 32767
                    If NumR < -32767 Then NumR = -32767
                    ArrDataI(n) = NumR
                Next
            End If

            ' Output records follow a 1500-byte area with a stride of nHead × 2 bytes. With SampleCount
            ' = 512, trace 1 starts at byte 2564.
            NLoc = 1500 + Rec * (nHead * 2)
            ' Entries of ArrDataI past SampleCount are never filled and stay 0. Each record
            ' therefore ends in 40 zero bytes, which the later loops treat as the block in front
            ' of the next trace.
            FilePut(NLin3, ArrDataI, NLoc)
            TmpArr = TmpArr + nHead

        Next
        ' ValDzt stays 0 when the distance limit is never reached, as on the end-of-file exit
        ' above, so all TotalTraceCount traces are kept.
        If ValDzt = 0 Then ValDzt = TotalTraceCount
        Dim cmdInt As Int16
        cmdInt = -32767
        Dim NumT As Integer
        NumT = 1500
        ' Marker codes are stamped only after all samples are written, since the zero tail of each
        ' sample write would clear them. Only traces below ValDzt are marked.
        If MarkerCount <> 0 Then
            For Rec = 0 To ValDzt - 1
                ValRec = Rec
                If App.SignalBuffers.SegmentStarts(ValRec) = 1 Then
                    'write command
                    NumT = 1500 + (App.Globals.SampleCount * 2 + 40) * Rec
                    NLoc = NumT - 40
                    FilePut(NLin3, App.BinaryDataLoader.MarkerCodeA, NLoc)
                End If
                If App.SignalBuffers.SegmentStarts(ValRec) = 2 Then
                    'write command
                    NumT = 1500 + (App.Globals.SampleCount * 2 + 40) * Rec
                    NLoc = NumT - 40
                    FilePut(NLin3, App.BinaryDataLoader.MarkerCodeB, NLoc)

                End If

            Next
        End If

        PrBar.Maximum = TotalTraceCount + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        PrBar.Visible = True

        ' Copies the three Singles after the samples of each temp record, at indices SampleCount
        ' to SampleCount + 2, into the block as Doubles at offsets 2, 10 and 18. With SampleCount
        ' = 512 and Rec = 1, NumT is 2564, the marker code goes at 2524 and the Doubles at 2526,
        ' 2534 and 2542.
        For Rec = 0 To ValDzt - 1
            PrBar.Value = Rec
            Application.DoEvents()
            NLoc = Rec * (App.Globals.SampleCount + 4) * 4 + 1
            If NLoc + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(NLin2) Then Exit For
            FileGet(NLin2, ArrPr, NLoc)
            NumT = 1500 + (App.Globals.SampleCount * 2 + 40) * Rec
            NLoc = NumT - 38
            NumSamp2 = CInt(App.Globals.SampleCount)
            valNum = ArrPr(NumSamp2)
            FilePut(NLin3, valNum, NLoc)
            NLoc = NumT - 30
            NumSamp2 = CInt(App.Globals.SampleCount + 1)
            valNum = ArrPr(NumSamp2)
            FilePut(NLin3, valNum, NLoc)
            NLoc = NumT - 22
            NumSamp2 = CInt(App.Globals.SampleCount + 2)
            valNum = ArrPr(NumSamp2)
            FilePut(NLin3, valNum, NLoc)
        Next
        StatusMessages.StatusText = "Timezero shift = "
        Call StatusMessages.Show2()
        MsgBox(StatusMessages.Value2)

        FileClose(NLin3)
        FileClose(NLin2)
        ' The output path is handed to the MDI parent, which opens the new file in place of the
        ' temp data.
        FileToOpen = etxt
        MDIParent1.OpenfileNow()
        Me.Cursor = Cursors.Default
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Clears the red background that validation sets on a bad value as soon as the user edits the
    ''' box.
    ''' </summary>
    Private Sub txtDist_TextChanged(sender As Object, e As EventArgs) Handles txtDist.TextChanged
        txtDist.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub txtUM_TextChanged(sender As Object, e As EventArgs) Handles txtUM.TextChanged
        txtUM.BackColor = System.Drawing.Color.White
    End Sub
End Class
End Namespace
