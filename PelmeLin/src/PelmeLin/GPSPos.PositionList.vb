' Exports stored position samples by appending a text report to the file at _outputPath: a column
' header, one line per record with a nonzero value converted to northing and easting, then a
' timestamp line and a coordinate-type line. The report is then opened in Notepad. The two
' AppSettings3 ids choose one of three conversion paths. The GpsToolkit objects built before the
' loop are kept in fields that every record reuses, and the record loop sets _latitude and
' _longitude before it calls ComputeGridCoordinates.
Imports System.IO
Imports App

Namespace PelmeLin
    Partial Public Class GPSPos
        Inherits System.Windows.Forms.Form

        Private Sub ExportPositions()
            Dim MainFrm As MainForm
            ' GetGlobalSettings is called only when the active child is a MainForm; otherwise the
            ' AppSettings3 values are used as they stand.
            If TypeOf EncoderState.ActiveChild Is MainForm Then
                MainFrm = CType(EncoderState.ActiveChild, MainForm)
                MainFrm.GetGlobalSettings()
            End If
            Dim CalcGPS As GpsToolkit.GpsUtilities
            CalcGPS = CreateObject("GPSTOOLKIT.GPSUtilities")
            CalcGPS.RegistrationCode = "YOUR-REGISTRATION-CODE"
            If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                _projection = New GpsToolkit.GpsProjection
                _datumParameters = New GpsToolkit.GpsDatumParameters
                _datumParameters.LoadFromId(4326)
            Else
                _projection = New GpsToolkit.GpsProjection
                _gridParameters = New GpsToolkit.GpsGridParameters
                _secondGridParameters = New GpsToolkit.GpsGridParameters
                _gridParameters.LoadFromId(AppSettings3.DataIndexValue)
                _secondGridParameters.LoadFromId(AppSettings3.SampleCount)
            End If

            ' From here on, a runtime error stops the export and is reported, so a failed
            ' open or write does not go unnoticed.
            On Error GoTo ExportFailed
            Dim ln As String
            Dim strPath As String = _outputPath
            Dim rwFile As StreamWriter = Nothing
            ' AppendText adds to an existing file rather than replacing it, so repeated exports to
            ' the same path pile up in one file.
            rwFile = File.AppendText(strPath)
            Dim strData As String = Nothing
            ' The header widths match the record lines: a 6-wide first column, then 5 spaces and a
            ' 10-wide column, twice.
            ln = "WELL"
            ln = ln.PadRight(6)
            strData = ln
            ln = "X COORD."
            ln = ln.PadRight(10)
            strData = String.Concat(strData, Space(5), ln)
            ln = "Y COORD."
            ln = ln.PadRight(10)
            strData = String.Concat(strData, Space(5), ln)
            rwFile.WriteLine(strData)

            strData = "-------------------------------------"
            rwFile.WriteLine(strData)

            ProgressBar.Maximum = EncoderState.RecordCount
            ProgressBar.Minimum = 0
            ProgressBar.Value = 0

            Dim i As Long
            ' If either id is zero, no record lines are written, and the report holds only the
            ' header, the timestamp and an empty coordinate type.
            If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                ' Index i reads the same slot of PowerValues and PowerSamples; for example, a
                ' RecordCount of 10 visits records 1 through 8.
                For i = 1 To EncoderState.RecordCount - 2
                    ProgressBar.Value = i
                    ' A zero value is taken to mean no position, and that record is skipped.
                    If AppSettings3.PowerValues(i) <> 0.0# Then
                        ' For example, record 7 starts the line as 7" padded to 6 characters.
                        ln = i.ToString + """"
                        ln = ln.PadRight(6)
                        If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                            _projection.Latitude = AppSettings3.PowerValues(i)
                            _projection.Longitude = AppSettings3.PowerSamples(i)
                            _projection.ToUTM(_datumParameters)
                            _northing = _projection.Northing
                            _easting = _projection.Easting
                        ElseIf AppSettings3.DataIndexValue = 4121 And AppSettings3.SampleCount = 3021 Then
                            _latitude = AppSettings3.PowerValues(i)
                            _longitude = AppSettings3.PowerSamples(i)
                            ComputeGridCoordinates()
                        Else
                            _projection.Latitude = AppSettings3.PowerValues(i)
                            _projection.Longitude = AppSettings3.PowerSamples(i)
                            _projection.TransformGrid(_gridParameters, _secondGridParameters)
                            _northing = _projection.Northing
                            _easting = _projection.Easting
                        End If

                        _gridNameValue = CStr(_northing)
                        _eastingText = CStr(_easting)

                        ' PadRight only adds padding and never cuts, so a value longer than 10
                        ' characters widens its column.
                        _gridNameValue = _gridNameValue.PadRight(10)
                        ln = String.Concat(ln, Space(5), _gridNameValue, """")
                        _eastingText = _eastingText.PadRight(10)
                        ln = String.Concat(ln, Space(5), _eastingText)

                        strData = String.Concat(ln, """" & ",")
                        rwFile.WriteLine(strData)
                    End If
                Next
            End If
            Dim PrintDate As Date = Now
            strData = """" & CStr(PrintDate.ToShortDateString) & """" &
                    " " & """" & CStr(PrintDate.ToShortTimeString)
            rwFile.WriteLine(strData)

            If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                strData = "COORD. TYPE:,,,,," & """" & AppSettings3.FilePath
            Else
                strData = "COORD. TYPE:,,,,," & """" & """"
            End If
            rwFile.WriteLine(strData)
            rwFile.Flush()
            rwFile.Close()

            ' This resets the bar to empty once the file is closed.
            ProgressBar.Maximum = EncoderState.RecordCount
            ProgressBar.Minimum = 0
            ProgressBar.Value = 0

            ' The file is written; a viewer that cannot start is not reported as a failed write.
            On Error Resume Next
            ' The path is quoted so that a path with spaces reaches Notepad as one argument.
            Shell("notepad.exe " & """" & strPath & """", AppWinStyle.MaximizedFocus)
            Exit Sub
ExportFailed:
            ' Err.Description is read first, while it still holds this failure, and then the
            ' writer is disposed if it was opened.
            Dim errText As String = Err.Description
            If rwFile IsNot Nothing Then rwFile.Dispose()
            MsgBox("The export file could not be written: " & errText, MsgBoxStyle.Exclamation)
        End Sub

    End Class
End Namespace
