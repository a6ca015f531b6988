' A dialog that, on load, sets the default thread culture to ru-RU and copies the current colour,
' wiggle, trace-colour and plot settings from App.ColorSettings, App.Globals and App.PlotSettings
' into private fields. The OK and Cancel buttons only set DialogResult and close the form, so the
' caller acts on that result.
Imports System.Globalization

Namespace PelmeLin
Public Class ProjectSettings
    ''' <summary>
    ''' Each field below is assigned once, in ProjectSettings_Load, from the setting paired with it
    ''' there. Until the form loads, each holds its type's default (0 or Nothing).
    ''' </summary>
    Dim tr_c0 As Short
    Dim tr_cl As Short
    Dim tr_l0 As Short
    Dim tr_hh As Short
    Dim tr_wc As Short
    Dim tr_mk As Short

    Dim tr_mkn As String
    Dim tr_mks As String
    Dim tr_mko As String
    Dim w_show As Short
    Dim w_blnc As Short
    Dim w_mode As Short
    Dim w_col0 As Short
    Dim w_col1 As Short
    Dim wa_ampl As Short
    Dim wa_sepr As Short
    Dim legend_st As Short
    Dim w_col10 As Integer
    Dim w_col11 As Integer
    Dim w_col00 As Integer
    Dim w_col01 As Integer
    Dim w_col20 As Integer
    Dim w_col21 As Integer
    Dim hide_col As Short
    Dim hide_col2 As Short
    Dim hide_col3 As Short
    Dim lin_col As Integer
    Dim enc_i16 As Integer
    Dim enc_i17 As Integer
    Dim enc_i18 As Integer
    Dim enc_i19 As Integer
    Dim enc_i20 As Integer
    Dim plot_w As Integer
    Dim plot_h As Integer
    Dim grid_n As Integer
    Dim top_m As Short
    Dim left_m As Short
    Dim title_txt As String
    Dim title_sz As Short

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' DialogResult is set before Close, so a caller using ShowDialog reads OK once it returns.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Same pattern as OK, so the caller sees Cancel.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ProjectSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' DefaultThreadCurrentCulture changes the culture that threads take by default. Later
        ' formatting then follows ru-RU rules, such as a comma decimal separator (1,5 rather than
        ' 1.5).
        Dim newCulture As New CultureInfo("ru-RU")
        CultureInfo.DefaultThreadCurrentCulture = newCulture
        tr_c0 = App.ColorSettings.BackgroundIndex
        tr_cl = App.ColorSettings.GridIndex
        tr_l0 = App.ColorSettings.AxisIndex
        tr_hh = App.ColorSettings.TickIndex
        tr_wc = App.ColorSettings.LabelIndex
        tr_mk = App.ColorSettings.MarkerIndex

        tr_mkn = App.ColorSettings.BackgroundLabel
        tr_mks = App.ColorSettings.GridLabel
        tr_mko = App.ColorSettings.AxisLabel
        w_show = App.ColorSettings.GridStyle
        w_blnc = App.ColorSettings.AxisStyle
        ' CShort narrows to Short. A value outside -32768..32767 raises OverflowException, and a
        ' fractional value is rounded with halves going to even (2.5 becomes 2).
        w_mode = CShort(App.ColorSettings.GridWidth)
        w_col0 = CShort(App.ColorSettings.AxisWidth)
        w_col1 = App.ColorSettings.TickStyle
        wa_ampl = App.ColorSettings.LabelStyle
        wa_sepr = App.ColorSettings.MarkerStyle
        legend_st = App.ColorSettings.LegendStyle
        w_col10 = App.ColorSettings.BackgroundArgb
        w_col11 = App.ColorSettings.GridArgb
        w_col00 = App.ColorSettings.AxisArgb
        w_col01 = App.ColorSettings.TextArgb
        w_col20 = App.ColorSettings.PlotArgb
        w_col21 = App.ColorSettings.SignalArgb
        ' From here the sources switch to App.Globals, then App.PlotSettings. Only these
        ' assignments fix which field holds which setting.
        hide_col = App.Globals.WiggleAmplitude
        hide_col2 = App.Globals.WiggleTraceSpacing
        hide_col3 = App.Globals.WiggleFillMode
        lin_col = App.Globals.TraceBackRed
        enc_i16 = App.Globals.TraceBackGreen
        enc_i17 = App.Globals.TraceBackBlue
        enc_i18 = App.Globals.AverageLineRed
        enc_i19 = App.Globals.AverageLineGreen
        enc_i20 = App.Globals.AverageLineBlue
        plot_w = App.PlotSettings.PlotWidth
        plot_h = App.PlotSettings.PlotHeight
        grid_n = App.PlotSettings.GridCount
        top_m = App.PlotSettings.TopMargin
        left_m = App.PlotSettings.LeftMargin
        title_txt = App.ColorSettings.TitleText
        title_sz = App.ColorSettings.TitleSize

    End Sub
End Class
End Namespace
