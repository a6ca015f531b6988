' Edits the name, velocity and colour of the layer selected by RuntimeOptions.Height, using the
' per-layer arrays in RuntimeOptions as its only store. Localized text comes from StatusMessages
' by setting StatusText, calling Show2 and then reading Value2. Load fills the controls from those
' arrays. The colour button writes the picked RGB straight into Lookup, Table and Scratch, so
' Cancel does not undo a colour change. OK validates the text boxes, stores the name and velocity,
' then rebuilds the main window's layer combo, colour icon and velocity label and refreshes the
' active MainForm.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class LayerSettings

    Private c_SetColour As Color
    ''' <summary>
    ''' Used as the caption of the validation error boxes shown by OK_Button_Click.
    ''' </summary>
    Private ReadOnly LanguageErrorTitle As String = StringTable.DecodeString(18968)

    ''' <summary>
    ''' Only controls whose Tag contains "Dlg" get their text replaced by the localized sentence for
    ''' that Tag.
    ''' </summary>
    Private Sub ApplyCultureToControl()

        Dim SentenceID As String
        For Each ctl As Control In Me.Controls
            ' A failing Tag conversion or lookup skips to the next statement instead of aborting
            ' the loop, so the remaining controls are still processed.
            On Error Resume Next
            SentenceID = ctl.Tag
            ' A string compared with Nothing also matches "", so both a missing Tag and an empty
            ' Tag skip the control.
            If SentenceID = Nothing Then GoTo NextCtl
            If SentenceID.Contains("Dlg") Then
                StatusMessages.StatusText = SentenceID
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
NextCtl:
        Next
        ' Children of GroupBox1 are not in Me.Controls, so they need their own pass.
        For Each ctl As Control In GroupBox1.Controls
            On Error Resume Next
            SentenceID = ctl.Tag
            If SentenceID = Nothing Then GoTo NextObj
            If SentenceID.Contains("Dlg") Then
                StatusMessages.StatusText = SentenceID
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
NextObj:
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim myVel As String
        myVel = txtVel.Text
        ' The velocity is checked before the name, so only the first failing field is reported and
        ' the dialog stays open.
        If Not IsNumeric(myVel) Or txtVel.Text = "" Then
            StatusMessages.StatusText = "ErrorLayerVel"
            StatusMessages.Show2()
            Dim myAnswer = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, LanguageErrorTitle)
        ElseIf txtName.Text = "" Then
            StatusMessages.StatusText = "ErrorLayerName"
            StatusMessages.Show2()
            Dim myAnswer = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, LanguageErrorTitle)
        Else
            ' Val only reads a dot as the decimal point, so the comma is swapped first. For
            ' example, "0,35" gives 0.35, which is above 0.29, so the text is clamped to 0.29.
            If Val(txtVel.Text.Replace(",", ".")) > 0.29 Then
                txtVel.Text = CStr(0.29)
            End If

            RuntimeOptions.Names(RuntimeOptions.Height) = txtName.Text
            ' Set new Layer Name in cmbLayersN
            My.Forms.MDIParent1.cmbLayersN.Items.Clear()
            ' The combo is rebuilt from slots 0 to 99. Only slots with a non-negative Matrix(l, 0)
            ' are listed, and the edited layer then shows its new name.
            For l As Int16 = 0 To 99
                If RuntimeOptions.Matrix(l, 0) >= 0.0 Then
                    My.Forms.MDIParent1.cmbLayersN.Items.Add(RuntimeOptions.Names(l))
                End If
            Next
            My.Forms.MDIParent1.cmbLayersN.Text = RuntimeOptions.Names(RuntimeOptions.Height)
            ' Set new Velocity
            Dim myVelNew As String = txtVel.Text
            Dim myVelNewS As String = myVelNew
            ' Unless UsesDecimalComma is set, a comma decimal is stored with a dot, e.g. "0,12" becomes
            ' "0.12".
            If Not EncoderState.UsesDecimalComma Then
                If myVelNew.Contains(",") Then myVelNewS = myVelNew.Replace(",", ".")
            End If
            RuntimeOptions.Levels(RuntimeOptions.Height) = myVelNewS
            ' Set new Colors in btnLayerColor
            Dim myColor As Color = Color.FromArgb(RuntimeOptions.Lookup(RuntimeOptions.Height), RuntimeOptions.Table(RuntimeOptions.Height), RuntimeOptions.Scratch(RuntimeOptions.Height))
            picColor.BackColor = myColor
            ' The 14x14 snapshot of picColor becomes the colour icon on the main window's layer
            ' button.
            Dim myBitmap As New Bitmap(14, 14)
            picColor.DrawToBitmap(myBitmap, New Drawing.Rectangle(0, 0, myBitmap.Width, myBitmap.Height))
            My.Forms.MDIParent1.btnLayerColor.Image = myBitmap
            ' Update velocity label
            StatusMessages.StatusText = "DlgLayerSettingsBtnvel"
            StatusMessages.Show2()
            My.Forms.MDIParent1.VelocityLabel.Text = StatusMessages.Value2 & " : " & RuntimeOptions.Levels(RuntimeOptions.Height)
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                Dim formMain As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                formMain.picWattefall.Refresh()
                ' picWattefall is always redrawn, but picLayers only when RuntimeOptions.Closed is
                ' set.
                If RuntimeOptions.Closed Then formMain.picLayers.Refresh()
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The colour picker opens only while the active scan form is a MainForm; otherwise the
        ' click does nothing.
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim formMain As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If ColorSelector.ShowDialog() = DialogResult.OK Then
                RuntimeOptions.Lookup(RuntimeOptions.Height) = ColorSelector.Color.R
                RuntimeOptions.Table(RuntimeOptions.Height) = ColorSelector.Color.G
                RuntimeOptions.Scratch(RuntimeOptions.Height) = ColorSelector.Color.B
                c_SetColour = Color.FromArgb(RuntimeOptions.Lookup(RuntimeOptions.Height), RuntimeOptions.Table(RuntimeOptions.Height), RuntimeOptions.Scratch(RuntimeOptions.Height))
                Button1.BackColor = c_SetColour
            End If
        End If
    End Sub

    Private Sub LayerSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StatusMessages.StatusText = "DlgLayerSettings"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        Dim deCulture As CultureInfo = New CultureInfo("de-DE")
        ' DefaultThreadCurrentCulture affects threads started afterwards, not threads that are
        ' already running.
        CultureInfo.DefaultThreadCurrentCulture = deCulture

        ' The three arrays hold R, G and B. Color.FromArgb throws if any of them is outside 0 to
        ' 255.
        c_SetColour = Color.FromArgb(RuntimeOptions.Lookup(RuntimeOptions.Height), RuntimeOptions.Table(RuntimeOptions.Height), RuntimeOptions.Scratch(RuntimeOptions.Height))
        Button1.BackColor = c_SetColour

        ApplyCultureToControl()

        ' The values are loaded after localization, so a tagged text box cannot overwrite the
        ' stored name or velocity.
        txtName.Text = RuntimeOptions.Names(RuntimeOptions.Height)
        txtVel.Text = RuntimeOptions.Levels(RuntimeOptions.Height)
    End Sub

End Class
End Namespace
