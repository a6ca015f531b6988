' A form that sets its resampling options from App.RunFlags and then starts resampling. In ResR,
' when IsInteractive is set and the active MDI child is a MainForm, the work file path, settings,
' FFT and factor come from that form. When IsCancelled is set, its own FFT is used instead. Both
' paths end in RunResampling. CallFromMultyFiles skips the flags, locks OK_Button and calls
' ResampleRecording.
Namespace PelmeLin
Partial Public Class Resampling
Inherits System.Windows.Forms.Form

    Private _gprTempText As String

    Private Property GPR_temp As String
        Get
            Return _gprTempText
        End Get
        Set(value As String)
            _gprTempText = value
        End Set
    End Property

    Public Sub ResR()
        If Not App.RunFlags.IsCancelled Then
            App.RunFlags.IsInteractive = True
            App.Globals.Flag34 = False
        End If

        ' Category values 0 to 3 each pick one radio button; any other value leaves all four as
        ' they are.
        If App.RunFlags.Category = 0 Then rbUp.Checked = True
        If App.RunFlags.Category = 1 Then rbLin.Checked = True
        If App.RunFlags.Category = 2 Then rbDown.Checked = True
        If App.RunFlags.Category = 3 Then rbDec.Checked = True
        ' Only Subtype 0 selects rbF; any other value selects rbT.
        If App.RunFlags.Subtype = 0 Then rbF.Checked = True Else rbT.Checked = True
        TextBox1.Text = App.RunFlags.Extra

        ' If there is no active child, ActiveMdiChild is Nothing, so the TypeOf test below fails
        ' and the MainForm branch is skipped.
        App.Globals.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If App.RunFlags.IsInteractive Then
            If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                Dim MainForm As MainForm = CType(App.Globals.ActiveScanForm, MainForm)

                App.Globals.WorkFilePath = MainForm.lblTempF.Text
                MainForm.GetGlobalSettings()
                MainForm.DoFastFFT()
                ' CType throws InvalidCastException if PFrLabel's text cannot be read as a number.
                App.Globals.Factor03 = CType(MainForm.PFrLabel.Text, Single)
                lblSp_Samples.Text = CType(App.Globals.SampleCount, String)
                lblTepmF.Text = App.Globals.WorkFilePath
                RunResampling()
            End If
        End If

        If App.RunFlags.IsCancelled Then
            DoFastFFT()
            lblSp_Samples.Text = CType(App.Globals.SampleCount, String)
            lblTepmF.Text = App.Globals.WorkFilePath
            RunResampling()
        End If
    End Sub

    Public Sub CallFromMultyFiles()
        DoFastFFT()
        lblSp_Samples.Text = CType(App.Globals.SampleCount, String)
        lblTepmF.Text = App.Globals.WorkFilePath
        OK_Button.Enabled = False 'грем заблокируем кнопку чтобы не могли нажать сейчас
        App.Globals.SampleCount = CType(Val(lblSp_Samples.Text), Long)
        App.Globals.WorkFilePath = CType(lblTepmF.Text, String)
        _headerBitsPerSample = 0
        ResampleRecording()
    End Sub

End Class
End Namespace
