' Saves the application's settings to one INI section. Each in-memory value is turned into a
' string and passed, with a key name from the string table, to App.IniFile.WriteIniString. The
' section and file path are fixed once at the start, and the writes then run one after another.
' The only branches are the recent-file slot block and the empty-text substitutions. Values are
' read from shared holders such as App.Globals, App.SignalBuffers, App.PlotSettings,
' App.RuntimeOptions and App.DrawState. A few of those values are also changed in memory along the
' way. Every array is indexed at fixed positions, so each must already be long enough for the
' highest index used.
Namespace PelmeLin
    Partial Public Class MDIParent1
        Inherits Form

        ''' <summary>
        ''' Writes every persisted setting to one INI file under one section, one key per value, in
        ''' the order below. It reads the in-memory state and changes it in two places: RecentFileCount is
        ''' capped at 4 and Short43 is recomputed from IsInverted, so calling it has effects beyond
        ''' the file.
        ''' </summary>
        Public Sub SaveToINI()
            ' The target file path comes from EncoderState.IniFilePath, and every write in this method
            ' goes to that same file.
            Dim strINIfile As String = App.Globals.IniFilePath
            ' The path was copied into a local string before this line, so every write below
            ' targets the path as it stood on entry, even if IniFilePath changes while the method
            ' runs. The section name is decoded once here, and all keys share it, so the settings
            ' form one flat list of key=value pairs. Key names come only from DecodeString ids.
            ' Changing an id changes the key name in the file, and values saved under the old name
            ' are then left behind.
            Dim strSection As String = App.StringTable.DecodeString(50190)
            ' The language index is the first key written. It goes through CStr, as every non-text
            ' value below does, so the file holds the value's string form rather than any binary
            ' encoding.
            Dim iniDatakey As String = App.StringTable.DecodeString(50197)
            Dim iniDatadata As String = CStr(App.StatusMessages.LanguageIndex)
            ' Each write's return value is converted with CStr and stored in strResult, and the
            ' next write overwrites it. Nothing in this method examines it, so a write that
            ' reports failure only through its return value does not stop the writes after it. An
            ' exception thrown from WriteIniString would end the method, and keys written before
            ' that point would stay written.
            Dim strResult As String = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' Int03 is saved under id 50210, which lies between the ids of the language key and
            ' LengthUnitCode. The id alone fixes the key name, whatever position the write has in
            ' this list.
            iniDatakey = App.StringTable.DecodeString(50210)
            iniDatadata = CStr(App.Globals.Int03)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' LengthUnitCode gets its own key. Like every key here, it is found in the file by
            ' name, so its position among the writes does not matter to anything that looks it up.
            iniDatakey = App.StringTable.DecodeString(50259)
            iniDatadata = CStr(App.Globals.LengthUnitCode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' The ruler colour is saved as three separate components, red, green and blue, each
            ' under its own key. A reader has to fetch all three to rebuild the colour, and a
            ' missing component key leaves that part of the colour unrestored.
            iniDatakey = App.StringTable.DecodeString(50270)
            iniDatadata = CStr(App.Globals.RulerRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50283)
            iniDatadata = CStr(App.Globals.RulerGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50300)
            iniDatadata = CStr(App.Globals.RulerBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' The left ruler mode, right ruler mode and horizontal scale mode each get their own
            ' key, so any one of them can be restored without the others.
            iniDatakey = App.StringTable.DecodeString(50315)
            iniDatadata = CStr(App.Globals.LeftRulerMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50324)
            iniDatadata = CStr(App.Globals.RightRulerMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50333)
            iniDatadata = CStr(App.Globals.HorizontalScaleMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' The hidden flags for the left ruler, right ruler and grid follow. Each is stored
            ' separately through CStr, so the text in the file is whatever CStr gives for that
            ' field's type.
            iniDatakey = App.StringTable.DecodeString(50342)
            iniDatadata = CStr(App.Globals.LeftRulerHidden)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50353)
            iniDatadata = CStr(App.Globals.RightRulerHidden)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50364)
            iniDatadata = CStr(App.Globals.GridHidden)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50375)
            ' Short19 uses id 50375, 11 above the previous key's id. It is the last numeric key
            ' before the block of palette names.
            iniDatadata = CStr(App.Globals.Short19)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' The Text fields from here to PaletteLayer8Name are written as they stand. Unlike the slot texts
            ' further down, an empty one is not replaced before writing.
            iniDatakey = App.StringTable.DecodeString(50391)
            ' Text values are assigned directly with no CStr, so the string is handed to
            ' WriteIniString exactly as held in App.Globals.
            iniDatadata = App.Globals.SelectedPaletteName
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50415)
            ' The eight palette layer names use ids stepping by 28, from 50415 up to 50594, except
            ' the first step, which is 11. Layer k's key is independent of the others, so one
            ' layer can be renamed without touching the rest.
            iniDatadata = App.Globals.PaletteLayer1Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50426)
            iniDatadata = App.Globals.PaletteLayer2Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50454)
            iniDatadata = App.Globals.PaletteLayer3Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50482)
            iniDatadata = App.Globals.PaletteLayer4Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50510)
            iniDatadata = App.Globals.PaletteLayer5Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50538)
            iniDatadata = App.Globals.PaletteLayer6Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50566)
            iniDatadata = App.Globals.PaletteLayer7Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50594)
            iniDatadata = App.Globals.PaletteLayer8Name
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' Palette1Transform through Palette8Transform use ids that step by 11, as the earlier Short block does.
            iniDatakey = App.StringTable.DecodeString(50622)
            ' Each of the eight per-layer transform values is saved under its own key, with ids
            ' starting at 50622. Layer 8 ends at 50699, which is 50622 plus 7 steps of 11.
            iniDatadata = CStr(App.Globals.Palette1Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50633)
            iniDatadata = CStr(App.Globals.Palette2Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50644)
            iniDatadata = CStr(App.Globals.Palette3Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50655)
            iniDatadata = CStr(App.Globals.Palette4Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50666)
            iniDatadata = CStr(App.Globals.Palette5Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50677)
            iniDatadata = CStr(App.Globals.Palette6Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50688)
            iniDatadata = CStr(App.Globals.Palette7Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50699)
            iniDatadata = CStr(App.Globals.Palette8Transform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50384)
            ' PaletteTransform is written after the eight per-layer transforms, but its id 50384
            ' lies below SelectedPaletteName's 50391. Write order and id order are therefore
            ' independent throughout this method.
            iniDatadata = CStr(App.Globals.PaletteTransform)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50710)
            ' PaletteColorCount is written as a plain number. This method does not check it
            ' against the eight layer entries written above.
            iniDatadata = CStr(App.Globals.PaletteColorCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50717)
            ' The trace background colour follows the same three-key pattern as the ruler colour,
            ' with ids 50717, 50738 and 50763 for red, green and blue.
            iniDatadata = CStr(App.Globals.TraceBackRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50738)
            iniDatadata = CStr(App.Globals.TraceBackGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50763)
            iniDatadata = CStr(App.Globals.TraceBackBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50786)
            ' The average line colour is saved as three more component keys, ids 50786, 50807 and
            ' 50832. Together with the trace background keys, this gives six consecutive colour
            ' writes.
            iniDatadata = CStr(App.Globals.AverageLineRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50807)
            iniDatadata = CStr(App.Globals.AverageLineGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50832)
            iniDatadata = CStr(App.Globals.AverageLineBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' Short33 sits between AverageLineBlue and WiggleBackRed. Its key id is taken out of sequence, so moving
            ' this block does not change the key it writes.
            iniDatakey = App.StringTable.DecodeString(50993)
            iniDatadata = CStr(App.Globals.Short33)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50855)
            ' The wiggle display has two colours, the background here and the line below. Each is
            ' saved as red, green and blue keys, six keys in all, with ids rising from 50855 to
            ' 50970.
            iniDatadata = CStr(App.Globals.WiggleBackRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50876)
            iniDatadata = CStr(App.Globals.WiggleBackGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50901)
            iniDatadata = CStr(App.Globals.WiggleBackBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50924)
            iniDatadata = CStr(App.Globals.WiggleLineRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50945)
            iniDatadata = CStr(App.Globals.WiggleLineGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50970)
            iniDatadata = CStr(App.Globals.WiggleLineBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50998)
            ' ScanViewMode is saved under id 50998, just after Short33's out-of-run id 50993.
            iniDatadata = CStr(App.Globals.ScanViewMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50240)
            ' AscanVisible takes id 50240, far below its neighbours. The id sets the key name, so
            ' it does not need to follow the surrounding run.
            iniDatadata = CStr(App.Globals.AscanVisible)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51013)
            ' Wiggle amplitude, trace spacing and fill mode are saved next, with ids 51013, 51020
            ' and 51031.
            iniDatadata = CStr(App.Globals.WiggleAmplitude)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51020)
            iniDatadata = CStr(App.Globals.WiggleTraceSpacing)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51031)
            iniDatadata = CStr(App.Globals.WiggleFillMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' Slot block: the count RecentFileCount decides how many of slots 0 to 3 are written. Each slot
            ' writes three keys: a text from Strings02, a text from Strings01 and a number from
            ' Shorts02. Slots add up, so RecentFileCount = 2 writes slots 0 and 1 (six keys) and RecentFileCount = 0
            ' or less writes none. No key is written for a slot at or above the count, and nothing
            ' in this method removes those keys.
            Dim strText As String
            ' Only read if RecentFileCount >= 1, so Strings02, Strings01 and Shorts02 need an element 0 only
            ' in that case.
            If App.Globals.RecentFileCount >= 1 Then
                ' Slot keys follow a fixed pattern. Slot k uses ids 51063 + 21k, 51070 + 21k and
                ' 51077 + 21k for its Strings02 text, Strings01 text and Shorts02 number. For
                ' example, slot 3 gives 51126, 51133 and 51140, matching the fourth block below.
                iniDatakey = App.StringTable.DecodeString(51063)
                strText = App.Globals.Strings02(0)
                ' Only an empty text is replaced. VB's = compares a Nothing string as equal to "",
                ' so an unset element also takes the text decoded from id 11825 rather than being
                ' written as nothing.
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    ' A non-empty text is written unchanged, with no trimming or validation of its
                    ' content.
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51070)
                ' The Strings01 text at the same index gets the same empty-to-substitute treatment
                ' as the Strings02 text above. The pair for one slot is therefore always written
                ' together.
                strText = App.Globals.Strings01(0)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51077)
                ' The Shorts02 number is the third key of the slot. It has no empty case and no
                ' substitute, and goes straight through CStr.
                iniDatadata = CStr(App.Globals.Shorts02(0))
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
            End If
            ' Slot 1 runs only when the count is 2 or more. Because slot 0's test is 1 or more,
            ' any count that reaches this block has already written slot 0, so slots fill from 0
            ' upward with no gaps.
            If App.Globals.RecentFileCount >= 2 Then
                iniDatakey = App.StringTable.DecodeString(51084)
                ' Index 1 of Strings02, Strings01 and Shorts02 is read only in this branch. Each
                ' array therefore needs a second element only when RecentFileCount is at least 2.
                strText = App.Globals.Strings02(1)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51091)
                strText = App.Globals.Strings01(1)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51098)
                iniDatadata = CStr(App.Globals.Shorts02(1))
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
            End If
            ' Slot 2 follows the same three-key pattern, with ids 51105, 51112 and 51119, which is
            ' 51063 + 42 and so on.
            If App.Globals.RecentFileCount >= 3 Then
                iniDatakey = App.StringTable.DecodeString(51105)
                strText = App.Globals.Strings02(2)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51112)
                strText = App.Globals.Strings01(2)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51119)
                iniDatadata = CStr(App.Globals.Shorts02(2))
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
            End If
            If App.Globals.RecentFileCount >= 4 Then
                ' The count is capped at 4 in memory as well as for the file. For example, RecentFileCount =
                ' 7 writes slots 0 to 3, then saves 4 below, and RecentFileCount stays 4 after the method
                ' returns. The cap has to run before RecentFileCount is written at the count key further
                ' down, or the saved count could name slots that were never written.
                App.Globals.RecentFileCount = 4
                iniDatakey = App.StringTable.DecodeString(51126)
                ' This branch reads index 3 of all three arrays, so each must have at least four
                ' elements whenever RecentFileCount is 4 or more. A shorter array would throw
                ' here, after slots 0 to 2 were already written.
                strText = App.Globals.Strings02(3)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51133)
                strText = App.Globals.Strings01(3)
                If strText = "" Then
                    iniDatadata = App.StringTable.DecodeString(11825)
                Else
                    iniDatadata = strText
                End If
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
                iniDatakey = App.StringTable.DecodeString(51140)
                iniDatadata = CStr(App.Globals.Shorts02(3))
                strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
            End If

            ' Exactly one of these two lines runs, since they test IsInverted and its negation.
            ' Short43 therefore ends as 0 when IsInverted is True and 1 when it is False, whatever
            ' it held before.
            If App.SignalBuffers.IsInverted Then App.Globals.Short43 = 0
            If Not App.SignalBuffers.IsInverted Then App.Globals.Short43 = 1

            ' Short43 is written only after the recomputation above, so the saved value always
            ' matches the current IsInverted state rather than a stale one.
            iniDatakey = App.StringTable.DecodeString(51147)
            iniDatadata = CStr(App.Globals.Short43)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51154)
            ' PeakIndex is read from App.SignalBuffers rather than App.Globals. It is saved as a
            ' number under id 51154.
            iniDatadata = CStr(App.SignalBuffers.PeakIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(50219)
            ' Long15 uses id 50219, which lies in the low range next to Int03's 50210, even though
            ' it is written here among the signal buffer values.
            iniDatadata = CStr(App.Globals.Long15)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51169)
            ' ChannelCount is saved as a number from App.SignalBuffers. This method does not
            ' validate it.
            iniDatadata = CStr(App.SignalBuffers.ChannelCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51040)
            ' The count written here is the value left after the slot block. Example: a count of 2
            ' is saved as 2, a count of 9 as 4, and a count of -1 is saved as -1, with no slot
            ' keys written.
            iniDatadata = CStr(App.Globals.RecentFileCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51192)
            ' The output folder and output file name are saved as two separate text keys, both
            ' written as they stand, with no empty substitution.
            iniDatadata = App.SignalBuffers.OutputFolder
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51201)
            iniDatadata = App.SignalBuffers.OutputFileName
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51210)
            ' ColorIndex and SegmentIndex from App.SignalBuffers are saved as numbers under ids
            ' 51210 and 51221.
            iniDatadata = CStr(App.SignalBuffers.ColorIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51221)
            iniDatadata = CStr(App.SignalBuffers.SegmentIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51232)
            ' The plot margin and grid keys interleave two holders, PlotSettings for margins and
            ' SignalBuffers for grid size. The file keeps only key names, so which holder a value
            ' came from is not recorded there.
            iniDatadata = CStr(App.PlotSettings.LeftMargin)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51239)
            ' GridColumns, GridRows and GridSpacing are saved as three separate keys, ids 51239,
            ' 51256 and 51277.
            iniDatadata = CStr(App.SignalBuffers.GridColumns)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51256)
            iniDatadata = CStr(App.SignalBuffers.GridRows)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51277)
            iniDatadata = CStr(App.SignalBuffers.GridSpacing)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51296)
            ' TopMargin, LineStyle, RightMargin and FontSize from App.PlotSettings follow. Each is
            ' converted with CStr, so the text in the file depends on each field's type.
            iniDatadata = CStr(App.PlotSettings.TopMargin)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51311)
            iniDatadata = CStr(App.PlotSettings.LineStyle)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51328)
            iniDatadata = CStr(App.PlotSettings.RightMargin)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51339)
            iniDatadata = CStr(App.PlotSettings.FontSize)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51350)
            ' The two timing flags come from App.TimingSettings and are saved under ids 51350 and
            ' 51359.
            iniDatadata = CStr(App.TimingSettings.TimingFlagA)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51359)
            iniDatadata = CStr(App.TimingSettings.TimingFlagB)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' WiggleFillThreshold uses a low id outside the 5xxxx range; it is still a key in the same
            ' section.
            iniDatakey = App.StringTable.DecodeString(8786)
            iniDatadata = CStr(App.Globals.WiggleFillThreshold)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51368)
            ' LicenseCount is read from App.SerialShieldNative and saved as a number under id
            ' 51368. It is the only value this method takes from that holder.
            iniDatadata = CStr(App.SerialShieldNative.LicenseCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51373)
            ' Short45 is saved under id 51373, just after LicenseCount's 51368.
            iniDatadata = CStr(App.Globals.Short45)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51428)
            ' PlotWidth's id 51428 is higher than the ids of the two keys written after it,
            ' PlotHeight at 51380 and GridCount at 51405. This is a further case where write order
            ' and key id order differ.
            iniDatadata = CStr(App.PlotSettings.PlotWidth)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51380)
            iniDatadata = CStr(App.PlotSettings.PlotHeight)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51405)
            iniDatadata = CStr(App.PlotSettings.GridCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51449)
            ' Ten values from App.AppSettings3 follow, from SelectedDataIndex to Range, each under
            ' its own key, with ids from 51449 to 51596.
            iniDatadata = CStr(App.AppSettings3.SelectedDataIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51470)
            iniDatadata = CStr(App.AppSettings3.SelectedGridNameIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51537)
            ' StartIndex is written before EndIndex, but its id 51537 is higher than EndIndex's
            ' 51489. The two keys are still written independently, and nothing here checks that
            ' StartIndex is not above EndIndex.
            iniDatadata = CStr(App.AppSettings3.StartIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51489)
            iniDatadata = CStr(App.AppSettings3.EndIndex)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51514)
            iniDatadata = CStr(App.AppSettings3.StepCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51558)
            iniDatadata = CStr(App.AppSettings3.Offset1)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51569)
            iniDatadata = CStr(App.AppSettings3.ModeCode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51576)
            iniDatadata = CStr(App.AppSettings3.Channel)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51583)
            iniDatadata = CStr(App.AppSettings3.FilterMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51596)
            iniDatadata = CStr(App.AppSettings3.Range)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51603)
            ' Two colours from App.HyperbolaState are saved as six component keys: R1, G1 and B1,
            ' then R2, G2 and B2, with ids stepping by 7 and then by 9.
            iniDatadata = CStr(App.HyperbolaState.ColorR1)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51610)
            iniDatadata = CStr(App.HyperbolaState.ColorG1)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51617)
            iniDatadata = CStr(App.HyperbolaState.ColorB1)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51624)
            iniDatadata = CStr(App.HyperbolaState.ColorR2)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51633)
            iniDatadata = CStr(App.HyperbolaState.ColorG2)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51642)
            iniDatadata = CStr(App.HyperbolaState.ColorB2)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51651)
            ' Short51 and Pitch are saved as single numeric keys under ids 51651 and 51666.
            iniDatadata = CStr(App.Globals.Short51)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51666)
            iniDatadata = CStr(App.RuntimeOptions.Pitch)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51677)
            ' ProjectPath is written before it is checked, so an empty path reaches the file as it
            ' stands.
            iniDatadata = App.AppState.ProjectPath
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
            ' This replacement changes only the in-memory ProjectPath. The key was already written
            ' on the line above, so after an empty path the file holds the empty value while
            ' memory holds the text decoded from id 11825.
            If App.AppState.ProjectPath = "" Then App.AppState.ProjectPath = App.StringTable.DecodeString(11825)

            iniDatakey = App.StringTable.DecodeString(51696)
            ' The RuntimeOptions arrays are saved as thirty keys. For each index k from 0 to 9,
            ' Lookup(k), Table(k) and Scratch(k) use ids 51696 + 21k, 51703 + 21k and 51710 + 21k.
            ' For example, k = 9 gives 51885, 51892 and 51899. All three arrays must have at least
            ' ten elements.
            iniDatadata = CStr(App.RuntimeOptions.Lookup(0))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51703)
            iniDatadata = CStr(App.RuntimeOptions.Table(0))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51710)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(0))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51717)
            ' Index 1 starts 21 ids after index 0, which matches the stride of the recent-file
            ' slots.
            iniDatadata = CStr(App.RuntimeOptions.Lookup(1))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51724)
            iniDatadata = CStr(App.RuntimeOptions.Table(1))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51731)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(1))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51738)
            iniDatadata = CStr(App.RuntimeOptions.Lookup(2))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51745)
            iniDatadata = CStr(App.RuntimeOptions.Table(2))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51752)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(2))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51759)
            iniDatadata = CStr(App.RuntimeOptions.Lookup(3))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51766)
            iniDatadata = CStr(App.RuntimeOptions.Table(3))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51773)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(3))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51780)
            ' Index 4 is the midpoint of the ten triples; its ids are 51696 + 84 = 51780, then
            ' 51787 and 51794.
            iniDatadata = CStr(App.RuntimeOptions.Lookup(4))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51787)
            iniDatadata = CStr(App.RuntimeOptions.Table(4))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51794)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(4))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51801)
            iniDatadata = CStr(App.RuntimeOptions.Lookup(5))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51808)
            iniDatadata = CStr(App.RuntimeOptions.Table(5))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51815)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(5))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51822)
            iniDatadata = CStr(App.RuntimeOptions.Lookup(6))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51829)
            iniDatadata = CStr(App.RuntimeOptions.Table(6))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51836)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(6))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51843)
            iniDatadata = CStr(App.RuntimeOptions.Lookup(7))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51850)
            iniDatadata = CStr(App.RuntimeOptions.Table(7))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51857)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(7))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51864)
            iniDatadata = CStr(App.RuntimeOptions.Lookup(8))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51871)
            iniDatadata = CStr(App.RuntimeOptions.Table(8))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51878)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(8))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51885)
            ' Index 9 is the last triple. A shorter array throws at its first read of an index
            ' past its end, after every earlier key has been written.
            iniDatadata = CStr(App.RuntimeOptions.Lookup(9))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51892)
            iniDatadata = CStr(App.RuntimeOptions.Table(9))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51899)
            iniDatadata = CStr(App.RuntimeOptions.Scratch(9))
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51906)
            ' DataFolder from App.PathSettings is saved as a text key, written as it stands.
            iniDatadata = App.PathSettings.DataFolder
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' Short70 to Short75 are saved as separate keys; Short72 and GainFunctionMode are 9 ids apart
            ' rather than 7, which makes no difference to the write.
            iniDatakey = App.StringTable.DecodeString(51919)
            iniDatadata = CStr(App.Globals.Short70)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51926)
            iniDatadata = CStr(App.Globals.Short71)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51933)
            iniDatadata = CStr(App.Globals.Short72)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51942)
            ' GainFunctionMode is written between Short72 and Short74, so it holds the fourth
            ' position in this run of six keys.
            iniDatadata = CStr(App.Globals.GainFunctionMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51949)
            iniDatadata = CStr(App.Globals.Short74)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51968)
            iniDatadata = CStr(App.Globals.Short75)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51975)
            ' The object colour from App.DrawState is saved as three component keys, ids 51975,
            ' 51984 and 51993, 9 apart.
            iniDatadata = CStr(App.DrawState.ObjectRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51984)
            iniDatadata = CStr(App.DrawState.ObjectGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(51993)
            iniDatadata = CStr(App.DrawState.ObjectBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52002)
            ' DrawOption1 to DrawOption4 use ids rising from 52002 to 52031. Each option is a
            ' separate key.
            iniDatadata = CStr(App.DrawState.DrawOption1)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52011)
            iniDatadata = CStr(App.DrawState.DrawOption2)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52018)
            iniDatadata = CStr(App.DrawState.DrawOption3)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52031)
            iniDatadata = CStr(App.DrawState.DrawOption4)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(1424)
            ' DrawOption5 is saved under id 1424, far outside the 5xxxx range used by its
            ' neighbours. It is still written to the same section and file.
            iniDatadata = CStr(App.DrawState.DrawOption5)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52046)
            ' DrawSize is saved under id 52046, between DrawOption4's 52031 and BorderMode's
            ' 52061.
            iniDatadata = CStr(App.DrawState.DrawSize)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52125)
            ' The plot bounds MinX, MaxX and MinY are saved as separate keys, ids 52125, 52142 and
            ' 52163. Each is converted with CStr, so a fractional value is written in its
            ' culture-dependent text form.
            iniDatadata = CStr(App.PlotSettings.MinX)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52142)
            iniDatadata = CStr(App.PlotSettings.MaxX)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52163)
            iniDatadata = CStr(App.PlotSettings.MinY)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52182)
            ' MarkerSize and Precision from App.PlotSettings are saved under ids 52182 and 52191.
            iniDatadata = CStr(App.PlotSettings.MarkerSize)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52191)
            iniDatadata = CStr(App.PlotSettings.Precision)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52061)
            ' BorderMode belongs to App.DrawState but is written after the PlotSettings bounds.
            ' Its id 52061 places it among the DrawState ids, not the bounds.
            iniDatadata = CStr(App.DrawState.BorderMode)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' OwnerName and OwnerOrganization are written as they stand, with no empty check.
            iniDatakey = App.StringTable.DecodeString(52200)
            iniDatadata = App.Globals.OwnerName
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52205)
            iniDatadata = App.Globals.OwnerOrganization
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52227)
            ' The background colour from App.AppSettings is saved as three component keys, ids
            ' 52227, 52242 and 52261.
            iniDatadata = CStr(App.AppSettings.BackgroundRed)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52242)
            iniDatadata = CStr(App.AppSettings.BackgroundGreen)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52261)
            iniDatadata = CStr(App.AppSettings.BackgroundBlue)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52278)
            ' ViewOption1 to ViewOption5 are saved with ids stepping by 13, and by 11 for the last
            ' step. ViewOption6 and ViewFlag from the same holder are saved much later under their
            ' own ids.
            iniDatadata = CStr(App.AppSettings.ViewOption1)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52291)
            iniDatadata = CStr(App.AppSettings.ViewOption2)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52304)
            iniDatadata = CStr(App.AppSettings.ViewOption3)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52317)
            iniDatadata = CStr(App.AppSettings.ViewOption4)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52330)
            iniDatadata = CStr(App.AppSettings.ViewOption5)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52341)
            ' RetryCount, TimeoutSeconds and MaxItems from App.AppSettings2 are saved as numbers,
            ' ids 52341, 52346 and 52351, with no range checks here.
            iniDatadata = CStr(App.AppSettings2.RetryCount)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52346)
            iniDatadata = CStr(App.AppSettings2.TimeoutSeconds)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52351)
            iniDatadata = CStr(App.AppSettings2.MaxItems)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52356)
            ' FooterText is text, so it is passed without CStr and written exactly as held.
            iniDatadata = App.AppSettings2.FooterText
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52373)
            ' ThemeName comes from App.GeneralSettings and is saved as text under id 52373.
            iniDatadata = App.GeneralSettings.ThemeName
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52429)
            ' Seven text fields from App.Globals follow, ids from 52429 to 52495. Each is written
            ' as it stands, and an empty one is not replaced.
            iniDatadata = App.Globals.Text72
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52440)
            iniDatadata = App.Globals.Text74
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52451)
            iniDatadata = App.Globals.Text75
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52462)
            iniDatadata = App.Globals.Text76
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52473)
            iniDatadata = App.Globals.Text77
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52484)
            iniDatadata = App.Globals.Text78
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52495)
            iniDatadata = App.Globals.Text79
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52506)
            ' ByteCode03 is saved through CStr, so the file holds its text form, not a raw byte.
            iniDatadata = CStr(App.Globals.ByteCode03)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52513)
            ' ViewOption6 and ViewFlag are written here, apart from ViewOption1 to ViewOption5,
            ' under ids 52513 and 52522.
            iniDatadata = CStr(App.AppSettings.ViewOption6)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52522)
            iniDatadata = CStr(App.AppSettings.ViewFlag)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52529)
            ' Priority from App.RuntimeOptions is saved as a number, separate from the thirty
            ' array keys written earlier.
            iniDatadata = CStr(App.RuntimeOptions.Priority)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52536)
            ' Five folder paths from three holders follow. Each is written as text with no empty
            ' substitution, so an unset folder is saved empty.
            iniDatadata = App.Globals.ImageSaveFolder
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52555)
            iniDatadata = App.Globals.PdfOutputFolder
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52570)
            iniDatadata = App.Globals.LayerFolder
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52589)
            iniDatadata = App.RunFlags.MacroPath
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52612)
            ' GoogleEarthFolder is the last of the folder keys, under id 52612.
            iniDatadata = App.Globals.GoogleEarthFolder
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' ReportFormat and Short81 to ReportIncludeDistance are saved one key each, with ids mostly 11 apart.
            iniDatakey = App.StringTable.DecodeString(52625)
            iniDatadata = CStr(App.Globals.ReportFormat)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52634)
            iniDatadata = CStr(App.Globals.Short81)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52645)
            iniDatadata = CStr(App.Globals.Short82)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52656)
            ' The ReportInclude values are each stored as a separate key, so every report field
            ' can be saved and restored on its own. They run through CStr like the other non-text
            ' values.
            iniDatadata = CStr(App.Globals.ReportIncludeAmplitude)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52667)
            iniDatadata = CStr(App.Globals.ReportIncludeTravelTime)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52678)
            iniDatadata = CStr(App.Globals.ReportIncludeDepth)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52689)
            iniDatadata = CStr(App.Globals.ReportIncludeThickness)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52704)
            ' Short87 sits between ReportIncludeThickness and ReportIncludeTimeInterval. Its id
            ' 52704 is 15 above the previous one, not the usual 11.
            iniDatadata = CStr(App.Globals.Short87)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52717)
            iniDatadata = CStr(App.Globals.ReportIncludeTimeInterval)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52730)
            iniDatadata = CStr(App.Globals.ReportIncludeMinMax)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52741)
            iniDatadata = CStr(App.Globals.ReportIncludeLatLon)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52750)
            iniDatadata = CStr(App.Globals.ReportIncludeXY)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52759)
            ' Short92 is saved under id 52759, between ReportIncludeXY's 52750 and
            ' ReportIncludeDistance's 52770.
            iniDatadata = CStr(App.Globals.Short92)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52770)
            iniDatadata = CStr(App.Globals.ReportIncludeDistance)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52783)
            ' Factor27 is formatted with ToString and stored in strValue before the write, instead
            ' of going through CStr like the values above.
            Dim strValue As String = App.Globals.Factor27.ToString()
            iniDatadata = strValue
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52794)
            ' strValue is reused for Factor28, the same way strText is reused across the slot
            ' texts.
            strValue = App.Globals.Factor28.ToString()
            iniDatadata = strValue
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            ' Short79 and Short80 are the last keys written; their ids come just before WiggleFillMode's.
            iniDatakey = App.StringTable.DecodeString(52803)
            ' After these last two writes the method returns. Apart from the file, in-memory
            ' RecentFileCount may have been capped at 4, Short43 has been set from IsInverted, and
            ' an empty ProjectPath has been replaced.
            iniDatadata = CStr(App.Globals.Short79)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))

            iniDatakey = App.StringTable.DecodeString(52810)
            ' Short80 is the final key, under id 52810, seven above Short79's 52803.
            iniDatadata = CStr(App.Globals.Short80)
            strResult = CStr(App.IniFile.WriteIniString(strSection, iniDatakey, iniDatadata, strINIfile))
        End Sub

    End Class
End Namespace
