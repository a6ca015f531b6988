Namespace PelmeLin
''' <summary>
''' Класс формы отображения загруженного изображения.
''' </summary>
Public Class ShowImage
    Private sourceaspectratio As Single
    Private ImageOriginY As Single
    Private ImageOriginX As Single
    Private DrawingLoadRatio As Single

    ''' <summary>
    ''' Обработчик загрузки формы отображения изображения.
    ''' В зависимости от флага состояния вызывает одну из процедур загрузки изображения.
    ''' </summary>
    Private Sub ShowImage_Load(sender As Object, e As EventArgs) Handles Me.Load
        If App.TextSettings.ShowGrid Then
            LoadImageNow()
        Else
            LoadConfiguredImage()
        End If
    End Sub

    ''' <summary>
    ''' Процедура загрузки изображения по сохранённому пути.
    ''' </summary>
    Public Sub LoadConfiguredImage()
        Me.Text = App.Globals.ShownImagePath
        Dim imagePath As String = App.Globals.ShownImagePath
        Dim ii As Bitmap = New Bitmap(imagePath)

        Dim originX, originY As Single
        Dim imageheight As Integer = ii.Height
        Dim imagewidth As Integer = ii.Width
        originY = imageheight
        originX = imagewidth

        ImageOriginY = originY
        ImageOriginX = originX
        ' "/" divides as floating point, so 1920×1080 gives about 1.78, not 1.
        DrawingLoadRatio = imagewidth / imageheight
        sourceaspectratio = imagewidth / imageheight

        ' Copy the bitmap and dispose the one read from the file, so the picture stays shown but
        ' the file is no longer held open.
        Dim ib As Bitmap = New Bitmap(ii)
        ii.Dispose()
        Me.PictureBox1.Image = ib
    End Sub

    ''' <summary>
    ''' Процедура загрузки одиночного изображения.
    ''' </summary>
    Public Sub LoadImageNow()
        Me.Text = App.TextSettings.DisplayFontName
        Dim imagePath As String = App.TextSettings.DisplayAuthor + "\" _
                                + App.StatusMessages.SubFolder + "\" + App.TextSettings.DisplayFontName
        Dim ii As Bitmap = New Bitmap(imagePath.Replace("\"c, IO.Path.DirectorySeparatorChar))

        Dim imageheight As Integer = ii.Height
        Dim imagewidth As Integer = ii.Width
        sourceaspectratio = imagewidth / imageheight

        Dim ib As Bitmap = New Bitmap(ii)
        ii.Dispose()
        Me.PictureBox1.Image = ib
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    ''' <summary>
    ''' Обработчик изменения размеров окна.
    ''' </summary>
    Private Sub ShowImage_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The ratio stays zero until LoadConfiguredImage runs, so the check avoids dividing by
        ' zero. After LoadImageNow the window resizes freely. The client height is taken from the
        ' client width: a width of 800 with a ratio of 1.6 gives 500.
        If DrawingLoadRatio > 0 Then
            '' and change width or height to keep aspect ratio
            Me.ClientSize = New Size(Me.ClientSize.Width, CInt(Me.ClientSize.Width / DrawingLoadRatio))
            Me.Refresh()
        End If
    End Sub
End Class
End Namespace
