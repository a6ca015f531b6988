' Routes saving of the active MDI child's scan to a writer chosen by file extension, and copies
' that child's displayed settings into shared state. Each public entry point first sets
' EncoderState.ActiveScanForm from ActiveMdiChild and acts only when that child is a MainForm. The
' writers called here take their target from _outputFilePath and their data from EncoderState and
' SignalBuffers, so those must be set before each writer call.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
   Inherits Form
    ''' <summary>
    ''' Copies the active MainForm's sample count, work file path and time range from its labels
    ''' into EncoderState, sets two labels from the string table, then shows the gain dialog owned
    ''' by this window. When the active child is not a MainForm, only ActiveScanForm is updated.
    ''' </summary>
    Private Sub RefreshChildStatus()
        EncoderState.ActiveScanForm = ActiveMdiChild
If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
    Dim frm As MainForm
    frm = EncoderState.ActiveScanForm

    frm.GetGlobalSettings()
    ' CLng and CSng parse the label text, so a non-numeric label throws here, before the remaining
    ' fields are copied.
    EncoderState.SampleCount = CLng(frm.lblSampl.Text)
    EncoderState.WorkFilePath = frm.lblTempF.Text
    EncoderState.TimeRangeNs = CSng(frm.lblRange.Text)

    frm.lblDistCalc.Text = StringTable.DecodeString(12172)
    frm.lblShowGain.Text = StringTable.DecodeString(9950)

    My.Forms.dlgGain.Show(Me)
End If
    End Sub
    ''' <summary>
    ''' Rewrites the active scan to the given path in the format CreateFileGSF writes, replacing any
    ''' existing file.
    ''' </summary>
    Public Sub ResaveGSF(path As String)

        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim frm As MainForm
            frm = EncoderState.ActiveScanForm
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                frm = EncoderState.ActiveScanForm

                ' The label is reset, then filled from the form's text box so the writer stores
                ' the current note with the scan.
                SignalBuffers.Label = ""
                SignalBuffers.Label = frm.txtText.Text
            End If
            _outputFilePath = path
            If File.Exists(_outputFilePath) Then Kill(_outputFilePath)
            ' ByteCode01 is set to 255 before CreateFileGSF is called.
            EncoderState.ByteCode01 = 255
            CreateFileGSF()
        End If
    End Sub
    ''' <summary>
    ''' Сохранение файла с указанием пути
    ''' </summary>
    Public Sub SaveAs()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim frm As MainForm
            frm = EncoderState.ActiveScanForm
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                frm = EncoderState.ActiveScanForm

                SignalBuffers.Label = ""
                SignalBuffers.Label = frm.txtText.Text
            End If
            ' These strings are the filter descriptions; the separator joining them comes from
            ' entry 11732.
            Dim strTr As String = StringTable.DecodeString(10841)
            Dim strPrc As String = StringTable.DecodeString(10916)
            Dim strAll As String = StringTable.DecodeString(10991)
            Dim strGsf As String = StringTable.DecodeString(52876)
            Dim strAll2 As String = StringTable.DecodeString(11038)
            Dim strSome As String = StringTable.DecodeString(11085)
            Dim strDza As String = StringTable.DecodeString(11148)
            Dim strXml As String = StringTable.DecodeString(52947)

            Dim saveF As New SaveFileDialog
            ' When Int01 is 1 or 32 the strPrc entry is left out of the filter, matching the
            ' refusal further down.
            If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
                saveF.Filter = strTr & StringTable.DecodeString(11732) & strGsf & StringTable.DecodeString(11732) & strDza & StringTable.DecodeString(11732) & strAll & StringTable.DecodeString(11732) & strXml & StringTable.DecodeString(11732) & strAll2
            Else
                saveF.Filter = strTr & StringTable.DecodeString(11732) & strPrc & StringTable.DecodeString(11732) & strGsf & StringTable.DecodeString(11732) & strDza & StringTable.DecodeString(11732) & strAll & StringTable.DecodeString(11732) & strXml & StringTable.DecodeString(11732) & strAll2
            End If
            saveF.ShowDialog()
            ' A cancelled dialog leaves FileName empty, so nothing is deleted or written.
            If saveF.FileName <> "" Then
                Dim newStr As String = Path.GetExtension(saveF.FileName)
                EncoderState.Text06 = saveF.FileName

                ' The existing file is removed before the extension is checked, even when no
                ' branch below matches it.
                If File.Exists(saveF.FileName) Then Kill(saveF.FileName)
                Me.Cursor = Cursors.WaitCursor
                Me.Cursor = Cursors.Default
                ' The chosen extension is lower-cased before each comparison, so the branches
                ' ignore case.
                If LCase(newStr) = StringTable.DecodeString(11735) Then
                    _outputFilePath = saveF.FileName
                    ' ByteCode01 depends on the extension of the file that was opened, not of the
                    ' target; that extension is compared without lower-casing. If it matches none
                    ' of the four strings, ByteCode01 keeps its previous value.
                    Dim newS As String = Path.GetExtension(EncoderState.OpenedFilePath) 'формат выбранного файла
                    If newS = StringTable.DecodeString(11735) Then EncoderState.ByteCode01 = 255
                    If newS = StringTable.DecodeString(11753) Then EncoderState.ByteCode01 = 10
                    If newS = StringTable.DecodeString(11762) Then EncoderState.ByteCode01 = 11
                    If newS = StringTable.DecodeString(11800) Then EncoderState.ByteCode01 = 12
                    CreateFileGSF()
                End If
                If LCase(newStr) = StringTable.DecodeString(11744) Then
                    ' Same Int01 test as the filter choice above: for 1 or 32 this format is
                    ' refused with a message and nothing is written.
                    If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
                        MsgBox(StringTable.DecodeString(47606), MsgBoxStyle.OkOnly, Nothing)
                        Me.Cursor = Cursors.Default
                        Return
                    Else
                        _outputFilePath = saveF.FileName
                        _outputFilePath = saveF.FileName 'зачем здесь второй раз?
                        Dim newS As String = Path.GetExtension(EncoderState.OpenedFilePath) 'формат выбранного файла
                        SaveDataFile()
                    End If
                End If
                ' Each remaining branch sets _outputFilePath and then calls the writer for its
                ' extension.
                If LCase(newStr) = StringTable.DecodeString(11753) Then
                    _outputFilePath = saveF.FileName
                    SaveScanToFile()
                End If
                If LCase(newStr) = StringTable.DecodeString(52992) Then
                    _outputFilePath = saveF.FileName
                    WriteDztFile()
                End If
                If LCase(newStr) = StringTable.DecodeString(11762) Then
                    _outputFilePath = saveF.FileName
                    ExportWaveform()
                End If
                If LCase(newStr) = StringTable.DecodeString(11771) Then
                    _outputFilePath = saveF.FileName
                    SaveFileTR()
                End If
                ' Unlike the other branches, this one hands the path to the SaveAsDat dialog
                ' through Text09 instead of writing the file here, after prefilling the dialog
                ' with the form's scan count.
                If LCase(newStr) = StringTable.DecodeString(15991) Then
                    EncoderState.Text09 = saveF.FileName
                    My.Forms.SaveAsDat.lblSpAm.Text = frm.lblAmScans.Text
                    My.Forms.SaveAsDat.txtAmTr.Text = frm.lblAmScans.Text
                    My.Forms.SaveAsDat.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

End Class
End Namespace
