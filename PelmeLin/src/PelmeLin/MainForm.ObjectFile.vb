' Keeps a list of objects in a text file at Globals.FileName and mirrors it in Globals.Grid, with
' one row per line. SaveLastText appends a row, SaveNewValues rewrites the whole file without the
' row at Globals.TabStop, and SaveObjChanges moves that row to the end. Each of them then calls
' ReadOjectsFromFile so that the grid follows the file. Globals.ReadStatus is the row count and
' sets the grid's size, so it must be updated before the reload. The remaining handlers reset
' cursor and marker state and rebuild the trace view when the scrollbar moves.
Imports System.Math
Imports System.IO
Imports System.Threading
Imports System.Threading.Thread
Imports Infragistics.Win
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports App


Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub NothingSelected()
        Globals.IsPrinting = False
        picWattefall.Refresh()
    End Sub

    Private Sub ResetLabelsOnScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HSTrace.Scroll
        ' Negative Left values move both cursor labels off the visible area. Clearing the indices
        ' and placed flags means both cursors must be placed again after a scroll.
        labCur1.Left = -200
        labCur1.Text = ""
        labCur2.Text = ""
        labCur2.Left = -400
        _selectedIndex = 0
        _cursor2Index = 0
        _cursor1Placed = False
        _cursor2Placed = False
    End Sub

    Private Sub ShowPanelWidths(sender As Object, ByVal e As System.EventArgs)
        MsgBox(CStr(SplitContainer1.Panel1.Width) + StringTable.DecodeString(3773) + CStr(SplitContainer1.Panel2.Width))
    End Sub

    Private Sub ResetAscanOffset(sender As Object, ByVal e As System.EventArgs) Handles picAscan.MouseLeave
        ' At -20 the marker's x position lies left of the picture, so the repaint shows no marker.
        _markerX = -20
        picAscan.Refresh()
    End Sub

    Private Sub picPalVert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPalVert.Click

    End Sub

    Private Sub StartTraceCapture(ByVal sender As Object, ByVal e As System.EventArgs) Handles HSTrace.ValueChanged
        ' The scrollbar only drives the trace view in display mode 2.
        If _displayMode <> 2 Then Return
        EncoderState.Flag22 = False

        _tempFilePath = lblTempF.Text
        Dim CashFilName As Long = _sampleCount
        ' The offset is the window size plus the scroll position. For example, a window of 500 at
        ' scroll value 120 gives 620.
        EncoderState.Long17 = _windowSize + HSTrace.Value
        _ascanDirty = HSTrace.Value
        My.Forms.MDIParent1.lblCurTrace.Text = _captionSecond & StringTable.DecodeString(3773) & _ascanDirty
        ReDim EncoderState.Factors03(CashFilName)
        ' Both draw positions go back to 0 so the B-scan array is rebuilt and drawn from its
        ' start.
        DrawState.LastPosToDraw = 0
        DrawState.LastPosToDrawPrew = 0
        CreatBscan_Array()

        picAscan.Refresh()

        RuntimeOptions.Anchor = -100
        lblPlayBack.Text = CStr(0)
        My.Forms.MDIParent1.txtM.Focus()
    End Sub

    Private Sub ShowArrowCursor(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Arrow
        Cursor.Show()
    End Sub

    Public Sub SaveLastText()
        ' Only a non-empty pending text is written as a row.
        If txtStringD.Text <> "" Then
            ' This makes the column count at least the number of header labels, so the reloaded
            ' grid has room for every field of the new row.
            If Globals.ColumnCount < UBound(Globals.HeaderLabels, 1) + 1 Then Globals.ColumnCount = UBound(Globals.HeaderLabels, 1) + 1
            ' Field 10 holds the row's sequence number, which is the current row count.
            Globals.HeaderLabels(10) = Globals.ReadStatus
            ' Any occurrence of the field separator in field 17 is replaced, so that field cannot
            ' split into extra fields when the line is written.
            If Globals.HeaderLabels(17).Contains(StringTable.DecodeString(6080)) Then Globals.HeaderLabels(17) = Globals.HeaderLabels(17).Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
            Dim outputNotGeoStr As String = Nothing 'for marker 
            For i As Int16 = 0 To UBound(Globals.HeaderLabels, 1)
                ' Labels equal to the excluded value are left out of the line entirely.
                If Globals.HeaderLabels(i) <> StringTable.DecodeString(78112) Then outputNotGeoStr = outputNotGeoStr & Globals.HeaderLabels(i) & StringTable.DecodeString(6080)
            Next
            outputNotGeoStr = outputNotGeoStr & StringTable.DecodeString(22142)
            Dim file As IO.StreamWriter
            ' Append mode adds the row after the existing lines.
            file = New IO.StreamWriter(Globals.FileName, True)
            file.WriteLine(outputNotGeoStr)


            file.Close()


            tmrString.Enabled = False
            DrawState.StringTimeMark = Nothing
            ' The count is raised before the reload so the grid gets one more row. With 3 rows,
            ' the new line gets number 3, ReadStatus becomes 4 and the grid has upper bound 4.
            Globals.ReadStatus = Globals.ReadStatus + 1
            ReadOjectsFromFile()

            txtStringD.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Fills Globals.Grid from the object file, one row per non-blank line and one cell per
    ''' comma-separated field. On Error Resume Next means that lines or fields beyond the grid
    ''' bounds are dropped silently instead of raising; the file must exist (MainForm's Load makes it).
    ''' </summary>
    Public Sub ReadOjectsFromFile()
        On Error Resume Next
        Globals.InputReader = New StreamReader(Globals.FileName)
        Dim i As Integer
        Dim extLines As String
        Dim ArrLns() As String
        i = 0

        ' ReDim discards the previous contents. Both bounds are upper limits, so the grid has
        ' ReadStatus+1 rows and ColumnCount+1 columns.
        ReDim Globals.Grid(Globals.ReadStatus, Globals.ColumnCount)

        While Globals.InputReader.Peek <> -1
            extLines = Globals.InputReader.ReadLine

            If Not extLines = Nothing Then

                ArrLns = extLines.Split(",")
                For nl As Integer = 0 To UBound(ArrLns)
                    Globals.Grid(i, nl) = ArrLns(nl)

                Next
                i = i + 1
            End If
        End While
        Globals.InputReader.Close()
    End Sub

    Private Sub HandleIdleEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleWaterfallDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picWattefall.MouseDoubleClick
        If DrawState.IsDrawingMode Then
            ' In mode 4 a double-click commits the typed text as a new row.
            If DrawState.DrawMode = 4 Then
                SaveLastText()
                tmrString.Enabled = False
            End If
            If DrawState.DrawMode = 7 Then
                ' In mode 7, and only when there are no unsaved changes, the three values are
                ' reset to -1 and the picture is repainted.
                If Not Globals.IsDirty Then
                    Globals.RecordCount = -1
                    Globals.IsPrinting = False
                    Globals.FontSize = -1
                    Globals.LineSpacing = -1
                    picWattefall.Refresh()
                End If
            End If
        End If
    End Sub

    Public Sub SaveNewValues()
        Dim jjj As Int16
        Dim tNumberM As Int16
        Dim i As Int16
        Globals.IsInitialized = True
        ' Deleting and recreating the file leaves it empty, so the loop below writes the complete
        ' contents.
        IO.File.Delete(Globals.FileName)
        IO.File.Create(Globals.FileName).Dispose()

        Dim file As StreamWriter
        Dim tNumber As Int16 = 0

        Dim outputNotGeoStr As String = Nothing 'for marker 


        file = New StreamWriter(Globals.FileName, True)

        For jjj = 0 To Globals.ReadStatus - 1
            ' The selected row is skipped, which removes it from the file.
            If jjj <> Globals.TabStop Then
                outputNotGeoStr = Nothing
                For tNumberM = 0 To Globals.ColumnCount
                    If tNumberM = 10 Then
                        ' Field 10 is renumbered with consecutive values so the numbers have no
                        ' gap. With 4 rows and TabStop 1, rows 0, 2 and 3 are written with numbers
                        ' 0, 1 and 2.
                        Globals.Grid(jjj, tNumberM) = tNumber
                    End If
                    outputNotGeoStr = outputNotGeoStr & Globals.Grid(jjj, tNumberM) & StringTable.DecodeString(6080)
                Next
                tNumber = tNumber + 1
                outputNotGeoStr = outputNotGeoStr & StringTable.DecodeString(22142)
                file.WriteLine(outputNotGeoStr)
            End If
        Next


        If Not Globals.IsSaved Then
            outputNotGeoStr = Nothing
            ' The footer row records how many rows were written before it.
            Globals.FooterLabels(10) = tNumber
            For i = 0 To UBound(Globals.FooterLabels, 1)
                outputNotGeoStr = outputNotGeoStr & Globals.FooterLabels(i) & StringTable.DecodeString(6080)
            Next
            outputNotGeoStr = outputNotGeoStr & StringTable.DecodeString(22142)
            file.WriteLine(outputNotGeoStr)
        End If

        file.Close()

        If Globals.IsSaved Then
            Globals.IsSaved = False
            ' The count is reduced by one for the skipped row, but never below 0.
            Globals.ReadStatus = Globals.ReadStatus - 1

            If Globals.ReadStatus < 0 Then Globals.ReadStatus = 0
        End If
        ReadOjectsFromFile()
        Me.Cursor = Cursors.WaitCursor
        Sleep(100)
        Globals.FontSize = -1
        ' A TabStop of -1 clears the row selection once the grid has been reloaded.
        Globals.TabStop = -1
        Globals.IsInitialized = False
        txtStringD.Text = ""
        DrawState.TimeMark = Nothing
        Globals.IsPrinting = False
        picWattefall.Refresh()
        Me.Cursor = Cursors.Default

    End Sub

    Public Sub SaveObjChanges()
        Dim jjj As Integer
        Globals.IsInitialized = True
#Region "delete line"
        Dim LinesListDuto As New List(Of String)
        Globals.IsPrinting = False
        LinesListDuto.AddRange(IO.File.ReadAllLines(Globals.FileName))
        ' TabStop must be a valid line index, or RemoveAt throws. The grid is not reloaded until
        ' the end, so it still holds the removed row for the rebuild below.
        LinesListDuto.RemoveAt(Globals.TabStop)
        IO.File.WriteAllLines(Globals.FileName, LinesListDuto.ToArray)

#End Region
        Dim outputNotGeoStr As String = Nothing 'for marker 


        For jjj = 0 To Globals.ColumnCount
            ' Fields are joined until a cell equal to the line terminator is found, so the rebuilt
            ' line stops where the stored row ended.
            If Globals.Grid(Globals.TabStop, jjj) <> StringTable.DecodeString(22142) Then
                outputNotGeoStr = outputNotGeoStr & Globals.Grid(Globals.TabStop, jjj) & StringTable.DecodeString(6080)
            Else
                Exit For
            End If
        Next
        outputNotGeoStr = outputNotGeoStr & StringTable.DecodeString(22142)
        Dim file As StreamWriter
        ' Appending the rebuilt row moves the selected object to the end of the file.
        file = New StreamWriter(Globals.FileName, True)
        file.WriteLine(outputNotGeoStr)
        file.Close()

        ReadOjectsFromFile()
        Me.Cursor = Cursors.WaitCursor
        Sleep(100)
        Globals.FontSize = -1
        Globals.TabStop = -1
        Globals.IsInitialized = False
        txtStringD.Text = ""
        DrawState.TimeMark = Nothing
        picWattefall.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

End Class
End Namespace
