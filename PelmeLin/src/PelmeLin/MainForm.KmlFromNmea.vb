' Part of MainForm that resets a progress bar before redrawing the waterfall picture box, writes a
' line width into a grid cell, finds the first and last marker rows in a channel buffer, and
' exports a Google Earth KML text file from fixed-size NMEA records. The timer handler turns
' itself off, runs PrepareProgressBar, then hides the bar again. GETFirstMarker_LastMarker passes
' its results on only through RuntimeState.SampleStartTicks and SampleEndTicks. The export needs
' AppSettings3.IsReady and reads the file named by BinaryDataLoader.StatusText.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing unless lblDrawing shows the enabled-to-draw text. It then resets the bar to the
    ''' range 0 to _markerCount, sets CBintGraph and clears CBMessege, and refreshes picWattefall
    ''' only after both flags are set.
    ''' </summary>
    Private Sub PrepareProgressBar()
        Dim barValue As Long
        If lblDrawing.Text = CStr(langT(II_ENABLED_TO_DRAW)) Then
            MDIParent1.CallObject()
            MDIParent1.StartOutline()
            MDIParent1.PrBar.Maximum = _markerCount
            MDIParent1.PrBar.Minimum = 0
            MDIParent1.PrBar.Value = 0
            MDIParent1.PrBar.Visible = True
            MDIParent1.PrBar.Value = CInt(barValue)

            lblDrawing.Text = CStr(langT(II_ENABLED_TO_DRAW))
            CBintGraph = True
            CBMessege = False
            picWattefall.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Same bar reset and flag setting as PrepareProgressBar, but with no label check and no
    ''' CallObject or StartOutline calls.
    ''' </summary>
    Public Sub ReopenObjects()
        MDIParent1.PrBar.Maximum = _markerCount
        MDIParent1.PrBar.Minimum = 0
        MDIParent1.PrBar.Value = 0
        MDIParent1.PrBar.Visible = True

        CBintGraph = True
        CBMessege = False
        picWattefall.Refresh()
    End Sub

    Private Sub OnTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GTimer.Tick
        ' Disabled first, so the timer fires once per enable and the bar shows only while the work
        ' below runs.
        GTimer.Enabled = False
        PrepareProgressBar()
        MDIParent1.PrBar.Visible = False
    End Sub
    Public Sub GetWidth()
        Const R As Integer = 5

        ' Column 5 of the selected row TabStop holds the line width, rounded by CInt.
        Globals.Grid(TabStop, R) = CStr(CInt(DrawState.LineWidth))

    End Sub
    Public Sub GETFirstMarker_LastMarker()
        Dim idx, pos2, FirstMarker, LastMarker As Long

        FirstMarker = 0
        LastMarker = 0
        On Error Resume Next
        ' Each row takes _sampleCount + 4 elements, and only its first element is compared. For
        ' example, with _sampleCount 100, row 3 is read at index 312. FirstMarker is stored
        ' one-based (pos2 + 1).
        For pos2 = 0 To _sampleCount3 - 3

            ' When MarkerCount is 0, no row can match, so both results stay 0.
            If EncoderState.MarkerCount > 0 Then
                idx = pos2 * (_sampleCount + 4)
                If _channelValues(idx) = EncoderState.AmplitudeMax Then
                    If FirstMarker = 0 Then 'Modified 3.18.04
                        FirstMarker = pos2 + 1
                        Exit For
                    End If
                End If
            End If
        Next

        ' Scans backward from the same upper row and stores a zero-based index. A match at row 0
        ' gives the same 0 as no match.
        For pos2 = _sampleCount3 - 3 To 0 Step -1

            If EncoderState.MarkerCount > 0 Then
                idx = pos2 * (_sampleCount + 4)
                If _channelValues(idx) = EncoderState.AmplitudeMax Then
                    If LastMarker = 0 Then
                        LastMarker = pos2
                        Exit For
                    End If
                End If
            End If
        Next
        ' 0 in either value means that no marker was found in that direction.
        RuntimeState.SampleStartTicks = FirstMarker
        RuntimeState.SampleEndTicks = LastMarker
    End Sub
#Region "GE"
    Public Sub CreataGoogleEarthNMEA(ByVal path As String)
        '****This Procedure is for that user want to make GoogleEarth file*** 
        Dim nameplace As String
        'activating checking
        If AppSettings3.IsReady = False Then
            StatusMessages.StatusText = CStr(langT(II_CHECKING))
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)
            Exit Sub 'If Not Checked show the messege.
        End If

        Dim inc As Long

        Dim B0, B1, B2 As Short
        Dim hB0, hB1, hB2 As String

        ' Value is set once per record below, so TotalTraceCount must be at least the record count minus
        ' one, or the progress bar rejects the value.
        UserGoogle.ProgressIndicator.Maximum = EncoderState.TotalTraceCount
        UserGoogle.ProgressIndicator.Minimum = 0
        UserGoogle.ProgressIndicator.Value = 0
        UserGoogle.ProgressIndicator.Visible = True

        Dim TN As Integer
        TN = FreeFile()
        ' FileSize sets the bound of the record loop below.
        FileOpen(TN, BinaryDataLoader.StatusText, OpenMode.Binary, OpenAccess.Read)
        Dim FileSize As Long
        FileSize = LOF(TN)
        Dim cutstring As String
        ' FileGet with a string reads as many bytes as the string holds, so each read takes 96
        ' bytes of a 97-byte record.
        cutstring = Space(96)
        Dim HL As Integer = FreeFile()
        ' Append mode keeps any existing content, so exporting to an existing file adds a second
        ' document after it.
        FileOpen(HL, path, OpenMode.Append)

        nameplace = Label7.Text
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = Label6.Text
        Print(HL, nameplace & CStr(vbCrLf))

        '****This is the upper information of google earth
        nameplace = "<name>Sample Studio</name>"
        Print(HL, nameplace & CStr(vbCrLf))

        Dim xtitle = Me.Text
        nameplace = "<description>" & xtitle & " Version Track Recording "
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<snippet>GE Track Record</snippet>"
        Print(HL, nameplace & CStr(vbCrLf))
        '****End of information

        '** Line Style of GE.
        nameplace = "<Style id=""yellowLineGreenPoly"">"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "</Style>" 'End of Style GE.
        Print(HL, nameplace & CStr(vbCrLf))
        '** End

        nameplace = lblGoog1.Text 'GoogleEarth text.
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<visibility>1</visibility>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<snippet>GE Track Record</snippet>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<open>0</open>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<Placemark id=""Track"">"
        Print(HL, nameplace & CStr(vbCrLf))

        Dim filename As String
        filename = My.Computer.FileSystem.GetName(path)
        nameplace = "<name>Track Name " & filename & "</name>" 'GoogleEarth text.
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<visibility>0</visibility>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<styleUrl>#yellowLineGreenPoly</styleUrl>" 'Must remember
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = ""
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<Point>"
        Print(HL, nameplace & CStr(vbCrLf))

        ' Each setting is narrowed to Short and written as hex padded to two digits: 5 gives "05"
        ' and 255 gives "FF". Values above 255 give more digits, and -1 gives "FFFF". The pieces
        ' are joined in the order B2, B1, B0 after a "+" and stored back into TitleText.
        B0 = CShort(AppSettings2.RetryCount)
        B1 = CShort(AppSettings2.TimeoutSeconds)
        B2 = CShort(AppSettings2.MaxItems)

        hB0 = Hex(B0)
        If Len(hB0) < 2 Then hB0 = "0" & hB0
        hB1 = Hex(B1)
        If Len(hB1) < 2 Then hB1 = "0" & hB1
        hB2 = Hex(B2)
        If Len(hB2) < 2 Then hB2 = "0" & hB2

        AppSettings2.TitleText = "+" & hB2 & hB1 & hB0
        nameplace = "<coordinates>" & AppSettings2.TitleText & ","
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "" & AppSettings2.FooterText & ",0</coordinates>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<altitudeMode>absolute</altitudeMode>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "<extrude>1</extrude>"
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "</Point>" 'Must remember
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = ""
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = ""
        Print(HL, nameplace & CStr(vbCrLf))

        '**This is the route of ship
        Dim Lg As Long
        Dim Alt, Lat
        Lg = 0
        nameplace = ""
        ' inc is a one-based byte position. For a 970-byte file it takes the values 1, 98, ...
        ' 777, which is nine reads.
        For inc = 1 To FileSize - 97 Step 97

            FileGet(TN, cutstring, inc)
            Dim token = cutstring.Split(","c)

            ' Only a $GPRMC chunk updates the pair; any other record appends the previous pair
            ' again. Before the first $GPRMC, Alt and Lat are Nothing and add empty text. A $GPRMC
            ' chunk with fewer than six comma fields throws, since this method has no error
            ' handler.
            If token(0).Contains("$GPRMC") Then
                Alt = token(2)
                ' The sign is added as text: "W" in token(3) puts "-" before token(2), and "S" in
                ' token(5) puts "-" before token(4).
                If token(3) = "W" Then Alt = "-" & token(2)
                Lat = token(4)
                If token(5) = "S" Then Lat = "-" & token(4)
            End If

            ' All pairs collect in one tab-separated string that is written once after the loop.
            nameplace = nameplace & vbTab & Alt & vbTab & Lat

            ' The value is the record index before the increment, so the first record shows 0.
            UserGoogle.ProgressIndicator.Value = CInt(Lg)
            Lg = Lg + 1
        Next inc

        FileClose(TN)
        nameplace += "" + vbCrLf 'Must remember

        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "</coordinates>" 'Must remember
        Print(HL, nameplace & CStr(vbCrLf))

        'End: of route point of GE file
        nameplace = "</LineString>" 'Must remember
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "</Placemark>" 'Must remember
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "</Document>" 'Must remember
        Print(HL, nameplace & CStr(vbCrLf))

        nameplace = "</kml>" 'Ending of GoogleEarth file
        Print(HL, nameplace & CStr(vbCrLf))

        FileClose(HL) 'CLOSE the kml file.

        ' The closing message adds the file-name label and AppSettings2.OverrideText to the export
        ' status text.
        StatusMessages.StatusText = CStr(langT(II_EXPORT_TO_GOOGLEEARTH)) 'Create GoogleEarth File
        StatusMessages.Show2()
        Dim R0 = MsgBox(StatusMessages.Value2 + CStr(langT(II_NEME_OF_FILE)) & AppSettings2.OverrideText, MsgBoxStyle.OkOnly)

    End Sub


#End Region

End Class


End Namespace
