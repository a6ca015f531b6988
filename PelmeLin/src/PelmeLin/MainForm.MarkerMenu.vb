' Handles the waterfall's marker menu: deleting a marker, changing its type, leaving marker mode,
' and reloading language captions. The delete and change-type handlers probe the work file named
' in lblTempF. They read the first Single of the records near SignalBuffers.StartSample and treat
' a value equal to plus or minus AmplitudeMax as a marker. They use PlotSettings.ElapsedTicks as
' the shared record index and pass a match to MarkersTools. ChangeLanguage picks a language file
' and hands off to GetCaptions, which reads caption strings through StatusMessages one key at a
' time.
Imports System.Math
Imports System.IO
Imports QlmLicenseLib
Imports MathematicsControl
Imports System.Drawing.Drawing2D
Imports App


Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Form variable"

#End Region

    ''' <summary>
    ''' Looks for a marker value (AmplitudeMax or its negative) in the records next to StartSample and
    ''' deletes markers on the first match. Records are tried in this order: StartSample - 1, - 2, -
    ''' 3, then StartSample and StartSample + 1. If none match, nothing is deleted.
    ''' </summary>
    Private Sub ScanTempFileForMarkers(sender As Object, e As EventArgs) Handles DeleteMarkerToolStripMenuItem.Click

        ' The path is re-read from lblTempF on every click, so the probes use whichever file that
        ' label names at that moment; ProcessTempFileValues does the same.
        EncoderState.WorkFilePath = lblTempF.Text
        ' A runtime error anywhere below, such as a failing FileOpen or a read past the end of the
        ' file, jumps to label 1. That closes fileNo and ends the sub without deleting anything.
        On Error GoTo 1

        ' ElapsedTicks is reused as the record index for every probe, so after this sub it holds
        ' the index of the matching record or the last one tried. With StartSample = 0 this is -1
        ' and the first probe is skipped.
        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 1

        Dim Temp2 As Single
        ' Each probe opens the file under a fresh FreeFile number and closes it straight after its
        ' single read, so only one handle from this sub is open at a time.
        Dim fileNo As Integer = FreeFile()
        Dim iPos As Long
        If PlotSettings.ElapsedTicks >= 0 Then
        FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

        ' Each record is (SampleCount + 4) four-byte Singles, and FileGet positions start at 1. With
        ' SampleCount = 512 a record is 516 * 4 = 2064 bytes, so record 10 starts at byte 10 * 2064 + 1
        ' = 20641. Only the first Single of the record is read and compared.
        iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
        FileGet(fileNo, Temp2, (iPos))
        FileClose(fileNo)


        ' The comparison is exact equality, so a stored value that differs from AmplitudeMax in
        ' any digit is not taken as a marker.
        If Temp2 = EncoderState.AmplitudeMax Then
            My.Forms.MarkersTools.DeleteMarkers()
            Exit Sub
        End If

        If Temp2 = EncoderState.AmplitudeMax * -1 Then
            My.Forms.MarkersTools.DeleteMarkers()
            Exit Sub
        End If
        End If

        ' Only these lower offsets are guarded with > 0, so record 0 is never read for them. The
        ' first check above is guarded with >= 0 instead.
        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 2
        If PlotSettings.ElapsedTicks > 0 Then

            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                My.Forms.MarkersTools.DeleteMarkers()
                ' From this probe on, a match also resets the cursor to Default before leaving;
                ' the first probe's match does not.
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 3
        If PlotSettings.ElapsedTicks > 0 Then

            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)
            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If
        ' StartSample itself is probed only after the three earlier records, so a marker one to
        ' three records back wins over one at StartSample. With StartSample = 5 the records are
        ' tried as 4, 3, 2, 5, 6.
        PlotSettings.ElapsedTicks = SignalBuffers.StartSample
        ' Forward reads stop below TotalTraceCount, so no record at or past that index is read.
        If PlotSettings.ElapsedTicks < EncoderState.TotalTraceCount Then
            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        PlotSettings.ElapsedTicks = SignalBuffers.StartSample + 1

        ' With TotalTraceCount = 100 and StartSample = 99, record 99 is probed above but record
        ' 100 is skipped here.
        If PlotSettings.ElapsedTicks < EncoderState.TotalTraceCount Then
            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                My.Forms.MarkersTools.DeleteMarkers()
                Me.Cursor = Cursors.Default

                Exit Sub
            End If
        End If
1:
        ' Reached both from the error jump and by falling through when no probe matched. The error
        ' path is the one where fileNo can still be open.
        FileClose(fileNo)
    End Sub

    ''' <summary>
    ''' Probes the same records in the same order as ScanTempFileForMarkers. On a match it sets
    ''' ZoomFactor and calls MarkersTools.ChangeType instead of deleting. There is no On Error here,
    ''' so a failing open or read is not caught in this sub.
    ''' </summary>
    Private Sub ProcessTempFileValues(sender As Object, e As EventArgs) Handles ChangeTypeToolStripMenuItem.Click

        EncoderState.WorkFilePath = lblTempF.Text


        Dim iPos As Long
        Dim Temp2 As Single

        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 1
        Dim fileNo As Integer = FreeFile()
        If PlotSettings.ElapsedTicks >= 0 Then
        FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

        iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1

        ' Finally closes the file even when FileGet throws, but the exception still leaves the
        ' sub. The later probes have no such guard.
        Try
            FileGet(fileNo, Temp2, (iPos))
        Finally
            FileClose(fileNo)
        End Try

        If Temp2 = EncoderState.AmplitudeMax Then
            ' ZoomFactor gets the sign opposite to the stored value, and it is set before
            ' ChangeType runs. A record holding AmplitudeMax gives -AmplitudeMax, and a record holding
            ' -AmplitudeMax gives AmplitudeMax.
            PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
            My.Forms.MarkersTools.ChangeType()

            Exit Sub
        End If

        If Temp2 = EncoderState.AmplitudeMax * -1 Then
            PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
            My.Forms.MarkersTools.ChangeType()
            Exit Sub
        End If
        End If

        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 2
        If PlotSettings.ElapsedTicks > 0 Then


            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
        End If

        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 3
        If PlotSettings.ElapsedTicks > 0 Then
            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
        End If

        ' As in the delete scan, StartSample is tried only after StartSample - 1, - 2 and - 3 have
        ' failed to match or were skipped.
        PlotSettings.ElapsedTicks = SignalBuffers.StartSample
        If PlotSettings.ElapsedTicks < EncoderState.TotalTraceCount Then
            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
        End If

        PlotSettings.ElapsedTicks = SignalBuffers.StartSample + 1

        If PlotSettings.ElapsedTicks < EncoderState.TotalTraceCount Then
            fileNo = FreeFile()
            FileOpen(fileNo, EncoderState.WorkFilePath, OpenMode.Binary)

            ' StartSample + 1 is the last probe. If it does not match either, the sub ends with
            ' ZoomFactor unchanged and ChangeType not called.
            iPos = PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(fileNo, Temp2, (iPos))
            FileClose(fileNo)
            If Temp2 = EncoderState.AmplitudeMax Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
            If Temp2 = EncoderState.AmplitudeMax * -1 Then
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
                My.Forms.MarkersTools.ChangeType()
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the marker label to a fixed string and detaches picWattefall's context menu, so
    ''' right-clicks no longer open the marker menu. The refresh repaints the waterfall.
    ''' </summary>
    Private Sub ResetWaterfallDisplay(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click

        lblInMarker.Text = StringTable.DecodeString(12172)
        picWattefall.ContextMenuStrip = Nothing
        picWattefall.Refresh()

    End Sub

    ''' <summary>
    ''' This handler and the two below are wired to label events but contain no statements.
    ''' </summary>
    Private Sub lblSma_Click(sender As Object, e As EventArgs) Handles lblSma.Click


    End Sub

    Private Sub lblSma_TextChanged(sender As Object, e As EventArgs) Handles lblSma.TextChanged


    End Sub

    Private Sub lblTempF_TextChanged(sender As Object, e As EventArgs) Handles lblTempF.TextChanged


    End Sub

    ''' <summary>
    ''' Sets LanguageFile from LanguageIndex, checks that the file exists, then reads captions from
    ''' it. ApplyLanguage runs twice: once inside GetCaptions and once at the end here.
    ''' </summary>
    Public Sub ChangeLanguage()

        ' Only LanguageIndex values 0 to 8 pick a file. Any other value leaves LanguageFile as it
        ' was, and that path still goes through the existence check below.
        If StatusMessages.LanguageIndex = 0 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49701)
        If StatusMessages.LanguageIndex = 1 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49744)
        If StatusMessages.LanguageIndex = 2 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49787)
        If StatusMessages.LanguageIndex = 3 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49830)
        If StatusMessages.LanguageIndex = 4 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49871)
        If StatusMessages.LanguageIndex = 5 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49914)
        If StatusMessages.LanguageIndex = 6 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49957)
        If StatusMessages.LanguageIndex = 7 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50000)
        If StatusMessages.LanguageIndex = 8 Then StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50043)
        ' A missing language file is reported, then the path falls back to the file used for
        ' LanguageIndex 0.
        If Not File.Exists(StatusMessages.LanguageFile) Then
            Dim r As MsgBoxResult = MsgBox(StringTable.DecodeString(78363))
            StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49701)
        End If
        ' GetCaptions runs after the existence check, so when the fallback was taken the captions
        ' come from the LanguageIndex 0 file.
        GetCaptions()
        StatusMessages.ApplyLanguage()
    End Sub
    ''' <summary>
    ''' Each caption is read by setting key and then calling LoadLanguage, which leaves its result
    ''' in iniValue. The value must be copied out before the next key is loaded, because the next
    ''' load overwrites it. ApplyLanguage runs after the second caption and before the axis label is
    ''' read.
    ''' </summary>
    Public Sub GetCaptions()
        StatusMessages.key = StringTable.DecodeString(36322)
        StatusMessages.LoadLanguage()
        _captionFirst = StatusMessages.iniValue


        StatusMessages.key = StringTable.DecodeString(10091)
        StatusMessages.LoadLanguage()
        _captionSecond = StatusMessages.iniValue
        StatusMessages.ApplyLanguage()


        StatusMessages.key = StringTable.DecodeString(65488)
        StatusMessages.LoadLanguage()
        _axisLabel = StatusMessages.iniValue

        ' Repaints the form and the split container so that anything drawn from the caption fields
        ' shows the newly loaded text.
        Me.Refresh()
        SplitContainer1.Refresh()

    End Sub

End Class
End Namespace
