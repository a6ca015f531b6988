' Reads a binary trace file in two passes: LoadDataFile records the file length, then SearchTitle
' scans the header for byte markers to find the per-trace sample count, a numeric text field, a
' mantissa and exponent for TimeRangeNs, and the offset where trace records begin.
' CompleteDecadePairs must set SampleCount before ReadSignal runs, so the call order at the end of
' SearchTitle matters. ReadSignal copies the first SampleCount 16-bit samples of each fixed-size
' record into EncoderState.Factors01 and writes them to the work file, driving the main form's
' progress bar and honouring StopRequested. BlockSize and PrefixLen carry header results from the
' scan to the copy.
Namespace App
Module DataLoader
    ''' <summary>
    ''' Samples per trace, taken from a 4-byte Integer in the header; each input record holds
    ''' BlockSize * 2 bytes of samples plus 4 bytes.
    ''' </summary>
    Public BlockSize As Short
    ''' <summary>
    ''' Binary (1-based) file position where the first trace record starts, found by SearchTitle and
    ''' used by ReadSignal.
    ''' </summary>
    Private PrefixLen As Long
    Private aSignal() As Short
    Private dSignal() As Single
    '---------------------------------------------------------------------
    'Целью является структурирование исходного файла
    Public Sub LoadDataFile()
        Dim FileInNum As Integer
        FileInNum = FreeFile()     'File1 - Исходный файл
        Dim correctculture As New Globalization.CultureInfo("en-US")
        Globalization.CultureInfo.DefaultThreadCurrentCulture = correctculture

        'Открываем файлы
        FileOpen(FileInNum, EncoderState.InputFilePath, OpenMode.Binary)
        ' The file is opened only to measure its length; every later scan is bounded by
        ' LoadedFileLength - 10.
        EncoderState.LoadedFileLength = LOF(FileInNum)
        FileClose(FileInNum)

        SearchTitle()
    End Sub

    'Поиск всего титла файла
    Private Sub SearchTitle()
        ' Any failing read or conversion below falls through to the next statement, so a malformed
        ' file leaves variables at their previous or default values instead of raising.
        On Error Resume Next ' неверные данные-иначе еще из-за не тех файлов обваливается программа
        Dim i As Long, j As Long, Count As Integer, NChan As Integer
        Dim F As String
        Dim NegSign As Integer
        Dim Bfr(7) As Byte
        Dim Bfr6(20) As Byte
        Dim Dividend As Short = 7
        Dim Divisor As Short = 2
        Dim Quotient As Single
        Quotient = Dividend / Divisor
        Dim str = Quotient.ToString
        ' If the current culture formats 3.5 with a comma, the flag is set False, which later
        ' makes the text field swap "." for "," before CSng.
        If str.Contains(",") Then
            EncoderState.UsesDecimalComma = False
        End If
        Dim Value As Single
        Dim Pstep As Single
        Dim Pspan As Single
        Dim Bfr4(3) As Byte
        Dim File1Num As Integer
        File1Num = FreeFile()
        FileOpen(File1Num, EncoderState.InputFilePath, OpenMode.Binary)
        Dim CCId As Integer

        ' Searches from byte 100 for a fixed 4-byte marker; if none is found, the loop ends with i
        ' one past its limit and Pos is derived from that.
        For i = 100 To EncoderState.LoadedFileLength - 10
            FileGet(File1Num, Bfr4, i)
            If Bfr4(0) = Asc(" ") And Bfr4(1) = Asc("H") And Bfr4(2) = 21 And Bfr4(3) = 4 Then Exit For
        Next i

        Dim Pos As Long
        Pos = i + 13
        FileGet(File1Num, NChan, Pos)
        BlockSize = NChan
        EncoderState.SampleBitDepth = 16
        j = Pos + 22
        Count = 0
        ' The eighth byte equal to 69 after Pos + 22 fixes CCId; 13 bytes from seven bytes further
        ' on are read as the text field converted later by CSng.
        For i = j To EncoderState.LoadedFileLength - 10
            FileGet(File1Num, Bfr4, i)
            If Bfr4(0) = 69 Then
                Count = Count + 1
                If Count = 8 Then
                    CCId = i + 7
                    Exit For
                End If
            End If
        Next i

        FileGet(File1Num, Bfr6, CCId)
        Dim strCCall As String
        strCCall = ""
        For i = 0 To 12
            strCCall = strCCall + Chr(Bfr6(i))
        Next i

        j = Pos + 22
        Count = 0
        ' The third byte equal to 46 marks the mantissa; its 7-character text starts two bytes
        ' before it.
        For i = j To EncoderState.LoadedFileLength - 10
            FileGet(File1Num, Bfr4, i)
            If Bfr4(0) = 46 Then
                Count = Count + 1
                If Count = 3 Then
                    Exit For
                End If
            End If
        Next

        Pos = i - 2

        FileGet(File1Num, Bfr, (Pos))
        Dim SS = ""

        For i = 0 To 6
            SS = SS + Chr(Bfr(i))
        Next i
        Dim b1 As Byte
        For i = Pos To Pos + 20
            FileGet(File1Num, b1, i)
            If Chr(b1) = "P" Then
                j = i
                Exit For
            End If
        Next

        Dim PStep1 = ""
        ' The three characters after the marker are the decimal exponent, negated when the marker
        ' byte is "M".
        For i = j + 1 To j + 3
            FileGet(File1Num, b1, i)
            PStep1 = PStep1 + Chr(b1)
        Next

        FileGet(File1Num, b1, j)

        If Chr(b1) = "M" Then
            PStep1 = -1 * PStep1
        End If
        If Chr(b1) = "P" Then
            NegSign = 1
        End If

        ' Val always parses "." as the decimal point, e.g. "5.00000" with exponent "-09" gives
        ' 5E-9 * 1E9 = 5.
        Pstep = (Val(SS)) * Math.Pow(10, PStep1) * 1000000000

        EncoderState.TimeRangeNs = Pstep

        For i = j To EncoderState.LoadedFileLength - 10
            FileGet(File1Num, Bfr4, i)
            ' The first 82 followed by 0,0,0 or by "7", "8" or "9" and 0,0 sets PrefixLen two
            ' bytes earlier.
            If Bfr4(0) = 82 And Bfr4(1) = 0 And Bfr4(2) = 0 And Bfr4(3) = 0 Then
                PrefixLen = i - 2
                Exit For
            ElseIf Bfr4(0) = 82 And Bfr4(1) = Asc("7") And Bfr4(2) = 0 And Bfr4(3) = 0 Then
                PrefixLen = i - 2
                Exit For
            ElseIf Bfr4(0) = 82 And Bfr4(1) = Asc("8") And Bfr4(2) = 0 And Bfr4(3) = 0 Then
                PrefixLen = i - 2
                Exit For
            ElseIf Bfr4(0) = 82 And Bfr4(1) = Asc("9") And Bfr4(2) = 0 And Bfr4(3) = 0 Then
                PrefixLen = i - 2
                Exit For
            End If
        Next i

        FileClose(File1Num)

        ' For example, a 10100-byte file with PrefixLen 100 and BlockSize 498 has 1000-byte
        ' records, giving 10 traces.
        EncoderState.TotalTraceCount = (EncoderState.LoadedFileLength - PrefixLen) / (BlockSize * 2 + 4)

        F = strCCall
        If Not EncoderState.UsesDecimalComma Then
            If strCCall.Contains(".") Then
                F = strCCall.Replace(".", ",")
            End If
        End If

        ' CSng is culture-sensitive, which is why F may have had its "." replaced above.
        Value = CSng(F)
        Pspan = EncoderState.TotalTraceCount * Value

        ' This equals 1 / Value when TotalTraceCount is not zero.
        EncoderState.ScansPerMeter = EncoderState.TotalTraceCount / (EncoderState.TotalTraceCount * Value)
        ' SampleCount must be set here before ReadSignal sizes Factors01 from it.
        CompleteDecadePairs()
        ReadSignal()
    End Sub

    Private Sub CompleteDecadePairs()
        ' SampleCount is BlockSize rounded down to a multiple of 4, e.g. 10 gives 8.
        If BlockSize / 4 = Fix(BlockSize / 4) Then EncoderState.SampleCount = BlockSize
        If (BlockSize / 4) <> Fix(BlockSize / 4) Then
            Dim b As Short
            b = CShort(Fix(BlockSize / 4))
            EncoderState.SampleCount = b * 4
        End If
    End Sub

    Private Sub ReadSignal()
        Dim PP As Long
        Dim k As Long
        Dim i As Long
        Dim Value As Single
        Dim PP1 As Long, MaxPP As Long
        MaxPP = BlockSize * 2

        ' BlockSize + 1 elements, so each FileGet reads 2 * (BlockSize + 1) bytes; only the first
        ' SampleCount are copied.
        ReDim aSignal(BlockSize)
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        Dim File1Num As Integer
        File1Num = FreeFile()
        FileOpen(File1Num, EncoderState.InputFilePath, OpenMode.Binary)

        Dim File2Num As Integer
        File2Num = FreeFile()
        FileOpen(File2Num, EncoderState.WorkFilePath, OpenMode.Binary)

        PP = 1
        For k = 0 To EncoderState.TotalTraceCount - 1
            ' DoEvents lets a cancel click set StopRequested before it is checked.
            Application.DoEvents()

            If EncoderState.StopRequested Then
                FileClose(File1Num)
                FileClose(File2Num)
                ' On cancel the partial work file is deleted and its path cleared, so no
                ' incomplete output remains referenced.
                Kill(EncoderState.WorkFilePath)
                EncoderState.WorkFilePath = ""
                My.Forms.MDIParent1.PrBar.Visible = False
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            End If

            My.Forms.MDIParent1.PrBar.Value = k + 1
            ' With BlockSize 500, records are 1004 bytes apart and trace 3 starts at PrefixLen +
            ' 3012.
            PP1 = PrefixLen + (MaxPP + 4) * k

            FileGet(File1Num, aSignal, PP1)

            ReDim EncoderState.Factors01(EncoderState.SampleCount)

            For i = 0 To EncoderState.SampleCount - 1
                Value = aSignal(i)
                EncoderState.Factors01(i) = Value
            Next i

            ' Factors01 has SampleCount + 1 elements and is written at the running output position
            ' PP, which starts at 1.
            FilePut(File2Num, EncoderState.Factors01, PP)

            ' Output records are spaced (SampleCount + 4) * 4 bytes apart, e.g. 48 bytes for SampleCount =
            ' 8.
            PP = (EncoderState.SampleCount + 4) * 4 + PP
            My.Forms.MDIParent1.PrBar.Value = k
        Next

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(File1Num)
        FileClose(File2Num)

        EncoderState.AmplitudeMax = 32767
        EncoderState.Factor07 = 32768
        EncoderState.Factor08 = 6
    End Sub

End Module

End Namespace
