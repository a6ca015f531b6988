Namespace App
Module PaletteCodec
    ''' <summary>
    ''' Set by ReadPaletteData only after its length checks pass, so an early exit there leaves the
    ''' path from the previous load in place. WriteChannelsToFile opens this path and rewrites the
    ''' file in place.
    ''' </summary>
    Public LoadedFilePath As String
    Public ReservedText As String
    Public OutputFilePath As String
    ''' <summary>
    ''' Width of each of the 16 bands, as the difference of neighbouring ColumnBoundaries entries.
    ''' The three loaders overwrite every entry with 16, so step counts computed after a load use
    ''' 16-wide bands whatever profile was chosen.
    ''' </summary>
    Public ColumnSteps(15) As Short
    ''' <summary>
    ''' File position of the entry at the middle of each band. Each ramp starts writing at one of
    ''' these through BaseOffset.
    ''' </summary>
    Public RowStartOffsets(15) As Short
    ''' <summary>
    ''' File position of the first entry of each band: 25 plus four bytes for every entry in the
    ''' bands before it.
    ''' </summary>
    Public RowPositions(15) As Short
    ''' <summary>
    ''' Channel bytes of the 16 stops read from the file, indexed by stop. The secondary and
    ''' tertiary arrays hold the next two bytes of the same entry.
    ''' </summary>
    Public PrimaryValues(15) As Byte
    Public SecondaryValues(15) As Byte
    Public TertiaryValues(15) As Byte
    ''' <summary>
    ''' Whole-file copy filled by ReadPaletteData, one element per byte of the file.
    ''' </summary>
    Public FileBytes() As Byte
    ''' <summary>
    ''' Number of entries over which WriteLevelRamps moves each channel from its level to its
    ''' target. It is the divisor of the per-entry step, so zero gives an infinite step.
    ''' </summary>
    Private StepCount As Short
    Private SourcePath As String
    ''' <summary>
    ''' Channel values the current ramp starts from. After each ramp the loops set them to the stop
    ''' just reached, so the next ramp continues from there.
    ''' </summary>
    Public PrimaryLevel As Byte
    Public SecondaryLevel As Byte
    Public TertiaryLevel As Byte
    ''' <summary>
    ''' Channel values the current ramp heads for, taken from the next active stop.
    ''' </summary>
    Public PrimaryTarget As Byte
    Public SecondaryTarget As Byte
    Public TertiaryTarget As Byte
    Public DefaultLabel As String
    ''' <summary>
    ''' Index of the stop the current ramp starts from. Zero selects the step-count formulas that
    ''' count from band 0.
    ''' </summary>
    Public PreviousIndex As Short
    ''' <summary>
    ''' File position of the first byte the next ramp writes, which is the primary byte of an entry.
    ''' The secondary and tertiary bytes follow at +1 and +2.
    ''' </summary>
    Public BaseOffset As Short
    ''' <summary>
    ''' Seventeen boundaries for the 16 bands. Every profile runs from 0 to 296 and uses only even
    ''' values.
    ''' </summary>
    Public ColumnBoundaries(16) As Short
    ''' <summary>
    ''' Twenty-five bytes written as one block by WriteHeaderFile, which fills indices 0 to 23 and
    ''' does not set index 24.
    ''' </summary>
    Public HeaderBytes(24) As Byte
    ''' <summary>
    ''' Set to 1 for indices 0 to 15 by LoadPaletteFile and ReadPaletteData; index 16 is not set
    ''' here.
    ''' </summary>
    Public ColumnUsed(16) As Short
    ''' <summary>
    ''' One flag per stop, and only stops whose flag equals 1 get a ramp. Every loader sets all 16
    ''' flags to 1, so each ramp runs from one stop to the very next.
    ''' </summary>
    Public ActiveFlags() As Short
    Public PaletteText As String
    ''' <summary>
    ''' The file number the ramp writers put their bytes to: the file WriteChannelsToFile opened,
    ''' or the one a dialog opened before calling WriteRemainingChannels.
    ''' </summary>
    Public OutputFileNumber As Integer = 1

    ''' <summary>
    ''' Fills each channel flat with its target value from BaseOffset to the end of the table, one
    ''' byte per four-byte entry. The offsets BuildRowTables computes are all one more than a
    ''' multiple of four. For such a BaseOffset, the limits 1045, 1049 and 1049 all stop at the last
    ''' entry's bytes 1045, 1046 and 1047. OutputFileNumber must already be open, and BaseOffset and
    ''' the targets must already be set.
    ''' </summary>
    Public Sub WriteRemainingChannels()

        Dim position As Short

        ' All writes in this module go to OutputFileNumber, so the target file must be open under
        ' that number.
        For position = BaseOffset To 1045 Step 4
            Dim value As Byte = PrimaryTarget
            FilePut(OutputFileNumber, value, CLng(position))
        Next
        For position = BaseOffset + 1 To 1049 Step 4
            Dim value As Byte = SecondaryTarget
            FilePut(OutputFileNumber, value, CLng(position))
        Next
        For position = BaseOffset + 2 To 1049 Step 4
            Dim value As Byte = TertiaryTarget
            FilePut(OutputFileNumber, value, CLng(position))
        Next
    End Sub

    ''' <summary>
    ''' Writes a linear ramp for each channel from BaseOffset, one value per four-byte entry, moving
    ''' by the difference over StepCount at each entry. A ramp does not stop at its target: it keeps
    ''' moving, clamped to 0 or 255, to the end of the table. The next call overwrites from its own
    ''' BaseOffset, so what remains of each ramp ends where the next one starts. The table ends at
    ''' entry 255, whose bytes sit at 1045, 1046 and 1047.
    ''' </summary>
    Public Sub WriteLevelRamps()

        Dim diff As Short
        Dim stepSize As Single
        Dim position As Short
        Dim value As Byte
        Dim level As Single

        ' Falling case. Example: level 200, target 100 and StepCount 16 give a step of 6.25. The
        ' ramp writes 200, 194, 188 and so on, reaching 100 at the seventeenth entry (BaseOffset +
        ' 64), then keeps falling toward 0.
        If PrimaryLevel > PrimaryTarget Then
            diff = CByte(PrimaryLevel - PrimaryTarget)
            ' The / operator on two Short values gives a floating result. A StepCount of 0
            ' therefore yields an infinite step rather than an error, and every entry after the
            ' first is clamped to 0, or to 255 when rising.
            stepSize = diff / StepCount
            level = PrimaryLevel
            For position = BaseOffset To 1045 Step 4
                ' CByte rounds the running Single to the nearest whole value, with halves going to
                ' the even neighbour: 193.75 becomes 194 and 187.5 becomes 188.
                value = CByte(level)
                FilePut(OutputFileNumber, value, CLng(position))
                ' The clamp keeps level within 0 to 255, so CByte on the next entry cannot
                ' overflow once the ramp has passed its target.
                If level - stepSize < 0 Then level = 0 Else level = level - stepSize
            Next
        End If

        If PrimaryLevel < PrimaryTarget Then
            diff = CByte(PrimaryTarget - PrimaryLevel)
            stepSize = diff / StepCount
            level = PrimaryLevel
            For position = BaseOffset To 1045 Step 4
                value = CByte(level)
                FilePut(OutputFileNumber, value, CLng(position))
                If level + stepSize > 255 Then level = 255 Else level = level + stepSize
            Next
        End If

        ' Equal levels need no step, so the channel gets a flat fill, again to the end of the
        ' table.
        If PrimaryLevel = PrimaryTarget Then
            For position = BaseOffset To 1045 Step 4
                value = PrimaryLevel
                FilePut(OutputFileNumber, value, CLng(position))
            Next
        End If

        ' Secondary bytes sit one past each primary byte, so this channel starts at BaseOffset + 1
        ' and ends at 1046. The three comparisons exclude each other, so exactly one branch runs
        ' per channel.
        If SecondaryLevel > SecondaryTarget Then
            diff = CByte(SecondaryLevel - SecondaryTarget)
            stepSize = diff / StepCount
            level = SecondaryLevel
            For position = BaseOffset + 1 To 1046 Step 4
                value = CByte(level)
                FilePut(OutputFileNumber, value, CLng(position))
                If level - stepSize < 0 Then
                    level = 0
                Else
                    level = level - stepSize
                End If
            Next
        End If

        If SecondaryLevel < SecondaryTarget Then
            diff = CByte(SecondaryTarget - SecondaryLevel)
            stepSize = diff / StepCount
            level = SecondaryLevel
            For position = BaseOffset + 1 To 1046 Step 4
                value = CByte(level)
                FilePut(OutputFileNumber, value, CLng(position))
                If level + stepSize > 255 Then
                    level = 255
                Else
                    level = level + stepSize
                End If
            Next
        End If

        If SecondaryLevel = SecondaryTarget Then
            For position = BaseOffset + 1 To 1046 Step 4
                value = SecondaryLevel
                FilePut(OutputFileNumber, value, CLng(position))
            Next
        End If

        ' Tertiary bytes sit two past each primary byte and end at 1047. The fourth byte of each
        ' entry is not written by any method here.
        If TertiaryLevel > TertiaryTarget Then
            diff = CByte(TertiaryLevel - TertiaryTarget)
            stepSize = diff / StepCount
            level = TertiaryLevel
            For position = BaseOffset + 2 To 1047 Step 4
                value = CByte(level)
                FilePut(OutputFileNumber, value, CLng(position))
                If level - stepSize < 0 Then
                    level = 0
                Else
                    level = level - stepSize
                End If
            Next
        End If

        If TertiaryLevel < TertiaryTarget Then
            diff = CByte(TertiaryTarget - TertiaryLevel)
            stepSize = diff / StepCount
            level = TertiaryLevel
            For position = BaseOffset + 2 To 1047 Step 4
                value = CByte(level)
                FilePut(OutputFileNumber, value, CLng(position))
                If level + stepSize > 255 Then
                    level = 255
                Else
                    level = level + stepSize
                End If
            Next
        End If

        If TertiaryLevel = TertiaryTarget Then
            For position = BaseOffset + 2 To 1047 Step 4
                value = TertiaryLevel
                FilePut(OutputFileNumber, value, CLng(position))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills ColumnBoundaries for the profile chosen by EncoderState.PaletteTransform, then derives the band
    ''' widths, band start positions and mid-band offsets from them.
    ''' </summary>
    Public Sub BuildRowTables()

        ' Profiles 0 to 7 each set all 17 boundaries. Any other PaletteTransform value leaves
        ' ColumnBoundaries as it was, so the tables below are derived from whatever it already
        ' holds. In profile 0 every band is 16 wide except the last, which is 296 - 240 = 56.
        If EncoderState.PaletteTransform = 0 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 16
            ColumnBoundaries(2) = 32
            ColumnBoundaries(3) = 48
            ColumnBoundaries(4) = 64
            ColumnBoundaries(5) = 80
            ColumnBoundaries(6) = 96
            ColumnBoundaries(7) = 112
            ColumnBoundaries(8) = 128
            ColumnBoundaries(9) = 144
            ColumnBoundaries(10) = 160
            ColumnBoundaries(11) = 176
            ColumnBoundaries(12) = 192
            ColumnBoundaries(13) = 208
            ColumnBoundaries(14) = 224
            ColumnBoundaries(15) = 240
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 1 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 30
            ColumnBoundaries(2) = 56
            ColumnBoundaries(3) = 78
            ColumnBoundaries(4) = 96
            ColumnBoundaries(5) = 110
            ColumnBoundaries(6) = 120
            ColumnBoundaries(7) = 126
            ColumnBoundaries(8) = 128
            ColumnBoundaries(9) = 132
            ColumnBoundaries(10) = 138
            ColumnBoundaries(11) = 148
            ColumnBoundaries(12) = 162
            ColumnBoundaries(13) = 180
            ColumnBoundaries(14) = 200
            ColumnBoundaries(15) = 226
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 2 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 58
            ColumnBoundaries(2) = 90
            ColumnBoundaries(3) = 108
            ColumnBoundaries(4) = 118
            ColumnBoundaries(5) = 122
            ColumnBoundaries(6) = 126
            ColumnBoundaries(7) = 128
            ColumnBoundaries(8) = 130
            ColumnBoundaries(9) = 132
            ColumnBoundaries(10) = 134
            ColumnBoundaries(11) = 136
            ColumnBoundaries(12) = 140
            ColumnBoundaries(13) = 148
            ColumnBoundaries(14) = 166
            ColumnBoundaries(15) = 198
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 3 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 8
            ColumnBoundaries(2) = 18
            ColumnBoundaries(3) = 28
            ColumnBoundaries(4) = 38
            ColumnBoundaries(5) = 50
            ColumnBoundaries(6) = 66
            ColumnBoundaries(7) = 82
            ColumnBoundaries(8) = 128
            ColumnBoundaries(9) = 174
            ColumnBoundaries(10) = 192
            ColumnBoundaries(11) = 208
            ColumnBoundaries(12) = 218
            ColumnBoundaries(13) = 230
            ColumnBoundaries(14) = 240
            ColumnBoundaries(15) = 246
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 4 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 4
            ColumnBoundaries(2) = 8
            ColumnBoundaries(3) = 14
            ColumnBoundaries(4) = 18
            ColumnBoundaries(5) = 26
            ColumnBoundaries(6) = 36
            ColumnBoundaries(7) = 56
            ColumnBoundaries(8) = 128
            ColumnBoundaries(9) = 202
            ColumnBoundaries(10) = 220
            ColumnBoundaries(11) = 230
            ColumnBoundaries(12) = 238
            ColumnBoundaries(13) = 244
            ColumnBoundaries(14) = 290
            ColumnBoundaries(15) = 294
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 5 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 64
            ColumnBoundaries(2) = 80
            ColumnBoundaries(3) = 88
            ColumnBoundaries(4) = 96
            ColumnBoundaries(5) = 104
            ColumnBoundaries(6) = 112
            ColumnBoundaries(7) = 120
            ColumnBoundaries(8) = 128
            ColumnBoundaries(9) = 136
            ColumnBoundaries(10) = 144
            ColumnBoundaries(11) = 152
            ColumnBoundaries(12) = 160
            ColumnBoundaries(13) = 168
            ColumnBoundaries(14) = 176
            ColumnBoundaries(15) = 192
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 6 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 128
            ColumnBoundaries(2) = 136
            ColumnBoundaries(3) = 146
            ColumnBoundaries(4) = 152
            ColumnBoundaries(5) = 162
            ColumnBoundaries(6) = 170
            ColumnBoundaries(7) = 178
            ColumnBoundaries(8) = 188
            ColumnBoundaries(9) = 196
            ColumnBoundaries(10) = 204
            ColumnBoundaries(11) = 212
            ColumnBoundaries(12) = 222
            ColumnBoundaries(13) = 230
            ColumnBoundaries(14) = 238
            ColumnBoundaries(15) = 248
            ColumnBoundaries(16) = 296
        End If

        If EncoderState.PaletteTransform = 7 Then
            ColumnBoundaries(0) = 0
            ColumnBoundaries(1) = 10
            ColumnBoundaries(2) = 16
            ColumnBoundaries(3) = 26
            ColumnBoundaries(4) = 34
            ColumnBoundaries(5) = 42
            ColumnBoundaries(6) = 52
            ColumnBoundaries(7) = 60
            ColumnBoundaries(8) = 68
            ColumnBoundaries(9) = 76
            ColumnBoundaries(10) = 86
            ColumnBoundaries(11) = 94
            ColumnBoundaries(12) = 102
            ColumnBoundaries(13) = 110
            ColumnBoundaries(14) = 120
            ColumnBoundaries(15) = 128
            ColumnBoundaries(16) = 296
        End If

        Dim index As Short

        ' Band widths are the differences of neighbouring boundaries. With profile 1, band 0 is 30
        ' - 0 = 30 and band 7 is 128 - 126 = 2.
        For index = 0 To 15
            ColumnSteps(index) = ColumnBoundaries(index + 1) - ColumnBoundaries(index)
        Next

        ' Position of the first entry's primary byte; positions 1 to 24 are not touched by the
        ' table writers.
        Dim firstRow As Short = 25

        ' Each band starts four bytes per entry after the previous band, and its mid offset adds
        ' half its width in entries. Profile 0 gives RowPositions 25, 89, 153 and RowStartOffsets
        ' 57, 121, 185. Every width is even, so the halves are whole and CShort has nothing to
        ' round. With profile 1, band 0 is 30 wide, so RowStartOffsets(0) = 25 + 15 × 4 = 85.
        RowPositions(0) = firstRow
        RowStartOffsets(0) = CShort(RowPositions(0) + (ColumnSteps(0) / 2) * 4)
        RowPositions(1) = CShort(firstRow + (ColumnSteps(0) * 4))
        RowStartOffsets(1) = CShort(RowPositions(1) + (ColumnSteps(1) / 2) * 4)
        RowPositions(2) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4))
        RowStartOffsets(2) = CShort(RowPositions(2) + (ColumnSteps(2) / 2) * 4)
        RowPositions(3) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4))
        RowStartOffsets(3) = CShort(RowPositions(3) + (ColumnSteps(3) / 2) * 4)
        RowPositions(4) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4))
        RowStartOffsets(4) = CShort(RowPositions(4) + (ColumnSteps(4) / 2) * 4)
        RowPositions(5) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4))
        RowStartOffsets(5) = CShort(RowPositions(5) + (ColumnSteps(5) / 2) * 4)
        RowPositions(6) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4))
        RowStartOffsets(6) = CShort(RowPositions(6) + (ColumnSteps(6) / 2) * 4)
        RowPositions(7) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4))
        RowStartOffsets(7) = CShort(RowPositions(7) + (ColumnSteps(7) / 2) * 4)
        RowPositions(8) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4))
        RowStartOffsets(8) = CShort(RowPositions(8) + (ColumnSteps(8) / 2) * 4)
        RowPositions(9) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4))
        RowStartOffsets(9) = CShort(RowPositions(9) + (ColumnSteps(9) / 2) * 4)
        RowPositions(10) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4) + (ColumnSteps(9) * 4))
        RowStartOffsets(10) = CShort(RowPositions(10) + (ColumnSteps(10) / 2) * 4)
        RowPositions(11) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4) + (ColumnSteps(9) * 4) + (ColumnSteps(10) * 4))
        RowStartOffsets(11) = CShort(RowPositions(11) + (ColumnSteps(11) / 2) * 4)
        RowPositions(12) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4) + (ColumnSteps(9) * 4) + (ColumnSteps(10) * 4) + (ColumnSteps(11) * 4))
        RowStartOffsets(12) = CShort(RowPositions(12) + (ColumnSteps(12) / 2) * 4)
        RowPositions(13) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4) + (ColumnSteps(9) * 4) + (ColumnSteps(10) * 4) + (ColumnSteps(11) * 4) + (ColumnSteps(12) * 4))
        RowStartOffsets(13) = CShort(RowPositions(13) + (ColumnSteps(13) / 2) * 4)
        RowPositions(14) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4) + (ColumnSteps(9) * 4) + (ColumnSteps(10) * 4) + (ColumnSteps(11) * 4) + (ColumnSteps(12) * 4) + (ColumnSteps(13) * 4))
        RowStartOffsets(14) = CShort(RowPositions(14) + (ColumnSteps(14) / 2) * 4)
        RowPositions(15) = CShort(firstRow + (ColumnSteps(0) * 4) + (ColumnSteps(1) * 4) + (ColumnSteps(2) * 4) + (ColumnSteps(3) * 4) + (ColumnSteps(4) * 4) + (ColumnSteps(5) * 4) + (ColumnSteps(6) * 4) + (ColumnSteps(7) * 4) + (ColumnSteps(8) * 4) + (ColumnSteps(9) * 4) + (ColumnSteps(10) * 4) + (ColumnSteps(11) * 4) + (ColumnSteps(12) * 4) + (ColumnSteps(13) * 4) + (ColumnSteps(14) * 4))
        RowStartOffsets(15) = CShort(RowPositions(15) + (ColumnSteps(15) / 2) * 4)

    End Sub

    Public Sub ShowPaletteName()

        ' The name is shown only when ActiveScanForm is a MainForm; otherwise nothing happens. The label
        ' must be set from the UI thread.
        If TypeOf EncoderState.ActiveScanForm Is PelmeLin.MainForm Then
            Dim mainWindow As PelmeLin.MainForm
            mainWindow = CType(EncoderState.ActiveScanForm, PelmeLin.MainForm)
            mainWindow.lblPalette.Text = PaletteText
        End If

    End Sub

    Public Sub ResetState()

    End Sub

    ''' <summary>
    ''' Fills every entry of the table with stop 0's channel bytes. Ramps start at
    ''' RowStartOffsets(0), the middle of band 0, so the entries before it keep this flat value. The
    ''' first ramp overwrites everything from there on.
    ''' </summary>
    Public Sub WriteHeaderRows()

        Dim position As Short
        Dim value As Byte

        ' The table holds 256 entries of four bytes, so the primary bytes run 25, 29 and so on up
        ' to 1045.
        For position = 25 To 1045 Step 4
            value = PrimaryValues(0)
            FilePut(OutputFileNumber, value, CLng(position))
        Next

        For position = 26 To 1046 Step 4
            value = SecondaryValues(0)
            FilePut(OutputFileNumber, value, CLng(position))
        Next

        For position = 27 To 1047 Step 4
            value = TertiaryValues(0)
            FilePut(OutputFileNumber, value, CLng(position))
        Next

    End Sub

    ''' <summary>
    ''' Reads the 16 stops from the file built from PaletteAssets.TempFileName and
    ''' EncoderState.Text37. When PaletteColorCount is 256, it reopens that file and rewrites the
    ''' whole 256-entry table: flat stop 0 values first, then one ramp per pair of consecutive
    ''' active stops. Each ramp starts at the RowStartOffsets entry of its starting stop, so
    ''' BuildRowTables must have filled those offsets first.
    ''' </summary>
    Public Sub LoadPaletteFile()

        Dim value As Byte
        Dim index As Short
        Dim slot As Short

        ' A fresh array on each call, so flags from an earlier load do not carry over.
        ActiveFlags = New Short(15) {}

        SourcePath = PaletteAssets.TempFileName & StringTable.DecodeString(11907) & EncoderState.Text37
        Dim fileNumber As Integer = FreeFile()

        FileOpen(fileNumber, SourcePath, OpenMode.Binary)

        For index = 0 To 15
            ColumnUsed(index) = 1
            ColumnSteps(index) = 16
            ' Stops sit every 64 bytes, which is every 16 entries: stop 0 at 25, stop 1 at 89 and
            ' stop 15 at 985.
            slot = CShort(25 + (64 * index))
            FileGet(fileNumber, value, CLng(slot))
            PrimaryValues(index) = value
            slot += CShort(1)
            FileGet(fileNumber, value, CLng(slot))
            SecondaryValues(index) = value
            slot += CShort(1)
            FileGet(fileNumber, value, CLng(slot))
            TertiaryValues(index) = value
            ActiveFlags(index) = 1
        Next

        ' The file is closed after reading and reopened for writing under the same number, which
        ' is free again once closed.
        FileClose(fileNumber)

        ' Only a PaletteColorCount value of 256 rewrites the file. For 16 or any other value, the file is
        ' only read.
        If EncoderState.PaletteColorCount = 16 Then
        End If

        If EncoderState.PaletteColorCount = 256 Then

            FileOpen(fileNumber, SourcePath, OpenMode.Binary)
            ' WriteHeaderRows and WriteLevelRamps write through OutputFileNumber, so it must point
            ' at this file before either of them runs.
            OutputFileNumber = fileNumber

            ' The first ramp starts from stop 0, at the middle of band 0.
            PrimaryLevel = PrimaryValues(0)
            SecondaryLevel = SecondaryValues(0)
            TertiaryLevel = TertiaryValues(0)
            BaseOffset = RowStartOffsets(0)
            PreviousIndex = 0

            WriteHeaderRows()

            For index = 1 To 15

                If ActiveFlags(index) = 1 Then

                    PrimaryTarget = PrimaryValues(index)
                    SecondaryTarget = SecondaryValues(index)
                    TertiaryTarget = TertiaryValues(index)

                    ' Step counts add the widths of the bands between the two stops plus half of
                    ' two end bands. ColumnSteps was just reset to 16 and every flag is 1, so each
                    ' ramp comes to 16. From stop 0 to index 1 there are no whole bands, giving 8
                    ' + 8 = 16; from stop 14 to index 15 it is also 8 + 8. The 256 case applies
                    ' only when no stop between 0 and 15 is active.
                    If PreviousIndex = 0 And index = 15 Then
                        StepCount = CShort(256)
                    End If

                    If PreviousIndex = 0 And index < 15 Then
                        StepCount = 0
                        For slot = 1 To index - 2
                            StepCount += ColumnSteps(slot)
                        Next
                        StepCount = CShort(StepCount + ColumnSteps(0) / 2 + ColumnSteps(index - 1) / 2)
                    End If

                    If PreviousIndex > 0 And index < 15 Then
                        StepCount = 0
                        For slot = PreviousIndex + 1 To index - 2
                            StepCount += ColumnSteps(slot)
                        Next
                        StepCount = CShort(StepCount + ColumnSteps(PreviousIndex) / 2 + ColumnSteps(index - 1) / 2)
                    End If

                    If PreviousIndex > 0 And index = 15 Then
                        StepCount = 0
                        For slot = PreviousIndex + 1 To 13
                            StepCount += ColumnSteps(slot)
                        Next
                        StepCount = CShort(StepCount + ColumnSteps(PreviousIndex) / 2 + ColumnSteps(14) / 2)
                    End If

                    ' Each ramp runs from BaseOffset to the end of the table; the next pass
                    ' overwrites from the next stop's offset.
                    WriteLevelRamps()

                    ' Only active stops update these values, so an inactive stop is skipped and
                    ' the next ramp spans it.
                    BaseOffset = RowStartOffsets(index)
                    PrimaryLevel = PrimaryValues(index)
                    SecondaryLevel = SecondaryValues(index)
                    TertiaryLevel = TertiaryValues(index)
                    PreviousIndex = index

                End If

            Next

            FileClose(fileNumber)

        End If

    End Sub

    ''' <summary>
    ''' Builds a 25-byte header block and writes it as the whole content of a new file. The file
    ''' name is EncoderState.Text39 plus a decoded suffix. Each byte is parsed by CInt from
    ''' DecodeString(63233) joined to a per-byte decoded string, and the result must fit in a Byte
    ''' or the conversion throws.
    ''' </summary>
    Public Sub WriteHeaderFile()

        Dim digits As String

        digits = StringTable.DecodeString(63228)
        HeaderBytes(0) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63238)
        HeaderBytes(1) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63243)
        HeaderBytes(2) = CInt(StringTable.DecodeString(63233) & digits)

        ' Bytes 3, 7, 17, 19 and 20 reuse the digits of the byte before them, so digits is not
        ' reloaded for them.
        HeaderBytes(3) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(32520)
        HeaderBytes(4) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63248)
        HeaderBytes(5) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63253)
        HeaderBytes(6) = CInt(StringTable.DecodeString(63233) & digits)
        HeaderBytes(7) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63258)
        HeaderBytes(8) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63263)
        HeaderBytes(9) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63268)
        HeaderBytes(10) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(47068)
        HeaderBytes(11) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63273)
        HeaderBytes(12) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63278)
        HeaderBytes(13) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63283)
        HeaderBytes(14) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63278)
        HeaderBytes(15) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63248)
        HeaderBytes(16) = CInt(StringTable.DecodeString(63233) & digits)
        HeaderBytes(17) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63253)
        HeaderBytes(18) = CInt(StringTable.DecodeString(63233) & digits)
        HeaderBytes(19) = CInt(StringTable.DecodeString(63233) & digits)
        HeaderBytes(20) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63288)
        HeaderBytes(21) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63253)
        HeaderBytes(22) = CInt(StringTable.DecodeString(63233) & digits)

        digits = StringTable.DecodeString(63293)
        HeaderBytes(23) = CInt(StringTable.DecodeString(63233) & digits)

        OutputFilePath = EncoderState.Text39 & StringTable.DecodeString(63298)

        ' FileOpen in Binary mode does not shorten an existing file, so the old file is deleted
        ' first. Otherwise any bytes past the 25 written would survive.
        If IO.File.Exists(OutputFilePath) = True Then
            IO.File.Delete(OutputFilePath)
        End If

        Dim fileNumber As Integer = FreeFile()

        FileOpen(fileNumber, OutputFilePath, OpenMode.Binary)
        ' Writing the fixed-size array puts all 25 elements at position 1 with no length prefix.
        FilePut(fileNumber, HeaderBytes, 1)
        FileClose(fileNumber)

    End Sub

    ''' <summary>
    ''' Reads the file built from TempFileName and Text20 (chosen by SelectFilePath) into FileBytes,
    ''' then reads the 16 stops from it. Files of 25 bytes or less, and files under 1000 bytes, are
    ''' rejected with a message before any stop or table is changed.
    ''' </summary>
    Public Sub ReadPaletteData()

        Dim value As Byte

        SourcePath = PaletteAssets.TempFileName & StringTable.DecodeString(11907) & EncoderState.Text20
        Dim fileNumber As Integer = FreeFile()

        FileOpen(fileNumber, SourcePath, OpenMode.Binary)

        Dim fileLength As Long = LOF(fileNumber)

        If fileLength <= 25 Then
            MsgBox(StringTable.DecodeString(63309))
            FileClose(fileNumber)
            Exit Sub
        End If

        If fileLength < 1000 Then
            Dim answer As MsgBoxResult = MsgBox(StringTable.DecodeString(63332))
            FileClose(fileNumber)
            Exit Sub
        End If

        ' ReDim takes an upper bound, so length - 1 gives exactly one element per byte.
        Dim lastIndex As Long = fileLength - 1
        ReDim FileBytes(lastIndex)
        FileGet(fileNumber, FileBytes, 1)

        Dim index As Short
        Dim position As Short

        ActiveFlags = New Short(15) {}

        For index = 0 To 15
            ColumnUsed(index) = 1
            ColumnSteps(index) = 16
            ' Stop 15 is read from the last entry instead of entry 240: (25 + 64 × 16) - 4 = 1045.
            ' Stops 0 to 14 sit at 25 + 64 × index.
            If index = 15 Then
                position = CShort((25 + (64 * (index + 1))) - 4)
            Else
                position = CShort(25 + (64 * index))
            End If
            FileGet(fileNumber, value, CLng(position))
            PrimaryValues(index) = value
            position += CShort(1)
            FileGet(fileNumber, value, CLng(position))
            SecondaryValues(index) = value
            position += CShort(1)
            FileGet(fileNumber, value, CLng(position))
            TertiaryValues(index) = value
            ActiveFlags(index) = 1
        Next

        ' Set only after the stops have been read; WriteChannelsToFile writes back into this file.
        LoadedFilePath = SourcePath

        FileClose(fileNumber)

    End Sub

    ''' <summary>
    ''' Rewrites the 256-entry table of LoadedFilePath from the stops: flat stop 0 values, then one
    ''' ramp between each consecutive pair of active stops. The last ramp is sized to end at the
    ''' final entry. ReadPaletteData must run first for the stops and LoadedFilePath, and
    ''' BuildRowTables for RowStartOffsets and ColumnBoundaries.
    ''' </summary>
    Public Sub WriteChannelsToFile()

        ' Any error jumps to the handler, which closes the file and returns without a message, so
        ' the table may be left partly rewritten.
        On Error GoTo ErrorHandler

        Dim fileNumber As Long = FreeFile()
        FileOpen(fileNumber, LoadedFilePath, OpenMode.Binary)
        OutputFileNumber = CInt(fileNumber)

        PrimaryLevel = PrimaryValues(0)
        SecondaryLevel = SecondaryValues(0)
        TertiaryLevel = TertiaryValues(0)
        BaseOffset = RowStartOffsets(0)
        PreviousIndex = 0

        WriteHeaderRows()

        Dim index As Short
        Dim slot As Short

        For index = 1 To 15

            ' Lets the window handle messages between ramps, so event handlers can run here and
            ' change the module fields this loop reads.
            System.Windows.Forms.Application.DoEvents()

            If ActiveFlags(index) = 1 Then

                PrimaryTarget = PrimaryValues(index)
                SecondaryTarget = SecondaryValues(index)
                TertiaryTarget = TertiaryValues(index)

                If PreviousIndex = 0 And index = 15 Then
                    StepCount = CShort(256)
                End If

                ' These counts sum the bands strictly between the two stops, plus half of each
                ' stop's own band. With all widths at 16, index 1 from stop 0 gives 8 + 8 = 16.
                ' Index 5 from stop 2, with stops 3 and 4 inactive, gives 16 + 16 + 8 + 8 = 48.
                If PreviousIndex = 0 And index < 15 Then
                    StepCount = 0
                    For slot = 1 To index - 1
                        StepCount += ColumnSteps(slot)
                    Next
                    StepCount = CShort(StepCount + ColumnSteps(0) / 2 + ColumnSteps(index) / 2)
                End If

                If PreviousIndex > 0 And index < 15 Then
                    StepCount = 0
                    For slot = PreviousIndex + 1 To index - 1
                        StepCount += ColumnSteps(slot)
                    Next
                    StepCount = CShort(StepCount + ColumnSteps(PreviousIndex) / 2 + ColumnSteps(index) / 2)
                End If

                ' From stop 14 with profile 0 this gives 0 + 8 + 255 - 240 = 23. With profile 7,
                ' ColumnBoundaries(15) is 128, giving 8 + 127 = 135.
                If PreviousIndex > 0 And index = 15 Then
                    StepCount = 0
                    For slot = PreviousIndex + 1 To 14
                        StepCount += ColumnSteps(slot)
                    Next
                    ' Stop 15 is kept in the last entry (ReadPaletteData reads it there), so this
                    ' ramp ends at entry 255.
                    StepCount = CShort(StepCount + ColumnSteps(PreviousIndex) / 2 + 255 - ColumnBoundaries(15))
                End If

                WriteLevelRamps()

                ' After the last stop this holds RowStartOffsets(15), which no later write in this
                ' method uses.
                BaseOffset = RowStartOffsets(index)
                PrimaryLevel = PrimaryValues(index)
                SecondaryLevel = SecondaryValues(index)
                TertiaryLevel = TertiaryValues(index)
                PreviousIndex = index

            End If
        Next

        FileClose(fileNumber)

        Exit Sub

ErrorHandler:

        ' Closes the file opened above; the error is not reported any further.
        FileClose(fileNumber)

    End Sub

    ''' <summary>
    ''' Reads the 16 stops of the Text20 file in the same layout as ReadPaletteData. It does not
    ''' check the length and does not set LoadedFilePath or ColumnUsed.
    ''' </summary>
    Public Sub LoadPaletteTables()

        Dim palettePath As String

        palettePath = PaletteAssets.TempFileName & StringTable.DecodeString(11907) & EncoderState.Text20
        Dim fileNumber As Integer = FreeFile()

        FileOpen(fileNumber, palettePath, OpenMode.Binary)

        Dim fileLength As Long = LOF(fileNumber)
        Dim lastIndex As Long = fileLength - 1

        ' Dim takes an upper bound, so this array has one element per byte of the file.
        Dim data(lastIndex) As Byte
        FileGet(fileNumber, data, 1)

        Dim value As Byte
        Dim index As Short
        Dim position As Short

        ActiveFlags = New Short(15) {}

        For index = 0 To 15
            ActiveFlags(index) = 0
        Next

        For index = 0 To 15
            ActiveFlags(index) = 1
            ColumnSteps(index) = 16
            ' Stops 0 to 14 are read every 64 bytes from position 25, and stop 15 from the last
            ' entry at 1045.
            If index = 15 Then
                position = CShort((25 + (64 * (index + 1))) - 4)
            Else
                position = CShort(25 + (64 * index))
            End If
            FileGet(fileNumber, value, CLng(position))
            PrimaryValues(index) = value
            position += CShort(1)
            FileGet(fileNumber, value, CLng(position))
            SecondaryValues(index) = value
            position += CShort(1)
            FileGet(fileNumber, value, CLng(position))
            TertiaryValues(index) = value
            ActiveFlags(index) = 1
        Next

        FileClose(fileNumber)

    End Sub

    ''' <summary>
    ''' Maps SelectedPaletteSlot values 1 to 8 to PaletteLayer1Name through PaletteLayer8Name. Any other value leaves Text20
    ''' unchanged. This must run before ReadPaletteData or LoadPaletteTables for the choice to take
    ''' effect.
    ''' </summary>
    Public Sub SelectFilePath()

        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.Text20 = EncoderState.PaletteLayer1Name
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.Text20 = EncoderState.PaletteLayer2Name
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.Text20 = EncoderState.PaletteLayer3Name
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.Text20 = EncoderState.PaletteLayer4Name
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.Text20 = EncoderState.PaletteLayer5Name
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.Text20 = EncoderState.PaletteLayer6Name
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.Text20 = EncoderState.PaletteLayer7Name
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.Text20 = EncoderState.PaletteLayer8Name

    End Sub

End Module
End Namespace
