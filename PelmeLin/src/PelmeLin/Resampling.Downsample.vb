' Resamples every fixed-length trace in a binary work file to fewer samples and writes the
' shortened traces to a new temporary file. The OK handler checks the typed value and passes
' control to RunResampling. ResampleByRatio and ResampleToTargetLength follow the same path: open
' the work file, derive the trace count from its length, read each trace, pick samples, then write
' them followed by three trailing values and a zero. They share EncoderState.SampleCount,
' _sampleCount, _stride and _outputStream. Only ResampleToTargetLength points EncoderState at its
' output, so the next pass reads the shorter traces.
Imports System.IO
Imports System.Math
Imports App

Namespace PelmeLin
Partial Public Class Resampling
  Inherits System.Windows.Forms.Form

  ' Variable Declarations

  '******************************************************************************************************************
  '***** RESAMPLE
  '******************************************************************************************************************

  Private Sub OnOkClick(ByVal sender As Object,
  ByVal e As EventArgs) Handles OK_Button.Click

    ' The status text is set and shown before validation, so it is visible even when the input is
    ' rejected.
    StatusMessages.StatusText = StringTable.DecodeString(16344)
    StatusMessages.Show2()

    ' Val returns 0 for empty text or text that does not start with a number, so those cases are
    ' rejected here along with zero and negative values.
    If Val(TextBox1.Text) <= 0 Then
      Dim response As MsgBoxResult
      response = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
      TextBox1.Text = ""
      Dim o = TextBox1.Focus()
      OK_Button.Enabled = True
      Exit Sub
    End If

    Dim tstring As String
    tstring = TextBox1.Text

    If IsNumeric(tstring) = False Then
      Dim response As MsgBoxResult
      response = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
      TextBox1.Text = ""
      Dim o = TextBox1.Focus()
      Exit Sub
    End If

    'OK, data inserted in txtbox is: - positive
    '                                - numeric
    RunResampling()

  End Sub
  Private Sub OnCancelClick(ByVal sender As Object,
  ByVal e As EventArgs) Handles Cancel_Button.Click

    ' The dialog result is set before closing, so the caller sees the dialog as cancelled.
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()

  End Sub
  Private Sub ResampleByRatio()

    ' The temporary file becomes the output path and is also stored in Text59.
    SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
    Dim tempfileshortname As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

    '----------------------------------------------------------
    'Write output data
    '-----------------------------------------------------------
    Dim j As Long
    Dim value As Single

    Dim i As Integer
    Dim ii As Long
    Dim k As Long

    Dim xra As Long
    Dim xrb As Integer
    Const RecLen As Short = 4
    Dim xmax As Short
    Dim xrl As Long
    Dim min, max As Long

    xrb = CInt(EncoderState.SampleCount)
    max = EncoderState.SampleCount - 1
    xmax = CShort(EncoderState.SampleCount + 4 - 1)

    ' Holds one whole input trace: SampleCount samples followed by 4 trailing values.
    Dim record(xmax) As Single
    _outputStream = File.OpenWrite(SignalBuffers.FileTitle)
    EncoderState.Text59 = SignalBuffers.FileTitle

    Dim fi As Integer
    fi = FreeFile()
    FileOpen(fi, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
    xrl = LOF(fi)

    ' Each trace is SampleCount + 4 singles of 4 bytes, e.g. 100 traces of 512 samples take 206400
    ' bytes.
    EncoderState.TotalTraceCount = CInt(xrl / RecLen / (EncoderState.SampleCount + 4)) 'traces
    min = 0


    ' CInt rounds, so SampleCount = 500 with a stride of 3 gives 167 samples before the multiple-of-4
    ' step.
    If _resampleMode = 0 Then _sampleCount = CInt(EncoderState.SampleCount / _stride)
    If _resampleMode = 1 Then _sampleCount = CInt(Val(TextBox1.Text))

    ' Rounds the output length up to the next multiple of 4 and recomputes the stride from it. For
    ' example, 167 becomes 168, and CShort(500 / 168) rounds 2.98 to a stride of 3.
    If _sampleCount / 4 <> Fix(_sampleCount / 4) Then
      For j = 0 To 4
        _sampleCount = _sampleCount + 1
        If _sampleCount / 4 = Fix(_sampleCount / 4) Then
          _stride = CShort(EncoderState.SampleCount / _sampleCount)
          Exit For
        End If
      Next
    End If

    max = _sampleCount + 1
    Dim maxi As Integer
    Dim rec(max) As Single
    Dim min2, max2 As Long
    min2 = 0
    max2 = 0
    Dim jump As Short = 1


    PrBar.Minimum = 0
    PrBar.Maximum = EncoderState.TotalTraceCount
    PrBar.Value = 0

    For ii = 1 To EncoderState.TotalTraceCount

      ' Lets the form repaint the progress bar and handle events while traces are processed.
      Application.DoEvents()
      PrBar.Value = CInt(ii)

      ' Gives the 1-based byte offset of trace ii for FileGet. With 512 samples, trace 2 starts at
      ' 1 * 516 * 4 + 1 = 2065.
      xra = CLng((ii - 1) * (EncoderState.SampleCount + 4) * RecLen + 1)
      ' Stops at a trailing partial trace that is too short to fill record.
      If xra + (EncoderState.SampleCount + 4) * RecLen - 1 > LOF(fi) Then
        Exit For
      End If
      FileGet(fi, record, xra)

      If _resampleMode = 0 Then
        i = 0
        For j = 0 To EncoderState.SampleCount Step _stride
          rec(i) = record(j)
          i = i + 1
        Next
      End If

      If _resampleMode = 1 Then
        i = 0
        maxi = CInt(EncoderState.SampleCount)
        ' The stride is rounded up so the picked samples never exceed the target. For example, 512
        ' samples with a target of 200 give Ceiling(2.56) = 3.
        _stride = CShort(Ceiling(EncoderState.SampleCount / _sampleCount))
        j = 0
        Do While j <= EncoderState.SampleCount - _stride
          rec(i) = record(j)
          i = i + 1
          maxi = CInt(EncoderState.SampleCount - j)
          ' Once the unread samples plus those already kept fit within the target plus one, the
          ' stride drops to 1 so the tail of the trace is taken sample by sample.
          If maxi + i <= _sampleCount + 1 Then _stride = 1
          j = j + _stride
        Loop
      End If

      ' Whatever the mode, the first output sample is the trace's first input sample.
      rec(0) = record(0)
      For j = 0 To _sampleCount - 1
        value = rec(j)
        ' BitConverter writes each Single in the platform's byte order, four bytes at a time.
        _valueBytes = BitConverter.GetBytes(value)
        For _byteIndex = 0 To 3
          _outputStream.WriteByte(_valueBytes(_byteIndex))
        Next

      Next

      ' The first three trailing values are copied unchanged after the resampled samples. The
      ' fourth is written as zero, so each output trace holds _sampleCount + 4 singles in the
      ' input's layout.
      value = record(EncoderState.SampleCount)
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next

      k = EncoderState.SampleCount + 1
      value = record(k)
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next

      k = EncoderState.SampleCount + 2
      value = record(k)
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next

      value = 0
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next
    Next

    _outputStream.Close()
    FileClose(fi)

    ' The cancel flag is read only after every trace is written. The output file is offered for
    ' selection unless the run was cancelled or EemdTool_check is set.
    If RunFlags.IsCancelled = False And AppSettings.EemdTool_check = False Then Call SelectOutputFile()
  End Sub
  Private Sub ResampleToTargetLength()

    SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
    Dim tempfileshortname As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

    '----------------------------------------------------------
    'Write output data
    '-----------------------------------------------------------
    Dim j As Long
    Dim value As Single

    Dim i As Integer
    Dim ii As Long
    Dim k As Long

    Dim xra As Long
    Dim xrb As Integer
    Const RecLen As Short = 4
    Dim xmax As Short
    Dim xrl As Long
    Dim min, max As Long

    xrb = CInt(EncoderState.SampleCount)
    max = EncoderState.SampleCount - 1
    xmax = CShort(EncoderState.SampleCount + 4 - 1)

    Dim record(xmax) As Single
    _outputStream = File.OpenWrite(SignalBuffers.FileTitle)
    EncoderState.Text59 = SignalBuffers.FileTitle

    Dim fi As Integer
    fi = FreeFile()
    FileOpen(fi, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
    xrl = LOF(fi)

    EncoderState.TotalTraceCount = CInt(xrl / RecLen / (EncoderState.SampleCount + 4)) 'traces
    min = 0
    _sampleCount = AppSettings.newNsamples


    ' Uses the same rounding to a multiple of 4 as ResampleByRatio. For example, a target of 250
    ' becomes 252.
    If _sampleCount / 4 <> Fix(_sampleCount / 4) Then
      For j = 0 To 4
        _sampleCount = _sampleCount + 1
        If _sampleCount / 4 = Fix(_sampleCount / 4) Then
          _stride = CShort(EncoderState.SampleCount / _sampleCount)
          Exit For
        End If
      Next
    End If

    max = _sampleCount + 1
    Dim maxi As Integer
    Dim rec(max) As Single
    Dim min2, max2 As Long
    min2 = 0
    max2 = 0
    Dim jump As Short = 1


    PrBar.Minimum = 0
    PrBar.Maximum = EncoderState.TotalTraceCount
    PrBar.Value = 0

    For ii = 1 To EncoderState.TotalTraceCount

      Application.DoEvents()
      PrBar.Value = CInt(ii)

      xra = CLng((ii - 1) * (EncoderState.SampleCount + 4) * RecLen + 1)
      If xra + (EncoderState.SampleCount + 4) * RecLen - 1 > LOF(fi) Then
        Exit For
      End If
      FileGet(fi, record, xra)

      i = 0
      maxi = CInt(EncoderState.SampleCount)
      ' The target must be below SampleCount so the divisor stays positive. With SampleCount = 512 and a
      ' target of 256 the stride is 2.
      _stride = CShort(Ceiling(EncoderState.SampleCount / (EncoderState.SampleCount - _sampleCount)))
      ' Resets rec for each trace so that only samples chosen in this pass are kept.
      ReDim rec(0)


      ' Keeps a sample while fewer are kept than the target's share of the samples read, so the
      ' target count is spread evenly over the whole trace: 512 samples to 256 keep every second.
      For j = 0 To EncoderState.SampleCount - 1
        ' This rule keeps exactly _sampleCount samples whenever the target is at most SampleCount.
        ' With 10 samples and a target of 4, it keeps indices 0, 2, 5 and 7.
        If i * EncoderState.SampleCount < (j + 1) * _sampleCount Then
          ReDim Preserve rec(i)
          rec(i) = record(j)
          i = i + 1
        End If
      Next
      ' Sizes rec to _sampleCount + 1 so the write loop below can index 0 to _sampleCount - 1.
      ReDim Preserve rec(_sampleCount)


      For j = 0 To _sampleCount - 1
        value = rec(j)
        _valueBytes = BitConverter.GetBytes(value)
        For _byteIndex = 0 To 3
          _outputStream.WriteByte(_valueBytes(_byteIndex))
        Next

      Next

      value = record(EncoderState.SampleCount)
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next

      k = EncoderState.SampleCount + 1
      value = record(k)
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next

      k = EncoderState.SampleCount + 2
      value = record(k)
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next

      value = 0
      _valueBytes = BitConverter.GetBytes(value)
      For _byteIndex = 0 To 3
        _outputStream.WriteByte(_valueBytes(_byteIndex))
      Next
    Next


    _outputStream.Close()
    FileClose(fi)
    ' The work file and sample count now describe the resampled output, so later reads use the new
    ' file with the shorter trace length. This is done after both files are closed.
    EncoderState.WorkFilePath = SignalBuffers.FileTitle

    EncoderState.SampleCount = _sampleCount

  End Sub
End Class

End Namespace
