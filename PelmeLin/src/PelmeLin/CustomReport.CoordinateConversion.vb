' Fills this form's captions from tagged message requests, enables or disables GroupBox2 or
' extends RadioButton2's caption as options change, and projects a latitude/longitude pair into
' grid northing and easting. Caption work goes through StatusMessages: a request is placed in
' StatusText, Show2 is called, and the reply is read from Value2. ConvertCoordinates reads
' Latitude and Longitude and moves the point to a second ellipsoid through Cartesian coordinates.
' It then applies a transverse Mercator series and writes Northing and Easting. Arctan shares the
' Tangent and ArcDegrees members with it, so Tangent must be set just before each call and
' ArcDegrees read before the next one.
Imports System.Math
Imports App

Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    Private Sub FillControlTexts()
        Dim sX As String
        For Each objCtrl As Control In Controls
            ' With errors resumed, a failing cast or lookup does not end the walk: execution
            ' continues at the next statement, so the remaining controls are still visited.
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            ' VB compares Nothing equal to an empty string, so a missing Tag and an empty one both
            ' jump past the lookup to the end of the loop body.
            If sX = Nothing Then GoTo Pointer_Dans_le_vide
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = StatusMessages.Value2
            End If
Pointer_Dans_le_vide:
        Next
        For Each objCtrl As Control In GroupBox2.Controls
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            If sX = Nothing Then GoTo Pointer_Dans_le_vide2
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = StatusMessages.Value2
            End If
Pointer_Dans_le_vide2:
        Next
        For Each objCtrl As Control In GroupBox4.Controls
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            If sX = Nothing Then GoTo Pointer_Dans_le_vide3
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = Trim(StatusMessages.Value2)
            End If
Pointer_Dans_le_vide3:
        Next
        For Each objCtrl As Control In Report.Controls
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            If sX = Nothing Then GoTo Pointer_Dans_le_vide4
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = Trim(StatusMessages.Value2)
            End If
Pointer_Dans_le_vide4:
        Next
        For Each objCtrl As Control In GroupBox6.Controls
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            If sX = Nothing Then GoTo Pointer_Dans_le_vide5
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = Trim(StatusMessages.Value2)
            End If
Pointer_Dans_le_vide5:
        Next
        For Each objCtrl As Control In GroupBox5.Controls
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            If sX = Nothing Then GoTo Pointer_Dans_le_vide6
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = Trim(StatusMessages.Value2)
            End If
Pointer_Dans_le_vide6:
        Next
        For Each objCtrl As Control In TabPage1.Controls
            On Error Resume Next
            sX = CStr(objCtrl.Tag)
            If sX = Nothing Then GoTo Pointer_Dans_le_vide7
            If sX.Contains("@RPC@") Then
                StatusMessages.StatusText = objCtrl.Tag
                StatusMessages.Show2()
                objCtrl.Text = Trim(StatusMessages.Value2)
            End If
