' Stand-in for the PDFCreatorPilot COM library (PDFCreatorPilotLib.PDFDocument4 and its enums),
' written from PelmeLin's callers (dlgPDF) and handing the work on to PDFsharp. Coordinates are
' in units of PageResolution dots per inch from the top-left corner of the page. The enum values
' are this stand-in's own.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Public Enum PaperOrientation
    poPortrait = 0
    poLandscape = 1
End Enum

Public Enum PaperFormat
    pfA3 = 1
    pfA4 = 2
    pfA5 = 3
    pfLetter = 4
    pfLegal = 5
End Enum

Public Enum fontCharset
    fcDefault = 0
    fcANSI = 1
End Enum

Public Enum ColorSpaceType
    cstDefaultRGB = 0
End Enum

Public Enum LineCapStyle
    lcsButt = 0
    lcsRound = 1
    lcsProjectingSquare = 2
End Enum

Public Enum TextAlign
    taLeft = 0
    taCenter = 1
    taRight = 2
End Enum

Public Enum VerticalAlign
    vaTop = 0
    vaCenter = 1
    vaBottom = 2
End Enum

Public Enum TextRenderingMode
    trFillText = 0
    trStrokeText = 1
    trFillAndStroke = 2
    trFillStrokeAndAddPathForClipping = 6
End Enum

