Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class TopC
    Inherits System.Windows.Forms.Form

    Friend WithEvents SF As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OP As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Reads a two-column file line by line. The left column, up to the first separator, gives the
    ''' index and the rest of the line gives the value, stored at that index in _levelValues and
    ''' _dataSeries.
    ''' </summary>
    Private Sub LoadDataFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SS As String = StringTable.DecodeString(29098)
        Dim SS2 As String = StringTable.DecodeString(69599)

        OpenDialog.Filter = SS + StringTable.DecodeString(11732) + SS2
        OpenDialog.FileName = ""
        ' This is set before the dialog opens, so it stays True even when the user cancels.
        _isInitialized = True
        If OpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Button1.Enabled = False
            Dim i As Long
            Dim a As Char

            Dim a1 As ArrayList = New ArrayList
            If OpenDialog.FileName = Nothing Then Exit Sub
            ' Gives indexes 0 to EncoderState.TotalTraceCount, so the largest usable index is TotalTraceCount.
            ReDim _dataSeries(EncoderState.TotalTraceCount)

            Dim file As System.IO.StreamReader
            file = New StreamReader(OpenDialog.FileName)
            Dim A2 As String = ""
            Dim Zeil As String
            ReDim _levelValues(EncoderState.TotalTraceCount)
            ReDim _spectrumValues(0)
            ReDim _powerValues(0)
            ReDim _sampleOffsets(0)
            Dim xv As String
            Dim LabA As String = ""
            Dim x As Long = 0

            ReDim _levelValues(EncoderState.TotalTraceCount)

            StatusMessages.StatusText = StringTable.DecodeString(69427)
            StatusMessages.Show2()
            Label1.Text = StatusMessages.Value2
            Application.DoEvents()

            Dim nrmaxreal As Long = 0
            Dim parseError As Boolean = False
            Try
            Do While file.Peek <> -1
                Zeil = file.ReadLine
                Dim LLen As String = Nothing
                Dim SScut As String = Nothing
                Dim ni As Short = 0
                nrmaxreal += 1

                '31.08.2019 Punkt 1: einzelne Zeile analysieren:
                For i = 0 To Len(Zeil) - 1
                    a = Zeil.Substring(i, 1)
                    LLen += CStr(a)
                    ' Only the text before the first of these three characters is read as the
                    ' index. Val reads just the leading numeric part, so a line that starts with
                    ' text gets index 0.
                    If (CStr(a) = StringTable.DecodeString(67546)) Or (CStr(a) = StringTable.DecodeString(6080)) Or (CStr(a) = StringTable.DecodeString(3773)) Then
                        LLen = CStr(Val(LLen))
                        ' If no separator is found, or it is the first character, ni stays 0 and
                        ' the line is skipped below.
                        ni = CShort(i) 'Zeichenposition (bezogen auf den letzten Dezimalstellentrenner)
                        Exit For
                    End If
                Next
                x = CLng(Val(LLen))
                ' Out-of-range indexes are clamped to UBound, but the x < UBound test below then
                ' drops them, so the last slot is never filled.
                If x > UBound(_dataSeries) Then x = UBound(_dataSeries)

                If ni Then
                    'Einzelne Zeile analysieren, Teil 2:
                    'zwei Spalten ausmachen: Links: wahrscheinlich x-Wert (mit Dezimalstellentrenner)
                    'rechts: y-Wert (mit Dezimalstellentrenner)
                    For i = ni + 1 To Len(Zeil) - 1
                        a = Zeil.Substring(i, 1)
                        ' The right column keeps every character after ni except these two. The
                        ' third separator is kept and handled by the decimal-mark swap below.
                        If (CStr(a) <> StringTable.DecodeString(67546)) And (CStr(a) <> StringTable.DecodeString(3773)) Then SScut += CStr(a)
                    Next

                    '31.08.2019 Ende von Punkt 1

                    'Prüfen, rechte Spalte
                    If SScut <> Nothing Then
                        'Ok, hier liegt was vor:
                        If x < UBound(_dataSeries) Then
                            'Hier nur so roh was machen:
                            If EncoderState.UsesDecimalComma = True Then
                                ' UsesDecimalComma chooses which decimal mark the value keeps. True turns
                                ' the first mark into the second, and False does the reverse, so
                                ' CDbl sees a single form.
                                Dim s As String = SScut
                                If s.Contains(StringTable.DecodeString(6080)) = True Then
                                    xv = s.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                                    SScut = xv
                                End If
                            End If
                            If EncoderState.UsesDecimalComma = False Then
                                Dim s As String = SScut
                                If s.Contains(StringTable.DecodeString(4852)) = True Then
                                    xv = s.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
                                    SScut = xv
                                End If
                            End If
                            '10.09.2019
                            Dim s1 As String = SScut
                            ' When this marker is present, only the text before the first cut
                            ' character is kept.
                            If s1.Contains(StringTable.DecodeString(16943)) = True Then
                                Dim sbuf As String = Nothing
                                For ij = 0 To (s1.Length - 1)
                                    Dim s1i As Char = s1.Substring(ij, 1)
                                    If CStr(s1i) = StringTable.DecodeString(6501) Then
                                        Exit For
                                    Else
                                        sbuf = sbuf + s1i
                                    End If
                                Next
                                SScut = sbuf
                            End If

                            '11.09.2019
                            If IsNumeric(SScut) = False Then
                                StatusMessages.StatusText = StringTable.DecodeString(69644)
                                StatusMessages.Show2()
                                StatusMessages.PreviousMessage = StatusMessages.Value2

                                StatusMessages.StatusText = StringTable.DecodeString(69569)
                                StatusMessages.Show2()
                                StatusMessages.LastMessage = StatusMessages.Value2

                                MsgBox(StatusMessages.PreviousMessage + StringTable.DecodeString(11990) + StatusMessages.LastMessage, MsgBoxStyle.OkOnly)
                                Button1.Enabled = True
                                OK_Button.Enabled = False
                                _dataValid = False
                                parseError = True
                                Exit Do
                            End If
                            _levelValues(x) = CDbl(SScut)
                            ' _currentLevel is not reset here, so the maximum carries over from
                            ' earlier loads.
                            If _levelValues(x) > _currentLevel Then _currentLevel = _levelValues(x)
                            ' Only values above zero take part in the minimum.
                            If _levelValues(x) > 0 Then
                                If _levelValues(x) < _minAltitude Then _minAltitude = _levelValues(x)
                            End If
                            _dataSeries(x) = CDbl(SScut)
                        End If
                    End If
                End If
            Loop
            Finally
            file.Close()
            End Try
            If Not parseError Then OK_Button.Enabled = True '10.09.2019
            ' nrmaxreal counts every line read, including skipped ones, so more than three lines
            ' are required.
            If nrmaxreal > 3 And Not parseError Then
                _dataValid = True '10.09.2019 
                OK_Button.Enabled = True '10.09.2019 
            End If
            If nrmaxreal <= 3 Then
                StatusMessages.StatusText = StringTable.DecodeString(22853)
                StatusMessages.Show2()
                MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                _dataValid = False
                Button1.Enabled = True
                OK_Button.Enabled = False
            Else
            End If
        Else
        End If
    End Sub

    Private Sub SmallModeRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SmallModeRadio.CheckedChanged

    End Sub

    Private Sub OkButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveResults()
    End Sub

    ''' <summary>
    ''' Exactly one of the two buttons is enabled at a time.
    ''' </summary>
    Private Sub RadioModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            OK_Button.Enabled = True
            Button1.Enabled = False
        Else
            OK_Button.Enabled = False
            Button1.Enabled = True
        End If
    End Sub

    Private Sub StartButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveResults()
    End Sub

    ''' <summary>
    ''' Sorts the values, then takes the middle one for an odd count or the mean of the two middle
    ''' ones for an even count. With LBound 0 and UBound 3, n = Int(1.5) + 0 + 1 = 2, and elements 1
    ''' and 2 are averaged. With UBound 4, n = 2 is the middle.
    ''' </summary>
    Function Median(ByVal NumericArray) As Double
        ' Errors are skipped silently. Input that is not an array returns 0 and leaves _frameSize
        ' unchanged.
        On Error Resume Next
        Dim nArr, nBufArr As Object
        Dim n, nUB, nLB As Long
        Dim nMid2, nMid1 As Double
        'sort the array
        nArr = SortArray(NumericArray)
        'put the sorted array in a varient variable
        nBufArr = nArr
        'make sure we have an array
        If Not IsArray(nBufArr) Then Exit Function
        'figure out the number of elements
        nUB = UBound(nBufArr) - LBound(nBufArr) + 1
        If UBound(nBufArr) Mod 2 = 0 Then
            n = (UBound(nBufArr) / 2 + LBound(nBufArr) / 2)
        Else
            n = (Int(UBound(nBufArr) / 2) + Int(LBound(nBufArr) / 2) + 1)
        End If
        'if we have an odd number of values then do this
        If nUB Mod 2 <> 0 Then
            'get the median
            Median = nBufArr(n)
            'if we have an even number of values then do this
        Else
            nLB = n + 1
            'add the two middle numbers
            nMid1 = (nBufArr(n - 1) + nBufArr(nLB - 1))
            'now get the median of the two numbers
            nMid2 = nMid1 / 2
            Median = nMid2
        End If
        PrBar.Value = 0
        ' CInt rounds half to even, so 2.5 gives a frame size of 2.
        Dim M As Integer = CInt(Median) '17.08.2019
        _frameSize = M
    End Function

    ''' <summary>
    ''' Bubble sort over the same array object the caller passed, so the caller's array ends up
    ''' sorted too.
    ''' </summary>
    Private Function SortArray(ByVal NumericArray) As Object
        On Error Resume Next
        Dim VarArray As Object, VarSwitch As Object
        Dim i, j As Long
        Dim bChange As Boolean
        'set our array to something we can manipulate
        VarArray = NumericArray
        'make sure we have an array
        If Not IsArray(VarArray) Then Exit Function
        Dim lLBound As Long, lUBound As Long
        'find out the high and
        'low bounds of the array
        lLBound = LBound(VarArray)
        lUBound = UBound(VarArray)
        bChange = False
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        j = 0
        ' bChange True means a pass made no swap, and that ends the loop.
        Do Until bChange <> False
            bChange = True
            j += 1
            ' The bar counts passes and stops advancing at its Maximum.
            If j <= PrBar.Maximum Then
                PrBar.Value = j
            End If
            For i = lUBound - 1 To lLBound Step -1 'loop through the values
                'find the numbers that are
                'out of order and swap them
                If VarArray(i + 1) < VarArray(i) Then
                    ' Lets the UI repaint during long sorts. Other events can run in the middle of
                    ' a sort.
                    Application.DoEvents()
                    bChange = False 'if the for loop changes them then do the pass again
                    VarSwitch = VarArray(i) 'move the bigger to a temp variable
                    VarArray(i) = VarArray(i + 1) 'swap the lower one with the higher one
                    VarArray(i + 1) = VarSwitch 'put the higher one that is now lower in the array
                End If
            Next
        Loop
        'return the sorted array
        SortArray = VarArray
    End Function

    Private Sub SaveResults()
        ' These values are set before the dialog, so they change even if the save is cancelled.
        EncoderState.SampleCount = _sampleCount
        EncoderState.WorkFilePath = _defaultFileName
        EncoderState.SampleBitDepth = 16
        SaveDialog.Filter = StringTable.DecodeString(10841)
        SaveDialog.FileName = TextBox2.Text
        If SaveDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If SaveDialog.FileName <> "" Then
                ExportRadarData()
                ' A successful export returns here and skips the reset of the bar and buttons
                ' below.
                Exit Sub
            End If
        End If
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        OK_Button.Enabled = True
        Button1.Enabled = True
    End Sub

End Class
End Namespace
