' Prints one captured image on a landscape page, with a title above it and a caption and page
' number below, after the user has had a chance to edit the title and caption. The Load handler
' fills the dialog's texts through StatusMessages, seeds the caption from
' EncoderState.OpenedFilePath, and reads the trace count and the active MDI child. The print
' button shows the print dialog, builds PgSettings for the chosen printer and calls
' docToPrint.Print, which raises BeginPrint and then PrintPage. PrintPage relies on PgSettings,
' totalRowCount and RowsPerPage being set beforehand, and it loads the image from
' EncoderState.PrintCapturePath again for each page.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports App

Namespace PelmeLin
    ''' <summary>
    ''' Dialog that takes a title (TextBox3) and a caption (TextBox4) and prints the image at
    ''' EncoderState.PrintCapturePath on a landscape page, with the title above it and the caption and page
    ''' label below.
    ''' </summary>
    Public Class PrintB

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Dim WithEvents SampleDoc As System.Drawing.Printing.PrintDocument
        ''' <summary>
        ''' Page counter for the running job: BeginPrint resets it to 0 and PrintPage raises it
        ''' before drawing, so the first page is numbered 1.
        ''' </summary>
        Private currentPrintPage As Integer
        Private columnCounter As New List(Of Point)
        Private Const SRCCOPY As Integer = &HCC0020

        Dim actualSheetName As String
        Dim sheetToClone As String
        Dim chartImageFormat As System.Drawing.Imaging.ImageFormat
        Dim chartBitmap As Bitmap

        Private WithEvents docToPrint As New System.Drawing.Printing.PrintDocument
        ''' <summary>
        ''' Set in btnPrint_Click after the print dialog closes; PrintPage takes the printable area
        ''' from here, not from e.PageSettings.
        ''' </summary>
        Dim PgSettings As System.Drawing.Printing.PageSettings
        Dim PageLoaded As Boolean
        Dim sFile As String

        Dim pdf As Boolean
        Dim paperres As Single
        Dim wdth() As Single
        Dim data() As String
        Dim blnPrintNON As Boolean = False

        Dim startPrintRow As Long
        Dim EndPrintRow As Long
        Dim RowsPerPage As Integer
        Dim PrintTitle As String
        Dim ColumnWidthPercent As Single()
        Dim firstRowIndex As Long
        Dim lastRowIndex As Long
        Dim rowCount As Integer
        Dim columnCount As Short

        Dim printFont As Font
        Dim printFontStyle As New FontStyle()
        Dim StrFormat As StringFormat
        Dim marginBounds As Rectangle
        Dim pageBounds As Rectangle
        Dim sf As StringFormat
        Dim ColumnsPerPage As Short
        Dim RowHeight As Single
        Dim ColWidth As Single
        Dim MaxColumnAlign As Short
        Dim Align() As Short
        Dim actColNo() As Short
        Dim totalColNo As Single
        Dim tot As Long
        Dim Faktor As Single
        Dim backGroundHeight As Integer
        Dim backGroundWidth As Integer

        Dim _BitmapFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed

        Dim FS As System.IO.FileStream
        Dim st As Integer
        Dim et As Integer

        Dim ChartImage As Bitmap
        Dim PreviewConstCell As Integer
        Dim PreviewConstBottom As Integer
        Dim imgF As Image
        Dim imgB As Image
        Dim sFmtF As String
        Dim fileLength As Long
        Dim bImgF() As Byte
        Dim TileSize As Integer
        Dim paletteRed(256) As Byte
        Dim paletteGreen(256) As Byte
        Dim paletteBlue(256) As Byte
        Dim pxFmt_F As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed
        Dim SpecialColumns() As Short

        ''' <summary>
        ''' PrintPage compares the page counter with this value to decide whether more pages follow;
        ''' while it stays at 0, the first page ends the job.
        ''' </summary>
        Dim pageCount As Integer
        Dim actRowCount As Long
        Dim pageNumber As Integer
        Dim sErrMessage As String
        Dim imgPreview As Image
        ''' <summary>
        ''' Copied from EncoderState.TotalTraceCount on load; a value of 0 or below makes PrintPage
        ''' return without drawing anything.
        ''' </summary>
        Dim totalRowCount As Long
        Dim bFound As Boolean
        Dim fieldIndex() As Long
        Dim rangeStart As Long
        Dim rangeEnd As Long
        Dim rangeRowStart As Long
        Dim rangeRowEnd As Long
        Dim specialRowIndex As Short
        Dim rowIndex As Long
        Dim columnIndex As Short

        Dim GridFactor As Single
        Private GrLineWidth As Single
        Private bdr As Single
        Dim columnsSpan() As Single
        Dim FVal() As Single
        Dim columnLefts() As Single
        Dim CFvalX As Single
        Dim rowPoints As New List(Of Point)
        Dim interior_ As Single = 0
        Dim Gridlines As Boolean
        Dim FigureString As String
        Dim palette As System.Drawing.Imaging.ColorPalette
        Dim VLines() As Single
        Dim i, j As Long
        Dim xValues() As Single
        Dim yValues() As Single
        Dim xData() As Double
        Dim yData() As Double
        Dim SpecialRows() As Short
        Dim iStart As Integer
        Dim nLen As Integer
        Dim ColNum As Single
        Dim WaferW As Single
        Dim labelIndex As Short
        Dim labelX() As Single
        Dim labelY() As Single
        Dim scaleX As Single
        Dim scaleY As Single
        Dim labels(99) As Label
        Dim margins As PageMargins

        <DllImport("gdi32.dll", EntryPoint:="BitBlt", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
        End Function

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub


        Private Sub PrintB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The form stays hidden while its texts are filled in and is shown again at the end of
            ' Load.
            Me.Visible = False


            ' The culture is built from a decoded culture name and becomes the process-wide
            ' default for thread cultures.
            Dim customCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
            System.Globalization.CultureInfo.DefaultThreadCurrentCulture = customCulture


            ' Each text is fetched by setting StatusMessages.StatusText, calling Show2 and only
            ' then reading Value2. The dialog title is that value with one decoded substring
            ' removed.
            StatusMessages.StatusText = StringTable.DecodeString(35168)

            StatusMessages.Show2()
            Dim s = StatusMessages.Value2.Replace(StringTable.DecodeString(15333), "")
            Me.Text = s
            ' The caption defaults to the file-name part of the path in EncoderState.OpenedFilePath.
            TextBox4.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            StatusMessages.StatusText = StringTable.DecodeString(63213)
            StatusMessages.Show2()
            TextBox3.Text = StatusMessages.Value2

            StatusMessages.StatusText = StringTable.DecodeString(61412)
            StatusMessages.Show2()
            Label3.Text = StatusMessages.Value2
            ReDim fieldIndex(0)
            TimingSettings.TimingTicks = 0
            totalRowCount = EncoderState.TotalTraceCount
            bFound = False
            ' RowsPerPage becomes 1 only when the active child is a MainForm; otherwise it keeps
            ' its default of 0.
            EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim MF As MainForm = EncoderState.ActiveScanForm
                RowsPerPage = 1
            End If

            Me.Visible = True
        End Sub

        ''' <summary>
        ''' Closes the dialog with a Cancel result and prints nothing.
        ''' </summary>
        Private Sub Cancel_Button_Click1(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub


#Region "PRINT OF SHAPES"

        ''' <summary>
        ''' Handles both documents, so every print job numbers its pages from 1 whichever document
        ''' raises the event.
        ''' </summary>
        Private Sub SampleDoc_BeginPrint(sender As Object, e As PrintEventArgs) Handles SampleDoc.BeginPrint, docToPrint.BeginPrint

            currentPrintPage = 0
        End Sub


        Private Sub docToPrint_PrintPage(sender As Object, e As PrintPageEventArgs) Handles docToPrint.PrintPage
            ' Under On Error Resume Next, a failing statement, such as loading a missing image
            ' file, is skipped and the rest of the page still runs, so the texts can print without
            ' the image.
            On Error Resume Next
            If totalRowCount <= 0 Then Exit Sub

            currentPrintPage += 1
            pageNumber = currentPrintPage

            ' Lets the form process pending window messages between pages.
            Application.DoEvents()

            If currentPrintPage < pageCount Then

                e.HasMorePages = True
            Else

                e.HasMorePages = False
            End If


            ' Row position for this page, for example startPrintRow 3, RowsPerPage 1 and page 2
            ' give 3 + 1 * 1 = 4. The ticks take 4 because startPrintRow exceeds 1; with
            ' startPrintRow at 1 or less they would take one less.
            actRowCount = startPrintRow + RowsPerPage * (currentPrintPage - 1)

            If startPrintRow > 1 Then TimingSettings.TimingTicks = actRowCount Else TimingSettings.TimingTicks = actRowCount - 1


            Dim font As New Font(StringTable.DecodeString(3078), 8)
            Dim font1 As New Font(StringTable.DecodeString(3078), 14)
            Dim drawFormat As New StringFormat()
            blnPrintNON = False

            ' The printable area's height serves as the horizontal extent and its width as the
            ' vertical one, matching a landscape page. For example, an area 850 wide and 1100 high
            ' gives x = 1100 and y = 850.
            Dim x As Long = PgSettings.PrintableArea.Height
            Dim y As Long = PgSettings.PrintableArea.Width

            ' The image margins are 10 at left and right and 100 at top and bottom. In the example
            ' the image is 1080 wide and 650 high at (10, 100), ending at 750. That leaves room
            ' for the title at 30 and for the caption and page number at y - 40 = 810 and y - 20 =
            ' 830.
            Dim tMarginx As Integer = 10
            Dim tMarginy As Integer = 100

            Dim ppHeight As Integer = x - tMarginx * 2
            Dim ppWidth As Integer = y - tMarginy * 2

            Dim pbrx As Integer = tMarginx + ppHeight
            Dim pbry As Integer = ppWidth + tMarginy

            Dim rpt As Single = x - tMarginx * 2
            Dim ppb As Single = tMarginx + rpt + 2

            ' With fewer rows than RowsPerPage, the image width shrinks in proportion. For
            ' example, x = 1100, totalRowCount 1 and RowsPerPage 2 give ppb - tMarginx = 1082 and
            ' ppHeight = 1 * 1082 / 2 = 541.
            If totalRowCount < RowsPerPage Then

                ppHeight = totalRowCount * (ppb - tMarginx) / RowsPerPage

            End If

            ' The bitmap is opened for each page and disposed right after drawing, so the image
            ' file is not kept open between pages.
            Dim cHistSheet As New Bitmap(EncoderState.PrintCapturePath)

            e.Graphics.DrawImage(cHistSheet, tMarginx, tMarginy, ppHeight, ppWidth)
            cHistSheet.Dispose()
            Dim sss As String

            ' The form's labels act as a measuring aid: once their Text is set, their on-screen
            ' Width is used to right-align the page number 10 units before x and to centre the
            ' title and caption around x / 2. The Width is not measured on the printer's Graphics.
            lblLabel.Text = CStr(pageNumber)
            sss = CStr(pageNumber)

            Dim xxx As Single = x - lblLabel.Width - 10
            drawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            e.Graphics.DrawString(sss, font, Brushes.Black, xxx, y - 20, drawFormat)
            lblHeader.Text = TextBox3.Text
            sss = TextBox3.Text
            xxx = x / 2 - lblHeader.Width / 2
            drawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            e.Graphics.DrawString(sss, font1, Brushes.Black, xxx, 30, drawFormat)

            lblLabel.Text = TextBox4.Text
            sss = TextBox4.Text
            xxx = x / 2 - lblLabel.Width / 2

            drawFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            e.Graphics.DrawString(sss, font, Brushes.Black, xxx, y - 40, drawFormat)

            font.Dispose()
            font1.Dispose()
            e.Graphics.Dispose()

        End Sub
#End Region


        Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
            Dim dr As DialogResult

            ' Attaching the document makes the printer chosen in the dialog land in
            ' docToPrint.PrinterSettings, which the next step copies into PgSettings whether or
            ' not the user confirmed.
            PrintDialog1.Document = docToPrint
            dr = PrintDialog1.ShowDialog()
            ' PrintPage reads its sizes from this new PageSettings, built for the printer chosen in
            ' the dialog.
            PgSettings = New System.Drawing.Printing.PageSettings(docToPrint.PrinterSettings)
            If dr = DialogResult.OK Then

                Me.Cursor = Cursors.WaitCursor
                docToPrint.DefaultPageSettings.Landscape = True
                btnPrint.Enabled = False

                ' Print runs the BeginPrint and PrintPage handlers before it returns, so the
                ' cursor and button are restored and the dialog closes only after the job has been
                ' handed to the printer.
                docToPrint.Print()
                Me.Cursor = Cursors.Default
                btnPrint.Enabled = True
                Me.Close()
            Else
                Me.Cursor = Cursors.Default
                Me.Close()
            End If
        End Sub

        ''' <summary>
        ''' Holds margins, resolution and paper size as whole numbers; the margins field is of this
        ''' type.
        ''' </summary>
        Private Structure PageMargins
            Public Left As Integer
            Public Top As Integer
            Public Right As Integer
            Public Bottom As Integer
            Public Resolution As Integer
            Public Size As PrintSize
        End Structure

        Private Structure PrintSize
            Public Width As Integer
            Public Height As Integer
        End Structure
    End Class
End Namespace
