' A PictureBox that lets the user drag a rectangle over the shown scan image and then replaces the
' display with that region stretched to fill the control, keeping the first image so it can be
' restored. The mouse handlers build the selection from a press point and a release point. MouseUp
' hands it to ApplySelectionToImage, which updates the active MainForm's zoom labels and rulers,
' renders the region through CaptureSelection and marks zoom mode. BackOriginal and the menu
' handlers undo this by putting back the stored image and resetting the MainForm labels to "null",
' which is also the state MouseDown requires before a new drag. Zoom state is shared through
' EncoderState.ActiveScanForm, EncoderState.Flag43 and the MDIParent1 form.
Imports System.Drawing.Drawing2D
Imports App

Namespace PelmeLin
    Public Class PictureBox_Zoom
        Inherits PictureBox

        ''' <summary>
        ''' Image last set through the public Image property. BackOriginal and the "back" menu item
        ''' reassign it to leave zoom, so zoomed bitmaps go to MyBase.Image and never through
        ''' Me.Image.
        ''' </summary>
        Private m_Original_Image As Image
        ''' <summary>
        ''' Zoomed bitmap made by CaptureSelection; Nothing means the original image is showing,
        ''' which _Original_Image_Displayed reports.
        ''' </summary>
        Private _Byuser_Image As Image
        ''' <summary>
        ''' Setting this from outside starts fresh: it stores the value as the original, drops any
        ''' zoomed bitmap and clears the selection before showing it. Getting returns whatever is
        ''' displayed, which is the zoomed bitmap while zoomed.
        ''' </summary>
        Public Shadows Property Image() As Image
            Get
                Return MyBase.Image
            End Get
            Set(ByVal value As Image)
                _Byuser_Image = Nothing
                m_Original_Image = value
                SelectionRectangle = Nothing

                MyBase.Image = value
            End Set
        End Property

        Private rb_SelectionRectangle As Rectangle
        ''' <summary>
        ''' Selection in control client coordinates. Clearing a non-empty selection repaints only
        ''' the old area grown by the pen width on every side, so the dashed outline is erased; e.g.
        ''' (10,10,100,50) with a 2-pixel pen invalidates (8,8,104,54). Any other assignment
        ''' repaints the whole control.
        ''' </summary>
        Private Property SelectionRectangle() As Rectangle
            Get
                Return rb_SelectionRectangle
            End Get
            Set(ByVal value As Rectangle)
                If value.IsEmpty AndAlso Not rb_SelectionRectangle.IsEmpty Then
                    Dim selectRect_Exp As Rectangle = rb_SelectionRectangle
                    selectRect_Exp.X -= _Selection_Pen.Width
                    selectRect_Exp.Y -= _Selection_Pen.Width
                    selectRect_Exp.Width += 2 * _Selection_Pen.Width
                    selectRect_Exp.Height += 2 * _Selection_Pen.Width

                    rb_SelectionRectangle = value
                    Invalidate(selectRect_Exp)
                Else
                    rb_SelectionRectangle = value
                    Invalidate()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pen used for the selection outline; the constructor gives it a dashed style.
        ''' </summary>
        Private po_Selection_Pen As New Pen(Color.Red, 2)
        ''' <summary>
        ''' Captions of the right-click menu items, public so they can be replaced before a menu is
        ''' built.
        ''' </summary>
        Public _Text_ZoomIn As String = "Zoom In"
        Public _Text_Back_To_Original_Image As String = "Back To Original Image"
        Public _Text_Clear_Selection As String = "Clear Selection"
        ''' <summary>
        ''' Assigning Nothing is ignored, so the property never returns Nothing. A pen assigned here
        ''' keeps its own dash style.
        ''' </summary>
        Public Property _Selection_Pen() As Pen
            Get
                Return po_Selection_Pen
            End Get
            Set(ByVal value As Pen)
                If value Is Nothing Then
                    Return
                End If
                po_Selection_Pen = value
            End Set
        End Property
        Public ReadOnly Property _Original_Image_Displayed() As Boolean
            Get
                Return _Byuser_Image Is Nothing
            End Get
        End Property
        Public ReadOnly Property _Original_Image() As Image
            Get
                Return m_Original_Image
            End Get
        End Property

        ''' <summary>
        ''' The dash style is applied only to the default pen created with the field.
        ''' </summary>
        Sub New()
            po_Selection_Pen.DashStyle = Drawing2D.DashStyle.Dash
        End Sub

        ''' <summary>
        ''' Drag endpoints, where Point.Empty (0,0) means "not set". A drag is in progress while the
        ''' first point is set and the second is empty; MouseUp fills the second, and both go back
        ''' to empty once the selection is used or cleared. A press exactly at (0,0) therefore
        ''' counts as no press.
        ''' </summary>
        Private rb_FirstPoint As Point
        Private rb_SecondPoint As Point

        ''' <summary>
        ''' Each press resets EncoderState.Flag43, which ApplySelectionToImage sets to True after a
        ''' zoom. Nothing happens without an image or when the active scan form is not a MainForm.
        ''' </summary>
        Private Sub PictureBox_Zoom_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
            If Me.Image Is Nothing Then
                Return
            End If
            EncoderState.Flag43 = False
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim mFm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                If e.Button = MouseButtons.Left Then
                    ' A drag can start only while lblZoom reads "null", which opening the zoom view and BackOriginal set.
                    ' While zoomed, a left press starts nothing.
                    If mFm.lblZoom.Text = "null" Then
                        ' With no selection, a left press records the drag start; with a selection
                        ' present, the press only clears it, so a new drag needs a second press.
                        If SelectionRectangle.IsEmpty Then
                            rb_FirstPoint = New Point(e.X, e.Y)
                        Else
                            rb_FirstPoint = Nothing
                            rb_SecondPoint = Nothing
                            SelectionRectangle = Nothing
                        End If
                    End If
                ElseIf e.Button = MouseButtons.Right Then
                    ' A right press first returns to the original image, which also resets the
                    ' MainForm labels and the drag points.
                    BackOriginal()
                    If Not rb_FirstPoint.IsEmpty Then
                        Dim mnu As New ContextMenu()
                        Dim mnuItem As New MenuItem(_Text_ZoomIn)
                        AddHandler mnuItem.Click, AddressOf mnuItem_Click
                        mnu.MenuItems.Add(mnuItem)
                        mnuItem = New MenuItem(_Text_Clear_Selection)
                        AddHandler mnuItem.Click, AddressOf mnuItem_Click_1
                        mnu.MenuItems.Add(mnuItem)
                        If Not _Original_Image_Displayed Then
                            mnuItem = New MenuItem(_Text_Back_To_Original_Image)
                            AddHandler mnuItem.Click, AddressOf mnuItem_Click_2
                            mnu.MenuItems.Add(mnuItem)
                        End If
                        BackOriginal()
                    Else
                        If Not _Original_Image_Displayed Then
                            Dim mnu As New ContextMenu()
                            Dim mnuItem As New MenuItem(_Text_Back_To_Original_Image)
                            AddHandler mnuItem.Click, AddressOf mnuItem_Click_2
                            BackOriginal()
                            Return
                        End If
                        rb_FirstPoint = Nothing
                        rb_SecondPoint = Nothing
                        SelectionRectangle = Nothing
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Finishes a drag only when one is in progress. Inside the control, the press and release
        ''' points are reordered into top-left and bottom-right; e.g. press (50,40) and release
        ''' (20,90) give points (20,40) and (50,90) and selection (20,40,30,50).
        ''' </summary>
        Private Sub PictureBox_Zoom_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
            If (Me.Image Is Nothing) Then
                Return
            End If

            If Not rb_FirstPoint.IsEmpty AndAlso rb_SecondPoint.IsEmpty Then

                If New Rectangle(0, 0, Me.Width, Me.Height).Contains(PointToClient(Cursor.Position)) Then
                    rb_SecondPoint = New Point(e.X, e.Y)

                    Dim Allpoint() As Point = {rb_FirstPoint, _
                                               New Point(e.X, e.Y)}

                    rb_FirstPoint = New Point(Math.Min(Allpoint(0).X, Allpoint(1).X), _
                                                   Math.Min(Allpoint(0).Y, Allpoint(1).Y))
                    rb_SecondPoint = New Point(Math.Max(Allpoint(0).X, Allpoint(1).X), _
                                                    Math.Max(Allpoint(0).Y, Allpoint(1).Y))

                    SelectionRectangle = New Rectangle(rb_FirstPoint.X, rb_FirstPoint.Y, _
                                                          rb_SecondPoint.X - rb_FirstPoint.X, rb_SecondPoint.Y - rb_FirstPoint.Y)
                Else
                    ' When released outside the control, the cursor is clamped to the control's
                    ' edges and the width and height are each cut by 5. E.g. in a 200x150 control,
                    ' press (50,40) with the cursor at (-10,300) clamps to (0,150), giving
                    ' selection (0,40,45,105).
                    Dim p_temp As Point = PointToClient(Cursor.Position)
                    p_temp = New Point(Math.Max(p_temp.X, 0), Math.Max(p_temp.Y, 0))
                    p_temp = New Point(Math.Min(p_temp.X, Me.Width), Math.Min(p_temp.Y, Me.Height))
                    rb_SecondPoint = p_temp
                    Dim Allpoint() As Point = {rb_FirstPoint, _
                                              p_temp}

                    rb_FirstPoint = New Point(Math.Min(Allpoint(0).X, Allpoint(1).X), _
                                                   Math.Min(Allpoint(0).Y, Allpoint(1).Y))
                    rb_SecondPoint = New Point(Math.Max(Allpoint(0).X, Allpoint(1).X), _
                                                    Math.Max(Allpoint(0).Y, Allpoint(1).Y))

                    SelectionRectangle = New Rectangle(rb_FirstPoint.X, rb_FirstPoint.Y, _
                                                          rb_SecondPoint.X - rb_FirstPoint.X - 5, rb_SecondPoint.Y - rb_FirstPoint.Y - 5)
                End If
                ' Runs for both branches; it returns early when the drag has no width or height.
                ApplySelectionToImage()
            End If

        End Sub

        ''' <summary>
        ''' Rubber-band preview: while the left button is held during a drag, the selection follows
        ''' the cursor with the same inside/outside rules as MouseUp, without storing a second
        ''' point.
        ''' </summary>
        Private Sub PictureBox_Zoom_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
            If (Me.Image Is Nothing) Then
                Return
            End If
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim mFm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                If (e.Button = MouseButtons.Left) Then
                    If Not rb_FirstPoint.IsEmpty AndAlso rb_SecondPoint.IsEmpty Then

                        If New Rectangle(0, 0, Me.Width, Me.Height).Contains(PointToClient(Cursor.Position)) Then
                            SelectionRectangle = New Rectangle(Math.Min(rb_FirstPoint.X, e.X), Math.Min(rb_FirstPoint.Y, e.Y), _
                                                               Math.Max(rb_FirstPoint.X, e.X) - Math.Min(rb_FirstPoint.X, e.X), _
                                                               Math.Max(rb_FirstPoint.Y, e.Y) - Math.Min(rb_FirstPoint.Y, e.Y))
                        Else
                            Dim p_temp As Point = PointToClient(Cursor.Position)
                            p_temp = New Point(Math.Max(p_temp.X, 0), Math.Max(p_temp.Y, 0))
                            p_temp = New Point(Math.Min(p_temp.X, Me.Width), Math.Min(p_temp.Y, Me.Height))
                            ' p_Max holds the smaller coordinates and p_Min the larger, despite
                            ' their names.
                            Dim p_Max As New Point(Math.Min(rb_FirstPoint.X, p_temp.X), Math.Min(rb_FirstPoint.Y, p_temp.Y))
                            Dim p_Min As New Point(Math.Max(rb_FirstPoint.X, p_temp.X), Math.Max(rb_FirstPoint.Y, p_temp.Y))
                            SelectionRectangle = New Rectangle(p_Max.X, p_Max.Y, p_Min.X - p_Max.X - 5, p_Min.Y - p_Max.Y - 5)
                        End If

                        ' Refresh repaints picBscan_Zoom at once rather than waiting for the
                        ' queued invalidation.
                        mFm.picBscan_Zoom.Refresh()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Leaves zoom mode. Going through Me.Image rather than MyBase.Image clears _Byuser_Image,
        ''' so _Original_Image_Displayed becomes True again.
        ''' </summary>
        Public Sub BackOriginal()

            rb_FirstPoint = Nothing
            rb_SecondPoint = Nothing
            SelectionRectangle = Nothing
            Me.Image = m_Original_Image

            ' ActiveScanForm is re-read from the active MDI child so the reset applies to the window now
            ' in front.
            EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim parentform As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                ' The "null" labels mark the form as not zoomed; MouseDown checks lblZoom for this
                ' value before starting a drag.
                parentform.lblZoom.Text = "null"
                parentform.lblStartTime.Text = "null"
                parentform.lblScan_Show.Text = "null"
                parentform.lblScanStart.Text = "null"
                parentform.lblStart_samp.Text = "null"
                parentform.RvLabel.Text = "null"
                parentform.lblDoZoom.Text = "null"

                parentform.picBscan_Zoom.Visible = False
                parentform.HorizontalScroll.Visible = True
                parentform.CalculateTimeRange()
                parentform.UpdateRulers()
                parentform.Ruler_Left.Invalidate()
                parentform.picWattefall.Visible = True

                ' The window title is reset to the file-name part of the path held in lblOpenFile.
                Dim ln As String = parentform.lblOpenFile.Text
                parentform.Text = My.Computer.FileSystem.GetName(ln)
            End If

            ' MDIParent1 is told last, after the image and the form state are back.
            My.Forms.MDIParent1.BackFromZoom()
        End Sub
        ''' <summary>
        ''' Turns the finished selection into the zoomed view. A selection with zero width or
        ''' height, or an empty one, is ignored.
        ''' </summary>
        Private Sub ApplySelectionToImage()
            If rb_FirstPoint.X = rb_SecondPoint.X Or rb_FirstPoint.Y = rb_SecondPoint.Y Then
                Return
            End If
            If SelectionRectangle.IsEmpty Then
                Return
            End If
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim mFm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                mFm.lblZoom.Text = "All"
                ' The window is worked out from the dragged rows (the cut indices).
                mFm.lblDoZoom.Text = "No"
                mFm.RvLabel.Text = "RV"
                mFm.HorizontalScroll.Visible = False
                mFm.CalculateForZoom()
                ' Factor17 is read right after CalculateForZoom. When it is below 1.0 the zoom is
                ' abandoned: the selection is cleared and a message is shown, but the labels set
                ' above keep their zoom values.
                If EncoderState.Factor17 < 1.0 Then
                    SelectionRectangle = Nothing
                    rb_FirstPoint = Nothing
                    rb_SecondPoint = Nothing
                    MsgBox(StringTable.DecodeString(67549))
                    Exit Sub
                End If
                mFm.ZoomGRuller()

                mFm.Ruler_Left.Invalidate()
                mFm.Ruler_Right.Invalidate()
            End If
            ' The capture has to run before the selection is cleared, because CaptureSelection
            ' returns Nothing for an empty selection. The result goes to MyBase.Image so the
            ' stored original stays intact.
            My.Forms.MDIParent1.EnterZoom()
            MyBase.Image = CaptureSelection()
            _Byuser_Image = MyBase.Image
            rb_FirstPoint = Nothing
            rb_SecondPoint = Nothing
            SelectionRectangle = Nothing
            ' Flag43 True marks that a zoom was applied; the next MouseDown clears it.
            EncoderState.Flag43 = True

        End Sub

        ''' <summary>
        ''' "Zoom In" menu item. It does the same capture as ApplySelectionToImage, but it re-reads
        ''' the active MDI child, sets lblDoZoom to "All" and skips the Factor17 check. It also
        ''' disables MDIParent1's editing and tool buttons while zoomed.
        ''' </summary>
        Private Sub mnuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            If SelectionRectangle.IsEmpty Then
                Return
            End If
            MyBase.Image = CaptureSelection()
            _Byuser_Image = MyBase.Image
            rb_FirstPoint = Nothing
            rb_SecondPoint = Nothing
            SelectionRectangle = Nothing


            EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then


                Dim mFm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                mFm.ZoomGRuller()

                mFm.lblZoom.Text = "All"
                mFm.lblDoZoom.Text = "All"
                mFm.HorizontalScroll.Visible = False
                mFm.CalculateTimeRange()
                mFm.Ruler_Left.Invalidate()
                mFm.Ruler_Right.Invalidate()
            End If

            My.Forms.MDIParent1.tsHyperbola.Enabled = False
            My.Forms.MDIParent1.tbShowAscan1.Enabled = False
            My.Forms.MDIParent1.tbShowAscan2.Enabled = False
            My.Forms.MDIParent1.btnShowA.Enabled = False
            My.Forms.MDIParent1.tbShowWiggle.Enabled = False
            My.Forms.MDIParent1.UndoButton.Enabled = False
            My.Forms.MDIParent1.RedoButton.Enabled = False
            My.Forms.MDIParent1.BgrButton.Enabled = False
            My.Forms.MDIParent1.btnGain.Enabled = False
            My.Forms.MDIParent1.btnSM.Enabled = False
            My.Forms.MDIParent1.SubDcButton.Enabled = False

            My.Forms.MDIParent1.tbSurface.Enabled = False
            My.Forms.MDIParent1.tbSkip.Enabled = False
            My.Forms.MDIParent1.btnStitch.Enabled = False
            My.Forms.MDIParent1.btnCut.Enabled = False
            My.Forms.MDIParent1.btnCrop.Enabled = False
            My.Forms.MDIParent1.HorizontalCropButton.Enabled = False
            My.Forms.MDIParent1.btnReverseFile.Enabled = False
            My.Forms.MDIParent1.btnPalette.Enabled = False
            My.Forms.MDIParent1.btnPointInfo.Enabled = False
            My.Forms.MDIParent1.btnFFT.Enabled = False
            My.Forms.MDIParent1.tsHyperbola.Enabled = False
            My.Forms.MDIParent1.ToolStripButton1.Enabled = False
            My.Forms.MDIParent1.btLockP.Enabled = False
            My.Forms.MDIParent1.tbMigr.Enabled = False
            My.Forms.MDIParent1.tbMacro.Enabled = False
            My.Forms.MDIParent1.tbGooglE.Enabled = False
            My.Forms.MDIParent1.tsTime2Dist.Enabled = False

        End Sub

        ''' <summary>
        ''' "Clear Selection" item: drops the drag points and erases the outline, leaving the
        ''' displayed image unchanged.
        ''' </summary>
        Private Sub mnuItem_Click_1(ByVal sender As Object, ByVal e As EventArgs)
            rb_FirstPoint = Nothing
            rb_SecondPoint = Nothing
            SelectionRectangle = Nothing
        End Sub

        ''' <summary>
        ''' "Back To Original Image" item. Like BackOriginal, it restores the stored image and
        ''' resets the MainForm, but it resets fewer labels, leaves the title and
        ''' EncoderState.ActiveScanForm as they are, and skips BackFromZoom. It also re-enables the
        ''' toolbar buttons that the zoom menu item disabled.
        ''' </summary>
        Private Sub mnuItem_Click_2(ByVal sender As Object, ByVal e As EventArgs)
            rb_FirstPoint = Nothing
            rb_SecondPoint = Nothing
            SelectionRectangle = Nothing
            Me.Image = m_Original_Image
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim parentform As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                parentform.lblZoom.Text = "null"
                parentform.lblStartTime.Text = "null"
                parentform.lblScan_Show.Text = "null"
                parentform.lblScanStart.Text = "null"
                parentform.lblDoZoom.Text = "null"
                parentform.picBscan_Zoom.Visible = False
                parentform.HorizontalScroll.Visible = True
                parentform.CalculateTimeRange()
                parentform.UpdateRulers()
                parentform.Ruler_Left.Invalidate()
                parentform.picWattefall.Visible = True
            End If

            My.Forms.MDIParent1.tbShowAscan1.Enabled = True
            My.Forms.MDIParent1.tbShowAscan2.Enabled = True
            My.Forms.MDIParent1.btnShowA.Enabled = True
            My.Forms.MDIParent1.tbShowWiggle.Enabled = True
            My.Forms.MDIParent1.UndoButton.Enabled = True
            My.Forms.MDIParent1.RedoButton.Enabled = True
            My.Forms.MDIParent1.BgrButton.Enabled = True
            My.Forms.MDIParent1.btnGain.Enabled = True
            My.Forms.MDIParent1.btnSM.Enabled = True
            My.Forms.MDIParent1.SubDcButton.Enabled = True

            My.Forms.MDIParent1.tbSurface.Enabled = True
            My.Forms.MDIParent1.tbSkip.Enabled = True
            My.Forms.MDIParent1.btnStitch.Enabled = True
            My.Forms.MDIParent1.btnCut.Enabled = True
            My.Forms.MDIParent1.btnCrop.Enabled = True
            My.Forms.MDIParent1.HorizontalCropButton.Enabled = True
            My.Forms.MDIParent1.btnReverseFile.Enabled = True
            My.Forms.MDIParent1.btnPalette.Enabled = True
            My.Forms.MDIParent1.btnPointInfo.Enabled = True
            My.Forms.MDIParent1.btnFFT.Enabled = True
            My.Forms.MDIParent1.ToolStripButton1.Enabled = True
            My.Forms.MDIParent1.tsHyperbola.Enabled = True
            My.Forms.MDIParent1.btLockP.Enabled = True
            My.Forms.MDIParent1.tbMigr.Enabled = True
            My.Forms.MDIParent1.tbMacro.Enabled = True
            My.Forms.MDIParent1.tbGooglE.Enabled = True
            My.Forms.MDIParent1.tsTime2Dist.Enabled = True
        End Sub
        ''' <summary>
        ''' Renders the control's base image painting into a control-sized 32-bit bitmap, cuts out
        ''' the selection and draws it stretched to the full control size. E.g. a 100x75 selection
        ''' in a 400x300 control is scaled four times in each direction. Returns Nothing when there
        ''' is no image or no selection.
        ''' </summary>
        Friend Function CaptureSelection() As Image
            On Error GoTo ErrorHandler
            If Me.Image Is Nothing Then
                Return Nothing
            End If
            If SelectionRectangle.IsEmpty Then
                Return Nothing
            End If
            Dim tempBG As New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(tempBG)
            ' Calling the base OnPaint draws the image as the PictureBox lays it out for its size
            ' mode, in the same client coordinates as the selection.
            MyBase.OnPaint(New PaintEventArgs(g, Me.Bounds))
            g.Dispose()
            Dim tempIM As New Bitmap(tempBG.Width, tempBG.Height)
            Dim gimg As Graphics = Graphics.FromImage(tempIM)
            gimg.DrawImage(tempBG.Clone(SelectionRectangle, Imaging.PixelFormat.Format32bppRgb), 0, 0, _
                           Me.Bounds.Width, Me.Bounds.Height)
            gimg.Dispose()
' On any error, execution jumps here and returns whatever tempIM holds, which is Nothing if the
' failure came before it was created.
ErrorHandler:

            Return tempIM
        End Function


    End Class
End Namespace
