' Exports trace positions through one of two report writers, CreateReport_txt or CreateReport_csv,
' chosen by the format combo. Index 2 either writes text from data already loaded (when the combo
' text matches one string entry) or validates the header of the file named in Description and
' writes CSV. Any other index first reads X, Y and time for each trace from WorkFilePath into
' shared arrays on AppSettings3 and SignalBuffers; then index 0 saves text and index 1 saves CSV.
' Every save path runs the same sequence: pick a path, confirm and delete an existing file, set
' _outputPath and ReportFormat, then call the writer.
Imports System.Math

Namespace PelmeLin
Partial Public Class GPSPos
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Index 2 writes from data already loaded, or from the file named in Description. Indices 0
    ''' and 1 first read positions from WorkFilePath and then write text or CSV.
    ''' </summary>
    Private Sub ExportSelectedFormat(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Index 2 skips the reading pass below, so this method leaves GridXValues, GridYValues,
        ' TimeValues and SegmentStarts as they already are.
        If FormatComboBox.SelectedIndex = 2 Then
            ' When IsInvalid is True nothing is exported and no message is shown.
            If App.BinaryDataLoader.IsInvalid = False Then
                ' The branch depends on the visible combo text matching a decoded string, not on
                ' the index alone.
                If FormatComboBox.Text = App.StringTable.DecodeString(27234) Then

                    SaveDialog.Filter = App.StringTable.DecodeString(28842)
                    If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If SaveDialog.FileName <> "" Then
                            ' Each status text is shown through Show2 and its Value2 is captured
                            ' before the next one is set. The two captured texts form the prompt,
                            ' joined by a third string. Cancel leaves the method with nothing
                            ' written; OK deletes the existing file before the writer runs.
                            If System.IO.File.Exists(SaveDialog.FileName) = True Then
                                App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
                                App.StatusMessages.Show2()
                                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                                App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
                                App.StatusMessages.Show2()
                                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                                If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(15399) & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, App.StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                                    Kill(SaveDialog.FileName)
                                Else
                                    Exit Sub
                                End If
                            End If
                            ' The report methods take no arguments, so the path and ReportFormat are
                            ' assigned just before each call. Only format 0 sets ReportFormat to 0.
                            _outputPath = SaveDialog.FileName
                            App.Globals.ReportFormat = 1
                            CreateReport_txt()
                        End If
                    End If
                Else
                    ' Cancel here ends the method quietly without exporting.
                    If MsgBox(App.StringTable.DecodeString(28883), MsgBoxStyle.OkCancel, App.StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                        If Not System.IO.File.Exists(App.AppSettings3.Description) Then
                            ' A missing Description file only produces this warning; result is not
                            ' used and no export follows.
                            Dim result As MsgBoxResult = MsgBox(App.StringTable.DecodeString(28996), MsgBoxStyle.Exclamation, App.StringTable.DecodeString(4922))
                        Else
                            Cursor = Cursors.WaitCursor
                            ' This code examines no value from this call; the save dialog opens
                            ' next regardless.
                            App.BinaryDataLoader.ValidateHeader(App.AppSettings3.Description)
                            Cursor = Cursors.Arrow
                            SaveDialog.Filter = App.StringTable.DecodeString(29057)
                            If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If SaveDialog.FileName <> "" Then
                                    If System.IO.File.Exists(SaveDialog.FileName) = True Then
                                        App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
                                        App.StatusMessages.Show2()
                                        App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                                        App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
                                        App.StatusMessages.Show2()
                                        App.StatusMessages.LastMessage = App.StatusMessages.Value2
                                        If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(15399) & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, App.StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                                            Kill(SaveDialog.FileName)
                                        Else
                                            Exit Sub
                                        End If
                                    End If
                                    _outputPath = SaveDialog.FileName
                                    ' CSV from index 2 uses ReportFormat 1, the same value index 1
                                    ' uses.
                                    App.Globals.ReportFormat = 1
                                    CreateReport_csv()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ProgressBar.Minimum = 0
            ' The range 0 to TotalTraceCount - 1 matches the loop's indices. Because the loop
            ' starts at 1, the bar is first set to 1.
            ProgressBar.Maximum = App.Globals.TotalTraceCount - 1
            ProgressBar.Visible = True
            Dim f = FreeFile()
            ' Binary mode lets FileGet read at any byte position given below.
            FileOpen(f, App.Globals.WorkFilePath, OpenMode.Binary)


            ' VB array bounds are inclusive, so these hold TotalTraceCount + 1 entries (0 to TotalTraceCount). The
            ' loop fills only 1 to TotalTraceCount - 1, so entries 0 and TotalTraceCount stay 0.
            App.AppSettings3.GridXValues = New Double(App.Globals.TotalTraceCount) {}
            App.AppSettings3.GridYValues = New Double(App.Globals.TotalTraceCount) {}
            App.SignalBuffers.SegmentStarts = New Long(App.Globals.TotalTraceCount) {}
            App.AppSettings3.TimeValues = New Double(App.Globals.TotalTraceCount) {}

            ' Because x is Single, each FileGet reads exactly four bytes, matching the field size
            ' in the offset arithmetic. Each value is widened to Double when stored.
            Dim x As Single

            For i As Long = 1 To App.Globals.TotalTraceCount - 1
                ' Lets the form repaint the progress bar and process messages during a long read.
                Application.DoEvents()
                ' Each trace record is (SampleCount + 4) * 4 bytes: SampleCount four-byte fields, then four
                ' more. X sits in the field after the first SampleCount fields, Y in the next and time
                ' in the one after. FileGet positions are 1-based, hence the + 1. For example,
                ' SampleCount = 512 and i = 3 give a record of 2064 bytes and X at 3 * 2064 + 1 + 2048
                ' = 8241, with Y at 8245 and time at 8249.
                Dim loc = i * ((App.Globals.SampleCount + 4) * 4) + 1 + App.Globals.SampleCount * 4
                ProgressBar.Value = i
                ' A record is read only if it ends within the file. With SampleCount = 512 and i =
                ' 3, this needs LOF of at least 4 * 2064 = 8256 bytes. In a shorter file the
                ' remaining entries keep their zeros, SegmentStarts included.
                If (i + 1) * ((App.Globals.SampleCount + 4) * 4) <= LOF(f) Then
                    FileGet(f, x, loc)
                    App.AppSettings3.GridXValues(i) = x

                    ' Y lies one four-byte field past X, at 8245 in the worked example above.
                    loc = i * ((App.Globals.SampleCount + 4) * 4) + 1 + (App.Globals.SampleCount + 1) * 4
                    FileGet(f, x, loc)
                    App.AppSettings3.GridYValues(i) = x

                    ' Time lies two fields past X, at 8249 in the same example.
                    loc = i * ((App.Globals.SampleCount + 4) * 4) + 1 + (App.Globals.SampleCount + 2) * 4
                    FileGet(f, x, loc)
                    App.AppSettings3.TimeValues(i) = x

                    ' The flag is 1 only when both X and Y are nonzero; a trace with either
                    ' coordinate exactly zero stays 0.
                    App.SignalBuffers.SegmentStarts(i) = 0
                    If (App.AppSettings3.GridXValues(i) <> 0) And (App.AppSettings3.GridYValues(i) <> 0) Then App.SignalBuffers.SegmentStarts(i) = 1
                End If
            Next

            ProgressBar.Visible = False
            ' The work file is closed before any save dialog opens, so it is not held open while
            ' the user picks a path.
            FileClose(f)

            ' Only indices 0 and 1 go on to save; any other index reaching this point has only
            ' refreshed the arrays.
            If FormatComboBox.SelectedIndex = 0 Then
                SaveDialog.Filter = App.StringTable.DecodeString(29098)
                If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If SaveDialog.FileName <> "" Then
                        If System.IO.File.Exists(SaveDialog.FileName) = True Then
                            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
                            App.StatusMessages.Show2()
                            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
                            App.StatusMessages.Show2()
                            App.StatusMessages.LastMessage = App.StatusMessages.Value2
                            If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(15399) & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, App.StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                                Kill(SaveDialog.FileName)
                            Else
                                Exit Sub
                            End If
                        End If
                        _outputPath = SaveDialog.FileName
                        ' ReportFormat 0 is set only here, so CreateReport_txt from index 2 gets 1
                        ' instead.
                        App.Globals.ReportFormat = 0
                        CreateReport_txt()
                    End If
                End If
            End If

            If FormatComboBox.SelectedIndex = 1 Then
                SaveDialog.Filter = App.StringTable.DecodeString(29057)
                If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If SaveDialog.FileName <> "" Then
                        If System.IO.File.Exists(SaveDialog.FileName) = True Then
                            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
                            App.StatusMessages.Show2()
                            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
                            App.StatusMessages.Show2()
                            App.StatusMessages.LastMessage = App.StatusMessages.Value2
                            If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(15399) & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, App.StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                                Kill(SaveDialog.FileName)
                            Else
                                Exit Sub
                            End If
                        End If
                        ' Path and format are assigned just before the call, as in the other
                        ' branches, because CreateReport_csv takes no arguments.
                        _outputPath = SaveDialog.FileName
                        App.Globals.ReportFormat = 1
                        CreateReport_csv()
                    End If
                End If
            End If
        End If
    End Sub

End Class
End Namespace
