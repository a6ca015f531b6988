' Fills in the captions of this settings form and lets the user pick the folders it stores.
' RefreshTaggedControls walks a fixed list of containers and, for each control whose Tag contains
' a marker string from App.StringTable, passes the tag through App.StatusMessages and puts the
' resulting text into the control. The folder handlers share one FolderBrowserDialog and one
' description string. On OK, each handler writes the chosen path to its text box and then to a
' shared App setting. Four event handlers for the marker and connection controls have empty
' bodies.
Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visits 18 control collections one after another: TabPage1, the form's own Controls,
    ''' TabPage2, TabPage3 and fourteen group boxes. For Each over Controls sees only direct
    ''' children, so a control inside GroupBox4 is reached by the GroupBox4 loop and not by the loop
    ''' over the collection that holds GroupBox4. A control placed in a container that is not listed
    ''' here keeps its designer text. To cover a new group box, add another loop like these.
    ''' </summary>
    Private Sub RefreshTaggedControls()

        ' Shared by every loop and reassigned from each control's Tag before it is tested.
        Dim tag As String
        Dim cntrl As Control
        For Each cntrl In Me.TabPage1.Controls
            ' From here on, an error in any statement sends execution to the following statement
            ' instead of leaving the method, so one bad control does not stop the remaining loops.
            On Error Resume Next
            ' Tag is an Object and is converted implicitly to String here.
            tag = cntrl.Tag
            ' With VB string comparison, an empty Tag also equals Nothing, so controls with no tag
            ' and controls with an empty tag are both skipped.
            If tag = Nothing Then Continue For
            If tag = Nothing Then Continue For
            ' The marker may appear anywhere in the tag. For example, a tag that holds the marker
            ' inside a longer string still matches, and the whole tag, not only the marker, is
            ' handed to StatusMessages.
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                ' StatusText is set from cntrl.Tag itself, so the full original tag is what gets
                ' passed on.
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                ' Value2 is read only after Show2 has run for this control's tag, so each control
                ' gets text produced from its own tag. The three statements must stay in this
                ' order.
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        ' Covers controls placed directly on the form, outside the tab pages and group boxes.
        For Each cntrl In Me.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        ' Same test and update as the TabPage1 loop. Every loop below repeats it for another
        ' container.
        For Each cntrl In Me.TabPage2.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.TabPage3.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        ' The group boxes are visited in a fixed, unsorted order. Each control is handled by the
        ' loop of its immediate parent, so the order does not change which controls are updated.
        For Each cntrl In Me.GroupBox4.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox5.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox7.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox6.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox9.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox8.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox27.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox3.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox10.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox2.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox11.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox12.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox13.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl
        For Each cntrl In Me.GroupBox28.Controls
            On Error Resume Next
            tag = cntrl.Tag
            If tag = Nothing Then Continue For
            If tag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = cntrl.Tag
                App.StatusMessages.Show2()
                cntrl.Text = App.StatusMessages.Value2
            End If
        Next cntrl

    End Sub
    ''' <summary>
    ''' The body is empty, so checking or unchecking this box runs no code here, even though the
    ''' Handles clause keeps the event wired.
    ''' </summary>
    Private Sub ShowMarkerRangeCheck_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ShowMarkerRangeCheck.CheckedChanged

    End Sub
    ''' <summary>
    ''' Empty handler: changing the selection runs no code here.
    ''' </summary>
    Private Sub MarkerComboBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MarkerComboBox.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Empty handler: clicking this picture box runs no code here.
    ''' </summary>
    Private Sub pbMarker_color_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pbMarker_color.Click

    End Sub
    ''' <summary>
    ''' Empty handler: toggling this box runs no code here.
    ''' </summary>
    Private Sub ConnectNearestCheck_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ConnectNearestCheck.CheckedChanged

    End Sub

#Region "Folder Browse"
    ''' <summary>
    ''' Cancelling leaves both the text box and the stored setting unchanged. On OK the text box is
    ''' set first and the setting is copied from it, so both hold the same path. The image folder is
    ''' stored in EncoderState.ImageSaveFolder.
    ''' </summary>
    Private Sub BrowseImageFolder(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button11.Click
        ' All five folder handlers give the shared dialog the same description string, and each
        ' sets it again before every ShowDialog call.
        FolderBrowserDialog1.Description = App.StringTable.DecodeString(15920)
        ' Any result other than OK, including closing the dialog, skips both assignments.
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtImagePath.Text = FolderBrowserDialog1.SelectedPath()
            ' The value is copied from the text box just filled from SelectedPath, so it equals
            ' the chosen folder. The setting written is App.Globals.ImageSaveFolder.
            App.Globals.ImageSaveFolder = txtImagePath.Text
        End If
    End Sub
    ''' <summary>
    ''' The PDF folder is stored in EncoderState.PdfOutputFolder.
    ''' </summary>
    Private Sub BrowsePdfFolder(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button13.Click
        ' The dialog keeps its SelectedPath between calls, so it may open on whichever folder was
        ' last chosen in any of these handlers.
        FolderBrowserDialog1.Description = App.StringTable.DecodeString(15920)
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPDFPath.Text = FolderBrowserDialog1.SelectedPath()
            ' Stored in App.Globals.PdfOutputFolder, and only after the text box has been updated.
            App.Globals.PdfOutputFolder = txtPDFPath.Text
        End If
    End Sub
    ''' <summary>
    ''' The layer folder is stored in EncoderState.LayerFolder.
    ''' </summary>
    Private Sub BrowseLayerFolder(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button14.Click
        FolderBrowserDialog1.Description = App.StringTable.DecodeString(15920)
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtLayerPath.Text = FolderBrowserDialog1.SelectedPath()
            ' Stored in App.Globals.LayerFolder. As in the other handlers, txtLayerPath and the
            ' setting end up with the same string.
            App.Globals.LayerFolder = txtLayerPath.Text
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other four handlers, this one writes its result to App.RunFlags instead of
    ''' App.Globals.
    ''' </summary>
    Private Sub BrowseMacroFolder(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button12.Click
        FolderBrowserDialog1.Description = App.StringTable.DecodeString(15920)
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtMacroPath.Text = FolderBrowserDialog1.SelectedPath()
            ' Only an OK result reaches this line, and it sets App.RunFlags.MacroPath to the text
            ' just placed in txtMacroPath.
            App.RunFlags.MacroPath = txtMacroPath.Text
        End If
    End Sub
    ''' <summary>
    ''' The GEarth folder is stored in EncoderState.GoogleEarthFolder.
    ''' </summary>
    Private Sub BrowseGEarthFolder(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button15.Click
        FolderBrowserDialog1.Description = App.StringTable.DecodeString(15920)
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtGEarth.Text = FolderBrowserDialog1.SelectedPath()
            ' Stored in App.Globals.GoogleEarthFolder. A cancelled dialog leaves both txtGEarth
            ' and this setting as they were.
            App.Globals.GoogleEarthFolder = txtGEarth.Text
        End If
    End Sub

#End Region

End Class

End Namespace
