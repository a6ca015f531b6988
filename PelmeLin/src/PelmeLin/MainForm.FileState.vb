' Copies the state of the currently loaded file from shared modules such as EncoderState,
' BinaryDataLoader, AppSettings3, PlotSettings and DrawState into this form's labels, list boxes
' and private fields. SaveGlobalToMe first reduces a series of flags to one code in
' EncoderState.Short08 and replaces a few out-of-range settings, then mirrors values into labels.
' Several fields are then parsed back from the labels just written, so each label must be set
' before its conversion. The method also copies spectrum-related arrays for newer file versions,
' appends to history lists, builds marker pens and resets a block of working fields.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

#Region "Обмен информацией с файлом"
    Public Sub SaveGlobalToMe()
        ' Any failing statement is skipped and execution moves on. For example, if a label holds
        ' non-numeric text, the CSng or CShort that reads it fails and the target field keeps its
        ' previous value.
        On Error Resume Next
        ' These checks have no Else, so when several flags are true the last one checked wins. For
        ' example, Flag07 and Flag10 both true leave Short08 = 2. If none is true, Short08 keeps
        ' whatever it held before. Flag08 is checked late and maps to 7, not 1.
        If EncoderState.Flag07 = True Then
            EncoderState.Short08 = 0
        End If
        If EncoderState.Flag09 = True Then
            EncoderState.Short08 = 1
        End If
        If EncoderState.Flag10 = True Then
            EncoderState.Short08 = 2
        End If
        If EncoderState.Flag11 = True Then
            EncoderState.Short08 = 3
        End If
        If EncoderState.Flag12 = True Then
            EncoderState.Short08 = 4
        End If
        If EncoderState.Flag13 = True Then
            EncoderState.Short08 = 5
        End If
        If EncoderState.Flag14 = True Then
            EncoderState.Short08 = 6
        End If
        If EncoderState.Flag08 = True Then
            EncoderState.Short08 = 7
        End If
        If EncoderState.Flag15 = True Then
            EncoderState.Short08 = 8
        End If
        If EncoderState.Flag16 = True Then
            EncoderState.Short08 = 9
        End If
        Me.lblSystem.Text = CStr(EncoderState.ByteCode01)
        lblUseAtltit.Text = StringTable.DecodeString(12172)
        ' The altitude label keeps the text from the line above unless IsReady is true and
        ' InvertFactor is -1. In that case it takes the same text as the GPS label.
        If AppSettings3.IsReady = True Then
            lblUSEGPS.Text = StringTable.DecodeString(9950)
            If BinaryDataLoader.InvertFactor = -1 Then
                lblUseAtltit.Text = StringTable.DecodeString(9950)
            End If
        Else
            lblUSEGPS.Text = StringTable.DecodeString(12172)
            lblUseAtltit.Text = StringTable.DecodeString(12172)
        End If
        ' A zero or negative Factor08 becomes 4 before it is shown and copied into _aspectRatio
        ' below, so in this method _aspectRatio never receives a non-positive value.
        If EncoderState.Factor08 <= 0 Then EncoderState.Factor08 = 4
        lblOpenFile.Text = EncoderState.OpenedFilePath
        lblIsFile.Text = CStr(EncoderState.Short08)
        lblTempF.Text = EncoderState.WorkFilePath
        lblMaxSamplAmount.Text = CStr(BinaryDataLoader.ChannelCount)
        ' When neither Flag07 nor Flag08 is set, lblMulty keeps the text it already had.
        If (EncoderState.Flag07 Or EncoderState.Flag08) Then
            lblMulty.Text = CStr(BinaryDataLoader.FileKind)
        End If
        lblTrN.Text = CStr(EncoderState.PaletteTransform)
        lblPalette.Text = EncoderState.ActivePaletteFilePath
        lblTempSize.Text = CStr(EncoderState.LoadedFileLength)
        lblSampl.Text = CStr(EncoderState.SampleCount)
        lblBits.Text = CStr(EncoderState.SampleBitDepth)
        lblAmScans.Text = CStr(EncoderState.TotalTraceCount)
        lblMaxB_y.Text = CStr(EncoderState.AmplitudeMax)
        lblmin_y.Text = CStr(EncoderState.Factor07)
        lblRange.Text = CStr(EncoderState.TimeRangeNs)
        lblMetrMark.Text = CStr(SampleFileConverter.LowerBound)
        lblRealSampl.Text = CStr(EncoderState.Int29)
        lblHS.Text = CStr(EncoderState.Long13)
        ' The amplitude scale goes through the label's string form and is converted back with
        ' CSng, so it follows the current culture's number format.
        _amplitudeScale = CSng(lblMaxB_y.Text)
        lblNoPath.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        lblBackGr.Text = CStr(EncoderState.Int09)
        lblPos.Text = CStr(EncoderState.Factor14)
        GpsLabel.Text = CStr(EncoderState.ByteCode02)
        lblMarkV.Text = CStr(AppSettings3.Offset1)
        lblEnkT.Text = CStr(BinaryDataLoader.Flags)
        lblW_l_c_R.Text = CStr(EncoderState.WiggleLineRed)
        lblW_l_c_G.Text = CStr(EncoderState.WiggleLineGreen)
        lblW_l_c_B.Text = CStr(EncoderState.WiggleLineBlue)
        ScaleRatioLabel.Text = CStr(EncoderState.WiggleBackRed)
        lblW_b_c_G.Text = CStr(EncoderState.WiggleBackGreen)
        lblW_b_c_B.Text = CStr(EncoderState.WiggleBackBlue)
        lblWigg.Text = CStr(EncoderState.ScanViewMode)
        lblShowAscan.Text = CStr(EncoderState.AscanVisible)
        If BinaryDataLoader.Comment <> "" Then
            ReverseNameLabel.Text = BinaryDataLoader.Comment
        End If
        ' Files below version 5.0 show a fixed text instead of the version. The next check uses a
        ' higher threshold of 5.9 to gate the array copies.
        If BinaryDataLoader.FileVersion2 >= 5.0 Then
            lblSoftR.Text = CStr(BinaryDataLoader.FileVersion2)
        Else
            lblSoftR.Text = StringTable.DecodeString(12172)
        End If
        If BinaryDataLoader.FileVersion2 >= 5.9F Then
            If BinaryDataLoader.Spectrum.Length <> 0 Then
                Dim ts2 As Long = BinaryDataLoader.Spectrum.Length
                ' New Double(ts2) has upper bound ts2, so each buffer holds ts2 + 1 elements,
                ' while Array.Copy fills only ts2 of them. With a Spectrum of 100 elements,
                ' indices 0 to 99 are copied and index 100 stays 0. A source array shorter than
                ' Spectrum makes its copy fail, and that buffer stays all zeros.
                _sampleBufferA = New Double(ts2) {}
                _sampleBufferB = New Double(ts2) {}
                _sampleBufferC = New Double(ts2) {}
                _filterCoefficients = New Double(ts2) {}
                Array.Copy(BinaryDataLoader.Spectrum, _sampleBufferA, ts2)
                Array.Copy(BinaryDataLoader.Longitudes, _sampleBufferB, ts2)
                Array.Copy(BinaryDataLoader.Latitudes, _sampleBufferC, ts2)
                Array.Copy(BinaryDataLoader.NoiseFloor, _filterCoefficients, ts2)
            End If
        End If
        lblSerialN.Text = BinaryDataLoader.ProgramName
        RightRedLabel.Text = CStr(PlotSettings.PlotWidth)
        RightGreenLabel.Text = CStr(PlotSettings.PlotHeight)
        SecondRedLabel.Text = CStr(PlotSettings.GridCount)
        UpperRedLabel.Text = CStr(PlotSettings.MinX)
        UpperGreenLabel.Text = CStr(PlotSettings.MaxX)
        UpperBlueLabel.Text = CStr(PlotSettings.MinY)
        lblPRF.Text = CStr(BinaryDataLoader.FirstRecordValue)
        ' These fields take the same PlotSettings values straight from the source rather than from
        ' the labels filled above.
        _markerRed = PlotSettings.PlotWidth
        _markerGreen = PlotSettings.PlotHeight
        _markerBlue = PlotSettings.GridCount
        _markerCount = PlotSettings.MinX
        _layerCount = PlotSettings.MaxX
        _tracePointCount = PlotSettings.MinY
        lblUpD.Text = CStr(AppSettings3.Range)
        ' CShort fails when Range is above 32767, and _markerLimit is then left unchanged.
        _markerLimit = CShort(lblUpD.Text)
        ' Setting 2 falls back to 1 while _latitudeDegrees is 0. RightRulerMode below follows the same
        ' rule.
        If EncoderState.LeftRulerMode = 2 Then
            If _latitudeDegrees = 0 Then
                EncoderState.LeftRulerMode = 1
            End If
        End If
        If EncoderState.RightRulerMode = 2 Then
            If _latitudeDegrees = 0 Then
                EncoderState.RightRulerMode = 1
            End If
        End If
        LstLabel.Text = CStr(EncoderState.LeftRulerMode)
        RstLabel.Text = CStr(EncoderState.RightRulerMode)
        GstLabel.Text = CStr(EncoderState.HorizontalScaleMode)
        lblSelColor.BackColor = EncoderState.Color01
        lblUn_dp.Text = CStr(EncoderState.LengthUnitCode)
        lblScanSec.Text = CStr(EncoderState.Long07)
        lblScMet.Text = CStr(EncoderState.ScansPerMeter)
        _frameWidth = CSng(lblScMet.Text)
        lblScanM_clon.Text = CStr(EncoderState.ScansPerMeter)
        lblSampRate.Text = CStr(EncoderState.Precision01)
        lblChan.Text = CStr(EncoderState.FileChannelCount)
        lblDconst.Text = CStr(EncoderState.Factor08)
        _aspectRatio = EncoderState.Factor08
        lblMonth.Text = EncoderState.RecordedMonth
        lblYear.Text = CStr(EncoderState.CreationYear)
        lblDay.Text = EncoderState.RecordedDay
        lblHour.Text = EncoderState.RecordedHour
        lblMin.Text = EncoderState.RecordedMinute
        lblSec.Text = EncoderState.RecordedSecond
        If EncoderState.Flag15 = True Then
            If TrackFileProcessor.ExtractedName <> "" Then
                lblCretedU.Text = TrackFileProcessor.ExtractedName
            End If
        End If
        lblGStart.Text = CStr(BinaryDataLoader.Speed)
        lblGEnd.Text = CStr(BinaryDataLoader.DriftRate)
        lblHPIIR.Text = CStr(EncoderState.Long11)
        lblLPIIR.Text = CStr(EncoderState.Long10)
        lblLPFR.Text = CStr(EncoderState.Factor12)
        lblHPFR.Text = CStr(EncoderState.Factor13)
        lblStack.Text = CStr(EncoderState.Factor11)
        lblAmountP.Text = CStr(0)
        ' lstGain is cleared before it is refilled. lstMarkers and the history lists below are not
        ' cleared, so each call appends to them.
        lstGain.Items.Clear()
        _sampleCount = CLng(lblSampl.Text)
        lblAmountP.Text = CStr(SampleFileConverter.TraceCount)
        ' With Option Strict Off, the label text is converted and compared as a number, so "0"
        ' skips the loop.
        If lblAmountP.Text <> 0 Then
            Dim startI As Integer
            Dim Step_N As Integer
            ' The index range depends on Flag07. For TraceCount 3, Flag07 reads TraceValues 0, 1
            ' and 2. Otherwise it reads 1, 2 and 3, so TraceValues needs an element at index
            ' TraceCount.
            If EncoderState.Flag07 = True Then
                startI = 0
                Step_N = SampleFileConverter.TraceCount - 1
            Else
                startI = 1
                Step_N = SampleFileConverter.TraceCount
            End If
            For e As Integer = startI To Step_N
                lstGain.Items.Add(SampleFileConverter.TraceValues(e))
            Next
        End If
        lblMarkerAm.Text = CStr(EncoderState.MarkerCount)
        lblUserMarkers.Text = CStr(DataConverter._spareValueFive)
        lbldistans.Text = CStr(EncoderState.Factor10)
        MBiLabel.Text = CStr(EncoderState.Short07)
        txtText.Text = My.Forms.MDIParent1.TextBox1.Text
        Call CalculateDapthValue()
        lblScansBscan.Text = CStr(EncoderState.Long15)
        Call CalculateDapthValue()
        DepthLabel.Text = CStr(EncoderState.Factor15)
        ' This is the same value as WorkFilePath, taken from the label set earlier.
        _tempFilePath = lblTempF.Text
        lblDMo.Text = CStr(AppSettings3.ModeCode)
        lblChop.Text = CStr(EncoderState.WiggleFillMode)
        ProVLabel.Text = CStr(EncoderState.WiggleFillThreshold)
        lblMaxAltitValue.Text = CStr(AppSettings3.Gain)
        lbluseRed_MGP.Text = CStr(AppSettings3.StartIndex)
        lbluseGreen_MGP.Text = CStr(AppSettings3.EndIndex)
        lbluseBlue_MGP.Text = CStr(AppSettings3.StepCount)
        lblTrN.Text = CStr(EncoderState.PaletteTransform)
        ' The three frame fields are parsed back from the labels. Color.FromArgb accepts each
        ' component only in the range 0 to 255, so any value outside it fails and _frameColor
        ' keeps its previous color.
        _frameCounter = CInt(lbluseRed_MGP.Text)
        _frameLimit = CInt(lbluseGreen_MGP.Text)
        _frameSpare = CInt(lbluseBlue_MGP.Text)
        _frameColor = Color.FromArgb(_frameCounter, _frameLimit, _frameSpare)
        ' Markers are listed only when LastDrawTicks is nonzero and BlockFlags has more than one
        ' element.
        If PlotSettings.LastDrawTicks <> 0 Then
            If BinaryDataLoader.BlockFlags.Length > 1 Then
                ' The loop stops one short of the upper bound, so the last BlockFlags element is
                ' never added. A length of 4 adds indices 0, 1 and 2.
                For e As Integer = 0 To UBound(BinaryDataLoader.BlockFlags, 1) - 1
                    lstMarkers.Items.Add(BinaryDataLoader.BlockFlags(e))
                Next

            End If
        End If
        lblPDFO.Text = CStr(TimingSettings.TimingFlagA)
        PdfFileLabel.Text = CStr(TimingSettings.TimingFlagB)
        lblDPI.Text = CStr(EncoderState.PdfResolutionDpi)
        lblPDFFooter.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        ' The header text is read from Value2 only after StatusText is set and Show2 has run, so
        ' these three statements must stay in this order.
        StatusMessages.StatusText = StringTable.DecodeString(63213)
        StatusMessages.Show2()
        lblPDFHeader.Text = StatusMessages.Value2

        RedLabel.Text = CStr(DrawState.BaseT)
        GreenLabel.Text = CStr(DrawState.StepA)
        BlueLabel.Text = CStr(DrawState.StepDB)
        OffsetRedLabel.Text = CStr(DrawState.k_Base)
        OffsetGreenLabel.Text = CStr(DrawState.OGBase)
        ObjectLabel.Text = CStr(DrawState.ok_Base)

        ' These history lists gain one entry per call, as noted for lstGain above.
        lstPath.Items.Add(EncoderState.WorkFilePath)
        lstSampl.Items.Add(lblSampl.Text)
        ScaleMarkerList.Items.Add(EncoderState.ScansPerMeter)
        lstRange.Items.Add(EncoderState.TimeRangeNs)
        lstScansB.Items.Add(EncoderState.Long15)
        SpectraList.Items.Add(EncoderState.TotalTraceCount)
        lstEnd.Items.Add(EncoderState.SampleCount)

        lblMode.Text = CStr(BinaryDataLoader.Depth)
        HorizontalGridLabel.Text = CStr(BinaryDataLoader.CurrentFlag)
        _historyIndex = PlotSettings.LastDrawTicks
        _historyLimit = PlotSettings.StartTicks
        ' _gainIndex comes from StartTicks and _rangeIndex from LastDrawTicks, via the two history
        ' fields. A tick value outside the Short range fails and leaves the target unchanged.
        _gainIndex = CShort(_historyLimit)
        _rangeIndex = CShort(_historyIndex)
        _lineWidth = PlotSettings.RightMargin
        _penWidth = PlotSettings.FontSize
        _markerSize2 = PlotSettings.TopMargin
        _endIndex2 = PlotSettings.LineStyle
        _dotStyle = PlotSettings.Precision
        ' Both pens are built after the width, size and style fields above have been assigned from
        ' PlotSettings.
        CreateMarkerPen()
        CreatePen_UserMarkers()
        ' The working text fields are cleared to Nothing and the flags to False. The label-text
        ' fields below instead get the string "0", not Nothing.
        _sourceFolder = Nothing
        _targetFolder = Nothing
        _logFilePath = Nothing
        _reportTitle = Nothing
        _dateFormat = Nothing
        _tempFileName = Nothing
        _gpsSentence = Nothing
        _nmeaLine = Nothing
        _rawHeaderText = Nothing
        _recordLabelText = Nothing
        _timeFormat = Nothing
        _vesselName = Nothing
        _operatorName = Nothing
        _deviceSerial = Nothing
        _exportFileName = Nothing
        _isFilterOn = False
        _isGridVisible = False
        _isMarkerLocked = False
        _isTraceHidden = False
        _isAutoScale = False
        _rulerLabelText = CStr(0)
        _gridLabelText = CStr(0)
        _pathLabelText = CStr(0)
        _infoLabelText = CStr(0)
        _markerLabelText = CStr(0)
    End Sub

#End Region

End Class
End Namespace
