' Loads chart display settings from one INI section into App.ColorSettings, and wires several MDI
' menu and toolbar events to act on the active child window. ProjectINI reads every value as a
' string and converts it to Short, Integer or String. It then builds four Color values from
' triples of the integers just read, so those reads must come before each FromArgb call. The
' child-window handlers first store ActiveMdiChild in App.Globals.ActiveScanForm and act only when
' it is a MainForm. In that case they copy its lblTempF text into App.Globals.WorkFilePath and
' call its GetGlobalSettings before opening a modal dialog.
Option Strict Off
Option Explicit On

Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTree
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms


Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The section name and each key name come from App.StringTable.DecodeString by number. Every
    ''' read passes an empty third argument and Sec, the current background name, as the last
    ''' argument. There is no error handling here. A value that CShort or CInt cannot convert, such
    ''' as an empty string, throws InvalidCastException, and every field assigned after that point
    ''' keeps its previous value.
    ''' </summary>
    Public Sub ProjectINI()
        Dim Sec As String = App.ColorSettings.BackgroundName
        Dim Section As String = App.StringTable.DecodeString(50190)
        ' Short fields hold -32768 to 32767, so a stored text such as "40000" raises
        ' OverflowException on a CShort line and stops the method there.
        App.ColorSettings.BackgroundIndex = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55861), "", Sec))
        App.ColorSettings.GridIndex = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55874), "", Sec))
        App.ColorSettings.AxisIndex = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55887), "", Sec))
        App.ColorSettings.TickIndex = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55900), "", Sec))
        App.ColorSettings.LabelIndex = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55915), "", Sec))
        App.ColorSettings.MarkerIndex = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55930), "", Sec))

        ' Label values are kept as text, so an empty stored value is accepted here rather than
        ' throwing as it would in the numeric conversions.
        App.ColorSettings.BackgroundLabel = CStr(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55945), "", Sec))
        App.ColorSettings.GridLabel = CStr(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55956), "", Sec))
        App.ColorSettings.AxisLabel = CStr(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55971), "", Sec))

        App.ColorSettings.GridStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(55988), "", Sec))
        App.ColorSettings.AxisStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56003), "", Sec))

        App.ColorSettings.GridWidth = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56028), "", Sec))
        App.ColorSettings.AxisWidth = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56039), "", Sec))

        App.ColorSettings.TickStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56050), "", Sec))
        App.ColorSettings.LabelStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56061), "", Sec))
        App.ColorSettings.MarkerStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56070), "", Sec))
        App.ColorSettings.LegendStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56089), "", Sec))

        App.ColorSettings.BackgroundArgb = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56112), "", Sec))
        App.ColorSettings.GridArgb = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56137), "", Sec))
        App.ColorSettings.AxisArgb = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56166), "", Sec))
        ' The three-integer Color.FromArgb treats its arguments as red, green and blue with alpha
        ' 255. Each must be 0 to 255 or it throws ArgumentException. For example, stored values
        ' 255, 255 and 255 give opaque white.
        App.ColorSettings.BackgroundColor = Color.FromArgb(App.ColorSettings.BackgroundArgb, App.ColorSettings.GridArgb, App.ColorSettings.AxisArgb)

        App.ColorSettings.TextArgb = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56193), "", Sec))
        App.ColorSettings.PlotArgb = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56218), "", Sec))
        App.ColorSettings.SignalArgb = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56247), "", Sec))
        ' The same 0 to 255 rule applies to the three integers read just above, which stay in
        ' their own fields as well as being combined here.
        App.ColorSettings.GridColor = Color.FromArgb(App.ColorSettings.TextArgb, App.ColorSettings.PlotArgb, App.ColorSettings.SignalArgb)

        App.ColorSettings.TickLength = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56274), "", Sec))
        App.ColorSettings.LabelOffset = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56299), "", Sec))
        App.ColorSettings.MarkerSize = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56328), "", Sec))
        App.ColorSettings.MarkerColor = Color.FromArgb(App.ColorSettings.TickLength, App.ColorSettings.LabelOffset, App.ColorSettings.MarkerSize)

        App.ColorSettings.LegendY = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56355), "", Sec))
        App.ColorSettings.LegendWidth = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56384), "", Sec))
        App.ColorSettings.LegendX = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56411), "", Sec))
        ' Arguments go in the order LegendX, LegendY, LegendWidth rather than the order they were
        ' read, and all three must be read before this call.
        App.ColorSettings.LegendColor = Color.FromArgb(App.ColorSettings.LegendX, App.ColorSettings.LegendY, App.ColorSettings.LegendWidth)

        App.ColorSettings.AxisDash = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56436), "", Sec))
        App.ColorSettings.TickDash = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56447), "", Sec))
        App.ColorSettings.LabelDash = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56462), "", Sec))

        App.ColorSettings.LegendHeight = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56475), "", Sec))
        App.ColorSettings.TitleX = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56500), "", Sec))
        App.ColorSettings.TitleY = CInt(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56529), "", Sec))
        App.ColorSettings.TitleColor = Color.FromArgb(App.ColorSettings.LegendHeight, App.ColorSettings.TitleX, App.ColorSettings.TitleY)

        App.ColorSettings.TitleFontStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56556), "", Sec))
        App.ColorSettings.SubtitleFontStyle = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56575), "", Sec))

        ' Title text is stored as read, and only TitleSize below remains to be parsed.
        App.ColorSettings.TitleText = CStr(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56586), "", Sec))

        App.ColorSettings.TitleSize = CShort(App.IniFile.ReadIniString(Section, App.StringTable.DecodeString(56595), "", Sec))

    End Sub

    Private Sub OpenSelectedReport(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopToolStripMenuItem.Click
        ' The report dialog opens modally only when DisplayComment holds text; an empty string
        ' skips it.
        If App.TextSettings.DisplayComment <> "" Then
            Dim MyResult As DialogResult = My.Forms.CustomReport.ShowDialog()
        End If

    End Sub
    Private Sub ShowChildSettingsDialog()
        ' On Error Resume Next means an error in any statement below neither stops the method nor
        ' is reported.
        On Error Resume Next

        App.Globals.ActiveScanForm = ActiveMdiChild
        ' With no active child, ActiveScanForm is Nothing and fails this test. The dialog opens only when
        ' the active child is a MainForm.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            With CType(App.Globals.ActiveScanForm, MainForm)
                ' lblDistCalc gets the same decoded string that the first lblUSEGPS test compares
                ' with.
                .lblDistCalc.Text = App.StringTable.DecodeString(12172)
                App.Globals.WorkFilePath = .lblTempF.Text
                .GetGlobalSettings()
                ' IsReady changes only when lblUSEGPS matches one of the two decoded strings; any
                ' other text leaves it as it was.
                If .lblUSEGPS.Text = App.StringTable.DecodeString(12172) Then App.AppSettings3.IsReady = False
                If .lblUSEGPS.Text = App.StringTable.DecodeString(9950) Then App.AppSettings3.IsReady = True
                ' TopC opens modally after WorkFilePath, the child's settings and IsReady are in
                ' place, and it blocks until closed.
                My.Forms.TopC.ShowDialog()
            End With
        End If
    End Sub

    Private Sub SettingsMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbTopogCorr.Click
        App.Globals.ActiveScanForm = ActiveMdiChild
        ShowChildSettingsDialog()
    End Sub

    Private Sub FftMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsResampling.Click
        ' Both this menu item and the toolbar handler below route here, and RunFftAndShowSamples
        ' reads ActiveMdiChild itself.
        RunFftAndShowSamples()
    End Sub

    Private Sub FftToolbar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ResamplingToolStripMenuItem.Click
        App.Globals.ActiveScanForm = ActiveMdiChild
        RunFftAndShowSamples()
    End Sub

    ''' <summary>
    ''' GetGlobalSettings runs before DoFastFFT, and Factor03 and the sample-count label are set
    ''' before the modal Resampling dialog opens, so the dialog opens with them in place. There is
    ''' no On Error Resume Next here, so an exception from these calls propagates to the click
    ''' handler.
    ''' </summary>
    Private Sub RunFftAndShowSamples()
        App.Globals.ActiveScanForm = ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            With CType(App.Globals.ActiveScanForm, MainForm)
                .lblDistCalc.Text = App.StringTable.DecodeString(12172)
                App.Globals.WorkFilePath = .lblTempF.Text
                .GetGlobalSettings()
                .DoFastFFT()
                ' CSng parses the PFrLabel text, and non-numeric text such as an empty label
                ' throws InvalidCastException before the dialog opens.
                App.Globals.Factor03 = CSng(.PFrLabel.Text)
                My.Forms.Resampling.lblSp_Samples.Text = CStr(App.Globals.SampleCount)
                My.Forms.Resampling.ShowDialog()
            End With
        End If
    End Sub

    ''' <summary>
    ''' This runs on MouseDown of the parent form itself and moves keyboard focus to txtM.
    ''' </summary>
    Private Sub TxtM_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        txtM.Focus()
    End Sub
    ''' <summary>
    ''' This has no Handles clause. The active pane is cast to KeyedSubObjectBase and its Key is
    ''' converted with CShort, so the key must be a numeric string within Short range. A null
    ''' ActivePane makes the Key access throw NullReferenceException.
    ''' </summary>
    Private Sub DockPaneButtonClicking(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinDock.CancelablePaneButtonEventArgs)
        App.Globals.Short52 = CShort(CType(ToolB.ActivePane, KeyedSubObjectBase).Key)
    End Sub

    Private Sub PlaceholderClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' The Undo menu item delegates entirely to UndoStep, and the Redo item below mirrors it with
    ''' RedoStep.
    ''' </summary>
    Private Sub RunMainAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UndoToolStripMenuItem.Click
        UndoStep()

    End Sub
    Private Sub RunSecondaryAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RedoToolStripMenuItem.Click
        RedoStep()
    End Sub


    ''' <summary>
    ''' Save As delegates to SaveAs without checking the active child.
    ''' </summary>
    Private Sub SaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsSaveAs.Click

        SaveAs()
    End Sub

    ''' <summary>
    ''' Like PlaceholderClick, this has neither a Handles clause nor a body.
    ''' </summary>
    Private Sub ExplorerItemClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs)


    End Sub


    ''' <summary>
    ''' AfterPaneButtonClick and BeforeDockChange on ToolB are handled, but both bodies are empty,
    ''' so these events cause no action and the dock change is never cancelled.
    ''' </summary>
    Private Sub DockPaneButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinDock.PaneButtonEventArgs) Handles ToolB.AfterPaneButtonClick

    End Sub

    Private Sub BeforeDockChanged(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinDock.BeforeDockChangeEventArgs) Handles ToolB.BeforeDockChange

    End Sub
End Class
End Namespace
