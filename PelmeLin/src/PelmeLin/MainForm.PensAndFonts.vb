' Builds the pens and fonts that the chart drawing code reads from DrawState, and handles a
' polling timer tick. Pen routines take their width and color from DrawState fields such as
' Step_Pen_Width, FG_COLOR and Step_Line_Style. LoadFontSettings builds its font from
' Globals.Buffer slots, while ApplyFontFromList and LoadInvertedColorAndFont use the row of
' Globals.Grid at Step_Selected_Index. Each font routine checks the stored font name or index
' against a list, falls back to a default name when it is not found, and writes the corrected
' value back to its slot.
#Region "Imports"

Imports App

#End Region

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "New Functions"

    ''' <summary>
    ''' Changes the existing DrawState.PEN in place instead of creating a new one, so PEN must
    ''' already exist; it becomes a 1-pixel, solid pen in the foreground color.
    ''' </summary>
    Private Sub ResetThinSolidPen()
        DrawState.PEN.Width = 1

        DrawState.PEN.Color = DrawState.FG_COLOR

        DrawState._ChartPen = True
        DrawState.PEN.DashCap = Drawing2D.DashCap.Round
        DrawState.PEN.DashStyle = Drawing2D.DashStyle.Solid

        DrawState._ChartPen = True
    End Sub

    ''' <summary>
    ''' Replaces PEN with a new pen, whose brush color is then overridden by FG_COLOR.
    ''' Step_Line_Style 0 gives a solid line, 1 a dotted line and 2 a dashed line; any other value
    ''' keeps the new pen's default solid style.
    ''' </summary>
    Private Sub ConfigureDashedPen()
        ' Create Coordination Pen
        Dim br As New SolidBrush(DrawState.PEN_BRUSH_COLOR)
        DrawState.PEN = New Pen(br)

        DrawState.PEN.Width = DrawState.Step_Pen_Width

        DrawState.PEN.Color = DrawState.FG_COLOR

        If DrawState.Step_Line_Style = 0 Then
            DrawState._ChartPen = True
            DrawState.PEN.DashCap = Drawing2D.DashCap.Round
            DrawState.PEN.DashStyle = Drawing2D.DashStyle.Solid
        End If
        If DrawState.Step_Line_Style = 1 Then
            DrawState.PEN.DashCap = Drawing2D.DashCap.Round
            ' Dash pattern entries are multiples of the pen width, so at width 3 this gives
            ' 3-pixel dots with 3-pixel gaps, and {5, 2, 5, 2} below gives 15-pixel dashes with
            ' 6-pixel gaps.
            DrawState.PEN.DashPattern = New Single() {1, 1, 1, 1}
        End If
        If DrawState.Step_Line_Style = 2 Then
            DrawState.PEN.DashCap = Drawing2D.DashCap.Round
            DrawState.PEN.DashPattern = New Single() {5, 2, 5, 2}
        End If
        DrawState._ChartPen = True
    End Sub

    ''' <summary>
    ''' The pen is 4 pixels wider than the step pen, so when it strokes the same path as PEN it
    ''' reaches 2 pixels past each side of that line.
    ''' </summary>
    Private Sub CreateBlackHighlightPen()
        Dim br As New SolidBrush(Color.Black)
        DrawState.PEN_SELECTED = New Pen(br)

        DrawState.PEN_SELECTED.Width = DrawState.Step_Pen_Width + 4

        DrawState._ChartPen = True
        DrawState.PEN_SELECTED.DashCap = Drawing2D.DashCap.Round
        DrawState.PEN_SELECTED.DashStyle = Drawing2D.DashStyle.Solid

        DrawState._ChartPen = True
    End Sub
    ''' <summary>
    ''' Creates a matched pair of 2-pixel pens. If the white dotted pen is stroked over the black
    ''' solid one on the same path, the line alternates between black and white.
    ''' </summary>
    Public Sub CreatePenSelectedBlack_White()
        Dim br As New SolidBrush(Color.Black)
        DrawState.PenSelectedBlack = New Pen(br)

        DrawState.PenSelectedBlack.Width = 2

        DrawState.PenSelectedBlack.DashCap = Drawing2D.DashCap.Round
        DrawState.PenSelectedBlack.DashStyle = Drawing2D.DashStyle.Solid

        br = New SolidBrush(Color.White)
        DrawState.PenSelectedWhite = New Pen(br)

        DrawState.PenSelectedWhite.Width = 2

        DrawState.PenSelectedWhite.DashCap = Drawing2D.DashCap.Round
        DrawState.PenSelectedWhite.DashStyle = Drawing2D.DashStyle.Dot
    End Sub

    ''' <summary>
    ''' Writes the same PEN_SELECTED field as CreateBlackHighlightPen and CreateWhiteDashedPen, so
    ''' whichever of the three runs last sets the selection pen.
    ''' </summary>
    Private Sub CreateBlackSelectionPen()
        Dim br As New SolidBrush(Color.Black)
        DrawState.PEN_SELECTED = New Pen(br)

        DrawState.PEN_SELECTED.Width = 2

        DrawState._ChartPen = True
        DrawState.PEN_SELECTED.DashCap = Drawing2D.DashCap.Round
        DrawState.PEN_SELECTED.DashStyle = Drawing2D.DashStyle.Solid

        DrawState._ChartPen = True
    End Sub
    Public Sub CreatePenSelectedBlack()
        Dim br As New SolidBrush(Color.Black)
        DrawState.PenSelectedBlack = New Pen(br)

        ' Two pixels wider than the step line, so a Step_Pen_Width of 3 gives 5.
        DrawState.PenSelectedBlack.Width = DrawState.Step_Pen_Width + 2

        DrawState.PenSelectedBlack.DashCap = Drawing2D.DashCap.Round
        DrawState.PenSelectedBlack.DashStyle = Drawing2D.DashStyle.Solid
        DrawState._ChartPen = True

        DrawState._ChartPen = True
    End Sub
    Private Sub CreateWhiteDashedPen()
        Dim br As New SolidBrush(Color.White)
        DrawState.PEN_SELECTED = New Pen(br)

        DrawState.PEN_SELECTED.Width = DrawState.Step_Pen_Width + 2

        DrawState._ChartPen = True
        DrawState.PEN_SELECTED.DashCap = Drawing2D.DashCap.Round
        DrawState.PEN_SELECTED.DashStyle = Drawing2D.DashStyle.Dash
        DrawState._ChartPen = True
    End Sub


    ''' <summary>
    ''' Reads Buffer slots 1-3 as the RGB color, 16 as the font name, 4 as its index in fontsType,
    ''' 14 as a size divisor, 6 as a size factor and 5 as a style code. The results go to
    ''' Step_TextFontName and Step_TextFontBrush.
    ''' </summary>
    Private Sub LoadFontSettings()
        Dim FStyle As FontStyle
        Dim FSize As Short
        Dim FName As String
        DrawState.Step_TextFontRed = Globals.Buffer(1)
        DrawState.Step_TextFontGreen = Globals.Buffer(2)
        DrawState.Step_TextFontBlue = Globals.Buffer(3)
        ' Color.FromArgb throws ArgumentException if any component is outside 0-255.
        DrawState.Step_TextFontColor = Color.FromArgb(DrawState.Step_TextFontRed, DrawState.Step_TextFontGreen, DrawState.Step_TextFontBlue)
        Dim TF41 As Short = Globals.Buffer(4)
        Dim loc1 As Integer
        FName = ""
        Dim TF44 As String = Globals.Buffer(16)
        ' In VB, comparing a String to Nothing with = is also true for an empty string, so an
        ' empty name is treated as missing.
        If TF44 = Nothing Then
            loc1 = -1
        Else
            loc1 = Array.IndexOf(DrawState.fontsType, TF44)
        End If
        ' An unknown name is replaced by the default name, and the combo box selection is synced
        ' to it. If the default name is also missing from fontsType, IndexOf returns -1 and the
        ' combo box selection is cleared.
        If loc1 < 0 Then
            Globals.Buffer(16) = StringTable.DecodeString(3078)
            Globals.Buffer(4) = Array.IndexOf(DrawState.fontsType, StringTable.DecodeString(3078))
            FName = Globals.Buffer(16)
            My.Forms.MDIParent1.cboFont.SelectedIndex = Globals.Buffer(4)
        End If
        If loc1 >= 0 Then
            Globals.Buffer(4) = Array.IndexOf(DrawState.fontsType, Globals.Buffer(16))
            FName = Globals.Buffer(16)
            My.Forms.MDIParent1.cboFont.SelectedIndex = Globals.Buffer(4)
        End If
        Dim TextFontSize As Single
        ' A divisor of zero or less is replaced by 1, so the size calculation never divides by
        ' zero.
        If Globals.Buffer(14) > 0 Then
            TextFontSize = Globals.Buffer(14)
        Else
            TextFontSize = 1
        End If
        Dim BaseLineDiv As Single = Globals.Buffer(6)
        ' The size scales with the picture width, for example 2 * 800 / 100 = 16. Assigning to a
        ' Short rounds the result and throws OverflowException above 32767.
        FSize = Globals.Buffer(6) * picWattefall.Width / TextFontSize

        ' A factor of zero or less is replaced by the value typed in txtFSize, and the size is
        ' recalculated. New Font throws if the final size is not positive.
        If Globals.Buffer(6) <= 0 Then
            Globals.Buffer(6) = My.Forms.MDIParent1.txtFSize.Text
            FSize = Globals.Buffer(6) * picWattefall.Width / TextFontSize
        End If


        ' Style codes 0-3 map to Regular, Bold, Italic and Bold+Italic. Any other code leaves
        ' FStyle at its default value, Regular.
        If Globals.Buffer(5) = 1 Then
            FStyle = FontStyle.Bold
        End If
        If Globals.Buffer(5) = 2 Then
            FStyle = FontStyle.Italic
        End If
        If Globals.Buffer(5) = 3 Then
            FStyle = FontStyle.Bold Or FontStyle.Italic
        End If
        If Globals.Buffer(5) = 0 Then
            FStyle = FontStyle.Regular
        End If

        DrawState.Step_TextFontName = New Font(FName, FSize, FStyle)
        DrawState.Step_TextFontBrush = New SolidBrush(DrawState.Step_TextFontColor)
        _fontRefreshPending = False
    End Sub
    ''' <summary>
    ''' Builds _labelFont from the selected Grid row. Column 4 holds the font index, 19 the name, 5
    ''' the style code and 6 the size in points, which is used without scaling.
    ''' </summary>
    Private Sub ApplyFontFromList()
        Dim FStyle As FontStyle
        Dim FName As String
        Dim Step_TextFontSelected As Short = Globals.Grid(DrawState.Step_Selected_Index, 4)
        ' An index outside the combo range is replaced by ToolsCategory_Selected_Index, and that
        ' value is written back to the row.
        If Step_TextFontSelected > My.Forms.MDIParent1.cboFont.Items.Count Or Step_TextFontSelected < 0 Then
            Step_TextFontSelected = DrawState.ToolsCategory_Selected_Index
            Globals.Grid(DrawState.Step_Selected_Index, 4) = Step_TextFontSelected
        End If

        ' A blank or missing name is filled with the default name and stored in the row.
        If Globals.Grid(DrawState.Step_Selected_Index, 19) = "" Or Globals.Grid(DrawState.Step_Selected_Index, 19) = Nothing Then
            FName = StringTable.DecodeString(3078)
            Globals.Grid(DrawState.Step_Selected_Index, 19) = FName
            Globals.Grid(DrawState.Step_Selected_Index, 4) = Step_TextFontSelected
        End If

        If Globals.Grid(DrawState.Step_Selected_Index, 19) <> Nothing Then
            Step_TextFontSelected = 0
            FName = Globals.Grid(DrawState.Step_Selected_Index, 19)
            Dim loc1 As Integer
            Dim count1 As Integer = My.Forms.MDIParent1.cboFont.Items.Count
            ' Linear search through the combo items; Exit For leaves loc1 at the match. With no
            ' match, the loop ends with loc1 equal to count1, which the next check detects.
            For loc1 = 0 To count1 - 1
                If (My.Forms.MDIParent1.cboFont.Items.Item(loc1) = FName) Then
                    Step_TextFontSelected = loc1
                    Exit For
                End If
            Next

            If loc1 = count1 Then
                FName = StringTable.DecodeString(3078)
                Step_TextFontSelected = DrawState.ToolsCategory_Selected_Index
                Globals.Grid(DrawState.Step_Selected_Index, 19) = FName
                Globals.Grid(DrawState.Step_Selected_Index, 4) = Step_TextFontSelected
            End If
        End If

        ' The final name is read from the combo list by index, so the list entry wins over the
        ' name stored in column 19.
        FName = My.Forms.MDIParent1.cboFont.Items.Item(Step_TextFontSelected)
        Dim TextFontSize As Single = Globals.Grid(DrawState.Step_Selected_Index, 6)
        Select Case Globals.Grid(DrawState.Step_Selected_Index, 5)
            Case 0
                FStyle = FontStyle.Regular
            Case 1
                FStyle = FontStyle.Bold
            Case 2
                FStyle = FontStyle.Italic
            Case 3
                FStyle = FontStyle.Bold Or FontStyle.Italic
        End Select
        _labelFont = New Font(FName, TextFontSize, FStyle)
    End Sub
    ''' <summary>
    ''' Inverts the row's stored color by taking each component from 255; for example (200, 30, 0)
    ''' becomes (55, 225, 255). The font is always Regular, and it replaces the same
    ''' Step_TextFontName that LoadFontSettings sets.
    ''' </summary>
    Private Sub LoadInvertedColorAndFont()
        Dim TStepFontColor1 As Integer = 255 - Globals.Grid(DrawState.Step_Selected_Index, 1)
        Dim TStepFontColor2 As Integer = 255 - Globals.Grid(DrawState.Step_Selected_Index, 2)
        Dim TStepFontColor3 As Integer = 255 - Globals.Grid(DrawState.Step_Selected_Index, 3)
        DrawState.Step_TextFontColor = Color.FromArgb(TStepFontColor1, TStepFontColor2, TStepFontColor3)
        Dim FStyle As FontStyle
        Dim FSize As Short
        Dim FName As String
        Dim Step_TextFontSelected As Short = Globals.Grid(DrawState.Step_Selected_Index, 4)
        ' Any index not inside 0 to Count - 1 falls back to ToolsCategory_Selected_Index and is
        ' stored back in the row.
        If Step_TextFontSelected >= My.Forms.MDIParent1.cboFont.Items.Count Or Step_TextFontSelected < 0 Then
            Step_TextFontSelected = DrawState.ToolsCategory_Selected_Index
            Globals.Grid(DrawState.Step_Selected_Index, 4) = Step_TextFontSelected
        End If

        FName = My.Forms.MDIParent1.cboFont.Items.Item(Step_TextFontSelected)

        FStyle = FontStyle.Regular
        FSize = Globals.Grid(DrawState.Step_Selected_Index, 6)
        DrawState.Step_TextFontName = New Font(FName, FSize, FStyle)
        DrawState.Step_TextFontInvBrush = New SolidBrush(DrawState.Step_TextFontColor)
    End Sub
#End Region

#Region "Original Functions From PictureBox (picS_Paint)"
    Private Sub picS_Paint(sender As Object, e As Windows.Forms.PaintEventArgs) Handles SourcePicture.Paint

    End Sub
#End Region

#Region "Original Functions"

    Private Sub picWattefall_Move(sender As Object, e As EventArgs) Handles picWattefall.Move
    End Sub
#End Region

#Region "Original Functions From tmrDoDist"

    ''' <summary>
    ''' DoEvents runs first so pending messages are handled on each tick. While ByteCode04 is 2 the
    ''' timer keeps firing and each tick returns at once. Any other value stops the timer, and a
    ''' value of 1 also resets the label to 0, repaints picWattefall and unchecks ToolStripButton5.
    ''' </summary>
    Private Sub tmrDoDist_Tick(sender As Object, e As EventArgs) Handles tmrDoDist.Tick
        Application.DoEvents()
        If EncoderState.ByteCode04 = 2 Then
            Exit Sub
        End If

        tmrDoDist.Enabled = False
        If EncoderState.ByteCode04 = 1 Then
            lblDistCalc.Text = 0
            picWattefall.Refresh()
            My.Forms.MDIParent1.ToolStripButton5.Checked = False
        End If
    End Sub
#End Region

#Region "Original Functions From picB"
    Private Sub lblDistCalc_Click(sender As Object, e As EventArgs)

    End Sub

#End Region
End Class
End Namespace
