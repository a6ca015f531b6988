Imports App
Imports Infragistics.Win.UltraWinDock

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the chosen language to the main window. Most steps follow one pattern: put a lookup
    ''' key in StatusMessages.StatusText (usually the control's Tag), call Show2, then read
    ''' StatusMessages.Value2. Value2 holds only the latest result, so each read must directly
    ''' follow its own Show2. Controls keyed by Tag give the same result on a second run, because
    ''' their current Text is never the input.
    ''' </summary>
    Private Sub LocalizeMenuText()

        ' Menu captions come first, then toolbar buttons, then controls on the docked panes, then
        ' the layout load, tooltips and grid columns. Every line of this three-statement shape
        ' reads its key from the control's Tag, not its Text, so the Tag must already hold the key
        ' when this method runs. A new control is added by copying the pattern with that control's
        ' own Tag on both sides. A line that sets the Text of one control and the Tag of another
        ' would pair the wrong key and caption.
        StatusMessages.StatusText = CStr(FileMenu.Tag) : StatusMessages.Show2() : FileMenu.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OpenToolStripMenuItem.Tag) : StatusMessages.Show2() : OpenToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SaveToolStripMenuItem.Tag) : StatusMessages.Show2() : SaveToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsSaveAs.Tag) : StatusMessages.Show2() : tsSaveAs.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SaveBatchToolStripMenuItem.Tag) : StatusMessages.Show2() : SaveBatchToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PrintToolStripMenuItem.Tag) : StatusMessages.Show2() : PrintToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PDFToolStripMenuItem.Tag) : StatusMessages.Show2() : PDFToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PictureToolStripMenuItem.Tag) : StatusMessages.Show2() : PictureToolStripMenuItem.Text = StatusMessages.Value2
        ' Only mnuRecentFile's own caption is set here. Nothing in this method touches any entries
        ' listed under it.
        StatusMessages.StatusText = CStr(mnuRecentFile.Tag) : StatusMessages.Show2() : mnuRecentFile.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ExitToolStripMenuItem.Tag) : StatusMessages.Show2() : ExitToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ProjectToolStripMenuItem.Tag) : StatusMessages.Show2() : ProjectToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OpenProjectToolStripMenuItem.Tag) : StatusMessages.Show2() : OpenProjectToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CreateProjectToolStripMenuItem.Tag) : StatusMessages.Show2() : CreateProjectToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PopToolStripMenuItem.Tag) : StatusMessages.Show2() : PopToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RenameProjectToolStripMenuItem.Tag) : StatusMessages.Show2() : RenameProjectToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolsMenu.Tag) : StatusMessages.Show2() : ToolsMenu.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OptionsToolStripMenuItem.Tag) : StatusMessages.Show2() : OptionsToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RulerSettingsToolStripMenuItem.Tag) : StatusMessages.Show2() : RulerSettingsToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(HeaderToolStripMenuItem.Tag) : StatusMessages.Show2() : HeaderToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ViewMenu.Tag) : StatusMessages.Show2() : ViewMenu.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(LineTraceToolStripMenuItem.Tag) : StatusMessages.Show2() : LineTraceToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(BToolStripMenuItem.Tag) : StatusMessages.Show2() : BToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(WiggleTraceToolStripMenuItem.Tag) : StatusMessages.Show2() : WiggleTraceToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(MultiviewToolStripMenuItem.Tag) : StatusMessages.Show2() : MultiviewToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnShowA.Tag) : StatusMessages.Show2() : btnShowA.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(EditMenu.Tag) : StatusMessages.Show2() : EditMenu.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UndoToolStripMenuItem.Tag) : StatusMessages.Show2() : UndoToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RedoToolStripMenuItem.Tag) : StatusMessages.Show2() : RedoToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SkipToolStripMenuItem.Tag) : StatusMessages.Show2() : SkipToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(JoinToolStripMenuItem.Tag) : StatusMessages.Show2() : JoinToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CutToolStripMenuItem.Tag) : StatusMessages.Show2() : CutToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CropToolStripMenuItem.Tag) : StatusMessages.Show2() : CropToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(NormalizationToolStripMenuItem.Tag) : StatusMessages.Show2() : NormalizationToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ReverseToolStripMenuItem.Tag) : StatusMessages.Show2() : ReverseToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(MarkersToolStripMenuItem.Tag) : StatusMessages.Show2() : MarkersToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ObjectsToolStripMenuItem.Tag) : StatusMessages.Show2() : ObjectsToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(HorCropToolStripMenuItem.Tag) : StatusMessages.Show2() : HorCropToolStripMenuItem.Text = StatusMessages.Value2
        ' The result of this lookup serves two items, because the next line copies Value2 without
        ' a lookup of its own. Changing tsTime2Dist's Tag therefore changes both captions.
        StatusMessages.StatusText = CStr(tsTime2Dist.Tag) : StatusMessages.Show2() : tsTime2Dist.Text = StatusMessages.Value2
        ' This makes no lookup of its own. It reuses the Value2 left by the tsTime2Dist lookup on
        ' the line above, so both items show the same text. Any lookup placed between the two
        ' lines would change this item's caption.
        SdfgsToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(FormatToolStripMenuItem.Tag) : StatusMessages.Show2() : FormatToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(FiltersToolStripMenuItem.Tag) : StatusMessages.Show2() : FiltersToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(BackgroundToolStripMenuItem.Tag) : StatusMessages.Show2() : BackgroundToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(GaineToolStripMenuItem.Tag) : StatusMessages.Show2() : GaineToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(DewowToolStripMenuItem.Tag) : StatusMessages.Show2() : DewowToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(DCToolStripMenuItem.Tag) : StatusMessages.Show2() : DCToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SurfaceToolStripMenuItem.Tag) : StatusMessages.Show2() : SurfaceToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(VelocityAnalysisToolStripMenuItem1.Tag) : StatusMessages.Show2() : VelocityAnalysisToolStripMenuItem1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(StackToolStripMenuItem.Tag) : StatusMessages.Show2() : StackToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(LokalPeaksToolStripMenuItem.Tag) : StatusMessages.Show2() : LokalPeaksToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(MigrationToolStripMenuItem.Tag) : StatusMessages.Show2() : MigrationToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(EnvelopeToolStripMenuItem.Tag) : StatusMessages.Show2() : EnvelopeToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(MacroToolStripMenuItem.Tag) : StatusMessages.Show2() : MacroToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsLayers.Tag) : StatusMessages.Show2() : tsLayers.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(BatchToolStripMenuItem.Tag) : StatusMessages.Show2() : BatchToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ResamplingToolStripMenuItem.Tag) : StatusMessages.Show2() : ResamplingToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(TopographyToolStripMenuItem.Tag) : StatusMessages.Show2() : TopographyToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(AnalysisToolStripMenuItem.Tag) : StatusMessages.Show2() : AnalysisToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PaletteToolStripMenuItem.Tag) : StatusMessages.Show2() : PaletteToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ZoomToolStripMenuItem.Tag) : StatusMessages.Show2() : ZoomToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PointInfoToolStripMenuItem1.Tag) : StatusMessages.Show2() : PointInfoToolStripMenuItem1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(FFTToolStripMenuItem.Tag) : StatusMessages.Show2() : FFTToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(FullToolStripMenuItem.Tag) : StatusMessages.Show2() : FullToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PartialToolStripMenuItem.Tag) : StatusMessages.Show2() : PartialToolStripMenuItem.Text = StatusMessages.Value2
        ' PointInfoToolStripMenuItem1 already got a caption a few lines up from the same Tag. Both
        ' lines write the same Text property, so the caption that remains is the one from this
        ' later line. Removing either line leaves the caption set by the other.
        StatusMessages.StatusText = CStr(PointInfoToolStripMenuItem1.Tag) : StatusMessages.Show2() : PointInfoToolStripMenuItem1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CoordinatesToolStripMenuItem.Tag) : StatusMessages.Show2() : CoordinatesToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(WindowsMenu.Tag) : StatusMessages.Show2() : WindowsMenu.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CascadeToolStripMenuItem.Tag) : StatusMessages.Show2() : CascadeToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(TileVerticalToolStripMenuItem.Tag) : StatusMessages.Show2() : TileVerticalToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(TileHorizontalToolStripMenuItem.Tag) : StatusMessages.Show2() : TileHorizontalToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CloseAllToolStripMenuItem.Tag) : StatusMessages.Show2() : CloseAllToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Create3DToolStripMenuItem.Tag) : StatusMessages.Show2() : Create3DToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Create3DProjectToolStripMenuItem.Tag) : StatusMessages.Show2() : Create3DProjectToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(HelpMenu.Tag) : StatusMessages.Show2() : HelpMenu.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(AboutToolStripMenuItem.Tag) : StatusMessages.Show2() : AboutToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(HelpToolStripMenuItem.Tag) : StatusMessages.Show2() : HelpToolStripMenuItem.Text = StatusMessages.Value2
        ' From here the targets are mostly toolbar buttons. A WinForms ToolStrip item with
        ' AutoToolTip on and an empty ToolTipText shows its Text as its tooltip. Translating Text
        ' here can therefore also change the tooltip a button shows.
        StatusMessages.StatusText = CStr(OpenNewFile.Tag) : StatusMessages.Show2() : OpenNewFile.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SaveToolStripButton.Tag) : StatusMessages.Show2() : SaveToolStripButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbBatchSaving.Tag) : StatusMessages.Show2() : tbBatchSaving.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(PrintToolStripButton.Tag) : StatusMessages.Show2() : PrintToolStripButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripButton4.Tag) : StatusMessages.Show2() : ToolStripButton4.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ScanDisplayButton.Tag) : StatusMessages.Show2() : ScanDisplayButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(bnSettings.Tag) : StatusMessages.Show2() : bnSettings.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btRulerSettings.Tag) : StatusMessages.Show2() : btRulerSettings.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbFileInfo.Tag) : StatusMessages.Show2() : tbFileInfo.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbShowAscan1.Tag) : StatusMessages.Show2() : tbShowAscan1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbShowAscan2.Tag) : StatusMessages.Show2() : tbShowAscan2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbShowWiggle.Tag) : StatusMessages.Show2() : tbShowWiggle.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UndoButton.Tag) : StatusMessages.Show2() : UndoButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RedoButton.Tag) : StatusMessages.Show2() : RedoButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbSkip.Tag) : StatusMessages.Show2() : tbSkip.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnStitch.Tag) : StatusMessages.Show2() : btnStitch.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnCut.Tag) : StatusMessages.Show2() : btnCut.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnCrop.Tag) : StatusMessages.Show2() : btnCrop.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(HorizontalCropButton.Tag) : StatusMessages.Show2() : HorizontalCropButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tstNorma.Tag) : StatusMessages.Show2() : tstNorma.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnReverseFile.Tag) : StatusMessages.Show2() : btnReverseFile.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnPalette.Tag) : StatusMessages.Show2() : btnPalette.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btZoom.Tag) : StatusMessages.Show2() : btZoom.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnPointInfo.Tag) : StatusMessages.Show2() : btnPointInfo.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsCoordinats.Tag) : StatusMessages.Show2() : tsCoordinats.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnFFT.Tag) : StatusMessages.Show2() : btnFFT.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripButton1.Tag) : StatusMessages.Show2() : ToolStripButton1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(HelpToolStripButton.Tag) : StatusMessages.Show2() : HelpToolStripButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripButton2.Tag) : StatusMessages.Show2() : ToolStripButton2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(BgrButton.Tag) : StatusMessages.Show2() : BgrButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnGain.Tag) : StatusMessages.Show2() : btnGain.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnSM.Tag) : StatusMessages.Show2() : btnSM.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SubDcButton.Tag) : StatusMessages.Show2() : SubDcButton.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbSurface.Tag) : StatusMessages.Show2() : tbSurface.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsHyperbola.Tag) : StatusMessages.Show2() : tsHyperbola.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbStack.Tag) : StatusMessages.Show2() : tbStack.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btLockP.Tag) : StatusMessages.Show2() : btLockP.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbMigr.Tag) : StatusMessages.Show2() : tbMigr.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsEnvelope.Tag) : StatusMessages.Show2() : tsEnvelope.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbTopogCorr.Tag) : StatusMessages.Show2() : tbTopogCorr.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsResampling.Tag) : StatusMessages.Show2() : tsResampling.Text = StatusMessages.Value2
        ' tbLayers is handled apart from the tsLayers menu item, with its own lookup from its own
        ' Tag. The two captions match only when both Tags hold the same key.
        StatusMessages.StatusText = CStr(tbLayers.Tag) : StatusMessages.Show2() : tbLayers.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(MarkerTools.Tag) : StatusMessages.Show2() : MarkerTools.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsObjects.Tag) : StatusMessages.Show2() : tsObjects.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tstMultiview.Tag) : StatusMessages.Show2() : tstMultiview.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbBath.Tag) : StatusMessages.Show2() : tbBath.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbMacro.Tag) : StatusMessages.Show2() : tbMacro.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(EllipseToolStripMenuItem.Tag) : StatusMessages.Show2() : EllipseToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RectangleToolStripMenuItem1.Tag) : StatusMessages.Show2() : RectangleToolStripMenuItem1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(lblRec.Tag) : StatusMessages.Show2() : lblRec.Text = StatusMessages.Value2
        ' The dock area gets its key in Tag first because the next line reads the key back from
        ' Tag. Key 43160 is also used for the TreeView pane caption further down, so that pane and
        ' this area get the same translation.
        ToolB.DockAreas(2).Tag = StringTable.DecodeString(43160)
        StatusMessages.StatusText = CStr(ToolB.DockAreas(2).Tag) : StatusMessages.Show2() : ToolB.DockAreas(2).Text = StatusMessages.Value2
        ' These lines fill the project's folder names rather than control captions, so new projects
        ' follow the chosen language. The keys are fixed numbers decoded through StringTable
        ' instead of being read from a Tag.
        StatusMessages.StatusText = StringTable.DecodeString(47237) : StatusMessages.Show2() : StatusMessages.ScriptFolder = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47252) : StatusMessages.Show2() : StatusMessages.OutputFolder = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(27022) : StatusMessages.Show2() : StatusMessages.TextFolder = StatusMessages.Value2
        ' SubFolder also comes from a translation, so its value differs between languages.
        StatusMessages.StatusText = StringTable.DecodeString(47267) : StatusMessages.Show2() : StatusMessages.SubFolder = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47282) : StatusMessages.Show2() : StatusMessages.DataFolder = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47297) : StatusMessages.Show2() : StatusMessages.ResultFolder = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47312) : StatusMessages.Show2() : StatusMessages.MediaFolder = StatusMessages.Value2
        ' Show2 runs for this line's key, but SheetFolder is given a string decoded straight from
        ' StringTable, not Value2. Its value is therefore not taken from this line's lookup
        ' result, unlike the folder lines above.
        StatusMessages.StatusText = StringTable.DecodeString(47327) : StatusMessages.Show2() : StatusMessages.SheetFolder = StringTable.DecodeString(47342)
        ' From here the lines target labels and buttons on the docked panes. They are keyed by Tag
        ' exactly like the menu items.
        StatusMessages.StatusText = CStr(UltraLabel1.Tag) : StatusMessages.Show2() : UltraLabel1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel3.Tag) : StatusMessages.Show2() : UltraLabel3.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button1.Tag) : StatusMessages.Show2() : Button1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel32.Tag) : StatusMessages.Show2() : UltraLabel32.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel4.Tag) : StatusMessages.Show2() : UltraLabel4.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button2.Tag) : StatusMessages.Show2() : Button2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel5.Tag) : StatusMessages.Show2() : UltraLabel5.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnSet.Tag) : StatusMessages.Show2() : btnSet.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraButton1.Tag) : StatusMessages.Show2() : UltraButton1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraButton2.Tag) : StatusMessages.Show2() : UltraButton2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button3.Tag) : StatusMessages.Show2() : Button3.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel6.Tag) : StatusMessages.Show2() : UltraLabel6.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel7.Tag) : StatusMessages.Show2() : UltraLabel7.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button4.Tag) : StatusMessages.Show2() : Button4.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel8.Tag) : StatusMessages.Show2() : UltraLabel8.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnLSet.Tag) : StatusMessages.Show2() : btnLSet.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnLDone.Tag) : StatusMessages.Show2() : btnLDone.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraButton4.Tag) : StatusMessages.Show2() : UltraButton4.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraButton3.Tag) : StatusMessages.Show2() : UltraButton3.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel9.Tag) : StatusMessages.Show2() : UltraLabel9.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel10.Tag) : StatusMessages.Show2() : UltraLabel10.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel13.Tag) : StatusMessages.Show2() : UltraLabel13.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel11.Tag) : StatusMessages.Show2() : UltraLabel11.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraLabel12.Tag) : StatusMessages.Show2() : UltraLabel12.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button5.Tag) : StatusMessages.Show2() : Button5.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button6.Tag) : StatusMessages.Show2() : Button6.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(UltraButton8.Tag) : StatusMessages.Show2() : UltraButton8.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(VelocityLabel.Tag) : StatusMessages.Show2() : VelocityLabel.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(LayersSettings_b.Tag) : StatusMessages.Show2() : LayersSettings_b.Text = StatusMessages.Value2
        ' btnAddLayer gets its caption here from its Tag. Its Click runs ShowLayersView. A second
        ' lookup further down uses this caption, not the Tag, as its key.
        StatusMessages.StatusText = CStr(btnAddLayer.Tag) : StatusMessages.Show2() : btnAddLayer.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnRaiseLayer.Tag) : StatusMessages.Show2() : btnRaiseLayer.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripLabel3.Tag) : StatusMessages.Show2() : ToolStripLabel3.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripLabel4.Tag) : StatusMessages.Show2() : ToolStripLabel4.Text = StatusMessages.Value2
        Dim tuw As Integer
        ' Clearing first keeps a second call from adding a second set of entries. The order of the
        ' Add calls fixes each entry's index: the first at 0, the second at 1.
        cmbPhaseD.Items.Clear()
        StatusMessages.StatusText = StringTable.DecodeString(47361) : StatusMessages.Show2()
        ' Items.Add returns the index of the new entry. Because the list was cleared just before,
        ' tuw gets 0 here, and erty gets 1 from the second Add below.
        tuw = cmbPhaseD.Items.Add(StatusMessages.Value2)
        ' The box text is set to the first entry so it shows that option right after the language
        ' is applied.
        cmbPhaseD.Text = StatusMessages.Value2
        ' The second phase option is added without touching cmbPhaseD.Text, so the box keeps
        ' showing the first option set just above.
        StatusMessages.StatusText = StringTable.DecodeString(47376) : StatusMessages.Show2()
        Dim erty As Integer = cmbPhaseD.Items.Add(StatusMessages.Value2)
        StatusMessages.StatusText = CStr(btnStop.Tag) : StatusMessages.Show2() : btnStop.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(cmdFindL.Tag) : StatusMessages.Show2() : cmdFindL.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnDone.Tag) : StatusMessages.Show2() : btnDone.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbLayerOff.Tag) : StatusMessages.Show2() : tbLayerOff.Text = StatusMessages.Value2
        ' Only the caption of btnDeletelayer is set here. Its Click runs RemoveSelectedLayer,
        ' which is not affected by this text.
        StatusMessages.StatusText = CStr(btnDeletelayer.Tag) : StatusMessages.Show2() : btnDeletelayer.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnDelAll.Tag) : StatusMessages.Show2() : btnDelAll.Text = StatusMessages.Value2
        ' The key here is btnAddLayer's current Text, not its Tag. On a first call, that Text is
        ' the translation set from the Tag a few lines up, so this lookup runs on an already
        ' translated caption. Because Text is the input, a second call of this method feeds the
        ' result of this line back in as the next key. Moving the earlier btnAddLayer line below
        ' this one would change which key is looked up here.
        StatusMessages.StatusText = btnAddLayer.Text : StatusMessages.Show2() : btnAddLayer.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripButton12.Tag) : StatusMessages.Show2() : ToolStripButton12.Text = StatusMessages.Value2
        ' Velocity must already hold at least three groups. The group captions come from fixed
        ' keys, not from a Tag.
        StatusMessages.StatusText = StringTable.DecodeString(34510) : StatusMessages.Show2() : Velocity.Groups(0).Text = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(34525) : StatusMessages.Show2() : Velocity.Groups(1).Text = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(34540) : StatusMessages.Show2() : Velocity.Groups(2).Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RemoveSection_b.Tag) : StatusMessages.Show2() : RemoveSection_b.Text = StatusMessages.Value2
        ' Cleared for the same reason as the phase list. The three entries land at indices 0, 1
        ' and 2 in the order added. Reordering these lines changes what each index means to any
        ' code that reads the selection by position.
        cmbLayerMode.Items.Clear()
        Dim uk As Integer
        StatusMessages.StatusText = StringTable.DecodeString(47391) : StatusMessages.Show2()
        ' uk gets 0, because the list was just cleared. The next two Add calls return 1 and 2, and
        ' those values are not kept.
        uk = cmbLayerMode.Items.Add(StatusMessages.Value2)
        StatusMessages.StatusText = StringTable.DecodeString(47406) : StatusMessages.Show2()
        cmbLayerMode.Items.Add(StatusMessages.Value2)
        StatusMessages.StatusText = StringTable.DecodeString(47421) : StatusMessages.Show2()
        cmbLayerMode.Items.Add(StatusMessages.Value2)
        ' Each pane is found by the control it hosts, so Velocity and TreeView must already be
        ' panes of ToolB when this runs.
        StatusMessages.StatusText = StringTable.DecodeString(43145) : StatusMessages.Show2() : ToolB.ControlPanes(Velocity).Text = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(43160) : StatusMessages.Show2() : ToolB.ControlPanes(TreeView).Text = StatusMessages.Value2
        ' Prefix and Suffix come from translations as well, so both vary with the chosen language.
        StatusMessages.StatusText = StringTable.DecodeString(20534) : StatusMessages.Show2() : RuntimeOptions.Prefix = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47436) : StatusMessages.Show2() : RuntimeOptions.Suffix = StatusMessages.Value2
        ' The layout file is opened read-only and closed in the Finally block, so the handle is
        ' released even when LoadFromXML throws. No Catch follows. A missing or unreadable layout
        ' file therefore ends this method here. Every step below it is then skipped: closing
        ' panes, Google Earth captions, message texts, tooltips and grid column names.
        Dim layoutStream As System.IO.FileStream = Nothing
        ' The folder text and the decoded file name are joined as they stand, with no path
        ' separator inserted between them.
        Dim layoutPath As String = EncoderState.InstallFolder & StringTable.DecodeString(47451)
        Try
            ' FileMode.Open needs the file to exist already. If it does not, or it cannot be read,
            ' the constructor throws before layoutStream is assigned.
            layoutStream = New System.IO.FileStream(layoutPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The stream was opened on the line above, so reading starts at the beginning of the
            ' file. After this call, ToolB's panes stand as the file describes them. The code
            ' below can only close panes from that state.
            ToolB.LoadFromXML(layoutStream)
        Finally
            ' If the FileStream constructor threw, layoutStream is still Nothing. This check keeps
            ' Close from raising a NullReferenceException inside Finally, which would replace the
            ' original exception.
            If layoutStream IsNot Nothing Then
                layoutStream.Close()
            End If
        End Try
        Dim firstPane As New DockableControlPane
        ' This must stay after the layout load. LoadFromXML restores the saved pane states, and
        ' closing the pane afterwards stops the saved layout from reopening a pane the user turned
        ' off. Moved above the load, the saved layout would win.
        If Not HyperbolaState.bInHyperbolaMode Then
            ' Only the first pane of dock area 0 is closed. The CType cast throws if that pane is
            ' not a DockableControlPane.
            firstPane = CType(ToolB.DockAreas(0).Panes(0), DockableControlPane)
            ' The pane is closed only when hyperbola mode is off. In hyperbola mode it keeps
            ' whatever state the layout file restored.
            firstPane.Closed = True
        End If
        Dim secondPane As New DockableControlPane
        If Not TextSettings.ShowGrid Then
            ' Same rule for dock area 1, driven by ShowGrid. Only the first pane of that area is
            ' closed, and it must be a DockableControlPane for the cast to succeed.
            secondPane = CType(ToolB.DockAreas(1).Panes(0), DockableControlPane)
            ' When ShowGrid is True, this pane keeps the state restored from the file. Closed is
            ' only ever set to True in this method, so no pane is reopened here.
            secondPane.Closed = True
        End If
        ' The key is a fixed number decoded through StringTable, not tbGooglE's Tag. Changing that
        ' number changes the captions of both the button and the menu item below.
        StatusMessages.StatusText = StringTable.DecodeString(35248) : StatusMessages.Show2() : tbGooglE.Text = StatusMessages.Value2
        ' This reuses the Value2 from the tbGooglE lookup just above, so the button and the menu
        ' item share one caption. The two lines must stay adjacent.
        GoogleEarthToolStripMenuItem.Text = StatusMessages.Value2
        ' These five texts are stored on StatusMessages, not shown here. Each takes the Value2 of
        ' its own lookup on the same line, so the five lines do not depend on one another's order.
        StatusMessages.StatusText = StringTable.DecodeString(29145) : StatusMessages.Show2() : StatusMessages.MessageText8 = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(26968) : StatusMessages.Show2() : StatusMessages.MessageText9 = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47484) : StatusMessages.Show2() : StatusMessages.MessageText10 = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(30609) : StatusMessages.Show2() : StatusMessages.MessageText11 = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(47499) : StatusMessages.Show2() : StatusMessages.MessageText12 = StatusMessages.Value2
        ' For these items only the tooltip is replaced. Their Text is left as it was.
        StatusMessages.StatusText = CStr(tsCallOutLine.Tag) : StatusMessages.Show2() : tsCallOutLine.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsCallText.Tag) : StatusMessages.Show2() : tsCallText.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsCallShaps.Tag) : StatusMessages.Show2() : tsCallShaps.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tbnNone.Tag) : StatusMessages.Show2() : tbnNone.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsObjectsOutlineType.Tag) : StatusMessages.Show2() : tsObjectsOutlineType.ToolTipText = StatusMessages.Value2
        ' These menu entries get the same translation as both tooltip and caption.
        StatusMessages.StatusText = CStr(LineToolStripMenuItem.Tag) : StatusMessages.Show2() : LineToolStripMenuItem.ToolTipText = StatusMessages.Value2 : LineToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(EToolStripMenuItem.Tag) : StatusMessages.Show2() : EToolStripMenuItem.ToolTipText = StatusMessages.Value2 : EToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RectangleToolStripMenuItem.Tag) : StatusMessages.Show2() : RectangleToolStripMenuItem.ToolTipText = StatusMessages.Value2 : RectangleToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CurvesToolStripMenuItem.Tag) : StatusMessages.Show2() : CurvesToolStripMenuItem.ToolTipText = StatusMessages.Value2 : CurvesToolStripMenuItem.Text = StatusMessages.Value2
        ' From here the lines mix three kinds of target. Some set only ToolTipText (btnObjColor,
        ' objRender, tsLineType), some only Text (ToolStripLabel2), and some both (the line style
        ' items). The property is chosen per control, so a copied line must keep the right
        ' property as well as the right Tag.
        StatusMessages.StatusText = CStr(btnObjColor.Tag) : StatusMessages.Show2() : btnObjColor.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripLabel2.Tag) : StatusMessages.Show2() : ToolStripLabel2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(objRender.Tag) : StatusMessages.Show2() : objRender.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(tsLineType.Tag) : StatusMessages.Show2() : tsLineType.ToolTipText = StatusMessages.Value2
        ' Solid, Dots and Dash each get caption and tooltip from one Value2, in the same way as
        ' the shape items above. Their Checked state is not touched.
        StatusMessages.StatusText = CStr(SolidToolStripMenuItem1.Tag) : StatusMessages.Show2() : SolidToolStripMenuItem1.ToolTipText = StatusMessages.Value2 : SolidToolStripMenuItem1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(DotsToolStripMenuItem1.Tag) : StatusMessages.Show2() : DotsToolStripMenuItem1.ToolTipText = StatusMessages.Value2 : DotsToolStripMenuItem1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(DashToolStripMenuItem1.Tag) : StatusMessages.Show2() : DashToolStripMenuItem1.ToolTipText = StatusMessages.Value2 : DashToolStripMenuItem1.Text = StatusMessages.Value2
        ' Only btnLineW's tooltip is translated. Its Text is written by the line width handlers as
        ' the width followed by a suffix. For example, width 4 gives "4" plus that suffix, so a
        ' caption set here would be replaced at the next width choice.
        StatusMessages.StatusText = CStr(btnLineW.Tag) : StatusMessages.Show2() : btnLineW.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(TransparencyDropDownButton.Tag) : StatusMessages.Show2() : TransparencyDropDownButton.ToolTipText = StatusMessages.Value2
        ' The Ellipse and Rectangle items got their captions earlier from the same Tag. Here that
        ' translation is applied again as their tooltip.
        StatusMessages.StatusText = CStr(EllipseToolStripMenuItem.Tag) : StatusMessages.Show2() : EllipseToolStripMenuItem.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(RectangleToolStripMenuItem1.Tag) : StatusMessages.Show2() : RectangleToolStripMenuItem1.ToolTipText = StatusMessages.Value2
        ' tsTanspProz keeps its Text, and only its tooltip is replaced. ToolStripLabel1 on the
        ' next line is the reverse case and gets a caption.
        StatusMessages.StatusText = CStr(tsTanspProz.Tag) : StatusMessages.Show2() : tsTanspProz.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(ToolStripLabel1.Tag) : StatusMessages.Show2() : ToolStripLabel1.Text = StatusMessages.Value2
        ' Bold and Italic get only tooltips. Their Text and Checked state are left as they were.
        StatusMessages.StatusText = CStr(btnBold.Tag) : StatusMessages.Show2() : btnBold.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnItalic.Tag) : StatusMessages.Show2() : btnItalic.ToolTipText = StatusMessages.Value2
        StatusMessages.StatusText = CStr(CreateNewToolStripMenuItem.Tag) : StatusMessages.Show2() : CreateNewToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(AddDataFileToolStripMenuItem.Tag) : StatusMessages.Show2() : AddDataFileToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(DeleteDataFileToolStripMenuItem.Tag) : StatusMessages.Show2() : DeleteDataFileToolStripMenuItem.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(MacroToolStripMenuItem1.Tag) : StatusMessages.Show2() : MacroToolStripMenuItem1.Text = StatusMessages.Value2
        ' Only the captions of these three view items change. Their Checked states are left as
        ' they are. ShowProfileView2 sets those states, and LoadLayerFile reads
        ' SplitWindowT.Checked.
        StatusMessages.StatusText = CStr(ShowProfileT.Tag) : StatusMessages.Show2() : ShowProfileT.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OnlyLayersT.Tag) : StatusMessages.Show2() : OnlyLayersT.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(SplitWindowT.Tag) : StatusMessages.Show2() : SplitWindowT.Text = StatusMessages.Value2
        ' DataGridView finds columns by Name. Giving columns translated names means a lookup by a
        ' fixed string only works in the language it was written for. The first three keys here
        ' are the same as those for DataGrid below, so the two grids share those three names.
        With LeftDataGrid
            ' LeftDataGrid must have at least three columns, or these indices throw. Unlike
            ' DataGrid below, its names are not kept in fields, and no tooltip or visibility is
            ' set.
            StatusMessages.StatusText = StringTable.DecodeString(47514) : StatusMessages.Show2() : .Columns(0).Name = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(47529) : StatusMessages.Show2() : .Columns(1).Name = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(47544) : StatusMessages.Show2() : .Columns(2).Name = StatusMessages.Value2
        End With
        With DataGrid
            ' Each translated name is also stored in a field. Other code can then reach the column
            ' through the field instead of a language-bound literal. The field and the column must
            ' be set from the same Value2, as done here. Column 0 gets a name and tooltip but
            ' stays hidden.
            StatusMessages.StatusText = StringTable.DecodeString(47514) : StatusMessages.Show2() : _textN = StatusMessages.Value2
            .Columns(0).Name = _textN : .Columns(0).ToolTipText = _textN : .Columns(0).Visible = False
            ' DcColumn, SpeedColumn, VelocityColumn and FlowColumn follow the same two-step order:
            ' store the field from Value2 first, then give the column's Name and ToolTipText from
            ' that field. The column always matches the field.
            StatusMessages.StatusText = StringTable.DecodeString(47529) : StatusMessages.Show2() : DcColumn = StatusMessages.Value2
            .Columns(1).Name = DcColumn : .Columns(1).ToolTipText = DcColumn
            StatusMessages.StatusText = StringTable.DecodeString(47544) : StatusMessages.Show2() : SpeedColumn = StatusMessages.Value2
            .Columns(2).Name = SpeedColumn : .Columns(2).ToolTipText = SpeedColumn
            StatusMessages.StatusText = StringTable.DecodeString(47559) : StatusMessages.Show2() : VelocityColumn = StatusMessages.Value2
            .Columns(3).Name = VelocityColumn : .Columns(3).ToolTipText = VelocityColumn
            ' Column 4 needs the grid to have at least five columns at this point. The key for
            ' this column is also a fixed number rather than a Tag.
            StatusMessages.StatusText = StringTable.DecodeString(13468) : StatusMessages.Show2() : FlowColumn = StatusMessages.Value2
            .Columns(4).Name = FlowColumn : .Columns(4).ToolTipText = FlowColumn

            ' These two buttons are not members of the grid. Their statements sit inside the With
            ' block but do not use it.
            StatusMessages.StatusText = CStr(btnLoadL.Tag) : StatusMessages.Show2() : btnLoadL.Text = StatusMessages.Value2
            StatusMessages.StatusText = CStr(btnReporter.Tag) : StatusMessages.Show2() : btnReporter.Text = StatusMessages.Value2
            ' RadiusColumn takes Value2 from this line's own lookup. The two button lookups just
            ' above therefore do not affect the name that column 5 receives.
            StatusMessages.StatusText = StringTable.DecodeString(47576) : StatusMessages.Show2() : RadiusColumn = StatusMessages.Value2
            ' Column 5 is named here, after the buttons. The grid must have at least six columns,
            ' or this index throws.
            .Columns(5).Name = RadiusColumn : .Columns(5).ToolTipText = RadiusColumn

            ' A click selects exactly one whole row.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' With MultiSelect off as well as FullRowSelect, the grid's SelectedRows holds at most
            ' one row after any click.
            .MultiSelect = False
        End With

    End Sub

End Class
End Namespace
