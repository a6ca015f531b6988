' Shows eight palette previews, one per layer, and keeps the shared EncoderState selection, the
' palette files in the PaletteAssets.TempFileName folder and the active scan form in step with the
' user's choice. Each preview is a 256 by 50 indexed bitmap whose rows all run through indices 0
' to 255, so the picture is simply the layer's colour table drawn left to right. GorBMP builds
' those bitmaps and the DrawBMP_Paletter_N methods fill their palettes from the layer files.
' Clicking a box, loading a file or restoring defaults updates SelectedPaletteSlot,
' SelectedPaletteName, PaletteTransform and ActivePaletteFilePath, then calls ApplyChanges, which
' redraws a MainForm or RealMulti owner. For a nonzero PaletteTransform, ApplyChanges first
' regenerates the layer file through DecodeLayerFiles, and because every full redraw overwrites
' ActivePaletteFilePath, Load resets it only after the draw calls.
Option Explicit On
Imports System.Drawing.Imaging
Imports System.IO
Imports App

Namespace PelmeLin
''' <summary>
''' Dialog showing one palette preview for each of eight layers. Selection state lives in shared
''' EncoderState fields: SelectedPaletteSlot is the selected layer (1 to 8), PaletteLayer1Name to PaletteLayer8Name are the layers'
''' file names, Palette1Transform to Palette8Transform are their per-layer numbers, and ActivePaletteFilePath is the full path of the
''' selected file.
''' </summary>
Public Class dlgPalette

    ''' <summary>
    ''' Preview width in pixels and also the number of palette indices in one row. GorBMP writes
    ''' indices 0 to lenght - 1 into each row, so this must stay 256 to match the 256-wide bitmaps
    ''' and the byte range that CByte accepts.
    ''' </summary>
    Dim lenght As Long = 256
    ''' <summary>
    ''' Preview height in rows. Together with lenght it sizes Pix: 256 * 50 = 12800 pixels.
    ''' </summary>
    Dim palHeight As Long = 50
    ''' <summary>
    ''' Pixel buffer filled by GorBMP and GorBMPNew. ReDim Pix(v) gives v + 1 elements, which is one
    ''' more than the bitmap reads.
    ''' </summary>
    Dim Pix() As Byte
    ''' <summary>
    ''' One byte per pixel, indexing a 256-entry palette. Both the previews and the temporary
    ''' bitmaps that supply a ColorPalette use this format.
    ''' </summary>
    Dim format As PixelFormat = PixelFormat.Format8bppIndexed
    ''' <summary>
    ''' Red, green and blue bytes of the current palette file, indexed by entry and holding 257
    ''' elements each. Every draw method shares these arrays and overwrites them, so any entries a
    ''' short file does not reach keep the previous file's values.
    ''' </summary>
    Dim Rb() As Byte = New Byte(256) {}
    Dim Gb() As Byte = New Byte(256) {}
    Dim Bb() As Byte = New Byte(256) {}
    ''' <summary>
    ''' Scratch palette built by the most recent draw call and then assigned to one bitmap. It is
    ''' not kept separately for each layer.
    ''' </summary>
    Dim palette As ColorPalette
    ''' <summary>
    ''' Single bitmap made by GorBMPNew for one replaced layer. A new one is created on each call,
    ''' so a box that took an earlier one keeps its own.
    ''' </summary>
    Dim Paletter As Bitmap
    ''' <summary>
    ''' Previews for layers 1 to 8. GorBMP creates all eight over one unmanaged pixel buffer, so
    ''' they share their pixels and differ only in their palettes.
    ''' </summary>
    Dim Paletter1 As Bitmap
    Dim Paletter2 As Bitmap
    Dim Paletter3 As Bitmap
    Dim Paletter4 As Bitmap
    Dim Paletter5 As Bitmap
    Dim Paletter6 As Bitmap
    Dim Paletter7 As Bitmap
    Dim Paletter8 As Bitmap
    Dim br As FileStream
    Dim pathPal As String
    Dim PalCol As String
    ''' <summary>
    ''' Target path of the most recent DrawBMP_Paletter_New call, which copies the loaded file
    ''' there.
    ''' </summary>
    Dim pathC As String
    Dim PalSt As Boolean
    ''' <summary>
    ''' Default-palette path that btnRestore_Click builds afresh on each pass of its loop.
    ''' </summary>
    Dim namber As String
    ''' <summary>
    ''' File number set by ReadPalletInPriv as FreeFile() + 10. btnRestore_Click reuses it right
    ''' afterwards to open the default palette, while btnLoad_Click declares its own local MyP
    ''' instead.
    ''' </summary>
    Dim MyP As Integer
    Dim PalNum As Short
    ''' <summary>
    ''' Localized prefix for StatusLabel, loaded once in Load. The label shows it followed by a
    ''' space and a transform number.
    ''' </summary>
    Dim strT As String

    Public Sub New()
        InitializeComponent()
        AddHandler Me.FormClosing, AddressOf dlgPalette_FormClosing
    End Sub

    ''' <summary>
    ''' Wired in New. A close during a redraw leaves no wait cursor behind.
    ''' </summary>
    Private Sub dlgPalette_FormClosing(sender As Object, e As FormClosingEventArgs)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Localizes the form, draws all eight previews, then places the selection frame on the layer
    ''' whose name matches SelectedPaletteName.
    ''' </summary>
    Private Sub dlgPalette_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' The form stays hidden while its texts, previews and frame are set up, and is shown only
        ' at the end of Load.
        Me.Visible = False
        ' Each localized text follows the same pattern: put a key in StatusText, call Show2, then
        ' read Value2. strT keeps the first result as the status-label prefix, and the second
        ' result becomes the window title.
        StatusMessages.StatusText = "Color_palettes_scale"
        StatusMessages.Show2()
        strT = StatusMessages.Value2
        StatusMessages.StatusText = "Color_palettes"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        ' Controls whose Tag contains an asterisk get their localized texts before the previews
        ' are drawn.
        Call CheckName()
        ' When Int01 is 1 or 32, the create, edit and load buttons are disabled. Selecting a box
        ' and restoring defaults stay available.
        If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
            btnCreate.Enabled = False
            btnEdit.Enabled = False
            btnLoad.Enabled = False
        End If

        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = ci

        ' GorBMP must run first, because it creates the eight bitmaps whose palettes the draw
        ' calls then fill. Each DrawBMP_Paletter_N reads its own layer's file from the palette
        ' folder.
        Call GorBMP()
        Call DrawBMP_Paletter_1()
        Call DrawBMP_Paletter_2()
        Call DrawBMP_Paletter_3()
        Call DrawBMP_Paletter_4()
        Call DrawBMP_Paletter_5()
        Call DrawBMP_Paletter_6()
        Call DrawBMP_Paletter_7()
        Call DrawBMP_Paletter_8()

        ' The frame is 4 pixels larger than a box in each direction and is placed 2 pixels up and
        ' left of it, which leaves a 2-pixel margin on every side. For a box at Top 40, Left 10,
        ' the frame sits at Top 38, Left 8.
        PictureBox1.Height = Palette1Box.Height + 4
        PictureBox1.Width = Palette1Box.Width + 4
        ' SelectedPaletteSlot is set from whichever layer's file name equals SelectedPaletteName, and if several match, the
        ' last one wins. If none matches, SelectedPaletteSlot keeps its old value and the frame stays where
        ' the designer placed it, near the eighth box.
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer1Name Then EncoderState.SelectedPaletteSlot = 1 : PictureBox1.Top = Palette1Box.Top - 2 : PictureBox1.Left = Palette1Box.Left - 2
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer2Name Then EncoderState.SelectedPaletteSlot = 2 : PictureBox1.Top = Palette2Box.Top - 2 : PictureBox1.Left = Palette2Box.Left - 2
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer3Name Then EncoderState.SelectedPaletteSlot = 3 : PictureBox1.Top = Palette3Box.Top - 2 : PictureBox1.Left = Palette3Box.Left - 2 : StatusLabel.Text = strT & " " & CStr(EncoderState.Palette3Transform)
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer4Name Then EncoderState.SelectedPaletteSlot = 4 : PictureBox1.Top = Palette4Box.Top - 2 : PictureBox1.Left = Palette4Box.Left - 2 : StatusLabel.Text = strT & " " & CStr(EncoderState.Palette4Transform)
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer5Name Then EncoderState.SelectedPaletteSlot = 5 : PictureBox1.Top = Palette5Box.Top - 2 : PictureBox1.Left = Palette5Box.Left - 2 : StatusLabel.Text = strT & " " & CStr(EncoderState.Palette5Transform)
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer6Name Then EncoderState.SelectedPaletteSlot = 6 : PictureBox1.Top = Palette6Box.Top - 2 : PictureBox1.Left = Palette6Box.Left - 2 : StatusLabel.Text = strT & " " & CStr(EncoderState.Palette6Transform)
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer7Name Then EncoderState.SelectedPaletteSlot = 7 : PictureBox1.Top = Palette7Box.Top - 2 : PictureBox1.Left = Palette7Box.Left - 2 : StatusLabel.Text = strT & " " & CStr(EncoderState.Palette7Transform)
        If EncoderState.SelectedPaletteName = EncoderState.PaletteLayer8Name Then EncoderState.SelectedPaletteSlot = 8 : PictureBox1.Top = Palette8Box.Top - 2 : PictureBox1.Left = Palette8Box.Left - 2 : StatusLabel.Text = strT & " " & CStr(EncoderState.Palette8Transform)
        ' Layers 1 and 2 set no status text above, so for them, or when nothing matched, the label
        ' falls back to PaletteTransform.
        If StatusLabel.Text = "" Then StatusLabel.Text = strT & " " & CStr(EncoderState.PaletteTransform)

        ' This must stay after the eight DrawBMP_Paletter calls, which each overwrite ActivePaletteFilePath. It
        ' puts ActivePaletteFilePath back to the currently selected palette.
        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.SelectedPaletteName
        ' Text20 mirrors the active path. btnEdit_Click sets it the same way before opening the
        ' edit dialog.
        EncoderState.Text20 = EncoderState.ActivePaletteFilePath
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Pushes the current selection to the active scan form. Callers must set PaletteTransform and
    ''' ActivePaletteFilePath first, because both branches read them.
    ''' </summary>
    Public Sub ApplyChanges()
        ' Errors in any step are skipped and the next line runs, so a failed redraw still reaches
        ' the cursor reset at the end.
        On Error Resume Next
        ' The label is set before any redraw. With PaletteTransform = 3, it reads strT followed by
        ' " 3".
        StatusLabel.Text = strT & " " & CStr(EncoderState.PaletteTransform)
        ' Only MainForm and RealMulti owners are redrawn. For any other ActiveScanForm, only the status
        ' label changes.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            ' The assignment cannot fail, because the TypeOf test above has already matched
            ' MainForm.
            Dim f1 As MainForm = EncoderState.ActiveScanForm
            ' A nonzero PaletteTransform means the layer's palette file is regenerated through
            ' DecodeLayerFiles. With zero, the existing file in ActivePaletteFilePath is only redrawn.
            If EncoderState.PaletteTransform <> 0 Then
                ' The owner's labels take the new number and path first. DecodeLayerFiles then
                ' rebuilds the file before the owner redraws from it.
                f1.lblTrN.Text = CStr(EncoderState.PaletteTransform)
                f1.lblPalette.Text = EncoderState.ActivePaletteFilePath
                ' DecodeLayerFiles reloads PaletteTransform from the selected layer. When that
                ' value stays nonzero, it rewrites the file and rebuilds the owner's arrays
                ' through CreatBscan_Array or CreatBscan_Array_Cort, and the four calls below then
                ' redraw the palette strip once more.
                Call DecodeLayerFiles() 'Новая Прорисовка палитры
                f1.RedrawPalBMP()
                f1.GorBMP()
                f1.DrawBMP_Paletter()
                f1.picPalette.Refresh()
            Else
                ' Only this branch shows the wait cursor. The last line of ApplyChanges clears it
                ' again.
                Me.Cursor = Cursors.WaitCursor
                f1.lblPalette.Text = EncoderState.ActivePaletteFilePath
                f1.RedrawPalBMP()
                ' REDRAW_B runs only in the zero branch. With a nonzero number, the owner's redraw
                ' goes through DecodeLayerFiles instead.
                f1.REDRAW_B()
                f1.GorBMP()
                f1.DrawBMP_Paletter()
                f1.picPalette.Refresh()
            End If
        End If
        ' This branch works on the My.Forms.RealMultiView default instance rather than on the
        ' object held in ActiveScanForm. Unlike the MainForm branch, a nonzero number gets no
        ' redraw here beyond what DecodeLayerFiles does.
        If TypeOf EncoderState.ActiveScanForm Is RealMulti Then
            If EncoderState.PaletteTransform <> 0 Then
                My.Forms.RealMultiView.lblTrN.Text = CStr(EncoderState.PaletteTransform)
                My.Forms.RealMultiView.lblPalette.Text = EncoderState.ActivePaletteFilePath
                Call DecodeLayerFiles() 'Новая Прорисовка палитры
            Else
                Me.Cursor = Cursors.WaitCursor

                My.Forms.RealMultiView.lblPalette.Text = EncoderState.ActivePaletteFilePath
                My.Forms.RealMultiView.RedrawPalBMP()
                My.Forms.RealMultiView.REDRAW_B()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' PaletteTransform is refreshed from the selected layer's number before anything is written. Nothing is
    ''' regenerated or redrawn when that number is zero.
    ''' </summary>
    Private Sub DecodeLayerFiles()

        ' Picks the per-layer number by SelectedPaletteSlot, and for a slot outside 1 to 8
        ' PaletteTransform keeps whatever the caller set. For example, slot 3 with
        ' Palette3Transform = 5 gives PaletteTransform = 5.
        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.PaletteTransform = EncoderState.Palette1Transform
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.PaletteTransform = EncoderState.Palette2Transform
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.PaletteTransform = EncoderState.Palette3Transform
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.PaletteTransform = EncoderState.Palette4Transform
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.PaletteTransform = EncoderState.Palette5Transform
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.PaletteTransform = EncoderState.Palette6Transform
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.PaletteTransform = EncoderState.Palette7Transform
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.PaletteTransform = EncoderState.Palette8Transform

        ''''ЗАПИСЬ ПАЛЕТ В ПЕРЕМЕННЫЕ
        Call PaletteCodec.WriteHeaderFile()
        Call PaletteCodec.SelectFilePath()
        Call PaletteCodec.ReadPaletteData()
        ' The three PaletteCodec calls above run whatever the number is. Only the rewrite and
        ' redraw below depend on it being nonzero.
        If EncoderState.PaletteTransform <> 0 Then
            ' LoadedFilePath is pointed at the active layer file before BuildRowTables and the
            ' writers run.
            PaletteCodec.LoadedFilePath = EncoderState.ActivePaletteFilePath
            Call PaletteCodec.BuildRowTables()

            ' Any existing file at that path is deleted first. The header block and then the
            ' channel data are written after it, in that order.
            If IO.File.Exists(PaletteCodec.LoadedFilePath) Then Kill(PaletteCodec.LoadedFilePath)

            Call CurveWriter.WriteHeaderBlock()
            Call PaletteCodec.WriteChannelsToFile()

            Dim LenghtBmp As Long

            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim f1 As MainForm = EncoderState.ActiveScanForm

                f1.RedrawPalBMP()

                ' The product SampleCount * Long15 is computed in Long and sizes the array resized
                ' below.
                LenghtBmp = EncoderState.SampleCount * EncoderState.Long15
                ' ReDim without Preserve discards the previous contents and gives LenghtBmp + 1
                ' elements. For example, SampleCount = 100 and Long15 = 512 give 51201.
                ReDim EncoderState.Factors03(LenghtBmp)
                ' Long15 above TotalTraceCount selects CreatBscan_Array_Cort, and anything else
                ' selects CreatBscan_Array. For example, Long15 = 600 with TotalTraceCount = 500
                ' takes the first, while 500 with 500 takes the second.
                If EncoderState.Long15 > EncoderState.TotalTraceCount Then
                    f1.CreatBscan_Array_Cort()
                Else
                    f1.CreatBscan_Array()
                End If

                ' The palette strip is redrawn only after the arrays have been rebuilt.
                f1.GorBMP()
                f1.DrawBMP_Paletter()
                f1.picPalette.Refresh()
            End If

            If TypeOf EncoderState.ActiveScanForm Is RealMulti Then

                ' RealMulti resizes Factors03 the same way but has no array-building choice.
                ' REDRAW_B does its redraw.
                My.Forms.RealMultiView.RedrawPalBMP()

                LenghtBmp = EncoderState.SampleCount * EncoderState.Long15
                ReDim EncoderState.Factors03(LenghtBmp)

                My.Forms.RealMultiView.REDRAW_B()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Builds the pixel data once and creates the eight preview bitmaps over it. Every row holds
    ''' indices 0 to 255, so pixel x shows palette entry x and no other drawing is needed.
    ''' </summary>
    Private Sub GorBMP()
        Dim x, y As Long
        Dim Rc As Byte
        Dim v As Long
        Dim R As Long

        Dim tmp_Cort As Long

        ' v = 256 * 50 = 12800, because the bitmap reads 256 bytes per row for 50 rows.
        v = (lenght * palHeight)
        ReDim Pix(v)

        tmp_Cort = 0

        ' All rows are identical, so the bottom-up order of y does not change the result. tmp_Cort
        ' simply advances through the buffer, reaching 12799 at the last pixel.
        For y = (palHeight - 1) To 0 Step -1
            R = 0
            For x = 0 To (lenght - 1)
                ' R runs from 0 to 255 within a row and restarts at 0 for the next one, so CByte
                ' never receives a value above 255.
                Rc = CByte(R)

                Pix(tmp_Cort) = Rc

                R = R + 1
                tmp_Cort += 1
            Next x
        Next y
        ' The pixels are copied into unmanaged memory because this Bitmap constructor uses the
        ' given pointer as its pixel data instead of copying it. That memory must therefore stay
        ' valid for as long as the bitmaps are used.
        Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Runtime.InteropServices.Marshal.SizeOf(GetType(Byte)) * Pix.Length)
        Runtime.InteropServices.Marshal.Copy(Pix, 0, ptr, Pix.Length)

        ' Stride 256 equals the width at one byte per pixel. All eight bitmaps are built over this
        ' one buffer, and each carries its own palette.
        Paletter1 = New Bitmap(256, 50, 256, format, ptr)
        Paletter2 = New Bitmap(256, 50, 256, format, ptr)
        Paletter3 = New Bitmap(256, 50, 256, format, ptr)
        Paletter4 = New Bitmap(256, 50, 256, format, ptr)
        Paletter5 = New Bitmap(256, 50, 256, format, ptr)
        Paletter6 = New Bitmap(256, 50, 256, format, ptr)
        Paletter7 = New Bitmap(256, 50, 256, format, ptr)
        Paletter8 = New Bitmap(256, 50, 256, format, ptr)

    End Sub

    ''' <summary>
    ''' PaletteTransform is set before ApplyChanges, which branches on it. With zero the file is taken from
    ''' the palette folder by name; otherwise the path is built from InstallFolder, the decoded string and
    ''' that number. The other seven click handlers follow the same pattern.
    ''' </summary>
    Private Sub Palette1Box_Click(sender As Object, e As EventArgs) Handles Palette1Box.Click
        EncoderState.SelectedPaletteSlot = 1
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer1Name
        EncoderState.PaletteTransform = EncoderState.Palette1Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer1Name
        Else
            ' Here the path is not under the palette folder. It joins InstallFolder, the decoded
            ' string, the number and the layer name, so layer 1 named X with number 2 yields
            ' InstallFolder, the decoded string, "2" and "X" in that order.
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer1Name
        End If
        ' Places the frame 2 pixels up and left of the box, the same offset Load uses.
        PictureBox1.Top = Palette1Box.Top - 2
        PictureBox1.Left = Palette1Box.Left - 2
        Call ApplyChanges()
    End Sub

    ''' <summary>
    ''' Same steps as Palette1Box_Click, but with slot 2, PaletteLayer2Name and Palette2Transform.
    ''' </summary>
    Private Sub Palette2Box_Click(sender As Object, e As EventArgs) Handles Palette2Box.Click
        EncoderState.SelectedPaletteSlot = 2
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer2Name
        EncoderState.PaletteTransform = EncoderState.Palette2Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer2Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer2Name
        End If
        PictureBox1.Top = Palette2Box.Top - 2
        PictureBox1.Left = Palette2Box.Left - 2
        Call ApplyChanges()
    End Sub

    Private Sub Palette3Box_Click(sender As Object, e As EventArgs) Handles Palette3Box.Click
        EncoderState.SelectedPaletteSlot = 3
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer3Name
        EncoderState.PaletteTransform = EncoderState.Palette3Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer3Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer3Name
        End If
        PictureBox1.Top = Palette3Box.Top - 2
        PictureBox1.Left = Palette3Box.Left - 2
        Call ApplyChanges()
    End Sub

    ''' <summary>
    ''' Same steps as Palette1Box_Click, but with slot 4 and layer 4's name and number.
    ''' </summary>
    Private Sub Palette4Box_Click(sender As Object, e As EventArgs) Handles Palette4Box.Click
        EncoderState.SelectedPaletteSlot = 4
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer4Name
        EncoderState.PaletteTransform = EncoderState.Palette4Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer4Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer4Name
        End If
        PictureBox1.Top = Palette4Box.Top - 2
        PictureBox1.Left = Palette4Box.Left - 2
        Call ApplyChanges()
    End Sub

    Private Sub Palette5Box_Click(sender As Object, e As EventArgs) Handles Palette5Box.Click
        EncoderState.SelectedPaletteSlot = 5
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer5Name
        EncoderState.PaletteTransform = EncoderState.Palette5Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer5Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer5Name
        End If
        PictureBox1.Top = Palette5Box.Top - 2
        PictureBox1.Left = Palette5Box.Left - 2
        Call ApplyChanges()
    End Sub

    Private Sub Palette6Box_Click(sender As Object, e As EventArgs) Handles Palette6Box.Click
        EncoderState.SelectedPaletteSlot = 6
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer6Name
        EncoderState.PaletteTransform = EncoderState.Palette6Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer6Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer6Name
        End If
        PictureBox1.Top = Palette6Box.Top - 2
        PictureBox1.Left = Palette6Box.Left - 2
        Call ApplyChanges()
    End Sub

    Private Sub Palette7Box_Click(sender As Object, e As EventArgs) Handles Palette7Box.Click
        EncoderState.SelectedPaletteSlot = 7
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer7Name
        EncoderState.PaletteTransform = EncoderState.Palette7Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer7Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer7Name
        End If
        PictureBox1.Top = Palette7Box.Top - 2
        PictureBox1.Left = Palette7Box.Left - 2
        Call ApplyChanges()
    End Sub

    ''' <summary>
    ''' Same steps as Palette1Box_Click, but with slot 8 and layer 8's name and number.
    ''' </summary>
    Private Sub Palette8Box_Click(sender As Object, e As EventArgs) Handles Palette8Box.Click
        EncoderState.SelectedPaletteSlot = 8
        EncoderState.SelectedPaletteName = EncoderState.PaletteLayer8Name
        EncoderState.PaletteTransform = EncoderState.Palette8Transform
        If EncoderState.PaletteTransform = 0 Then
            EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer8Name
        Else
            EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & CStr(EncoderState.PaletteTransform) & EncoderState.PaletteLayer8Name
        End If
        PictureBox1.Top = Palette8Box.Top - 2
        PictureBox1.Left = Palette8Box.Left - 2
        Call ApplyChanges()
    End Sub

    ''' <summary>
    ''' Leaving a box restores the flat border that the MouseMove handlers replace with a raised
    ''' one.
    ''' </summary>
    Private Sub Palette1Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette1Box.MouseLeave
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette2Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette2Box.MouseLeave
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette3Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette3Box.MouseLeave
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette4Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette4Box.MouseLeave
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette5Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette5Box.MouseLeave
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette6Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette6Box.MouseLeave
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette7Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette7Box.MouseLeave
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette8Box_MouseLeave(sender As Object, e As EventArgs) Handles Palette8Box.MouseLeave
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Hover highlight: the box under the mouse gets Fixed3D and the other seven get FixedSingle,
    ''' so only the hovered box looks raised. The seven handlers below repeat this for their own
    ''' boxes.
    ''' </summary>
    Private Sub Palette1Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette1Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.Fixed3D
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette2Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette2Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.Fixed3D
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette3Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette3Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.Fixed3D
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette4Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette4Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.Fixed3D
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette5Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette5Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.Fixed3D
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette6Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette6Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.Fixed3D
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette7Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette7Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.Fixed3D
        Palette8Box.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Palette8Box_MouseMove(sender As Object, e As MouseEventArgs) Handles Palette8Box.MouseMove
        Palette1Box.BorderStyle = BorderStyle.FixedSingle
        Palette2Box.BorderStyle = BorderStyle.FixedSingle
        Palette3Box.BorderStyle = BorderStyle.FixedSingle
        Palette4Box.BorderStyle = BorderStyle.FixedSingle
        Palette5Box.BorderStyle = BorderStyle.FixedSingle
        Palette6Box.BorderStyle = BorderStyle.FixedSingle
        Palette7Box.BorderStyle = BorderStyle.FixedSingle
        Palette8Box.BorderStyle = BorderStyle.Fixed3D
    End Sub

    ''' <summary>
    ''' Rebuilds all eight previews. Like Load, it leaves ActivePaletteFilePath on the eighth layer's file.
    ''' </summary>
    Public Sub UpdatePalette()
        ' GorBMP replaces all eight bitmaps, so each draw call below must come after it.
        Call GorBMP()
        Call DrawBMP_Paletter_1()
        Call DrawBMP_Paletter_2()
        Call DrawBMP_Paletter_3()
        Call DrawBMP_Paletter_4()
        Call DrawBMP_Paletter_5()
        Call DrawBMP_Paletter_6()
        Call DrawBMP_Paletter_7()
        Call DrawBMP_Paletter_8()
    End Sub

    Private Sub StatusLabel_Click(sender As Object, e As EventArgs) Handles StatusLabel.Click
    End Sub

    ''' <summary>
    ''' Opens WorkFilePath in binary mode, reads its first byte and closes it again. Its lasting
    ''' effect is the field MyP, which btnRestore_Click uses next, and on any error it closes that
    ''' file number and returns.
    ''' </summary>
    Private Sub ReadPalletInPriv()
        Dim bt As Byte

        Try
            ' Adding 10 to FreeFile gives a file number above the next free one.
            MyP = FreeFile() + 10
            FileOpen(MyP, EncoderState.WorkFilePath, OpenMode.Binary)
            FileGet(MyP, bt, 1)
            FileClose(MyP)
        Catch ex As Exception
            FileClose(MyP)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Localizes controls by tag. Each control whose Tag contains "*" has that tag passed as a key
    ''' to StatusMessages, and its Text is replaced with Value2. Me.Controls lists only the form's
    ''' direct children, so controls inside containers are not visited.
    ''' </summary>
    Private Sub CheckName()
        Dim Lbl As Control
        Dim ftmp As String

        For Each Lbl In Me.Controls
            ' With errors resumed, a control that fails is skipped and the loop goes on.
            On Error Resume Next

            ftmp = CStr(Lbl.Tag)
            ' In Visual Basic, comparing a string to Nothing with = also matches an empty string,
            ' so both missing and empty tags are skipped.
            If ftmp = Nothing Then Continue For
            If ftmp.Contains("*") Then
                StatusMessages.StatusText = CStr(Lbl.Tag)
                StatusMessages.Show2()
                Lbl.Text = StatusMessages.Value2
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets Flag26 = True before the create dialog opens. btnEdit_Click opens the same dialog with
    ''' Flag26 = False and the current path in Text20.
    ''' </summary>
    Private Sub btnCreate_Click(sender As System.Object, e As System.EventArgs) Handles btnCreate.Click

        EncoderState.Flag26 = True 'Не очищ Массив
        My.Forms.dlgCreatePalette.ShowDialog()
    End Sub

    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click

        ' The edit dialog receives the currently active layer path in Text20, and its result is
        ' not used here.
        EncoderState.Text20 = EncoderState.ActivePaletteFilePath
        EncoderState.Flag26 = False
        Dim result As System.Windows.Forms.DialogResult = My.Forms.dlgCreatePalette.ShowDialog()

    End Sub

    ''' <summary>
    ''' Imports a palette file for the selected layer. It checks the file's size and header, copies
    ''' it into the palette folder unless it already lies there, records it as that layer's file,
    ''' redraws that one box and applies the change.
    ''' </summary>
    Private Sub btnLoad_Click(sender As System.Object, e As System.EventArgs) Handles btnLoad.Click
        Dim strF, strN, dlgDirectory As String
        Dim ibrush() As Byte = New Byte(10) {}

        OpenPal.Filter = "GPR file (*.RIFF)|*.RIFF"
        OpenPal.InitialDirectory = PaletteAssets.TempFileName
        OpenPal.FileName = ""

        Dim result As System.Windows.Forms.DialogResult
        result = OpenPal.ShowDialog()

        ' FileName was cleared above, so a cancelled dialog leaves it empty and nothing changes.
        If OpenPal.FileName = "" Then Exit Sub
        ' Text36 holds the chosen source path, and DrawBMP_Paletter_New reads the palette from it.
        EncoderState.Text36 = OpenPal.FileName

        Dim MyP As Integer = FreeFile()
        Dim lenCont As Long

        FileOpen(MyP, EncoderState.Text36, OpenMode.Binary)
        lenCont = LOF(MyP)
        ' Files of 25 bytes or fewer are reported as corrupted, and files under 1000 bytes as too
        ' small; both cases close the file and stop. A full palette of 256 four-byte entries after
        ' the 24-byte header is 1048 bytes.
        If lenCont <= 25 Then
            StatusMessages.StatusText = "file_corrupted"
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            Dim msg2 = MsgBox(StatusMessages.SelectedFolderDescription)
            FileClose(MyP)
            Exit Sub
        End If
        If lenCont < 1000 Then
            StatusMessages.StatusText = "small_file_size"
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            Dim msg2 = MsgBox(StatusMessages.SelectedFolderDescription)
            FileClose(MyP)
            Exit Sub
        End If
        ' Reads 11 bytes, since ibrush has indices 0 to 10, starting at position 1. ArrayIsDynamic
        ' = False means raw bytes are read with no array descriptor.
        FileGet(MyP, ibrush, 1, False, False)
        FileClose(MyP)

        ' The first four bytes must be 82, 73, 70 and 70. Any other start is rejected before
        ' anything is copied.
        If ibrush(0) <> 82 Or ibrush(1) <> 73 Or ibrush(2) <> 70 Or ibrush(3) <> 70 Then
            StatusMessages.StatusText = "Incorrect_file"
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            Dim msg2 = MsgBox(StatusMessages.SelectedFolderDescription)
            Exit Sub
        End If

        ' dlgDirectory holds only the file's name, for example A.RIFF from a chosen path ending in
        ' A.RIFF. It becomes the layer's name.
        dlgDirectory = My.Computer.FileSystem.GetName(OpenPal.FileName)
        ' A separator is appended so that the parent folder has the same form as TempFileName,
        ' which the code joins directly to file names.
        Dim parentPath As String = My.Computer.FileSystem.GetParentPath(OpenPal.FileName) & Path.DirectorySeparatorChar

        strF = OpenPal.FileName
        strN = PaletteAssets.TempFileName & dlgDirectory
        ' A file chosen from the palette folder itself is used in place and not copied; the folder
        ' comparison ignores case.
        If parentPath.Equals(PaletteAssets.TempFileName, StringComparison.OrdinalIgnoreCase) Then

        Else
            ' A new name is copied straight in. An existing name needs OK before it is deleted and
            ' replaced, and Cancel leaves everything unchanged.
            If Not (System.IO.File.Exists(strN)) Then
                System.IO.File.Copy(strF, strN)

            Else
                StatusMessages.StatusText = "Error_title_pal"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "Finded_this_palette"
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                Dim Msg = MsgBox(StatusMessages.PreviousMessage & " " & StatusMessages.LastMessage, MsgBoxStyle.OkCancel)
                If Msg = MsgBoxResult.Ok Then
                    Kill(strN)
                    strN = PaletteAssets.TempFileName & dlgDirectory
                    System.IO.File.Copy(strF, strN)
                Else
                    Exit Sub
                End If
            End If
        End If
        ' From here on, the layer path points at the copy in the palette folder, or at the chosen
        ' file if it already lay there.
        EncoderState.ActivePaletteFilePath = strN
        EncoderState.SelectedPaletteName = My.Computer.FileSystem.GetName(strN)

        ' Only the selected layer's name slot takes the new file. Its per-layer number (Palette1Transform to
        ' Palette8Transform) is not changed here.
        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.PaletteLayer1Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.PaletteLayer2Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.PaletteLayer3Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.PaletteLayer4Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.PaletteLayer5Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.PaletteLayer6Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.PaletteLayer7Name = dlgDirectory
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.PaletteLayer8Name = dlgDirectory

        ' GorBMPNew draws the palette from Text36 into the selected box and copies it over that
        ' layer's file. ApplyChanges then branches on the PaletteTransform already set, since this
        ' handler does not change it.
        Call GorBMPNew()
        Call ApplyChanges()
    End Sub

    ''' <summary>
    ''' Replaces all eight layers with default palettes from the install folder. Each one is copied
    ''' into the palette folder, given number 0 and redrawn, and afterwards the layer that was
    ''' selected at the start is applied.
    ''' </summary>
    Private Sub btnRestore_Click(sender As System.Object, e As System.EventArgs) Handles btnRestore.Click
        Dim strF, strN, dlgDirectory As String
        Dim ibrush() As Byte = New Byte(10) {}

        ' The loop uses SelectedPaletteSlot as its counter because GorBMPNew dispatches on it. PalNum keeps
        ' the layer that was selected before the loop and is used below to build the name.
        PalNum = EncoderState.SelectedPaletteSlot

        For PallNu As Short = 1 To 8 Step 1

            EncoderState.SelectedPaletteSlot = PallNu
            ' The file name is the decoded string, the layer number and ".RIFF". Layer 3, for
            ' example, gives the decoded string followed by "3.RIFF".
            namber = EncoderState.InstallFolder & StringTable.DecodeString(77070) & CStr(PallNu) & ".RIFF"
            EncoderState.Text36 = namber

            ' This call matters for its side effect on MyP, the file number that the FileOpen
            ' below uses.
            ReadPalletInPriv()

            Dim lenCont As Long

            ' The file number comes from ReadPalletInPriv just above, so these two steps must stay
            ' in this order.
            FileOpen(MyP, EncoderState.Text36, OpenMode.Binary)
            lenCont = LOF(MyP)
            FileGet(MyP, ibrush, 1, False, False)
            FileClose(MyP)

            dlgDirectory = My.Computer.FileSystem.GetName(namber)

            strF = namber
            strN = PaletteAssets.TempFileName & dlgDirectory
            ' Copy overwrites any file of the same name already in the palette folder.
            System.IO.File.Copy(strF, strN, True)

            EncoderState.ActivePaletteFilePath = strN

            ' Number 0 makes a later click on this box take the file from the palette folder
            ' rather than from the install-folder path.
            If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.PaletteLayer1Name = dlgDirectory : EncoderState.Palette1Transform = 0
            If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.PaletteLayer2Name = dlgDirectory : EncoderState.Palette2Transform = 0
            If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.PaletteLayer3Name = dlgDirectory : EncoderState.Palette3Transform = 0
            If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.PaletteLayer4Name = dlgDirectory : EncoderState.Palette4Transform = 0
            If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.PaletteLayer5Name = dlgDirectory : EncoderState.Palette5Transform = 0
            If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.PaletteLayer6Name = dlgDirectory : EncoderState.Palette6Transform = 0
            If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.PaletteLayer7Name = dlgDirectory : EncoderState.Palette7Transform = 0
            If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.PaletteLayer8Name = dlgDirectory : EncoderState.Palette8Transform = 0

            ' Redraws the layer in SelectedPaletteSlot, which is the loop's current layer, from
            ' Text36, and copies that file over the layer's file.
            Call GorBMPNew()

        Next

        ' After the loop SelectedPaletteSlot is left at 8. Only the name and path are rebuilt from
        ' PalNum, using the string from DecodeString(77136).
        EncoderState.SelectedPaletteName = StringTable.DecodeString(77136) & CStr(PalNum) & ".RIFF"
        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.SelectedPaletteName
        ' ApplyChanges then rewrites this label from PaletteTransform, which this handler leaves
        ' as it was.
        StatusLabel.Text = strT & " " & 0
        Call ApplyChanges()

    End Sub

    ''' <summary>
    ''' OK passes the active path to a MainForm owner's label and closes the form. The selection
    ''' itself was already applied by the earlier clicks.
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim f1 As MainForm = EncoderState.ActiveScanForm

            f1.lblPalette.Text = EncoderState.ActivePaletteFilePath
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without touching EncoderState, so changes applied by earlier clicks stay in effect.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads layer 1's palette file into Rb, Gb and Bb and applies it to Paletter1 and Palette1Box.
    ''' Each entry k has its red, green and blue bytes at 1-based positions 25 + 4k, 26 + 4k and 27
    ''' + 4k, so entry 1 reads bytes 29, 30 and 31.
    ''' </summary>
    Public Sub DrawBMP_Paletter_1()
        'Читаем Палитру
        Dim idx As Short = 25
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        ' With errors resumed, a missing file or an index past the arrays only skips that line.
        ' The method goes on, so the box may show colours left over from the previous draw.
        On Error Resume Next

        Ki = 0

        ' This overwrites the shared EncoderState.ActivePaletteFilePath with this layer's file. Each
        ' DrawBMP_Paletter_N does the same for its own layer, so after a full redraw ActivePaletteFilePath points
        ' at the eighth layer's file until a caller resets it.
        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer1Name

        Dim MyB = FreeFile()
        ' Opened with read access and shared mode, so the file is only read here.
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        ' Three passes with step 4 pick every red, then every green, then every blue byte, and the
        ' fourth byte of each entry is never read. A 1048-byte file gives Ki = 0 to 255 in each
        ' pass.
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        ' A temporary 8bpp bitmap supplies a 256-entry ColorPalette. The bitmap is disposed at
        ' once, and only the palette is kept.
        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            ' Alpha is fixed at 255, so every entry is opaque, and the Short values always fall
            ' within 0 to 255.
            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next

        ' The palette takes effect only when it is assigned to the property. Editing the entries
        ' of a palette read from the bitmap would not change the image.
        Paletter1.Palette = palette

        ' Refresh repaints the box immediately instead of waiting for the next paint message.
        Palette1Box.Image = Paletter1
        Palette1Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same reading and palette steps as DrawBMP_Paletter_1, but for layer 2, Paletter2 and
    ''' Palette2Box.
    ''' </summary>
    Public Sub DrawBMP_Paletter_2()
        'Читаем Палитру
        Dim idx As Short = 25
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        Ki = 0

        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer2Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter2.Palette = palette
        Palette2Box.Image = Paletter2
        Palette2Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same steps as DrawBMP_Paletter_1, but for layer 3, Paletter3 and Palette3Box.
    ''' </summary>
    Public Sub DrawBMP_Paletter_3()
        'Читаем Палитру
        Dim idx As Short
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        idx = 25
        Ki = 0

        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer3Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter3.Palette = palette
        Palette3Box.Image = Paletter3
        Palette3Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same steps as DrawBMP_Paletter_1, but for layer 4, Paletter4 and Palette4Box.
    ''' </summary>
    Public Sub DrawBMP_Paletter_4()
        'Читаем Палитру
        Dim idx As Short
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        idx = 25
        Ki = 0

        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer4Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter4.Palette = palette
        Palette4Box.Image = Paletter4
        Palette4Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same steps as DrawBMP_Paletter_1, but for layer 5, Paletter5 and Palette5Box.
    ''' </summary>
    Public Sub DrawBMP_Paletter_5()
        'Читаем Палитру
        Dim idx As Short
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        idx = 25
        Ki = 0

        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer5Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter5.Palette = palette
        Palette5Box.Image = Paletter5
        Palette5Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same steps as DrawBMP_Paletter_1, but for layer 6, Paletter6 and Palette6Box.
    ''' </summary>
    Public Sub DrawBMP_Paletter_6()
        'Читаем Палитру
        Dim idx As Short
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        idx = 25
        Ki = 0

        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer6Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter6.Palette = palette
        Palette6Box.Image = Paletter6
        Palette6Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same steps as DrawBMP_Paletter_1, but for layer 7, Paletter7 and Palette7Box.
    ''' </summary>
    Public Sub DrawBMP_Paletter_7()
        'Читаем Палитру
        Dim idx As Short
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        idx = 25
        Ki = 0


        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer7Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter7.Palette = palette
        Palette7Box.Image = Paletter7
        Palette7Box.Refresh()

    End Sub

    ''' <summary>
    ''' Same steps as DrawBMP_Paletter_1, but for layer 8. As the last of the eight, it leaves
    ''' ActivePaletteFilePath on layer 8's file.
    ''' </summary>
    Public Sub DrawBMP_Paletter_8()
        'Читаем Палитру
        Dim idx As Short
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        idx = 25
        Ki = 0

        EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & EncoderState.PaletteLayer8Name

        Dim MyB = FreeFile()
        FileOpen(MyB, EncoderState.ActivePaletteFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next i
        Paletter8.Palette = palette
        Palette8Box.Image = Paletter8
        Palette8Box.Refresh()

    End Sub

    ''' <summary>
    ''' Builds the same index-ramp pixels as GorBMP but wraps them in one new bitmap, Paletter, and
    ''' fills it from Text36 through DrawBMP_Paletter_New. This replaces one layer without redrawing
    ''' the other seven.
    ''' </summary>
    Public Sub GorBMPNew()

        Dim x, y As Long
        Dim Rc As Byte
        Dim v As Long
        Dim R As Long

        Dim tmp_Cort As Long

        v = (lenght * palHeight)
        ReDim Pix(v)

        tmp_Cort = 0

        For y = (palHeight - 1) To 0 Step -1
            R = 0
            For x = 0 To (lenght - 1)
                Rc = CByte(R)

                Pix(tmp_Cort) = Rc

                R = R + 1
                tmp_Cort += 1
            Next x
        Next y
        ' Each call allocates its own buffer, so the new bitmap does not share pixels with the
        ' eight made by GorBMP.
        Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Runtime.InteropServices.Marshal.SizeOf(GetType(Byte)) * Pix.Length)
        Runtime.InteropServices.Marshal.Copy(Pix, 0, ptr, Pix.Length)

        Paletter = New Bitmap(256, 50, 256, format, ptr)
        Call DrawBMP_Paletter_New()
    End Sub

    ''' <summary>
    ''' Reads the palette from the source path in Text36 rather than from a layer file. It shows the
    ''' result in the box for SelectedPaletteSlot and copies the source over that layer's file.
    ''' </summary>
    Private Sub DrawBMP_Paletter_New()
        'Читаем Палитру
        Dim idx As Short = 25
        Dim Ki As Short
        Dim gbrush As Byte
        Dim i As Short
        On Error Resume Next

        Ki = 0

        Dim MyB = FreeFile()
        ' Opened without an access or share argument, unlike the layer reads, which open with read
        ' access and shared mode.
        FileOpen(MyB, EncoderState.Text36, OpenMode.Binary)
        For idx = 25 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Rb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 26 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Gb(Ki) = gbrush
            Ki = Ki + 1
        Next idx
        Ki = 0

        For idx = 27 To LOF(MyB) Step 4
            FileGet(MyB, gbrush, idx)
            Bb(Ki) = gbrush
            Ki = Ki + 1
        Next idx

        FileClose(MyB)

        Dim bm As New Bitmap(1, 1, format)
        palette = bm.Palette
        bm.Dispose()

        For i = 0 To 255
            Dim r As Short = Rb(i)
            Dim g_1 As Short = Gb(i)
            Dim b As Short = Bb(i)

            palette.Entries(i) = Color.FromArgb(255, r, g_1, b)
        Next

        ' Paletter takes the palette before it is handed to a box, so the selected box shows the
        ' new colours as soon as its Image is set.
        Paletter.Palette = palette

        ' SelectedPaletteSlot selects the single layer whose box and file are replaced, and a value outside 1
        ' to 8 changes nothing.
        If EncoderState.SelectedPaletteSlot = 1 Then Palette1Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer1Name
        If EncoderState.SelectedPaletteSlot = 2 Then Palette2Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer2Name
        If EncoderState.SelectedPaletteSlot = 3 Then Palette3Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer3Name
        If EncoderState.SelectedPaletteSlot = 4 Then Palette4Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer4Name
        If EncoderState.SelectedPaletteSlot = 5 Then Palette5Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer5Name
        If EncoderState.SelectedPaletteSlot = 6 Then Palette6Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer6Name
        If EncoderState.SelectedPaletteSlot = 7 Then Palette7Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer7Name
        If EncoderState.SelectedPaletteSlot = 8 Then Palette8Box.Image = Paletter : pathC = PaletteAssets.TempFileName & EncoderState.PaletteLayer8Name
        ' The layer's file takes the palette itself, in the layout its readers take (24-byte header,
        ' then red, green, blue and a spare byte per entry), which a saved preview image would not
        ' keep. A palette drawn from that very file stays as it is.
        If pathC <> "" AndAlso Not pathC.Equals(EncoderState.Text36, StringComparison.OrdinalIgnoreCase) Then File.Copy(EncoderState.Text36, pathC, True)

    End Sub
End Class
End Namespace
