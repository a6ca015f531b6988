' Appends the current scan's settings from EncoderState as one new row across seven parallel list
' boxes on the main form, keeping them the same length and index-aligned. UrLabel holds the number
' of the current row, and SignalBuffers.ChannelIndex is set from it after each append. When the
' current row is earlier than the last one, the later rows are dropped and their files deleted
' first. When the lists already exceed the channel capacity, the oldest row's file is deleted and
' the rows shift down before the append.
Imports PelmeLin

Namespace App
Module ScanListUpdater
    Public Sub UpdateScanLists()
        ' Any failing statement is skipped and execution resumes at the next one, so a bad index
        ' or file deletion doesn't stop the remaining list updates.
        On Error Resume Next
        ' Nothing happens unless ActiveScanForm is a MainForm.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim mdimain As MainForm
            mdimain = EncoderState.ActiveScanForm
            Dim c, i As Short, j As Long

            c = mdimain.lstPath.Items.Count
            ' This is the plain append case, where there is room left and the current row is the
            ' last one. For example, with ChannelCount 5, three rows and UrLabel "2", a fourth row
            ' is added, UrLabel becomes "3" and ChannelIndex becomes 3.
            If c <= SignalBuffers.ChannelCount - 1 Then
                If Val(mdimain.UrLabel.Text) = c - 1 Then
                    mdimain.lstPath.Items.Add(EncoderState.Text59)
                    mdimain.lstSampl.Items.Add(EncoderState.SampleCount)
                    mdimain.ScaleMarkerList.Items.Add(EncoderState.ScansPerMeter)
                    mdimain.lstRange.Items.Add(EncoderState.TimeRangeNs)
                    mdimain.lstScansB.Items.Add(EncoderState.Long16)
                    mdimain.SpectraList.Items.Add(EncoderState.TotalTraceCount)
                    mdimain.lstEnd.Items.Add(EncoderState.Int04)

                    ' With a String operand, + converts the text to a number and adds, so "3"
                    ' becomes 4, not "31".
                    mdimain.UrLabel.Text = mdimain.UrLabel.Text + 1
                    SignalBuffers.ChannelIndex = CType(mdimain.UrLabel.Text, Short)

                    Exit Sub
                End If
            End If

            ' The current row is behind the last one, so every row after it is discarded before
            ' the new row is appended. With five rows and UrLabel "1", rows 4, 3 and 2 are
            ' removed, leaving two, and the new row makes three with UrLabel "2".
            If Val(mdimain.UrLabel.Text) < c - 1 Then

                i = Val(mdimain.UrLabel.Text)

                ' Removing from the highest index down keeps the lower indexes unchanged while the
                ' loop runs.
                For j = mdimain.lstPath.Items.Count - 1 To i + 1 Step -1
                    If My.Computer.FileSystem.FileExists(mdimain.lstPath.Items(CType(j, Integer))) Then
                        Kill(mdimain.lstPath.Items(CType(j, Integer)))
                    End If
                    mdimain.lstPath.Items.RemoveAt(CType(j, Integer))
                    mdimain.lstPath.EndUpdate()
                    mdimain.lstSampl.Items.RemoveAt(CType(j, Integer))
                    mdimain.lstSampl.EndUpdate()
                    mdimain.ScaleMarkerList.Items.RemoveAt(CType(j, Integer))
                    mdimain.ScaleMarkerList.EndUpdate()
                    mdimain.lstRange.Items.RemoveAt(CType(j, Integer))
                    mdimain.lstRange.EndUpdate()
                    mdimain.lstScansB.Items.RemoveAt(CType(j, Integer))
                    mdimain.lstScansB.EndUpdate()
                    mdimain.SpectraList.Items.RemoveAt(CType(j, Integer))
                    mdimain.SpectraList.EndUpdate()
                    mdimain.lstEnd.Items.RemoveAt(CType(j, Integer))
                    mdimain.lstEnd.EndUpdate()
                Next

                mdimain.lstPath.Items.Add(EncoderState.Text59)
                mdimain.lstSampl.Items.Add(EncoderState.SampleCount)
                mdimain.ScaleMarkerList.Items.Add(EncoderState.ScansPerMeter)
                mdimain.lstRange.Items.Add(EncoderState.TimeRangeNs)
                mdimain.lstScansB.Items.Add(EncoderState.Long16)
                mdimain.SpectraList.Items.Add(EncoderState.TotalTraceCount)
                mdimain.lstEnd.Items.Add(EncoderState.Int04)
                mdimain.UrLabel.Text = mdimain.UrLabel.Text + 1
                SignalBuffers.ChannelIndex = CType(mdimain.UrLabel.Text, Short)

                c = mdimain.lstPath.Items.Count
            Else
                ' The lists hold more rows than the channel capacity, so the oldest row's file is
                ' deleted and its entries are overwritten by shifting the rows down one place. The
                ' row at index ChannelCount - 1 is then removed.
                If c > SignalBuffers.ChannelCount - 1 Then
                    Dim spksav As Short
                    spksav = SignalBuffers.ChannelCount - 1

                    i = mdimain.lstPath.Items.Count

                    If My.Computer.FileSystem.FileExists(mdimain.lstPath.Items(0)) Then
                        Kill(mdimain.lstPath.Items(0))
                    End If

                    For j = 0 To i - 1
                        mdimain.lstPath.Items(j) = mdimain.lstPath.Items(j + 1)
                        mdimain.lstSampl.Items(j) = mdimain.lstSampl.Items(j + 1)
                        mdimain.ScaleMarkerList.Items(j) = mdimain.ScaleMarkerList.Items(j + 1)
                        mdimain.lstRange.Items(j) = mdimain.lstRange.Items(j + 1)
                        mdimain.lstScansB.Items(j) = mdimain.lstScansB.Items(j + 1)
                        mdimain.SpectraList.Items(j) = mdimain.SpectraList.Items(j + 1)
                        mdimain.lstEnd.Items(j) = mdimain.lstEnd.Items(j + 1)
                    Next

                    mdimain.lstPath.Items.RemoveAt(spksav)
                    mdimain.lstPath.EndUpdate()
                    mdimain.lstSampl.Items.RemoveAt(spksav)
                    mdimain.lstSampl.EndUpdate()
                    mdimain.ScaleMarkerList.Items.RemoveAt(spksav)
                    mdimain.ScaleMarkerList.EndUpdate()
                    mdimain.lstRange.Items.RemoveAt(spksav)
                    mdimain.lstRange.EndUpdate()
                    mdimain.lstScansB.Items.RemoveAt(spksav)
                    mdimain.lstScansB.EndUpdate()
                    mdimain.SpectraList.Items.RemoveAt(spksav)
                    mdimain.SpectraList.EndUpdate()
                    mdimain.lstEnd.Items.RemoveAt(spksav)
                    mdimain.lstEnd.EndUpdate()

                    ' UrLabel and ChannelIndex stay unchanged here, and the end column takes
                    ' lblEnd's text instead of EncoderState.Int04.
                    mdimain.lstPath.Items.Add(EncoderState.Text59)
                    mdimain.lstSampl.Items.Add(EncoderState.SampleCount)
                    mdimain.ScaleMarkerList.Items.Add(EncoderState.ScansPerMeter)
                    mdimain.lstRange.Items.Add(EncoderState.TimeRangeNs)
                    mdimain.lstScansB.Items.Add(EncoderState.Long16)
                    mdimain.SpectraList.Items.Add(EncoderState.TotalTraceCount)
                    mdimain.lstEnd.Items.Add(mdimain.lblEnd.Text)
                End If

            End If
        End If
    End Sub
End Module
End Namespace
