' Builds a velocity line centred on the waterfall picture. Two screen columns and two screen rows
' are converted into data indices, stored in HyperbolaState, and appended to the parent form's
' list boxes before Apply_SetVelocityLine is called.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub SetVelocityLine()
        ' Val yields 0 for non-numeric text, so the first column then falls at the picture's
        ' centre.
        HyperbolaState.BaseOffset = Val(My.Forms.MDIParent1.txtWidthL.Text)
        HyperbolaState.IsVelocityEnabled = True

        Dim Lowfrequency As Long

        ' Negative scroll values are clamped to zero.
        If HorizontalScroll.Value < 0 Then
            Lowfrequency = 0L
        Else
            Lowfrequency = HorizontalScroll.Value
        End If

        HyperbolaState.NextLineIndex = HyperbolaState.LineIndex + 1
        HyperbolaState.MidX = picWattefall.Width / 2 + HyperbolaState.BaseOffset
        HyperbolaState.CenterX = picWattefall.Width / 2

        ' Example: MidX 440, _windowSize twice PixelScale, scroll 10 gives 880 + 10 - 1 = 889.
        HyperbolaState.X1 = Fix(HyperbolaState.MidX * _windowSize / PixelScale) + Lowfrequency - 1
        HyperbolaState.X2 = Fix(HyperbolaState.CenterX * _windowSize / PixelScale) + Lowfrequency - 1

        ' The rows sit 10% of the height above and below centre, e.g. height 500 gives 200 and
        ' 300.
        HyperbolaState.TopY = picWattefall.Height / 2 - picWattefall.Height / 10
        HyperbolaState.BottomY = picWattefall.Height / 2 + picWattefall.Height / 10

        ' SampleNumber serves as scratch space for both row conversions.
        HyperbolaState.SampleNumber = CInt(HyperbolaState.TopY * (MaxIndex - MinIndex) / picWattefall.Height)
        HyperbolaState.Y1 = HyperbolaState.SampleNumber
        HyperbolaState.SampleNumber = CInt(HyperbolaState.BottomY * (MaxIndex - MinIndex) / picWattefall.Height)
        HyperbolaState.Y2 = HyperbolaState.SampleNumber

        With My.Forms.MDIParent1
            .lstX2.Items.Add(HyperbolaState.X2)
            .lstY2.Items.Add(HyperbolaState.Y2)

            .X1ListBox.Items.Add(HyperbolaState.X1)
            .lstY1.Items.Add(HyperbolaState.Y1)
        End With

        Apply_SetVelocityLine()
    End Sub
End Class
End Namespace