Pointer_Dans_le_vide7:
        Next
    End Sub

    ''' <summary>
    ''' Stays Nothing until RadioButton1 is first seen unchecked; after that no code in this file
    ''' reassigns it.
    ''' </summary>
    Private radioButton2BaseText As String

    ''' <summary>
    ''' If RadioButton1 is checked, one fixed request is resolved. Otherwise the request depends on
    ''' EncoderState.LengthUnitCode, with codes 0 and 1 sharing one request and 2 and 3 another, and
    ''' the reply is also appended to RadioButton2's caption. Example: unchecking with code 2 sends
    ''' the second request, and the caption becomes the saved base text, a space, and that reply.
    ''' </summary>
    Private Sub OnFirstOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RadioButton1.Checked = True Then
            StatusMessages.StatusText = "224♣×704♠270♠198♠194♠3782♣224♣×763♠602♠3782♣"
            StatusMessages.Show2()
            ' PreviousMessage is overwritten on every resolved request here, so it holds the
            ' latest reply from this handler.
            StatusMessages.PreviousMessage = StatusMessages.Value2
        Else
            ' When LengthUnitCode is outside 0 to 3, no message is requested and Value2 keeps whatever it
            ' held before.
            If EncoderState.LengthUnitCode = 0 Or EncoderState.LengthUnitCode = 1 Then
                StatusMessages.StatusText = "224♣×704♠270♠198♠194♠1094♠225♠×704♠270♠198♠194♠3782♣224♣×1487♠1094♠3782♣"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
            End If
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                StatusMessages.StatusText = "224♣×724♠383♠384♠3043♠225♠×704♠270♠198♠194♠3782♣224♣×2767♠3043♠3782♣"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
            End If
            ' This appends to the caption RadioButton2 had the first time, so the caption holds
            ' one copy of the message.
            If radioButton2BaseText Is Nothing Then radioButton2BaseText = RadioButton2.Text
            RadioButton2.Text = radioButton2BaseText + " " + StatusMessages.Value2
        End If
    End Sub

    ''' <summary>
    ''' Only ever enables GroupBox2. Disabling is done by OnOtherOptionChanged, so whichever handler
    ''' runs last decides the final state.
    ''' </summary>
    Private Sub OnSecondOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RadioButton2.Checked = True Then
            GroupBox2.Enabled = True
        End If
    End Sub

    Private Sub ResetTextBoxColor(ByVal sender As Object, ByVal e As System.EventArgs)
        TextBox1.BackColor = Color.White
    End Sub

    Private Sub OnOtherOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' GroupBox2 is enabled exactly when FirstOptionRadio is unchecked.
        If FirstOptionRadio.Checked = True Then
            GroupBox2.Enabled = False
        Else
            GroupBox2.Enabled = True
        End If
    End Sub

    Private Sub OnGroupBoxOneClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chMax_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chMax.CheckedChanged

    End Sub

    ''' <summary>
    ''' Shows the GoogPalette_dl form modally through its My.Forms default instance and blocks until
    ''' it closes; OnOpenDialogAltClick opens that same instance.
    ''' </summary>
    Private Sub OnOpenDialogClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DLG As DialogResult
        DLG = My.Forms.GoogPalette_dl.ShowDialog()
    End Sub

    Private Sub OnTabOneEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnOpenDialogAltClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DLG As DialogResult
        DLG = My.Forms.GoogPalette_dl.ShowDialog()
    End Sub

    Private Sub OnTabReportEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnReportLoadEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnReportShownEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Takes Latitude and Longitude in degrees and builds Cartesian coordinates on the first
    ''' ellipsoid (semi-axis 6378137). It applies a linear transform and recovers longitude and
    ''' latitude on the second ellipsoid (semi-axis 6377397.155). It then projects them with a
    ''' Krüger-style transverse Mercator series about the meridian 15.8082777°. The results land in
    ''' Northing and Easting, scaled by rectifyingRadius.
    ''' </summary>
    Private Sub ConvertCoordinates()
        Dim semiMajorAxis As Double = 6378137.0
        Dim wgsEccentricitySquared As Double = 0.0066943800229
        Dim radiusOfCurvature, xWgs, yWgs, zWgs, xBessel, yBessel, zBessel, horizontalDistance, parametricLatitude As Double
        ' height is not assigned here, so it stays 0 and the point is taken on the ellipsoid
        ' surface.
        Dim height As Single
        Dim latCoefficient2 As Double = 0.0000370731497583841
        Dim latCoefficient4 As Double = 0.000000256937402514295
        Dim latCoefficient6 As Double = 0.00000000194823279410055
        Dim delta1 As Double = 0.000835225272274294
        Dim delta2 As Double = 0.00000075630482821749
        Dim delta3 As Double = 0.00000000118691336325907
        Dim delta4 As Double = 0.0000000000024141993326526
        Dim rectifyingRadius As Double = 6366742.52023404
        Dim flattening As Double = 0.003352810681182319
        ' Derived from flattening as f(2−f). With f = 0.003352810681182319 this gives about
        ' 0.00669438, the value the Cartesian step uses.
        Dim eccentricitySquared As Double = flattening * (2 - flattening)
        ' Prime-vertical radius N = a/√(1−e²sin²φ). At the equator sin φ = 0, so N equals the
        ' semi-major axis, 6378137.
        radiusOfCurvature = semiMajorAxis / (1 - eccentricitySquared * Sin(Latitude * PI / 180) ^ 2) ^ 0.5
        xWgs = (radiusOfCurvature + height) * Cos(Latitude * PI / 180) * Cos(Longitude * PI / 180)
        yWgs = (radiusOfCurvature + height) * Cos(Latitude * PI / 180) * Sin(Longitude * PI / 180)
        zWgs = (radiusOfCurvature * (1 - eccentricitySquared) + height) * Sin(Latitude * PI / 180)
        ' Each axis adds small cross terms from the other two axes to itself, then subtracts a
        ' constant offset.
        xBessel = xWgs - 0.000038117239 * yWgs - 0.000008810252 * zWgs - 416.1546508
        yBessel = yWgs + 0.000038117239 * xWgs + 0.000004123137 * zWgs - 98.36878004
        zBessel = 0.000008810252 * xWgs - yWgs * 0.000004123137 + zWgs - 585.9905459
        ' From here on the semi-major axis belongs to the second ellipsoid and pairs with
        ' besselEccentricitySquared.
        semiMajorAxis = 6377397.155
        Dim besselLongitude, besselLatitude As Double
        Dim besselEccentricitySquared As Double = 0.00667437223180215
        ' Longitude comes from arctan(y/x). Example: equal x and y give Tangent 1, which Arctan
        ' maps to about 45°.
        Tangent = Val(yBessel) / Val(xBessel)
        Arctan()
        besselLongitude = ArcDegrees
        horizontalDistance = (xBessel ^ 2 + yBessel ^ 2) ^ 0.5
        ' Parametric latitude u, from tan u = z/(p√(1−e²)), seeds the next step.
        Tangent = zBessel / (horizontalDistance * (1 - besselEccentricitySquared) ^ 0.5)
        Arctan()
        parametricLatitude = ArcDegrees
        ' Bowring's formula tan φ = (z + e'²b sin³u)/(p − e²a cos³u), since a·e²/√(1−e²) equals
        ' e'²b. It is applied once, with no further iteration.
        Tangent = (zBessel + semiMajorAxis * besselEccentricitySquared / (1 - besselEccentricitySquared) ^ 0.5 * Sin(parametricLatitude * PI / 180) ^ 3) / (horizontalDistance - semiMajorAxis * besselEccentricitySquared * Cos(parametricLatitude * PI / 180) ^ 3)
        Arctan()
        besselLatitude = ArcDegrees
        ' Geodetic to conformal latitude. The bracketed series is in radians and is scaled by
        ' 180/π before subtracting. At φ = 0 the sin·cos factor vanishes, so the conformal
        ' latitude equals φ.
        Dim conformalLatitude As Double = besselLatitude - Sin(besselLatitude * PI / 180) * Cos(besselLatitude * PI / 180) * (besselEccentricitySquared + latCoefficient2 * Sin(besselLatitude * PI / 180) ^ 2 + latCoefficient4 * Sin(besselLatitude * PI / 180) ^ 4 + latCoefficient6 * Sin(besselLatitude * PI / 180) ^ 6) * 180 / PI
        ' ξ' = arctan(tan χ / cos Δλ), with Δλ taken from 15.8082777°. On that meridian Δλ = 0, so
        ' ξ' equals the conformal latitude.
        Dim tanXiPrime As Double = Tan(conformalLatitude * PI / 180) / Cos((besselLongitude - 15.8082777) * PI / 180)
        Tangent = tanXiPrime
        Arctan()
        Dim xiPrime As Double = ArcDegrees
        Dim sinEta As Double = Cos(conformalLatitude * PI / 180) * Sin((besselLongitude - 15.8082777) * PI / 180)
        ' Truncated series for atanh(sinEta) in odd powers up to 27. On the central meridian
        ' sinEta is 0, so η' is 0.
        Dim etaPrime As Double = sinEta + sinEta ^ 3 / 3 + sinEta ^ 5 / 5 + sinEta ^ 7 / 7 + sinEta ^ 9 / 9 + sinEta ^ 11 / 11 + sinEta ^ 13 / 13 + sinEta ^ 15 / 15 + sinEta ^ 17 / 17 + sinEta ^ 19 / 19 + sinEta ^ 21 / 21 + sinEta ^ 23 / 23 + sinEta ^ 25 / 25 + sinEta ^ 27 / 27
        Dim xiRadians As Double
        ' Taylor series for cosh(2jη') and sinh(2jη') used by the sums below. With η' = 0 every
        ' cosh is 1 and every sinh 0, so northing reduces to rectifyingRadius·(ξ' + Σ δj sin 2jξ')
        ' and easting to exactly 1500000.
        Dim cosh2 As Double = 1 + (2 * etaPrime) ^ 2 / 2 + (2 * etaPrime) ^ 4 / 24 + (2 * etaPrime) ^ 6 / 720 + (2 * etaPrime) ^ 8 / 40320 + (2 * etaPrime) ^ 10 / 3628800 + (2 * etaPrime) ^ 12 / 479001600 + (2 * etaPrime) ^ 14 / 87178291200
        Dim cosh4 As Double = 1 + (4 * etaPrime) ^ 2 / 2 + (4 * etaPrime) ^ 4 / 24 + (4 * etaPrime) ^ 6 / 720 + (4 * etaPrime) ^ 8 / 40320 + (4 * etaPrime) ^ 10 / 3628800 + (4 * etaPrime) ^ 12 / 479001600 + (4 * etaPrime) ^ 14 / 87178291200
        Dim cosh6 As Double = 1 + (6 * etaPrime) ^ 2 / 2 + (6 * etaPrime) ^ 4 / 24 + (6 * etaPrime) ^ 6 / 720 + (6 * etaPrime) ^ 8 / 40320 + (6 * etaPrime) ^ 10 / 3628800 + (6 * etaPrime) ^ 12 / 479001600 + (6 * etaPrime) ^ 14 / 87178291200
        Dim cosh8 As Double = 1 + (8 * etaPrime) ^ 2 / 2 + (8 * etaPrime) ^ 4 / 24 + (8 * etaPrime) ^ 6 / 720 + (8 * etaPrime) ^ 8 / 40320 + (8 * etaPrime) ^ 10 / 3628800 + (8 * etaPrime) ^ 12 / 479001600 + (8 * etaPrime) ^ 14 / 87178291200
        Dim sinh2 As Double = 2 * etaPrime + (2 * etaPrime) ^ 3 / 6 + (2 * etaPrime) ^ 5 / 120 + (2 * etaPrime) ^ 7 / 5040 + (2 * etaPrime) ^ 9 / 362880 + (2 * etaPrime) ^ 11 / 39916800
        Dim sinh4 As Double = 4 * etaPrime + (4 * etaPrime) ^ 3 / 6 + (4 * etaPrime) ^ 5 / 120 + (4 * etaPrime) ^ 7 / 5040 + (4 * etaPrime) ^ 9 / 362880 + (4 * etaPrime) ^ 11 / 39916800
        Dim sinh6 As Double = 6 * etaPrime + (6 * etaPrime) ^ 3 / 6 + (6 * etaPrime) ^ 5 / 120 + (6 * etaPrime) ^ 7 / 5040 + (6 * etaPrime) ^ 9 / 362880 + (6 * etaPrime) ^ 11 / 39916800 + (6 * etaPrime) ^ 13 / 6227020800 + (6 * etaPrime) ^ 15 / 1307674368000
        Dim sinh8 As Double = 8 * etaPrime + (8 * etaPrime) ^ 3 / 6 + (8 * etaPrime) ^ 5 / 120 + (8 * etaPrime) ^ 7 / 5040 + (8 * etaPrime) ^ 9 / 362880 + (8 * etaPrime) ^ 11 / 39916800 + (8 * etaPrime) ^ 13 / 6227020800 + (8 * etaPrime) ^ 15 / 1307674368000 + (8 * etaPrime) ^ 17 / 355687428096000
        xiRadians = xiPrime * PI / 180
        Dim northingValue As Double = rectifyingRadius * (xiRadians + delta1 * Sin(2 * xiPrime * PI / 180) * cosh2 + delta2 * Sin(4 * xiPrime * PI / 180) * cosh4 + delta3 * Sin(6 * xiPrime * PI / 180) * cosh6 + delta4 * Sin(8 * xiPrime * PI / 180) * cosh8)
        Dim eastingValue As Double = rectifyingRadius * (etaPrime + delta1 * Cos(2 * xiPrime * PI / 180) * sinh2 + delta2 * Cos(4 * xiPrime * PI / 180) * sinh4 + delta3 * Cos(6 * xiPrime * PI / 180) * sinh6 + delta4 * Cos(8 * xiPrime * PI / 180) * sinh8) + 1500000
        ' Only these two results leave the method; every intermediate value is local.
        Northing = northingValue
        Easting = eastingValue
    End Sub

    ''' <summary>
    ''' Computes an arctangent in degrees from the shared Tangent into ArcDegrees, using an 18-term
    ''' Maclaurin series. Above 1 it uses arctan t = π/2 − arctan(1/t), so the series argument stays
    ''' at most 1. Example: Tangent 2 gives x = 0.5 and series ≈ 0.4636 rad, so ArcDegrees ≈ (1.5708
    ''' − 0.4636)·57.2958 ≈ 63.43.
    ''' </summary>
    Public Sub Arctan()
        Dim x, series As Double
        If Tangent > 1 Then
            x = 1 / Tangent
            series = x - x ^ 3 / 3 + x ^ 5 / 5 - x ^ 7 / 7 + x ^ 9 / 9 - x ^ 11 / 11 + x ^ 13 / 13 - x ^ 15 / 15 + x ^ 17 / 17 - x ^ 19 / 19 + x ^ 21 / 21 - x ^ 23 / 23 + x ^ 25 / 25 - x ^ 27 / 27 + x ^ 29 / 29 - x ^ 31 / 31 + x ^ 33 / 33 - x ^ 35 / 35
            ArcDegrees = (PI / 2 - series) * 180 / PI
        Else
            x = Tangent
            series = x - x ^ 3 / 3 + x ^ 5 / 5 - x ^ 7 / 7 + x ^ 9 / 9 - x ^ 11 / 11 + x ^ 13 / 13 - x ^ 15 / 15 + x ^ 17 / 17 - x ^ 19 / 19 + x ^ 21 / 21 - x ^ 23 / 23 + x ^ 25 / 25 - x ^ 27 / 27 + x ^ 29 / 29 - x ^ 31 / 31 + x ^ 33 / 33 - x ^ 35 / 35
            ' Tangent 0 yields 0. Tangent exactly 1 takes this branch, where the alternating
            ' series converges most slowly.
            ArcDegrees = Val(series) * 180 / PI
        End If
    End Sub

End Class
End Namespace
