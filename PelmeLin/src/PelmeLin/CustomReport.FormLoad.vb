' Loads the report-options dialog. Saved report flags in App.Globals become check boxes and radio
' buttons, and combo boxes are filled from the string table. When the active scan form is a
' MainForm, the folder, the trace range and the GPS-dependent controls are set as well.
' LoadPaletteFromFile reads a binary colour file into three channel buffers and builds one
' ColorPalette that is shared by App.Globals, App.PaletteAssets.BaseBitmap and the preview box.
' When App.AppSettings3.IsReady is True, LoadGridConfig fills _fileContent and the
' cmbData/cmbDataIndex lists, using SplitRecord on each record, and ParseGridColumns scans
' _fileContent to fill lstGridIndex and lstGridName. OnFormLoad must set IsReady from the GPS
' label before it tests that value further down.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO
Imports System.Drawing.Imaging

Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, any failing step, such as a bad culture name, a failed CreateObject or
        ' a missing file, is skipped and loading goes on, so some controls may keep their designer
        ' values.
        On Error Resume Next
        App.RuntimeOptions.Gamma = 1
        App.Globals.Flag38 = False
        ' DefaultThreadCurrentCulture sets the culture for threads created after this point; the
        ' culture of the current thread is left unchanged.
        Dim lggs As New System.Globalization.CultureInfo(App.StringTable.DecodeString(7128))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = lggs
        ' CreateObject late-binds a COM object by its ProgID, which Option Strict Off allows to be
        ' assigned to a typed variable; the registration code is set on it straight away.
        Dim gpsUtils As GpsToolkit.GpsUtilities = CreateObject(App.StringTable.DecodeString(15089))
        gpsUtils.RegistrationCode = App.StringTable.DecodeString(15140)

        SfasCombo.Items.Clear()
        SfasCombo.Items.Add(App.StringTable.DecodeString(15173))
        SfasCombo.Items.Add(App.StringTable.DecodeString(15182))

        ' A ReportFormat of 0 picks the first item, and any other value picks the second.
        If App.Globals.ReportFormat = 0 Then

            SfasCombo.Text = App.StringTable.DecodeString(15173)

        Else
            SfasCombo.Text = App.StringTable.DecodeString(15182)

        End If

        Button5.Enabled = True
        ' Each saved flag counts as checked only when it equals 1; any other value, 0 included,
        ' clears the box.
        If App.Globals.Short82 = 1 Then
            VelocityCheck.Checked = True
        Else
            VelocityCheck.Checked = False
        End If
        If App.Globals.ReportIncludeAmplitude = 1 Then
            AmplitudeCheck.Checked = True
        Else
            AmplitudeCheck.Checked = False
        End If
        If App.Globals.ReportIncludeTravelTime = 1 Then
            TwtCheck.Checked = True
        Else
            TwtCheck.Checked = False
        End If
        If App.Globals.ReportIncludeDepth = 1 Then
            chDepth.Checked = True
        Else
            chDepth.Checked = False
        End If
        If App.Globals.ReportIncludeThickness = 1 Then
            chThick.Checked = True
        Else
            chThick.Checked = False
        End If
        If App.Globals.ReportIncludeTimeInterval = 1 Then
            chTdif.Checked = True
        Else
            chTdif.Checked = False
        End If

        If App.Globals.ReportIncludeMinMax = 1 Then
            chMax.Checked = True
        Else
            chMax.Checked = False
        End If


        If App.Globals.ReportIncludeLatLon = 1 Then
            LatLonCheck.Checked = True
        Else
            LatLonCheck.Checked = False
        End If

        If App.Globals.ReportIncludeXY = 1 Then
            XYCheck.Checked = True
        Else
            XYCheck.Checked = False
        End If
        If App.Globals.Short92 = 1 Then
            TransCheck.Checked = True
        Else
            TransCheck.Checked = False
        End If
        ' Keeps the same only-1-means-checked rule, written as a single Boolean expression.
        chDist.Checked = (App.Globals.ReportIncludeDistance = 1)
        ' The GPS-dependent controls, folder and range boxes are set only when ActiveScanForm is a
        ' MainForm; otherwise they keep their designer state.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim frm As MainForm
            frm = App.Globals.ActiveScanForm
            lstColor.Items.Clear()
            TextBox4.Text = App.Globals.Factor08
            txtF.Text = 1
            ' The range box ends at the last trace index; for example, 500 traces gives 1 to 499.
            txtTo.Text = App.Globals.TotalTraceCount - 1

            ' With ShowGrid True, the folder is built as DisplayAuthor, a separator string,
            ' ReportsFolder and the separator again; otherwise LayerFolder is used as it stands.
            If App.TextSettings.ShowGrid = True Then
                TargetDirectory.Text = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.ReportsFolder & App.StringTable.DecodeString(11907)

            Else
                TargetDirectory.Text = App.Globals.LayerFolder
            End If

            ' The two tests are independent, so a label text matching neither string leaves
            ' IsReady and the enabled states as they were; IsReady set here decides the
            ' LengthCombo branch below.
            If frm.lblUSEGPS.Text = App.StringTable.DecodeString(9950) Then
                App.AppSettings3.IsReady = True
                LatLonCheck.Enabled = True
                XYCheck.Enabled = True
                GroupBox6.Enabled = True
                lblNoGPS.Visible = False
            End If
            If frm.lblUSEGPS.Text = App.StringTable.DecodeString(12172) Then
                App.AppSettings3.IsReady = False
                LatLonCheck.Enabled = False
                XYCheck.Enabled = False
                GroupBox6.Enabled = False
                lblNoGPS.Visible = True
            End If
        End If




        If App.Globals.Short79 = 0 Then

            rbGall.Checked = True

        Else
            rbGcstep.Checked = True
        End If
        TextBox2.Text = App.Globals.Factor27

        If App.Globals.Short80 = 0 Then
            FirstOptionRadio.Checked = True

        Else
            Option2Radio.Checked = True
        End If
        TextBox1.Text = App.Globals.Factor28

        ' Text71 holds the same palette-file path that LoadPaletteFromFile builds again for
        ' itself.
        App.Globals.Text71 = App.Globals.InstallFolder & App.StringTable.DecodeString(15191) & App.Globals.Text72

        cmbBoxLL.Items.Clear()
        cmbBoxLL.Items.Add(App.StringTable.DecodeString(15234))
        cmbBoxLL.Items.Add(App.StringTable.DecodeString(15251))
        ' Each StatusText/Show2 pair produces Value2: the first becomes the form caption and the
        ' second is kept as PreviousMessage.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(15268)
        App.StatusMessages.Show2()
        Me.Text = App.StatusMessages.Value2
        App.StatusMessages.StatusText = App.StringTable.DecodeString(15283)
        App.StatusMessages.Show2()
        App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
        ' GroupBox2 ends up enabled exactly when Option2Radio is checked, which is when Short80 is
        ' nonzero.
        If Option2Radio.Checked = False Then GroupBox2.Enabled = False
        If Option2Radio.Checked = True Then GroupBox2.Enabled = True
        TextBox1.Text = 10
        FillControlTexts()
        Dim nn As Short
        cbWidth.Items.Clear()

        ' Offers the widths 0 through 10 inclusive, eleven items in all.
        For nn = 0 To 10
            cbWidth.Items.Add(nn)
        Next nn
        cbWidth.Text = App.AppSettings2.FooterText

        If App.AppSettings3.IsReady = False Then
            LengthCombo.Enabled = False
        Else
            LengthCombo.Enabled = True
            cmbDec.Items.Clear()
            cmbDec.Items.Add(App.StringTable.DecodeString(12172))
            cmbDec.Items.Add(App.StringTable.DecodeString(9950))
            cmbDec.Items.Add(App.StringTable.DecodeString(12175))
            cmbDec.Items.Add(App.StringTable.DecodeString(12178))
            cmbDec.Items.Add(App.StringTable.DecodeString(12181))


            ' The channel number is set as the combo's text, not used as an item index.
            cmbDec.Text = CInt(App.AppSettings3.Channel)
            LoadGridConfig()
            ' If either SampleCount or DataIndexValue is zero, NgrCheck is cleared and ChannelMode
            ' and ModeCode are reset to 0.
            If App.AppSettings3.SampleCount = 0 Or App.AppSettings3.DataIndexValue = 0 Then
                NgrCheck.Checked = False
                App.AppSettings3.ChannelMode = 0
                App.AppSettings3.ModeCode = 0
            End If

            ' Records the selections as they stand right after LoadGridConfig has filled the
            ' lists.
            _savedDataIndex = cmbData.SelectedIndex
            _savedGridIndex = lstGridName.SelectedIndex
        End If

        ChangePalette()

        ResetColorSelection()

    End Sub

    ''' <summary>
    ''' Runs BuildPixelBitmap before LoadPaletteFromFile, which assigns its palette to _bitmap and
    ''' shows the result in PictureBox1.
    ''' </summary>
    Public Sub ChangePalette()
        Call BuildPixelBitmap()
        Call LoadPaletteFromFile()
    End Sub

    Private Sub LoadPaletteFromFile()

        Dim n As Short
        ' L is the first 1-based byte position read. Entries are four bytes apart, and each of the
        ' three loops starts one byte later: entry 0 is read from bytes 25, 26 and 27, entry 1
        ' from 29, 30 and 31, and the fourth byte of each group is never read.
        Dim L As Short = 25
        Dim value As Byte
        Dim j As Short
        On Error Resume Next
        Dim rgbcolor As String = App.Globals.InstallFolder & App.StringTable.DecodeString(15191) & App.Globals.Text72
        Dim i As Integer = FreeFile()
        'Open the file.

        FileOpen(i, rgbcolor, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)


        j = 0
        ' j counts entries, so the buffer slot is the entry number and not the file position.
        For n = L To LOF(i) Step 4
            FileGet(i, value, n)
            _byteBuffer1(j) = value
            j = j + 1

        Next n
        j = 0
        For n = L + 1 To LOF(i) Step 4
            FileGet(i, value, n)
            _byteBuffer2(j) = value
            j = j + 1

        Next n
        j = 0
        For n = L + 2 To LOF(i) Step 4
            FileGet(i, value, n)
            _blueChannel(j) = value
            j = j + 1

        Next n

        FileClose(i)

        Dim bmp As Bitmap
        Dim pal As System.Drawing.Imaging.ColorPalette
        Dim intmp As Integer
        Dim rgtmp, grtmp, bltmp As Short

        ' The 1x1 bitmap only supplies a ColorPalette object, because ColorPalette has no public
        ' constructor; the palette stays usable after the bitmap is disposed.
        bmp = New Bitmap(1, 1, _pixelFormat)

        pal = bmp.Palette
        bmp.Dispose()

        ' Fills entries 0 to 255, each fully opaque, using buffer 1 as red, buffer 2 as green and
        ' _blueChannel as blue, and copies the raw bytes into Bytes03, Bytes04 and Bytes05.
        For intmp = 0 To 255

            rgtmp = _byteBuffer1(intmp)
            App.Globals.Bytes03(intmp) = _byteBuffer1(intmp)
            grtmp = _byteBuffer2(intmp)
            App.Globals.Bytes04(intmp) = _byteBuffer2(intmp)
            bltmp = _blueChannel(intmp)
            App.Globals.Bytes05(intmp) = _blueChannel(intmp)
            pal.Entries(intmp) = (Color.FromArgb(255, rgtmp, grtmp, bltmp))
        Next intmp
        ' Image.Palette returns a copy, so the filled palette must be assigned back to each image
        ' for it to take effect there.
        App.Globals.Palette02 = pal
        App.PaletteAssets.BaseBitmap.Palette = pal
        _bitmap.Palette = pal
        PictureBox1.Image = _bitmap
        PictureBox1.Refresh()

    End Sub



    ''' <summary>
    ''' LoadGridConfig reads the UnitText file into _fileContent and the NameText file into cmbData
    ''' and cmbDataIndex. Both lists gain one item per record, so their positions stay matched.
    ''' </summary>
    Private Sub LoadGridConfig()
        cmbDataIndex.Items.Clear()
        cmbData.Items.Clear()


        ' VB concatenation treats Nothing as an empty string, so resetting to Nothing makes the
        ' first append start fresh.
        _fileContent = Nothing
        Dim gpstr As String
        gpstr = App.AppSettings3.UnitText
        Dim sr As StreamReader

        sr = New StreamReader(gpstr)

        ' Peek returns -1 at the end of the stream.
        Do While sr.Peek() <> -1
            _configLine = sr.ReadLine()

            If _configLine <> "" Then
                ' Blank lines are dropped. A line without the marker string is wrapped between a
                ' prefix and a suffix, while a line with it gets only its own trailing string;
                ' ParseGridColumns later searches for the same marker.
                If _configLine.Contains(App.StringTable.DecodeString(15298)) = False Then
                    _fileContent = _fileContent & App.StringTable.DecodeString(15301) & _configLine & App.StringTable.DecodeString(15310)
                Else
                    _fileContent = _fileContent & _configLine & App.StringTable.DecodeString(15321)

                End If
            End If
        Loop
        sr.Close()

        gpstr = App.AppSettings3.NameText
        sr = New StreamReader(gpstr)
        Do While sr.Peek() <> -1

            _rawRecord = sr.ReadLine
            ' Both fields are reset here because SplitRecord appends to them with &=.
            _dataName = Nothing
            _dataIndex = Nothing
            SplitRecord()
            Dim cb1 As Integer
            cb1 = cmbData.Items.Add(_dataName)
            Dim cb2 As Integer
            cb2 = cmbDataIndex.Items.Add(_dataIndex)


        Loop
        sr.Close()

        ' LoadGridConfig has no handler of its own; an out-of-range SelectedDataIndex raises an
        ' error that txtPath_TextChanged's Resume Next absorbs, continuing after the LoadGridConfig call.
        cmbData.Text = cmbData.Items(App.AppSettings3.SelectedDataIndex)

    End Sub

    ''' <summary>
    ''' Splits _rawRecord at the first separator: the characters before it go to _dataIndex and
    ''' those after it go to _dataName. Example: 12, the separator, then Ab gives _dataIndex 12 and
    ''' _dataName Ab. With no separator, IndexOf gives -1, so the first loop does not run and the
    ''' whole line becomes _dataName.
    ''' </summary>
    Private Sub SplitRecord()
        Dim t As Short
        t = _rawRecord.IndexOf(App.StringTable.DecodeString(15330))
        Dim achar As Char
        Dim i As Short
        For i = 0 To t - 1
            achar = _rawRecord.Substring(i, 1)
            _dataIndex &= achar
        Next i

        For i = t + 1 To _rawRecord.Length - 1
            achar = _rawRecord.Substring(i, 1)
            _dataName &= achar
        Next i

    End Sub

    ''' <summary>
    ''' ParseGridColumns finds cmbData.Text in _fileContent and scans forward from there, stopping
    ''' at a terminator string. At each marker it adds the next seven characters to lstGridIndex,
    ''' then adds the text from marker+8 up to a delimiter to lstGridName.
    ''' </summary>
    Private Sub ParseGridColumns()
        On Error GoTo L0
        Dim t As Integer
        Dim ss1 As String
        ss1 = cmbData.Text
        ' If the name is absent, t is -1, so Substring(-1, 1) in the first loop raises an error,
        ' control jumps to L0 and no items are added.
        t = ((_fileContent.IndexOf(ss1)))
        Dim dlindex As Integer
        Dim cc As Integer
        Dim j As Integer
        Dim [cchar] As Char
        ' If no match is found, the loop reaches index Length, where Substring raises an error
        ' that ends the method at L0.
        For cc = t To _fileContent.Length
            dlindex = cc
            [cchar] = _fileContent.Substring(cc, 1)
            If [cchar] = App.StringTable.DecodeString(15330) Then
                Exit For

            End If
        Next cc
        For j = t + 1 To _fileContent.Length
            [cchar] = _fileContent.Substring(j, 1)
            If [cchar] = App.StringTable.DecodeString(15333) Then
                Exit Sub
            End If
            If [cchar] = App.StringTable.DecodeString(15298) Then
                Dim i As Integer
                i = j + 1
                ' Example: a marker at position 40 gives the entry from positions 41 to 47 and the
                ' name from position 48 up to the delimiter.
                dlindex = j + 8
                Dim bankname As String
                bankname = _fileContent.Substring(i, 7)
                lstGridIndex.Items.Add((bankname))
                ' strD starts as Nothing for each marker, so each name holds only its own
                ' characters.
                Dim strD As String = Nothing
                For i = dlindex To ((_fileContent.Length) - 1)
                    [cchar] = (_fileContent.Substring(i, 1))
                    If [cchar] = App.StringTable.DecodeString(15336) Then
                        lstGridName.Items.Add(strD)
                        Exit For
                    End If
                    strD = strD & [cchar]
                Next i
            End If
        Next j
' This is the single exit for any error; items already added stay in the lists.
L0:
    End Sub

End Class
End Namespace
