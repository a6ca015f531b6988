' Handles logo selection and grid pen setup for the PDF dialog. Choosing a logo copies the file
' into a folder under the install folder, records the file name and copied path in the general
' settings, and then shows the copy in two picture boxes. The larger box is resized to keep the
' logo's aspect ratio. The pen method builds the plot grid pen from the plot settings.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinExplorerBar
Imports System.CodeDom
Imports System.Drawing.Imaging
Imports MathLibX
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTree
Imports System.Net.Mail
Imports QlmLicenseLib
Imports System.Configuration.Assemblies
Imports System.Linq.Expressions
Imports App

Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    Private Structure NativeMessage
        Dim Hwnd As Integer
        Dim Message As Integer
        Dim WParam As Integer
        Dim LParam As Integer
        Dim Time As Integer
        Dim Pt As NativePoint
    End Structure
    Private Structure NativePoint
        Dim X As Integer
        Dim Y As Integer
    End Structure
    Private  Sub ConfigureDashPen()
        ' MinX, MaxX and MinY are passed as the red, green and blue components, so each must be
        ' between 0 and 255 or FromArgb throws.
        PlotSettings.GridColor = Color.FromArgb(PlotSettings.MinX, PlotSettings.MaxX, PlotSettings.MinY)
        Dim myBrush As New SolidBrush(PlotSettings.GridColor)
        PlotSettings.GridPen = New Pen(myBrush)
        PlotSettings.GridPen.Width = 1
        PlotSettings.GridPen.Color = PlotSettings.GridColor
        ' FontSize chooses the dash style: 0 gives a solid line, 1 gives a 1-on/1-off pattern, and
        ' 2 gives a 5-on/2-off pattern. Any other value keeps the pen's default solid style.
        If PlotSettings.FontSize = 0 Then
            PlotSettings.GridPen.DashCap = System.Drawing.Drawing2D.DashCap.Round
            PlotSettings.GridPen.DashStyle = Drawing2D.DashStyle.Solid
        End If
        If PlotSettings.FontSize = 1 Then
            PlotSettings.GridPen.DashCap = System.Drawing.Drawing2D.DashCap.Round
            PlotSettings.GridPen.DashPattern = New Single() {1, 1, 1, 1}
        End If
        If PlotSettings.FontSize = 2 Then
            PlotSettings.GridPen.DashCap = System.Drawing.Drawing2D.DashCap.Round
            PlotSettings.GridPen.DashPattern = New Single() {5, 2, 5, 2}
        End If
    End Sub

    Private  Sub txtPath_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPath.TextChanged

    End Sub

    Private  Sub OnSelectLogoClicked(sender As System.Object, e As System.EventArgs) Handles btnLogo.Click
        PdfOpenDialog.Filter = StringTable.DecodeString(62869)
        ' Clearing the name first means a cancelled dialog leaves it empty, so the block below is
        ' skipped.
        PdfOpenDialog.FileName = ""
        Dim result As DialogResult = PdfOpenDialog.ShowDialog()
        If PdfOpenDialog.FileName <> "" Then
            GeneralSettings.ThemeName = My.Computer.FileSystem.GetName(PdfOpenDialog.FileName)
            ' The destination path is the install folder, then a string-table path segment, then
            ' the chosen file's name.
            Dim xml As String = EncoderState.InstallFolder & StringTable.DecodeString(52382) & My.Computer.FileSystem.GetName(PdfOpenDialog.FileName)
            FileCopy(PdfOpenDialog.FileName, xml)
            GeneralSettings.ProfileName = xml
            ' Image.FromFile keeps the file open until the image is disposed, so the loaded logo
            ' is copied into in-memory bitmaps and then disposed.
            Dim imgActual As System.Drawing.Image = System.Drawing.Image.FromFile(GeneralSettings.ProfileName)
            ' The previous image is kept so it can be disposed once the new bitmap replaces it.
            Dim oldReal As System.Drawing.Image = picRealLogo.Image
            picRealLogo.Image = New System.Drawing.Bitmap(imgActual)
            If oldReal IsNot Nothing Then oldReal.Dispose()
            Dim picHeight As Single = imgActual.Height
            Dim picWidth As Single = imgActual.Width
            Dim aspect As Single = picWidth / picHeight
            Dim Rat As Single
            Dim OrgHeight As Integer = picLogoXL.Height
            Rat = OrgHeight / picHeight
            Dim Newwidth As Integer = Rat * picWidth
            ' Only the width changes, to match the logo's proportions. For example, a 400×100 logo
            ' in a box 50 pixels high makes the box 200 pixels wide.
            picLogoXL.Width = picLogoXL.Height * aspect
            Dim oldXL As System.Drawing.Image = picLogoXL.Image
            picLogoXL.Image = New System.Drawing.Bitmap(imgActual)
            If oldXL IsNot Nothing Then oldXL.Dispose()
            imgActual.Dispose()
            picLogoXL.Visible = True
        End If

    End Sub

End Class
End Namespace
