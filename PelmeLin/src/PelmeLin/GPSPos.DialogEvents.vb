' Handles the events of the GPS dialog. Choices in its combo boxes, check boxes and radio buttons
' go to AppSettings3 fields and to labels on the main form, which is reached through
' EncoderState.ActiveScanForm and changed only when that object is a MainForm.
' ComputeGridCoordinates turns _latitude and _longitude into _northing and _easting. It talks to
' Arctan only through _arctanInput and _arctanResultDegrees, so each result must be read before
' the next Arctan call overwrites it.
Imports App
Namespace PelmeLin
''' <summary>
''' Класс работы с GPS/SP трекером 
''' </summary>
Partial Public Class GPSPos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When lblGPS shows the string with id 12172, this shows a status message, re-enables Apply
    ''' and OK, and returns with the dialog still open. Otherwise it applies the settings to the
    ''' main form and closes with OK. If the active form is not a MainForm, nothing is applied, but
    ''' the dialog still closes with OK.
    ''' </summary>
    Private Sub OnOkClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With DirectCast(EncoderState.ActiveScanForm, MainForm)
                If lblGPS.Text = StringTable.DecodeString(12172) Then

                    StatusMessages.StatusText = StringTable.DecodeString(27165)
                    StatusMessages.Show2()
                    Dim Msg = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)

                    Apply.Enabled = True
                    OK_Button.Enabled = True
                    Exit Sub
                End If

                ' The label gets the id 9950 string, the same one OnRbDownChecked writes to
                ' lblUpD.
                .lblUSEGPS.Text = StringTable.DecodeString(9950)
                BeginApply()
                ' An empty output path skips the report; ReportFormat of 0 writes text, 1 writes CSV, and
                ' any other value writes nothing.
                If _outputPath <> "" Then
                    If EncoderState.ReportFormat = 0 Then
                        CreateReport_txt()
                    End If
                    If EncoderState.ReportFormat = 1 Then

                        CreateReport_csv()

                    End If
                End If

                ' Repainting comes after BeginApply and the reports, so the redraw sees the
                ' applied settings.
                Call .picWattefall.Refresh()
                Call .UpdateRulers()
            End With
        End If

        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub OnCancelClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ProgressBar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ProgressBar.Click

    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckBox3.CheckedChanged

    End Sub


    ''' <summary>
    ''' Only the texts with ids 15234 and 15251 change FilterMode, to 0 and 1; any other text leaves
    ''' the previous value.
    ''' </summary>
    Private Sub OnBoxLLChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBoxLL.SelectedIndexChanged
        If cmbBoxLL.Text = StringTable.DecodeString(15234) Then AppSettings3.FilterMode = 0
        If cmbBoxLL.Text = StringTable.DecodeString(15251) Then AppSettings3.FilterMode = 1
    End Sub

    ''' <summary>
    ''' Keeps cmbDMode, ChannelMode and ModeCode in step with IncludeGridCheckBox. Unchecked selects
    ''' item 1 with ChannelMode 0 and ModeCode 2; checked selects item 0 with ChannelMode 1 and
    ''' ModeCode 1. cmbDMode needs at least two items.
    ''' </summary>
    Private Sub OnChNgrChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If IncludeGridCheckBox.Checked = False Then

            cmbDMode.Text = cmbDMode.Items.Item(1)
            AppSettings3.ChannelMode = 0
            AppSettings3.ModeCode = 2


        ElseIf IncludeGridCheckBox.Checked = True Then

            cmbDMode.Text = cmbDMode.Items.Item(0)
            AppSettings3.ChannelMode = 1
            AppSettings3.ModeCode = 1

        End If

    End Sub

    ''' <summary>
    ''' Works in four stages. It turns latitude and longitude into geocentric X, Y, Z on a first
    ''' ellipsoid, then applies a small rotation and a fixed shift in metres. Next it recovers
    ''' latitude and longitude on a second ellipsoid. Finally it applies a series form of the
    ''' transverse Mercator projection about the meridian at 15.8082777 degrees, with a false
    ''' easting of 1500000.
    ''' </summary>
    Private Sub ComputeGridCoordinates()

        Dim ralat As Double
        Dim Recycle_X As Single
        Dim a2 As Double
        Dim F2 As Double
        Dim esq As Double
        Dim c2 As Double
        Dim c4 As Double
        Dim c6 As Double
        Dim cC As Double
        Dim c2cC As Double
        Dim c4cC As Double
        Dim c6cC As Double
        Dim c8cC As Double

        Dim s As Double
        Dim X As Double
        Dim Y As Double
        Dim Recycle_Z As Double
        Dim UTM_East As Double
        Dim UTM_North As Double
        Dim p1 As Double
        Dim p2 As Double
        Dim p3 As Double
        Dim e1q As Double
        Dim X3 As Double
        Dim Y3 As Double
        Dim RC As Double
        Dim clat As Double

        ' Semi-major axis and flattening of the first ellipsoid; esq below is its squared
        ' eccentricity, f(2 - f).
        a2 = 6378137
        ' c2, c4 and c6 feed the conformal-latitude series; c2cC to c8cC and cC are the
        ' coefficients and radius of the projection series.
        c2 = 0.0000370731497583841
        c4 = 0.000000256937402514295
        c6 = 0.00000000194823279410055
        c2cC = 0.000835225272274294
        c4cC = 0.00000075630482821749
        c6cC = 0.00000000118691336325907
        c8cC = 0.0000000000024141993326526
        cC = 6366742.52023404
        F2 = 0.003352810681182319

        esq = F2 * (2 - F2)
        ' X3 is the prime-vertical radius of curvature at _latitude. Recycle_X is never assigned,
        ' so it stays 0 and the point is taken at zero height.
        X3 = a2 / (1 - esq * Math.Pow((Math.Sin((_latitude * Math.PI) / 180)), 2)) ^ 0.5
        ralat = (X3 + Recycle_X) * Math.Cos((_latitude * Math.PI) / 180) * Math.Cos((_longitude * Math.PI) / 180)
        Y3 = (X3 + Recycle_X) * Math.Cos((_latitude * Math.PI) / 180) * Math.Sin((_longitude * Math.PI) / 180)
        RC = ((X3 * (1 - esq)) + Recycle_X) * Math.Sin((_latitude * Math.PI) / 180)
        ' Each axis gets cross terms from the other two, with rotations of about 3.8e-5, 8.8e-6
        ' and 4.1e-6, plus a constant shift.
        X = ralat - (3.8117239E-05 * Y3) - (8.810252 / 1000000.0#) * RC - 416.1546508
        Y = Y3 + (3.8117239E-05 * ralat) + (4.123137 / 1000000.0#) * RC - 98.36878004
        Recycle_Z = 8.810252 / 1000000.0# * ralat - Y3 * (4.123137 / 1000000.0#) + RC - 585.9905459

        ' From here a2 and esq describe the second ellipsoid.
        a2 = 6377397.155
        esq = 0.00667437223180215
        ' atan(Y / X) gives LAT_deg_BLC, which the projection later uses as longitude minus
        ' 15.8082777.
        _arctanInput = Val(Y) / Val(X)

        Call Arctan()
        Dim LAT_deg_BLC As Double
        LAT_deg_BLC = _arctanResultDegrees

        s = (X ^ 2 + Y ^ 2) ^ 0.5
        ' lat8 is a starting latitude; Bowring's formula is then applied once with it to give
        ' lbessel.
        _arctanInput = Recycle_Z / (s * (1 - esq) ^ 0.5)
        Call Arctan()
        Dim lat8 As Double
        lat8 = _arctanResultDegrees

        _arctanInput = (Recycle_Z + ((a2 * esq) / (1 - esq) ^ 0.5) * Math.Pow((Math.Sin((lat8 * Math.PI) / 180)), 3)) / (s - (a2 * esq * Math.Pow((Math.Cos((lat8 * Math.PI) / 180)), 3)))

        Call Arctan()
        Dim lbessel As Double


        lbessel = _arctanResultDegrees

        ' clat is the conformal latitude: sin·cos times an even-power series in sin is subtracted
        ' from lbessel, in degrees.
        clat = lbessel - Math.Sin((lbessel * Math.PI) / 180) * Math.Cos((lbessel * Math.PI) / 180) * (esq + c2 * Math.Pow((Math.Sin((lbessel * Math.PI) / 180)), 2) + c4 * Math.Pow((Math.Sin((lbessel * Math.PI) / 180)), 4) + c6 * Math.Pow((Math.Sin((lbessel * Math.PI) / 180)), 6)) * 180 / Math.PI
        ' With D = LAT_deg_BLC - 15.8082777, latcon = atan(tan(clat) / cos D).
        p1 = ((Math.Tan(clat * Math.PI / 180)) / (Math.Cos((LAT_deg_BLC - 15.8082777) * Math.PI / 180)))
        _arctanInput = p1
        Call Arctan()
        Dim latcon As Double
        latcon = _arctanResultDegrees

        e1q = (Math.Cos(clat * Math.PI / 180)) * Math.Sin(((LAT_deg_BLC) - 15.8082777) * Math.PI / 180)
        ' p2 = artanh(cos(clat)·sin D), expanded as an odd-power series.
        p2 = e1q + Math.Pow(e1q, 3) / 3 + Math.Pow(e1q, 5) / 5 + Math.Pow(e1q, 7) / 7 + Math.Pow(e1q, 9) / 9 + Math.Pow(e1q, 11) / 11 + Math.Pow(e1q, 13) / 13 + Math.Pow(e1q, 15) / 15 + Math.Pow(e1q, 17) / 17 + Math.Pow(e1q, 19) / 19 + Math.Pow(e1q, 21) / 21 + Math.Pow(e1q, 23) / 23 + Math.Pow(e1q, 25) / 25 + Math.Pow(e1q, 27) / 27

        ' p3, p31, p32 and p33 are cosh of 2, 4, 6 and 8 times p2, from truncated Taylor series;
        ' p1 (reused), p11, p12 and p13 are the matching sinh values.
        p3 = 1 + Math.Pow(2 * p2, 2) / 2 + Math.Pow(2 * p2, 4) / 24 + Math.Pow(2 * p2, 6) / 720 + Math.Pow(2 * p2, 8) / 40320 + Math.Pow(2 * p2, 10) / 3628800 + Math.Pow(2 * p2, 12) / 479001600 + Math.Pow(2 * p2, 14) / 87178291200
        Dim p31 As Double
        p31 = 1 + Math.Pow(4 * p2, 2) / 2 + Math.Pow(4 * p2, 4) / 24 + Math.Pow(4 * p2, 6) / 720 + Math.Pow(4 * p2, 8) / 40320 + Math.Pow(4 * p2, 10) / 3628800 + Math.Pow(4 * p2, 12) / 479001600 + Math.Pow(4 * p2, 14) / 87178291200
        Dim p32 As Double
        p32 = 1 + Math.Pow(6 * p2, 2) / 2 + Math.Pow(6 * p2, 4) / 24 + Math.Pow(6 * p2, 6) / 720 + Math.Pow(6 * p2, 8) / 40320 + Math.Pow(6 * p2, 10) / 3628800 + Math.Pow(6 * p2, 12) / 479001600 + Math.Pow(6 * p2, 14) / 87178291200
        Dim p33 As Double
        p33 = 1 + Math.Pow(8 * p2, 2) / 2 + Math.Pow(8 * p2, 4) / 24 + Math.Pow(8 * p2, 6) / 720 + Math.Pow(8 * p2, 8) / 40320 + Math.Pow(8 * p2, 10) / 3628800 + Math.Pow(8 * p2, 12) / 479001600 + Math.Pow(8 * p2, 14) / 87178291200
        p1 = 2 * p2 + Math.Pow(2 * p2, 3) / 6 + Math.Pow(2 * p2, 5) / 120 + Math.Pow(2 * p2, 7) / 5040 + Math.Pow(2 * p2, 9) / 362880 + Math.Pow(2 * p2, 11) / 39916800
        Dim p11 As Double
        p11 = 4 * p2 + Math.Pow(4 * p2, 3) / 6 + Math.Pow(4 * p2, 5) / 120 + Math.Pow(4 * p2, 7) / 5040 + Math.Pow(4 * p2, 9) / 362880 + Math.Pow(4 * p2, 11) / 39916800
        Dim p12 As Double
        p12 = 6 * p2 + Math.Pow(6 * p2, 3) / 6 + Math.Pow(6 * p2, 5) / 120 + Math.Pow(6 * p2, 7) / 5040 + Math.Pow(6 * p2, 9) / 362880 + Math.Pow(6 * p2, 11) / 39916800 + Math.Pow(6 * p2, 13) / 6227020800 + Math.Pow(6 * p2, 15) / 1307674368000
        Dim p13 As Double
        p13 = 8 * p2 + Math.Pow(8 * p2, 3) / 6 + Math.Pow(8 * p2, 5) / 120 + Math.Pow(8 * p2, 7) / 5040 + Math.Pow(8 * p2, 9) / 362880 + Math.Pow(8 * p2, 11) / 39916800 + Math.Pow(8 * p2, 13) / 6227020800 + Math.Pow(8 * p2, 15) / 1307674368000 + Math.Pow(8 * p2, 17) / 355687428096000
        ralat = (latcon * Math.PI) / 180

        ' Northing is cC times (ralat plus the sum of coefficient·sin(2j·latcon)·cosh(2j·p2)).
        ' Easting is cC times (p2 plus the sum of coefficient·cos(2j·latcon)·sinh(2j·p2)), plus
        ' 1500000. In both, j runs from 1 to 4, and ralat holds latcon in radians.
        UTM_North = cC * (ralat + c2cC * Math.Sin(2 * latcon * Math.PI / 180) * p3 + c4cC * Math.Sin(4 * latcon * Math.PI / 180) * p31 + c6cC * Math.Sin(6 * latcon * Math.PI / 180) * p32 + c8cC * Math.Sin(8 * latcon * Math.PI / 180) * p33)
        UTM_East = cC * (p2 + c2cC * Math.Cos(2 * latcon * Math.PI / 180) * p1 + c4cC * Math.Cos(4 * latcon * Math.PI / 180) * p11 + c6cC * Math.Cos(6 * latcon * Math.PI / 180) * p12 + c8cC * Math.Cos(8 * latcon * Math.PI / 180) * p13) + 1500000

        _northing = UTM_North
        _easting = UTM_East

    End Sub


    ''' <summary>
    ''' Writes atan(_arctanInput) in degrees to _arctanResultDegrees, using the alternating series
    ''' up to the 35th power. Inputs above 1 use pi/2 - atan(1/x), so the series runs on a value
    ''' below 1. Example: input 2 gives k = 0.5 and A2 ≈ 0.4636, so the result is (1.5708 -
    ''' 0.4636)·57.2958 ≈ 63.43 degrees.
    ''' </summary>
    Public Sub Arctan()
        Dim k As Double
        Dim A2 As Double
        If _arctanInput > 1 Then
            k = 1 / _arctanInput
            A2 = k - (Math.Pow(k, 3)) / 3 + (Math.Pow(k, 5)) / 5 - (Math.Pow(k, 7)) / 7 + (Math.Pow(k, 9)) / 9 - (Math.Pow(k, 11)) / 11 + (Math.Pow(k, 13)) / 13 - (Math.Pow(k, 15)) / 15 + (Math.Pow(k, 17)) / 17 - (Math.Pow(k, 19)) / 19 + (Math.Pow(k, 21)) / 21 - (Math.Pow(k, 23)) / 23 + (Math.Pow(k, 25)) / 25 - (Math.Pow(k, 27)) / 27 + (Math.Pow(k, 29)) / 29 - (Math.Pow(k, 31)) / 31 + (Math.Pow(k, 33)) / 33 - ((Math.Pow(k, 35)) / 35)
            _arctanResultDegrees = (Math.PI / 2 - A2) * 180 / Math.PI
        Else
            k = _arctanInput
            A2 = k - (Math.Pow(k, 3)) / 3 + (Math.Pow(k, 5)) / 5 - (Math.Pow(k, 7)) / 7 + (Math.Pow(k, 9)) / 9 - (Math.Pow(k, 11)) / 11 + (Math.Pow(k, 13)) / 13 - (Math.Pow(k, 15)) / 15 + (Math.Pow(k, 17)) / 17 - (Math.Pow(k, 19)) / 19 + (Math.Pow(k, 21)) / 21 - (Math.Pow(k, 23)) / 23 + (Math.Pow(k, 25)) / 25 - (Math.Pow(k, 27)) / 27 + (Math.Pow(k, 29)) / 29 - (Math.Pow(k, 31)) / 31 + (Math.Pow(k, 33)) / 33 - ((Math.Pow(k, 35)) / 35)

            _arctanResultDegrees = Val(A2) * 180 / Math.PI
        End If

    End Sub

    ''' <summary>
    ''' Any edit to txtMarkersD clears _applyPending and sets the main form's lblDrawGPS to the text
    ''' 0.
    ''' </summary>
    Private Sub OnGpsDisabled(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMarkersD.TextChanged
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With DirectCast(EncoderState.ActiveScanForm, MainForm)
                _applyPending = False
                .lblDrawGPS.Text = 0
            End With
        End If
    End Sub

    Private Sub optGPS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optGPS.CheckedChanged

    End Sub


    ''' <summary>
    ''' Indexes 0 and 1 enable cmbBoxLL and index 2 disables it; any other index, including -1,
    ''' leaves it as it is.
    ''' </summary>
    Private Sub OnFilterChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FormatComboBox.SelectedIndexChanged
        If FormatComboBox.SelectedIndex = 0 Then
            cmbBoxLL.Enabled = True
        End If
        If FormatComboBox.SelectedIndex = 1 Then
            cmbBoxLL.Enabled = True
        End If
        If FormatComboBox.SelectedIndex = 2 Then
            cmbBoxLL.Enabled = False
        End If

    End Sub

    Private Sub OnPlaceholder4(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub


    Private Sub OnDataSelectionChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbData.SelectedIndexChanged
        ' Any error jumps to L1, which selects the first grid name if the list has one.
        On Error GoTo L1

        _decimalPlaces = cmbData.SelectedIndex
        AppSettings3.SelectedDataIndex = _decimalPlaces

        Dim dataName As String
        dataName = cmbDataIndex.Items.Item(_decimalPlaces)
        ' Text that can't convert to the Integer field raises an error and lands in L1.
        AppSettings3.DataIndexValue = dataName
        Label8.Text = AppSettings3.DataIndexValue
        ' Both lists are cleared before ParseGridEntries, so entries from the previous selection
        ' don't remain.
        lstGridIndex.Items.Clear()
        lstGridName.Items.Clear()
        ParseGridEntries()
        ' A stored index past the end is reset to 0. Example: with 3 names, index 2 selects the
        ' third name, while index 5 resets and selects the first. On an empty list, Items(0)
        ' throws and L1 leaves the list empty.
        If AppSettings3.SelectedGridNameIndex > (lstGridName.Items.Count - 1) Then
            AppSettings3.SelectedGridNameIndex = 0
            lstGridName.Text = lstGridName.Items(0)

        Else
            If lstGridName.Items.Count > 0 Then
                If lstGridName.Items.Count >= AppSettings3.SelectedGridNameIndex Then


                    lstGridName.Text = lstGridName.Items(AppSettings3.SelectedGridNameIndex)

                Else
                    lstGridName.Text = lstGridName.Items(0)

                End If
            End If
        End If

        Exit Sub
L1:

        If lstGridName.Items.Count > 0 Then lstGridName.Text = lstGridName.Items(0)
        Exit Sub
    End Sub

    Private Sub OnPlaceholder5(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    Private Sub optSW_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSW.CheckedChanged

    End Sub

    Private Sub UseGpsCheckBox_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UseGpsCheckBox.CheckedChanged

    End Sub

    ''' <summary>
    ''' Acts only when the radio becomes checked, so switching between the two radios runs one
    ''' update, not two. AktivateMe runs before the repaint, and any error ends the handler with no
    ''' message.
    ''' </summary>
    Private Sub OnRbUpChecked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UpDirectionRadio.CheckedChanged
        On Error GoTo L1
        Dim f As MainForm
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            f = EncoderState.ActiveScanForm
            If UpDirectionRadio.Checked = True Then

                f.lblUpD.Text = StringTable.DecodeString(12172)
                f.AktivateMe()


                f.picWattefall.Refresh()

            End If
        End If