Public Class PDFDocument4
    Private ReadOnly _doc As New PdfDocument
    Private _page As PdfPage
    Private _gfx As XGraphics
    Private _path As New XGraphicsPath
    Private ReadOnly _fonts As New List(Of KeyValuePair(Of String, XFontStyleEx))
    Private ReadOnly _images As New List(Of XImage)
    Private _font As XFont
    Private _stroke As XColor = XColors.Black
    Private _fill As XColor = XColors.Black
    Private _lineWidth As Double = 1
    Private _dash As Double()
    Private _cap As XLineCap = XLineCap.Flat
    Private _opacity As Double = 1
    Private _renderMode As TextRenderingMode = TextRenderingMode.trFillText
    Private ReadOnly _states As New Stack(Of XGraphicsState)
    Private _orientation As PaperOrientation = PaperOrientation.poPortrait
    Private _size As PaperFormat = PaperFormat.pfA4
    Private _resolution As Integer = 72
    Public Property PageWidth As Double
    Public Property PageHeight As Double
    ''' <summary>Degrees, counter-clockwise, for the text shown next.</summary>
    Public Property TextAngle As Double

    Shared Sub New()
        If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New SystemFontResolver
    End Sub

    Public Sub New()
        ' Compressed streams written here fail their zlib checksum in PDF readers, so they are left uncompressed.
        _doc.Options.NoCompression = True
        _doc.Options.CompressContentStreams = False
        SetPaper()
    End Sub

    Public Property PageResolution As Integer
        Get
            Return _resolution
        End Get
        Set(value As Integer)
            PageWidth = PageWidth * value / _resolution
            PageHeight = PageHeight * value / _resolution
            _resolution = value
        End Set
    End Property

    Public Property PageOrientation As PaperOrientation
        Get
            Return _orientation
        End Get
        Set(value As PaperOrientation)
            _orientation = value
            SetPaper()
        End Set
    End Property

    Public Property PageSize As PaperFormat
        Get
            Return _size
        End Get
        Set(value As PaperFormat)
            _size = value
            SetPaper()
        End Set
    End Property

    ' Paper sizes in points (1/72 inch).
    Private Sub SetPaper()
        Dim w, h As Double
        Select Case _size
            Case PaperFormat.pfA3 : w = 842 : h = 1191
            Case PaperFormat.pfA5 : w = 420 : h = 595
            Case PaperFormat.pfLetter : w = 612 : h = 792
            Case PaperFormat.pfLegal : w = 612 : h = 1008
            Case Else : w = 595 : h = 842
        End Select
        If _orientation = PaperOrientation.poLandscape Then
            Dim t = w : w = h : h = t
        End If
        PageWidth = w * _resolution / 72
        PageHeight = h * _resolution / 72
    End Sub

    Private ReadOnly Property Scale As Double
        Get
            Return 72.0 / _resolution
        End Get
    End Property

    ' The page is made on the first drawing, so that its size can be set before.
    Private ReadOnly Property G As XGraphics
        Get
            If _gfx Is Nothing Then
                _page = _doc.AddPage()
                _page.Width = XUnit.FromPoint(PageWidth * Scale)
                _page.Height = XUnit.FromPoint(PageHeight * Scale)
                _gfx = XGraphics.FromPdfPage(_page)
                _gfx.ScaleTransform(Scale)
            End If
            Return _gfx
        End Get
    End Property

    Public Sub NewPage()
        G.Dispose()
        _gfx = Nothing
        _states.Clear()
        Dim unused = G
    End Sub

    Public Sub SaveToFile(fileName As String, openAfterSave As Boolean)
        Dim unused = G
        _gfx.Dispose()
        _gfx = Nothing
        _doc.Save(fileName)
        If openAfterSave Then
            Try
                Process.Start(fileName)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub SetTitle(text As String, charset As fontCharset)
        _doc.Info.Title = text
    End Sub
    Public Sub SetSubject(text As String, charset As fontCharset)
        _doc.Info.Subject = text
    End Sub
    Public Sub SetProducer(text As String, charset As fontCharset)
        _doc.Info.Elements.SetString("/Producer", text)
    End Sub
    Public Sub SetCreator(text As String, charset As fontCharset)
        _doc.Info.Creator = text
    End Sub

    Public Function AddFont(name As String, bold As Boolean, italic As Boolean, underline As Boolean, strikeout As Boolean, charset As fontCharset) As Integer
        Dim style = XFontStyleEx.Regular
        If bold Then style = style Or XFontStyleEx.Bold
        If italic Then style = style Or XFontStyleEx.Italic
        If underline Then style = style Or XFontStyleEx.Underline
        If strikeout Then style = style Or XFontStyleEx.Strikeout
        _fonts.Add(New KeyValuePair(Of String, XFontStyleEx)(name, style))
        Return _fonts.Count - 1
    End Function

    Public Sub UseFont(fontId As Integer, size As Double)
        _font = New XFont(_fonts(fontId).Key, size, _fonts(fontId).Value)
    End Sub

    Private Function Rgb(r As Double, g As Double, b As Double) As XColor
        Return XColor.FromArgb(CInt(_opacity * 255), CInt(Clamp(r) * 255), CInt(Clamp(g) * 255), CInt(Clamp(b) * 255))
    End Function
    Private Shared Function Clamp(v As Double) As Double
        Return Math.Max(0, Math.Min(1, v))
    End Function

    ''' <summary>RGB parts from 0 to 1; the fourth part is not used for RGB.</summary>
    Public Sub SetColorStroke(r As Double, g As Double, b As Double, k As Double)
        _stroke = Rgb(r, g, b)
    End Sub
    Public Sub SetColorFill(r As Double, g As Double, b As Double, k As Double)
        _fill = Rgb(r, g, b)
    End Sub
    Public Sub SetColorSpaceType(type As ColorSpaceType)
    End Sub

    Public Sub SetOpacity(opacity As Double)
        _opacity = Clamp(opacity)
        _stroke = XColor.FromArgb(CInt(_opacity * 255), _stroke)
        _fill = XColor.FromArgb(CInt(_opacity * 255), _fill)
    End Sub

    Public Sub SetLineWidth(width As Double)
        _lineWidth = width
    End Sub

    ''' <summary>A PDF dash pattern such as "[3 2] 0"; an empty one draws solid lines.</summary>
    Public Sub SetLineDash(pattern As String)
        Dim inner = pattern
        Dim open = pattern.IndexOf("["c), close = pattern.IndexOf("]"c)
        If open >= 0 AndAlso close > open Then inner = pattern.Substring(open + 1, close - open - 1)
        Dim parts = inner.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
        Dim values As New List(Of Double)
        For Each p In parts
            Dim v As Double
            ' Unlike the PDF dash operator, the phase after the closing bracket is ignored and
            ' entries of zero are dropped, so a pattern that relies on either draws differently.
            If Double.TryParse(p, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) AndAlso v > 0 Then values.Add(v)
        Next
        _dash = If(values.Count = 0, Nothing, values.ToArray())
    End Sub

    Public Sub SetLineCapStyle(style As LineCapStyle)
        _cap = If(style = LineCapStyle.lcsRound, XLineCap.Round, If(style = LineCapStyle.lcsProjectingSquare, XLineCap.Square, XLineCap.Flat))
    End Sub

    Public Sub SetTextRenderingMode(mode As TextRenderingMode)
        _renderMode = mode
    End Sub

    Public Sub SaveGraphicsState()
        _states.Push(G.Save())
    End Sub
    Public Sub RestoreGraphicsState()
        If _states.Count > 0 Then G.Restore(_states.Pop())
    End Sub

    Private Function Pen() As XPen
        Dim p As New XPen(_stroke, _lineWidth) With {.LineCap = _cap}
        If _dash IsNot Nothing Then p.DashPattern = _dash.Select(Function(d) d / Math.Max(_lineWidth, 0.01)).ToArray()
        Return p
    End Function

    Private _current As XPoint
    Private _figureOpen As Boolean

    Public Sub MoveTo(x As Double, y As Double)
        _path.StartFigure()
        _current = New XPoint(x, y)
        _figureOpen = True
    End Sub

    Public Sub DrawLineTo(x As Double, y As Double)
        Dim p As New XPoint(x, y)
        _path.AddLine(_current, p)
        _current = p
    End Sub

    Public Sub DrawRectangle(x As Double, y As Double, width As Double, height As Double, angle As Double)
        _path.AddRectangle(x, y, width, height)
    End Sub

    Public Sub DrawEllipse(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        _path.AddEllipse(Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
    End Sub

    Public Sub DrawCircle(x As Double, y As Double, radius As Double)
        _path.AddEllipse(x - radius, y - radius, 2 * radius, 2 * radius)
    End Sub

    Public Sub Stroke()
        G.DrawPath(Pen(), _path)
        _path = New XGraphicsPath
    End Sub

    Public Sub Fill()
        G.DrawPath(New XSolidBrush(_fill), _path)
        _path = New XGraphicsPath
    End Sub

    Public Sub FillAndStroke()
        G.DrawPath(Pen(), New XSolidBrush(_fill), _path)
        _path = New XGraphicsPath
    End Sub

    Public Sub Clip()
        G.IntersectClip(_path)
        _path = New XGraphicsPath
    End Sub

    Public Function AddImageFromFile(fileName As String) As Integer
        _images.Add(XImage.FromFile(fileName))
        Return _images.Count - 1
    End Function

    Public Sub DrawImage(handle As Integer, x As Double, y As Double, width As Double, height As Double, angle As Double)
        Dim state = G.Save()
        If angle <> 0 Then G.RotateAtTransform(-angle, New XPoint(x, y))
        G.DrawImage(_images(handle), x, y, width, height)
        G.Restore(state)
    End Sub

    Private ReadOnly Property CurrentFont As XFont
        Get
            If _font Is Nothing Then _font = New XFont("Arial", 10)
            Return _font
        End Get
    End Property

    ' Text is drawn with its top-left corner at (x, y), turned by TextAngle about that point.
    Private Sub DrawText(text As String, x As Double, y As Double)
        Dim state = G.Save()
        If TextAngle <> 0 Then G.RotateAtTransform(-TextAngle, New XPoint(x, y))
        Dim brush = New XSolidBrush(_fill)
        If _renderMode = TextRenderingMode.trFillText Then
            G.DrawString(text, CurrentFont, brush, New XPoint(x, y), XStringFormats.TopLeft)
        Else
            ' In PDF, mode 1 only strokes and mode 6 also adds the text to the clipping path; here
            ' every mode other than trFillText both fills and strokes the outline, and no clip is
            ' set.
            Dim p As New XGraphicsPath
            p.AddString(text, CurrentFont.FontFamily, CurrentFont.Style, CurrentFont.Size, New XPoint(x, y), XStringFormats.TopLeft)
            G.DrawPath(Pen(), brush, p)
        End If
        G.Restore(state)
    End Sub

    Public Sub ShowTextAt(x As Double, y As Double, text As String)
        DrawText(text, x, y)
    End Sub

    Public Sub ShowUnicodeTextAt(x As Double, y As Double, text As String)
        DrawText(text, x, y)
    End Sub

    Public Function GetUnicodeTextWidth(text As String) As Double
        Return G.MeasureString(text, CurrentFont).Width
    End Function

    Public Function GetUnicodeTextHeight(text As String) As Double
        Return G.MeasureString(text, CurrentFont).Height
    End Function

    ''' <summary>One line of text aligned in the box (x1, y1)-(x2, y2).</summary>
    Public Sub ShowUnicodeTextAligned(x1 As Double, y1 As Double, x2 As Double, y2 As Double, align As TextAlign, vAlign As VerticalAlign, text As String)
        Dim size = G.MeasureString(text, CurrentFont)
        DrawText(text, AlignX(x1, x2, size.Width, align), AlignY(y1, y2, size.Height, vAlign))
    End Sub

    ''' <summary>Text broken into lines (at line breaks and to fit the box width) and aligned in the box.</summary>
    Public Sub ShowUnicodeTextLines(x1 As Double, y1 As Double, x2 As Double, y2 As Double, lineSpacing As Double, align As TextAlign, vAlign As VerticalAlign, text As String)
        Dim lines As New List(Of String)
        For Each para In text.Replace(vbCrLf, vbLf).Split(ChrW(10))
            Dim line = ""
            For Each word In para.Split(" "c)
                Dim attempt = If(line = "", word, line & " " & word)
                If line <> "" AndAlso G.MeasureString(attempt, CurrentFont).Width > x2 - x1 Then
                    lines.Add(line) : line = word
                Else
                    line = attempt
                End If
            Next
            lines.Add(line)
        Next
        Dim lineHeight = If(lineSpacing > 0, lineSpacing, CurrentFont.GetHeight())
        Dim y = AlignY(y1, y2, lineHeight * lines.Count, vAlign)
        For Each line In lines
            DrawText(line, AlignX(x1, x2, G.MeasureString(line, CurrentFont).Width, align), y)
            y += lineHeight
        Next
    End Sub

    Private Shared Function AlignX(x1 As Double, x2 As Double, width As Double, align As TextAlign) As Double
        Return If(align = TextAlign.taCenter, (x1 + x2 - width) / 2, If(align = TextAlign.taRight, x2 - width, x1))
    End Function
    Private Shared Function AlignY(y1 As Double, y2 As Double, height As Double, align As VerticalAlign) As Double
        Return If(align = VerticalAlign.vaCenter, (y1 + y2 - height) / 2, If(align = VerticalAlign.vaBottom, y2 - height, y1))
    End Function
End Class

''' <summary>Finds TrueType fonts in the system font folders for PDFsharp, falling back to a sans face.</summary>
Friend Class SystemFontResolver
    Implements IFontResolver
    Private Shared ReadOnly Files As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Shared Sub New()
        For Each folder In {Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts", "/usr/local/share/fonts"}
            If folder <> "" AndAlso Directory.Exists(folder) Then
                For Each f In Directory.GetFiles(folder, "*.ttf", SearchOption.AllDirectories)
                    Files(Path.GetFileNameWithoutExtension(f)) = f
                Next
            End If
        Next
    End Sub

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Dim baseName = familyName.Replace(" ", "")
        Dim suffixes = If(isBold, If(isItalic, {"-BoldItalic", "-BoldOblique", "bi", "-Bold", "bd", ""}, {"-Bold", "bd", ""}),
                          If(isItalic, {"-Italic", "-Oblique", "i", ""}, {"", "-Regular"}))
        For Each name In {baseName, "DejaVuSans", "LiberationSans"}
            For Each s In suffixes
                If Files.ContainsKey(name & s) Then Return New FontResolverInfo(name & s)
            Next
        Next
        If Files.Count = 0 Then Throw New FileNotFoundException("No TrueType font found for " & familyName)
        Return New FontResolverInfo(Files.Keys.First())
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return File.ReadAllBytes(Files(faceName))
    End Function
End Class
