' Three private routines in this part of dlgBath each handle one kind of macro record: a gain
' record, a dewow setting and a stack setting. Each copies the text between _startIndex and the
' decoded terminator in _currentLine, converts it and stores the values in RunFlags, and in one
' case in EncoderState. When _listMode is set, the routine adds readable lines to lstMacro2 built
' from StatusMessages strings. Otherwise it shows a caption on FunctionLabel and calls the
' matching routine on the default dlgGain, dlgSMean or dlgStack instance. Every StatusMessages
' lookup sets StatusText, calls Show2 and then reads Value2, so those three steps must stay in
' that order.
Imports App

Namespace PelmeLin
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' _startIndex must already point at the opening delimiter, because the copy starts one
    ''' character after it.
    ''' </summary>
    Private Sub LoadMacroRecord()
        Dim strSeg As String = Nothing
        Dim c As Char
        Dim i As Short
        Dim p As Short
        Dim arrSeg() As String

        ' IndexOf searches from the start of the line, so the first terminator anywhere in the
        ' line must lie after _startIndex. Otherwise the loop does not run and strSeg stays
        ' Nothing.
        _endIndex = _currentLine.IndexOf(StringTable.DecodeString(17291))
        ' The segment excludes both delimiters. For example, with _startIndex 4 and _endIndex 12,
        ' the characters at positions 5 to 11 (seven characters) are joined.
        For i = _startIndex + 1 To _endIndex - 1
            c = _currentLine.Substring(i, 1)
            strSeg = strSeg & c
        Next

        ' Fields are function code, factor count, minimum, then the factors. For example,
        ' "1,2,0.5,3,4" gives iFunc 1, iNum 2, sngMin 0.5, Factors10(0)=3 and Factors10(1)=4.
        arrSeg = strSeg.Split(",")
        ' CByte throws when the text is not numeric or lies outside 0 to 255. CSng below converts
        ' using the current culture.
        RunFlags.iFunc = CByte(arrSeg(0))
        RunFlags.iNum = CByte(arrSeg(1))
        RunFlags.sngMin = CSng(arrSeg(2))
        ' ReDim with upper bound iNum creates iNum+1 elements, indexes 0 to iNum. The parse loop
        ' fills only 0 to iNum-1.
        ReDim EncoderState.Factors10(RunFlags.iNum)
        For i = 0 To RunFlags.iNum - 1
            ' Factors start after the three fixed fields, so factor i sits at split index i+3.
            p = i + 3
            EncoderState.Factors10(i) = CSng(arrSeg(p))
        Next

        ' Listing mode only describes the record; nothing is run.
        If _listMode Then
            StatusMessages.StatusText = StringTable.DecodeString(17928)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17943)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17958)
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17973)
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17988)
            StatusMessages.Show2()
            StatusMessages.Unit = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18003)
            StatusMessages.Show2()
            StatusMessages.Suffix = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18018)
            StatusMessages.Show2()
            StatusMessages.ItemText = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18033)
            StatusMessages.Show2()
            StatusMessages.ItemSuffix = StatusMessages.Value2

            ' For codes 0 to 2, the entry shows the first two factors, and only the leading
            ' caption differs by code.
            If RunFlags.iFunc = 0 Then Me.lstMacro2.Items.Add(StatusMessages.LastMessage & StringTable.DecodeString(3773) & StatusMessages.PreviousMessage & StringTable.DecodeString(3773) & StatusMessages.ItemText & StringTable.DecodeString(18048) & CStr(EncoderState.Factors10(0)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix & StringTable.DecodeString(3773) & StatusMessages.ItemText & StringTable.DecodeString(18059) & CStr(EncoderState.Factors10(1)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix)
            If RunFlags.iFunc = 1 Then Me.lstMacro2.Items.Add(StatusMessages.Code & StringTable.DecodeString(3773) & StatusMessages.PreviousMessage & StringTable.DecodeString(3773) & StatusMessages.ItemText & StringTable.DecodeString(18048) & CStr(EncoderState.Factors10(0)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix & StringTable.DecodeString(3773) & StatusMessages.ItemText & StringTable.DecodeString(18059) & CStr(EncoderState.Factors10(1)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix)
            If RunFlags.iFunc = 2 Then Me.lstMacro2.Items.Add(StatusMessages.Amount & StringTable.DecodeString(3773) & StatusMessages.PreviousMessage & StringTable.DecodeString(3773) & StatusMessages.ItemText & StringTable.DecodeString(18048) & CStr(EncoderState.Factors10(0)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix & StringTable.DecodeString(3773) & StatusMessages.ItemText & StringTable.DecodeString(18059) & CStr(EncoderState.Factors10(1)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix)
            ' Code 3 reports sngMin instead of factors and needs two extra captions fetched first.
            If RunFlags.iFunc = 3 Then
                StatusMessages.StatusText = StringTable.DecodeString(18070)
                StatusMessages.Show2()
                StatusMessages.LimitText = StatusMessages.Value2
                StatusMessages.StatusText = StringTable.DecodeString(18085)
                StatusMessages.Show2()
                StatusMessages.LimitSuffix = StatusMessages.Value2
                Me.lstMacro2.Items.Add(StatusMessages.Unit & StringTable.DecodeString(3773) & StatusMessages.PreviousMessage & StatusMessages.LimitText & StringTable.DecodeString(17901) & CStr(RunFlags.sngMin) & StringTable.DecodeString(3773) & StatusMessages.LimitSuffix)
            End If
            ' Code 4 writes one header line with the count, then one numbered line per factor. For
            ' example, iNum 3 yields lines numbered 1, 2 and 3.
            If RunFlags.iFunc = 4 Then
                StatusMessages.StatusText = StringTable.DecodeString(18100)
                StatusMessages.Show2()
                StatusMessages.CountSuffix = StatusMessages.Value2
                Me.lstMacro2.Items.Add(StatusMessages.Suffix & StringTable.DecodeString(3773) & StatusMessages.PreviousMessage & StringTable.DecodeString(3768) & CStr(RunFlags.iNum) & StringTable.DecodeString(3773) & StatusMessages.CountSuffix)
                For i = 0 To RunFlags.iNum - 1
                    Me.lstMacro2.Items.Add(StatusMessages.ItemText & StringTable.DecodeString(3773) & CStr(i + 1) & StringTable.DecodeString(18115) & CStr(EncoderState.Factors10(i)) & StringTable.DecodeString(3773) & StatusMessages.ItemSuffix)
                Next
            End If
        End If

        If Not _listMode Then
            StatusMessages.StatusText = StringTable.DecodeString(17928)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            Me.FunctionLabel.Text = StatusMessages.PreviousMessage
            ' MGain is called only after the parsed values have been stored in RunFlags and
            ' EncoderState.
            My.Forms.dlgGain.MGain()
        End If
    End Sub

    Private Sub ParseDewowSetting()
        Dim strSeg As String = Nothing
        Dim c As Char
        Dim i As Short

        _endIndex = _currentLine.IndexOf(StringTable.DecodeString(17291))
        For i = _startIndex + 1 To _endIndex - 1
            c = _currentLine.Substring(i, 1)
            strSeg = strSeg & c
        Next
        ' The whole segment is a single number. CSng throws when the text cannot be converted.
        RunFlags.sngSpeed = CSng(strSeg)
        If _listMode Then
            StatusMessages.StatusText = StringTable.DecodeString(18122)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18137)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            Me.lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(18152) & StatusMessages.LastMessage & StringTable.DecodeString(17901) & CStr(RunFlags.sngSpeed) & StringTable.DecodeString(18157))
        End If

        If Not _listMode Then
            ' Only the first caption is needed here, because it serves as the function label
            ' before the dewow routine runs.
            StatusMessages.StatusText = StringTable.DecodeString(18122)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            Me.FunctionLabel.Text = StatusMessages.LastMessage
            ' sngSpeed is already set when MDewow is called.
            My.Forms.dlgSMean.MDewow()
        End If
    End Sub

    Private Sub ParseStackSetting()
        Dim strSeg As String = Nothing
        Dim c As Char
        Dim i As Short

        _endIndex = _currentLine.IndexOf(StringTable.DecodeString(17291))
        For i = _startIndex + 1 To _endIndex - 1
            c = _currentLine.Substring(i, 1)
            strSeg = strSeg & c
        Next
        ' CShort throws when the text is not an integer in the Short range, so a stack value such
        ' as 40000 fails here.
        RunFlags.iStack = CShort(strSeg)
        If _listMode Then
            StatusMessages.StatusText = StringTable.DecodeString(18164)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18179)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            ' The listing line joins two captions and the stack count into one entry.
            Me.lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(3773) & StatusMessages.LastMessage & StringTable.DecodeString(17901) & CStr(RunFlags.iStack))
        End If

        If Not _listMode Then
            StatusMessages.StatusText = StringTable.DecodeString(18164)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            Me.FunctionLabel.Text = StatusMessages.PreviousMessage
            ' MStack is called after iStack has been stored and the caption shown.
            My.Forms.dlgStack.MStack()
        End If
    End Sub

End Class
End Namespace
