' Lets the user pick one of six color palettes and replace or restore the palette files behind
' them. Each palette is drawn as a 256-by-50 strip of indices 0 to 255 in its own picture box. On
' load, DisplayPaletteThings builds one unmanaged pixel buffer that six indexed bitmaps share.
' setpals then reads the Pal1 to Pal6 files in InstallFolder into r, g and b and gives each bitmap
' its own ColorPalette, so the boxes differ only by palette. Clicks and the Up/Down keys move the
' PictureBox1 frame and write the choice into EncoderState.Text72; OK keeps it, Button1 restores
' the value saved at load, and loading or restoring files rewrites the slot files and redraws
' through setpals1 or setpals.
Imports System.IO
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class GoogPalette_dl

    Dim cell_count As Long = 256            ' color palette consists of 256 colours in this case
    Dim samples_per_cell As Long = 50       ' let each colour cell consists of 50 pixels for the sake of simplicity
    Dim pixel_array() As Byte               ' here is my pixelarray to draw the paletter image to
    Dim pixelformat As Imaging.PixelFormat = Imaging.PixelFormat.Format8bppIndexed
    ''' <summary>
    ''' Channel tables filled from one palette file at a time by setpals and setpals1, so they hold
    ''' only the palette read most recently. Each has slots 0 to 256, of which 0 to 255 become
    ''' palette entries.
    ''' </summary>
    Dim r(256), g(256), b(256) As Byte
    ''' <summary>
    ''' Slot 1 to 6 chosen by the radio buttons in btnLoad_Click; setpals1 reads and redraws only
    ''' this slot.
    ''' </summary>
    Dim PalSelected As Short
    ''' <summary>
    ''' Built by DisplayPaletteThings over the same pixelMem buffer, one bitmap per picture box
    ''' pal1P to pal6P.
    ''' </summary>
    Dim bm1, bm2, bm3, bm4, bm5, bm6 As Bitmap
    Dim bm7, bm8, bm9 As Bitmap
    Private filestr As FileStream
    Dim reloadPal As String
    Dim ourPal As String
    Dim orgPal As String
    Dim stopInd As Boolean
    Dim TimeMe As String
    Dim StartTime As Integer
    Dim CurLine As Short
    Dim PalType As String
    Dim ToPath As String
    ''' <summary>
    ''' Slot 1 to 6 that the frame currently surrounds. It is set at load only if Text72 matches one
    ''' of Text74 to Text79, otherwise it keeps its prior value (0 on a new form). From 0, Down
    ''' gives 1 and Up wraps -1 to 6.
    ''' </summary>
    Dim PalNum As Short
    ''' <summary>
    ''' Unmanaged copy of pixel_array that bm1 to bm6 use as their pixel data. It must stay
    ''' allocated while those bitmaps exist, which is why ReleasePaletteThings frees it only after
    ''' disposing them.
    ''' </summary>
    Dim pixelMem As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Value of EncoderState.Text72 when the form loaded, written back by Button1 so cancelling
    ''' undoes clicks and arrow keys.
    ''' </summary>
    Dim orgText72 As String

    ''' <summary>
    ''' Detaches the bitmaps from the picture boxes before disposing them, so no box repaints a
    ''' disposed image. It then frees the shared buffer and zeroes the pointer, so a later call,
    ''' such as from the Disposed handler, does not free it twice.
    ''' </summary>
    Private Sub ReleasePaletteThings()
        pal1P.Image = Nothing : pal2P.Image = Nothing : pal3P.Image = Nothing
        pal4P.Image = Nothing : pal5P.Image = Nothing : pal6P.Image = Nothing
        For Each bm As Bitmap In New Bitmap() {bm1, bm2, bm3, bm4, bm5, bm6}
            If bm IsNot Nothing Then bm.Dispose()
        Next
        If pixelMem <> IntPtr.Zero Then Runtime.InteropServices.Marshal.FreeHGlobal(pixelMem)
        pixelMem = IntPtr.Zero
    End Sub

    ''' <summary>
    ''' Runs when the form is disposed so the six bitmaps and the unmanaged buffer do not outlive
    ''' the dialog.
    ''' </summary>
    Private Sub GoogPalette_dl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ReleasePaletteThings()
    End Sub

    Private Sub btnCancel_Click(ByVal FSender As System.Object, ByVal ee As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click_1(ByVal FSender As System.Object, ByVal ee As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the shared pixel data and the six bitmaps; it must run before setpals or setpals1,
    ''' which assign palettes to bm1 to bm6.
    ''' </summary>
    Private Sub DisplayPaletteThings()
        Dim col_index, i, j As Long
        Dim cell_value As Byte
        Dim y As Long

        'A byte array to hold the color information and 
        'initiliase it to the right size.

        ReDim pixel_array(cell_count * samples_per_cell)


        'Now Lets populate the array with the correct values.
        y = 0
        ' Every one of the 50 rows holds the same run 0 to 255, so column x always shows palette
        ' entry x; the countdown order of rows has no effect. y runs from 0 to 12,799, leaving the
        ' last element of the 12,801-element array (ReDim sets the upper bound to 12,800) at zero.
        For i = samples_per_cell - 1 To 0 Step -1
            col_index = 0
            For j = 0 To cell_count - 1

                ' col_index restarts at 0 each row and never passes 255, so the conversion to Byte
                ' cannot overflow.
                cell_value = CType(col_index, Byte)
                pixel_array(y) = cell_value


                col_index += 1
                y += 1

            Next
        Next

        'Get some memory, the size of the pixel_array
        ReleasePaletteThings()
        ' Releasing first disposes bitmaps from an earlier call and frees their buffer before a
        ' new one is allocated, as when buttonn3_Click rebuilds everything. The new block is
        ' pixel_array.Length bytes, 12,801.
        Dim nativeMemStart As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal( _
  System.Runtime.InteropServices.Marshal.SizeOf(GetType(Byte)) * pixel_array.Length)
        pixelMem = nativeMemStart

        'Copy the pixel array into that memory
        System.Runtime.InteropServices.Marshal.Copy(pixel_array, 0, nativeMemStart, pixel_array.Length)

        ' You now have the the array pointed to by nativeMemStart.

        ' Create a gray scale bitmap straight into the unmanaged memory.
        ' The final parameter is a pointer to the memory.
        bm1 = New Bitmap(256, 50, 256, pixelformat, nativeMemStart)
        ' All six bitmaps are 256 wide and 50 high with a stride of 256 bytes, matching one row of
        ' pixel_array, and all point at the same memory; only the palettes assigned later make
        ' them look different.
        bm2 = New Bitmap(256, 50, 256, pixelformat, nativeMemStart)
        bm3 = New Bitmap(256, 50, 256, pixelformat, nativeMemStart)
        bm4 = New Bitmap(256, 50, 256, pixelformat, nativeMemStart)
        bm5 = New Bitmap(256, 50, 256, pixelformat, nativeMemStart)
        bm6 = New Bitmap(256, 50, 256, pixelformat, nativeMemStart)
    End Sub

    ''' <summary>
    ''' Checks the radio button whose number equals Text72 as the literal "1" to "6", while the
    ''' frame below is matched against Text74 to Text79 instead.
    ''' </summary>
    Private Sub Palette_Dialog_Load(ByVal FSender As System.Object, ByVal ee As System.EventArgs) Handles Me.Load
        ' Возвращаем начальные значения
        Dim OrgBSP As System.Globalization.CultureInfo

        StatusMessages.StatusText = ""
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        orgText72 = EncoderState.Text72

        If EncoderState.Text72 = "1" Then rb1.Checked = True
        If EncoderState.Text72 = "2" Then rb2.Checked = True
        If EncoderState.Text72 = "3" Then rb3.Checked = True
        If EncoderState.Text72 = "4" Then rb4.Checked = True
        If EncoderState.Text72 = "5" Then rb5.Checked = True
        If EncoderState.Text72 = "6" Then rb6.Checked = True

        ' DisplayPaletteThings has to come first because setpals writes into bm1 to bm6.
        Call DisplayPaletteThings()
        Call setpals()
        ' Makes en-US the default culture for the app domain's threads.
        OrgBSP = New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = OrgBSP
        ' ПОДНИМАЕМ КАРТИНКУ В СООТВЕТСТВИИ С ТЕКУЩИМ ЯЗЫКОМ (ПАЛИТРА)
        PictureBox1.Height = pal1P.Height + 4
        ' PictureBox1 is 4 pixels larger than a palette box and placed 2 pixels up and left of it,
        ' so it shows as a 2-pixel border around the selected strip; pal1P's size is used for all
        ' six.
        PictureBox1.Width = pal1P.Width + 4
        ' Each of Text74 to Text79 stands for one slot. If several are equal the last matching
        ' block wins; if none matches, the frame stays where the designer placed it.
        If EncoderState.Text72 = EncoderState.Text74 Then
            PictureBox1.Top = pal1P.Top - 2
            PictureBox1.Left = pal1P.Left - 2
            PalNum = 1
        End If
        If EncoderState.Text72 = EncoderState.Text75 Then
            PictureBox1.Top = pal2P.Top - 2
            PictureBox1.Left = pal2P.Left - 2
            PalNum = 2
        End If
        If EncoderState.Text72 = EncoderState.Text76 Then
            PictureBox1.Top = pal3P.Top - 2
            PictureBox1.Left = pal3P.Left - 2
            PalNum = 3
        End If

        If EncoderState.Text72 = EncoderState.Text77 Then
            PictureBox1.Top = pal4P.Top - 2
            PictureBox1.Left = pal4P.Left - 2
            PalNum = 4
        End If
        If EncoderState.Text72 = EncoderState.Text78 Then
            PictureBox1.Top = pal5P.Top - 2
            PictureBox1.Left = pal5P.Left - 2
            PalNum = 5
        End If
        If EncoderState.Text72 = EncoderState.Text79 Then
            PictureBox1.Top = pal6P.Top - 2
            PictureBox1.Left = pal6P.Left - 2
            PalNum = 6
        End If
        ' Focus goes to txtFockus so Up, Down and Enter reach txtFockus_KeyDown.
        txtFockus.Focus()

    End Sub 'Palette_Dialog_Load

    ''' <summary>
    ''' Reads all six palette files and applies each to its bitmap; afterwards
    ''' EncoderState.Palette02 holds the palette of slot 6, the last processed.
    ''' </summary>
    Private Sub setpals()
        ' Change Palette

        Dim CurIdx As Short
        Dim tt As Short = 0
        Dim txx As String = ""
        Dim RR, GG, BB As Short
        Dim LineIndex As Short
        Dim ReadByte As Byte
        Dim io As Short
        Dim iii As Integer

        LineIndex = 25
        ' With On Error Resume Next a failing statement, such as opening a missing file or writing
        ' past index 256 of r, is skipped and the loop carries on. Entries that were not read keep
        ' the values of the palette read before.
        On Error Resume Next

        For CurIdx = 1 To 6 ' Six palettes in the resource

            tt = 0
            ' InstallFolder is joined without a separator, so if it names a folder it must already end
            ' with one.
            If CurIdx = 1 Then txx = EncoderState.InstallFolder & "Pal1"
            If CurIdx = 2 Then txx = EncoderState.InstallFolder & "Pal2"
            If CurIdx = 3 Then txx = EncoderState.InstallFolder & "Pal3"
            If CurIdx = 4 Then txx = EncoderState.InstallFolder & "Pal4"
            If CurIdx = 5 Then txx = EncoderState.InstallFolder & "Pal5"
            If CurIdx = 6 Then txx = EncoderState.InstallFolder & "Pal6"

            ' FreeFile returns an unused file number for the FileOpen, FileGet and FileClose
            ' calls.
            Dim f1 As Integer = FreeFile()

            FileOpen(f1, txx, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

            ' Entries are 4-byte records starting at byte position 25 (FileGet positions are
            ' 1-based, so 24 bytes are skipped): red at 25, 29, 33 and so on, green one byte
            ' later, blue two bytes later, the fourth byte ignored. For a 1,048-byte file the red
            ' loop reads positions 25 to 1,045, which is 256 entries.
            For io = LineIndex To LOF(f1) Step 4

                FileGet(f1, ReadByte, io)
                r(tt) = ReadByte
                tt = tt + 1

            Next io
            tt = 0


            For io = LineIndex + 1 To LOF(f1) Step 4
                FileGet(f1, ReadByte, io)
                g(tt) = ReadByte

                tt = tt + 1
            Next io

            tt = 0
            For io = LineIndex + 2 To LOF(f1) Step 4
                FileGet(f1, ReadByte, io)
                b(tt) = ReadByte
                tt = tt + 1
            Next io
            FileClose(f1)

            ' ColorPalette has no public constructor, so a palette is taken from a throwaway 1x1
            ' 8bpp bitmap; it has 256 entries, matching the 0 to 255 loop.
            Dim bmp As New Bitmap(1, 1, pixelformat)

            Dim cp As System.Drawing.Imaging.ColorPalette = bmp.Palette

            bmp.Dispose()


            For iii = 0 To 255
                RR = r(iii)
                GG = g(iii)
                BB = b(iii)
                ' Alpha 255 makes every entry fully opaque.
                cp.Entries(iii) = Color.FromArgb(255, RR, GG, BB)
            Next

            EncoderState.Palette02 = cp

            ' A palette takes effect only when assigned to the bitmap's Palette property; Refresh
            ' then repaints the box at once.
            If CurIdx = 1 Then
                bm1.Palette = cp
                pal1P.Image = bm1
                pal1P.Refresh()
            End If
            If CurIdx = 2 Then
                bm2.Palette = cp
                pal2P.Image = bm2
                pal2P.Refresh()
            End If
            If CurIdx = 3 Then
                bm3.Palette = cp
                pal3P.Image = bm3
                pal3P.Refresh()
            End If
            If CurIdx = 4 Then
                bm4.Palette = cp
                pal4P.Image = bm4
                pal4P.Refresh()
            End If
            If CurIdx = 5 Then
                bm5.Palette = cp
                pal5P.Image = bm5
                pal5P.Refresh()
            End If
            If CurIdx = 6 Then
                bm6.Palette = cp
                pal6P.Image = bm6
                pal6P.Refresh()
            End If


        Next CurIdx

    End Sub

    ' выбор
    Private Sub setpals1()
        ' Change Palette
        Dim CurIdx As Short
        ' Same reading and drawing as setpals, but only for the slot in PalSelected.
        Dim tt As Short = 0
        Dim txx As String = ""
        Dim RR, GG, BB As Short
        Dim LineIndex As Short
        Dim ReadByte As Byte
        Dim io As Short
        Dim iii As Integer
        LineIndex = 25
        ' PalSelected must be 1 to 6; any other value leaves txx empty, the open fails under On
        ' Error Resume Next, and the tables keep their earlier contents.
        CurIdx = PalSelected

        tt = 0
        On Error Resume Next
        If CurIdx = 1 Then txx = EncoderState.InstallFolder & "Pal1"
        If CurIdx = 2 Then txx = EncoderState.InstallFolder & "Pal2"
        If CurIdx = 3 Then txx = EncoderState.InstallFolder & "Pal3"
        If CurIdx = 4 Then txx = EncoderState.InstallFolder & "Pal4"
        If CurIdx = 5 Then txx = EncoderState.InstallFolder & "Pal5"
        If CurIdx = 6 Then txx = EncoderState.InstallFolder & "Pal6"


        Dim f1 As Integer = FreeFile()

        FileOpen(f1, txx, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

        For io = LineIndex To LOF(f1) Step 4

            FileGet(f1, ReadByte, io)

            r(tt) = ReadByte
            tt = tt + 1

        Next io
        tt = 0


        For io = LineIndex + 1 To LOF(f1) Step 4
            FileGet(f1, ReadByte, io)
            g(tt) = ReadByte

            tt = tt + 1
        Next io


        tt = 0
        For io = LineIndex + 2 To LOF(f1) Step 4
            FileGet(f1, ReadByte, io)
            b(tt) = ReadByte
            tt = tt + 1
        Next io
        FileClose(f1)


        Dim bmp As New Bitmap(1, 1, pixelformat)

        Dim cp As System.Drawing.Imaging.ColorPalette = bmp.Palette

        bmp.Dispose()


        For iii = 0 To 255
            RR = r(iii)
            GG = g(iii)
            BB = b(iii)


            cp.Entries(iii) = Color.FromArgb(255, RR, GG, BB)
        Next
        ' Unlike setpals, Palette02 here ends up as the palette of the slot just loaded.
        EncoderState.Palette02 = cp

        If CurIdx = 1 Then
            bm1.Palette = cp
            pal1P.Image = bm1
            pal1P.Refresh()

        End If
        If CurIdx = 2 Then
            bm2.Palette = cp
            pal2P.Image = bm2
            pal2P.Refresh()

        End If
        If CurIdx = 3 Then
            bm3.Palette = cp
            pal3P.Image = bm3
            pal3P.Refresh()

        End If
        If CurIdx = 4 Then
            bm4.Palette = cp
            pal4P.Image = bm4
            pal4P.Refresh()

        End If
        If CurIdx = 5 Then
            bm5.Palette = cp
            pal5P.Image = bm5
            pal5P.Refresh()

        End If
        If CurIdx = 6 Then
            bm6.Palette = cp
            pal6P.Image = bm6
            pal6P.Refresh()

        End If


    End Sub


    ''' <summary>
    ''' Moves the frame to slot 1, records Text74 as the current palette in Text72, and checks rb1
    ''' so btnLoad_Click writes into this slot. The next five handlers do the same for slots 2 to 6.
    ''' </summary>
    Private Sub pal1p_Click(ByVal FSender As Object, ByVal ee As System.EventArgs) Handles pal1P.Click
        ' Меняем картинку с фокусом
        PictureBox1.Top = pal1P.Top - 2
        PictureBox1.Left = pal1P.Left - 2
        EncoderState.Text72 = EncoderState.Text74 ' Выставляем текущий вариант Палитры 
        PalNum = 1
        rb1.Checked = True
    End Sub

    Private Sub pal2p_Click(ByVal FSender As Object, ByVal ee As System.EventArgs) Handles pal2P.Click
        ' Меняем картинку с фокусом
        PictureBox1.Top = pal2P.Top - 2
        PictureBox1.Left = pal2P.Left - 2
        EncoderState.Text72 = EncoderState.Text75 ' Выставляем текущий вариант Палитры 
        PalNum = 2
        rb2.Checked = True
    End Sub

    Private Sub pal3p_Click(ByVal FSender As Object, ByVal ee As System.EventArgs) Handles pal3P.Click
        ' Меняем картинку с фокусом
        PictureBox1.Top = pal3P.Top - 2
        PictureBox1.Left = pal3P.Left - 2
        EncoderState.Text72 = EncoderState.Text76 ' Выставляем текущий вариант Палитры 
        PalNum = 3
        rb3.Checked = True
    End Sub

    Private Sub pal4p_Click(ByVal FSender As Object, ByVal ee As System.EventArgs) Handles pal4P.Click
        ' Меняем картинку с фокусом
        PictureBox1.Top = pal4P.Top - 2
        PictureBox1.Left = pal4P.Left - 2
        EncoderState.Text72 = EncoderState.Text77 ' Выставляем текущий вариант Палитры 
        PalNum = 4
        rb4.Checked = True
    End Sub

    Private Sub pal5p_Click(ByVal FSender As Object, ByVal ee As System.EventArgs) Handles pal5P.Click
        ' Меняем картинку с фокусом
        PictureBox1.Top = pal5P.Top - 2
        PictureBox1.Left = pal5P.Left - 2
        EncoderState.Text72 = EncoderState.Text78 ' Выставляем текущий вариант Палитры 
        PalNum = 5
        rb5.Checked = True
    End Sub

    Private Sub pal6p_Click(ByVal FSender As Object, ByVal ee As System.EventArgs) Handles pal6P.Click
        ' Меняем картинку с фокусом
        PictureBox1.Top = pal6P.Top - 2
        PictureBox1.Left = pal6P.Left - 2
        EncoderState.Text72 = EncoderState.Text79 ' Выставляем текущий вариант Палитры 
        PalNum = 6
        rb6.Checked = True
    End Sub

    Private Sub btnRestore_Click()
    End Sub

    Private Sub txtFockus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFockus.KeyDown
        ' Down moves to the next slot and wraps from 6 to 1; Up moves back and wraps from 1 to 6.
        If e.KeyCode = Keys.Down Then
            PalNum = PalNum + 1
            If PalNum > 6 Then PalNum = 1

            FocusThePal()
        End If

        If e.KeyCode = Keys.Up Then
            PalNum = PalNum - 1
            If PalNum < 1 Then PalNum = 6

            FocusThePal()
        End If

        If e.KeyCode = Keys.Enter Then btnRestore_Click()
    End Sub

    ''' <summary>
    ''' Moves the frame and sets Text72 for PalNum like the click handlers, but leaves the radio
    ''' buttons, and so the slot btnLoad_Click writes to, unchanged. A PalNum outside 1 to 6 changes
    ''' nothing.
    ''' </summary>
    Private Sub FocusThePal()
        ' Меняем картинку с фокусом
        ' Local subroutine moves focus-picture according to the current palette

        If PalNum = 1 Then
            PictureBox1.Top = pal1P.Top - 2
            PictureBox1.Left = pal1P.Left - 2
            EncoderState.Text72 = EncoderState.Text74 ' Выставляем текущий вариант Палитры 
        End If

        If PalNum = 2 Then
            PictureBox1.Top = pal2P.Top - 2
            PictureBox1.Left = pal2P.Left - 2
            EncoderState.Text72 = EncoderState.Text75 ' Выставляем текущий вариант Палитры 
        End If

        If PalNum = 3 Then
            PictureBox1.Top = pal3P.Top - 2
            PictureBox1.Left = pal3P.Left - 2
            EncoderState.Text72 = EncoderState.Text76 ' Выставляем текущий вариант Палитры 
        End If

        If PalNum = 4 Then
            PictureBox1.Top = pal4P.Top - 2
            PictureBox1.Left = pal4P.Left - 2
            EncoderState.Text72 = EncoderState.Text77 ' Выставляем текущий вариант Палитры 
        End If

        If PalNum = 5 Then
            PictureBox1.Top = pal5P.Top - 2
            PictureBox1.Left = pal5P.Left - 2
            EncoderState.Text72 = EncoderState.Text78 ' Выставляем текущий вариант Палитры 
        End If

        If PalNum = 6 Then
            PictureBox1.Top = pal6P.Top - 2
            PictureBox1.Left = pal6P.Left - 2
            EncoderState.Text72 = EncoderState.Text79 ' Выставляем текущий вариант Палитры 
        End If
    End Sub

    ''' <summary>
    ''' Keeps the current Text72 and has CustomReport apply the palette before closing with OK.
    ''' </summary>
    Private Sub btnOK_Click(ByVal FSender As System.Object, ByVal ee As System.EventArgs) Handles btnOK.Click
        My.Forms.CustomReport.ChangePalette()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts back the Text72 value saved at load, so selections made in the dialog are dropped.
    ''' </summary>
    Private Sub Button1_Click(ByVal FSender As System.Object, ByVal ee As System.EventArgs) Handles Button1.Click
        EncoderState.Text72 = orgText72
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies a user-chosen file into the Pal slot picked by the radio buttons and redraws only
    ''' that slot.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal FSender As System.Object, ByVal ee As System.EventArgs) Handles Button2.Click
        'Load from New palette to Variables
        Dim ImportedHeaderBuffer(10) As Byte ' this buffer holds the header we like to import
        Dim newfilesize As Long
        ' These locals shadow the fields of the same names, so the fields are not changed here.
        Dim reloadPal As String
        Dim ourPal As String

        Dim filehandle As Integer

        OpenPal.Filter = "Bitmap Image Files (*.BMP)|*.BMP"
        OpenPal.InitialDirectory = PaletteAssets.TempFileName

        OpenPal.FileName = ""
        ' Clearing FileName first means a cancelled dialog leaves it empty, which the next test
        ' treats as no selection.
        Call OpenPal.ShowDialog()

        If OpenPal.FileName <> "" Then


            ' Define standard variables for the palette

            EncoderState.Text36 = OpenPal.FileName

            ' Test if legal file

            filehandle = FreeFile() 'Obtain an unallocated filehandle
            ' The chosen path is stored in EncoderState.Text36 before any checks, so it stays set
            ' even when the file is rejected.
            FileOpen(filehandle, EncoderState.Text36, OpenMode.Binary, OpenAccess.Default)
            newfilesize = LOF(filehandle) ' check whether file is not corrupt
            ' Files of 25 bytes or less get message RMCaption72 and files of 26 to 999 bytes get
            ' RMCaption73; both close the file and stop.
            If newfilesize <= 25 Then


                StatusMessages.StatusText = "RMCaption72"
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2

                MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkOnly)
                FileClose(filehandle)
                Exit Sub
            End If

            If newfilesize < 1000 Then
                StatusMessages.StatusText = "RMCaption73" ' сообщение о ошибке
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkOnly)

                FileClose(filehandle)
                Exit Sub
            End If ' Read in the header (1 byte at a time so intel format doesn't mess it up)
            FileGet(filehandle, ImportedHeaderBuffer, 1)
            FileClose(filehandle)

            ' Test if file is a RIFF palette
            If ImportedHeaderBuffer(0) <> 82 Or ImportedHeaderBuffer(1) <> 73 Or ImportedHeaderBuffer(2) <> 70 Or ImportedHeaderBuffer(3) <> 70 Then


                StatusMessages.StatusText = "RMCaption74" ' сообщение о том, что файл не является палитрой
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2

                MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkOnly)
                Exit Sub
            End If


            ' The checked radio button decides both PalSelected and the target file; for example
            ' rb3 gives InstallFolder & "Pal3". For slots 2 to 6 the old file is deleted before
            ' the copy.
            reloadPal = EncoderState.InstallFolder & "Pal"
            ourPal = ""


            If rb1.Checked = True Then
                PalSelected = 1
                ourPal = reloadPal & "1"

            End If
            If rb2.Checked = True Then
                PalSelected = 2
                ourPal = reloadPal & "2"
                Kill(ourPal)
            End If
            If rb3.Checked = True Then
                PalSelected = 3
                ourPal = reloadPal & "3"
                Kill(ourPal)
            End If
            If rb4.Checked = True Then
                PalSelected = 4
                ourPal = reloadPal & "4"
                Kill(ourPal)
            End If
            If rb5.Checked = True Then
                PalSelected = 5
                ourPal = reloadPal & "5"
                Kill(ourPal)
            End If
            If rb6.Checked = True Then
                PalSelected = 6
                ourPal = reloadPal & "6"
                Kill(ourPal)
            End If

            ' setpals1 then re-reads only the slot in PalSelected, reusing bm1 to bm6 and the
            ' existing pixel buffer.
            FileCopy(EncoderState.Text36, ourPal)
            setpals1()
        End If ' if Not openPal.FileName = "" 

    End Sub

    ''' <summary>
    ''' Restores the six slot files from files in InstallFolder, palefault.bmp for slot 1 through
    ''' paStandard.bmp for slot 6, deleting each slot before copying. With no error handler, a
    ''' failing delete or copy raises an exception at that slot, leaving earlier slots already
    ''' restored.
    ''' </summary>
    Private Sub buttonn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim reloadPal As String = EncoderState.InstallFolder & "Pal"
        Dim ourPal As String = reloadPal & "1"
        Kill(ourPal)
        Dim orgPal As String = EncoderState.InstallFolder & "palefault.bmp"

        FileCopy(orgPal, ourPal)

        ourPal = reloadPal & "2"
        Kill(ourPal)
        orgPal = EncoderState.InstallFolder & "paHigh.bmp"
        FileCopy(orgPal, ourPal)

        ourPal = reloadPal & "3"
        Kill(ourPal)
        orgPal = EncoderState.InstallFolder & "paLow.bmp"
        FileCopy(orgPal, ourPal)

        ourPal = reloadPal & "4"
        Kill(ourPal)
        orgPal = EncoderState.InstallFolder & "paVHigh.bmp"
        FileCopy(orgPal, ourPal)

        ourPal = reloadPal & "5"
        Kill(ourPal)
        orgPal = EncoderState.InstallFolder & "paVLow.bmp"
        FileCopy(orgPal, ourPal)
        ourPal = reloadPal & "6"
        Kill(ourPal)
        orgPal = EncoderState.InstallFolder & "paStandard.bmp"
        FileCopy(orgPal, ourPal)
        ' Rebuilding the bitmaps disposes the old ones and their buffer; setpals then reads all
        ' six restored files and reassigns every palette.
        Call DisplayPaletteThings()

        setpals()
    End Sub
End Class 'GoogPalette_dl
End Namespace