L1:
    End Sub

    ''' <summary>
    ''' Same steps as OnRbUpChecked, writing the id 9950 string instead.
    ''' </summary>
    Private Sub OnRbDownChecked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbDown.CheckedChanged
        On Error GoTo L1
        Dim f As MainForm
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            f = EncoderState.ActiveScanForm
            If rbDown.Checked = True Then

                f.lblUpD.Text = StringTable.DecodeString(9950)

                f.AktivateMe()

                f.picWattefall.Refresh()

            End If
        End If
L1:
    End Sub

    ''' <summary>
    ''' The checkbox's state is read in OnChNgrChanged instead.
    ''' </summary>
    Private Sub IncludeGridCheckBox_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IncludeGridCheckBox.CheckedChanged

    End Sub

    Private Sub OnPlaceholder9(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Saves ActiveScanForm in EncoderState.Form02 and passes Label11's text to ImportGPS before
    ''' showing it modally; the dialog result is not used.
    ''' </summary>
    Private Sub OnShowDialogClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click

        EncoderState.Form02 = EncoderState.ActiveScanForm


        My.Forms.ImportGPS.txtScSek.Text = Label11.Text
        Dim Result2 As DialogResult
        Result2 = My.Forms.ImportGPS.ShowDialog()

    End Sub

    Private Sub GroupBox2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
End Namespace
