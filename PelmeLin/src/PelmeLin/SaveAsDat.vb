Imports System.Globalization
Imports System.IO
Imports App

Namespace PelmeLin
Public Class SaveAsDat
    Dim StrFullPath As String = Nothing
    Dim StrFullPathinitial As String = Nothing

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim appo As String = Nothing
        Dim s As String = Nothing

        ' A count above the recorded one, or one that is zero, negative or not numeric (Val gives
        ' 0), falls back to TotalTraceCount.
        If Val(txtAmTr.Text) > EncoderState.TotalTraceCount Then
            txtAmTr.Text = EncoderState.TotalTraceCount
        End If

        If Val(txtAmTr.Text) <= 0 Then
            txtAmTr.Text = EncoderState.TotalTraceCount
        End If

        ' The header records the typed count. WriteDat writes as many traces and then takes TotalTraceCount
        ' back from the working file.
        EncoderState.TotalTraceCount = CInt(Val(txtAmTr.Text))

        StrFullPath = EncoderState.Text09
        ' For example, "scan_USAGI.dat" gives the header file "scan.sgy".
        StrFullPathinitial = StrFullPath.Replace("_USAGI.dat", ".sgy")
        Dim wf As StreamWriter
        ' AppendText creates the file or adds to it, so each save appends another header block.
        wf = File.AppendText(StrFullPathinitial)
        s = "FileName: " + lblFileName.Text
        wf.WriteLine(s)
        s = "Nr Traces: " + EncoderState.TotalTraceCount.ToString
        wf.WriteLine(s)
        s = "Sample x Traces: " + EncoderState.SampleCount.ToString
        wf.WriteLine(s)
        s = "Sample Rate: " + EncoderState.TimeRangeNs.ToString
        wf.WriteLine(s)
        s = "Resol: " + EncoderState.Long07.ToString
        wf.WriteLine(s)
        s = "Pulso Tx: " + EncoderState.ScansPerMeter.ToString
        wf.WriteLine(s)
        s = "Bit Resol: 32"
        wf.WriteLine(s)
        wf.Flush()
        wf.Close()


        WriteDat()
    End Sub



    Private Sub WriteDat()


        Dim ValoreSc32 As Single()
        ReDim ValoreSc32(0)
        Dim ValoreSc16 As Int16()
        ReDim ValoreSc16(0)
        Dim fileNumDat As Integer
        fileNumDat = FreeFile()

        Dim indicetrace As Long
        indicetrace = 1

        Dim riftemp As Integer = FreeFile()
        FileOpen(riftemp, EncoderState.WorkFilePath, OpenMode.Binary)
        'The file "riftemp" is opened in binary mode, "WorkFilePath" is the 
        'name of the file to be opened was previously selected by a special dialog.
        Dim rifLungF As Long = LOF(riftemp)
        'This command returns the length of the file.
        EncoderState.TotalTraceCount = CInt(rifLungF / ((EncoderState.SampleCount + 4) * 4))
        'Retrieves the number of tracks that contains the file.

        Dim rifSEGY As Integer
        rifSEGY = FreeFile()
        File.Create(StrFullPath).Dispose()
        FileOpen(rifSEGY, StrFullPath, OpenMode.Binary)
        'It opens the SEGY file
        Try

        ReDim ValoreSc16(EncoderState.SampleCount)

        'Progressbar
        PB.Maximum = EncoderState.TotalTraceCount + 1
        PB.Minimum = 0
        PB.Value = 0
        PB.Visible = True


        'Note that each track is preceded by 4 unused samples.

        Dim i, indiceraw As Long
        Dim indicecur As Integer
        Dim startbyte As Long
        'Declares and initializes your variable

        Dim TraceUpperIndex As Short = EncoderState.SampleCount + 4 - 1
        ReDim ValoreSc32(TraceUpperIndex)
        'The vector is resized aimed to consent a track start

        Dim SampleRealSegy As Long
        SampleRealSegy = Math.Min(CInt(Val(txtAmTr.Text)), EncoderState.TotalTraceCount)
        'The number of track in segy file is the typed count, at most the number in raw file


        For i = 1 To SampleRealSegy
            ' The loop runs on the UI thread; DoEvents lets the progress bar repaint.
            Application.DoEvents()
            PB.Value = i - 1
            ' Each raw trace holds SampleCount + 4 singles of 4 bytes, and FileGet positions start at
            ' 1; with SampleCount = 512 a trace takes 2064 bytes, so trace 2 starts at byte 2065.
            indiceraw = ((i - 1) * ((EncoderState.SampleCount + 4) * 4)) + 1
            'Represents the byte position where you want to retrieve data.
            'The data conversion will handle the SEGY

            If (indiceraw + ((EncoderState.SampleCount + 4) * 4)) - 1 > LOF(riftemp) Then
                ' When a full trace would run past the end of the file, the buffer is shrunk to
                ' the singles that remain, so FileGet reads only what is left.
                startbyte = (LOF(riftemp) - indiceraw) / 4 - 1
                ReDim ValoreSc32(startbyte)
            End If


            'If it is the last trace of the file RAW will be recalculated start byte
            'in order to read the lines that are still in the file.
            FileGet(riftemp, ValoreSc32, indiceraw)
            If UBound(ValoreSc32) < TraceUpperIndex Then ReDim Preserve ValoreSc32(TraceUpperIndex)
            'Get the track you want to correct


            'Convert the data according to the bit of the oscilloscope
            If EncoderState.SampleBitDepth = 32 Then

                Dim Maxampl As Single
                Dim ValoreSc As Long
                ' A sample equal to AmplitudeMax maps to 32767; with AmplitudeMax = 2.0, a sample of 1.0
                ' becomes about 16384.
                Maxampl = EncoderState.AmplitudeMax / 32767

                'Check that a value is reached Maxampl 32767 (32767)
                'in order to normalize the trace that will be written
                For indicecur = 1 To EncoderState.SampleCount - 1

                    ValoreSc = ValoreSc32(indicecur) / Maxampl
                    ' Clamping to ±32767 keeps the value inside Int16 range, so -32768 is never
                    ' written.
                    If ValoreSc > 32767 Then ValoreSc = 32767
                    If ValoreSc < -32767 Then ValoreSc = -32767
                    ValoreSc16(indicecur) = ValoreSc
                Next

            End If

            If EncoderState.SampleBitDepth = 16 Then
                Dim ValoreSc As Long
                For indicecur = 1 To EncoderState.SampleCount

                    ' 16-bit samples are copied unscaled and only clamped.
                    ValoreSc = ValoreSc32(indicecur)
                    If ValoreSc > 32767 Then ValoreSc = 32767
                    If ValoreSc < -32767 Then ValoreSc = -32767


                    ValoreSc16(indicecur) = ValoreSc

                Next

            End If

            If EncoderState.SampleBitDepth = 8 Then

                Dim ValoreSc As Long

                For indicecur = 1 To EncoderState.SampleCount - 1

                    ' 8-bit samples are scaled from ±127 to ±32767; a sample of 64 becomes about
                    ' 16512.
                    ValoreSc = ValoreSc32(indicecur) * 32767 / 127
                    If ValoreSc > 32767 Then ValoreSc = 32767
                    If ValoreSc < -32767 Then ValoreSc = -32767
                    ValoreSc16(indicecur) = ValoreSc
                Next

            End If

            'SEGY
            indiceraw = (i - 1) * (EncoderState.SampleCount * 2) + 1
            ' Output traces hold SampleCount two-byte samples from byte 1; with SampleCount = 512, trace 2
            ' starts at byte 1025.
            FilePut(rifSEGY, ValoreSc16, indiceraw)
            indicetrace = indicetrace + EncoderState.SampleCount
            'The value is written
        Next
        Finally
        FileClose(rifSEGY)
        FileClose(riftemp)
        End Try

        PB.Visible = False
        ' DialogResult is set before Close so the caller of ShowDialog sees OK.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub SaveAsDat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblFileName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Dim ci As CultureInfo = New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = ci

    End Sub


End Class
End Namespace
