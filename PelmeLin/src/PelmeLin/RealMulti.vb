Namespace PelmeLin
''' <summary>
''' The multi-file view that MDIParent1, dlgPalette, dlgCreatePalette and dlgPDF test ActiveScanForm
''' against. Nothing in the program creates it, so it holds only the controls and members those
''' branches name.
''' </summary>
Public Class RealMulti
    Inherits System.Windows.Forms.Form

    Friend WithEvents HS As New System.Windows.Forms.HScrollBar
    Friend lblPlayBack As New System.Windows.Forms.Label
    Friend lblTrN As New System.Windows.Forms.Label
    Friend lblPalette As New System.Windows.Forms.Label
    Friend lblDPI As New System.Windows.Forms.Label
    Friend lblPDFF As New System.Windows.Forms.Label
    Friend lblPDFFooter As New System.Windows.Forms.Label
    Friend lblPDFHeader As New System.Windows.Forms.Label
    Friend lblPDFO As New System.Windows.Forms.Label

    Public Sub HS_Change()
        EncoderState.Long17 = HS.Value
    End Sub

    Public Sub CreateBscan()
        HS_Change()
    End Sub

    Public Sub EndFile()
        HS.Value = HS.Maximum
        HS_Change()
    End Sub

    Public Sub RedrawPalBMP()
        EncoderState.ActivePaletteFilePath = lblPalette.Text
    End Sub

    Public Sub REDRAW_B()
        Invalidate()
    End Sub

    Public Sub GetImage()
        REDRAW_B()
    End Sub
End Class

''' <summary>
''' The name the palette dialogs and MDIParent1 use for the shown RealMulti view.
''' </summary>
Public Class RealMultiView
    Inherits RealMulti
End Class
End Namespace
