' Stand-in for the GpsToolkit COM library (GpsUtilities, GpsProjection, GpsGridParameters,
' GpsDatumParameters), written from PelmeLin's callers. Datums and grids are loaded by their EPSG
' ids; the maths is done here: Helmert datum shifts through WGS 84, Transverse Mercator / UTM and
' polar stereographic projections, great-circle distances.
Imports System.Runtime.InteropServices

''' <summary>An ellipsoid and its shift to WGS 84 (EPSG position-vector convention).</summary>
<ProgId("GpsToolkit.GpsDatumParameters")>
Public Class GpsDatumParameters
    Public Property Id As Integer
    Public Property SemiMajorAxis As Double = 6378137.0
    Public Property InverseFlattening As Double = 298.257223563
    ' Shift to WGS 84: metres, arc-seconds, parts per million.
    Friend Dx, Dy, Dz, Rx, Ry, Rz, Ppm As Double

    Friend ReadOnly Property E2 As Double
        Get
            Dim f = 1 / InverseFlattening
            Return f * (2 - f)
        End Get
    End Property

    ''' <summary>Loads a geographic datum by its EPSG id.</summary>
    Public Sub LoadFromId(id As Integer)
        Select Case id
            Case 4326 : Set1(6378137.0, 298.257223563)
            Case 4258, 4269, 4283, 4619 : Set1(6378137.0, 298.257222101)
            Case 4121 : Set1(6378137.0, 298.257222101, -199.87, 74.79, 246.62)
            Case 4124 : Set1(6377397.155, 299.1528128, 414.1, 41.3, 603.1, -0.855, 2.141, -7.023, 0)
            Case 4230 : Set1(6378388.0, 297.0, -87, -98, -121)
            Case 4277 : Set1(6377563.396, 299.3249646, 446.448, -125.157, 542.06, 0.15, 0.247, 0.842, -20.489)
            Case Else : Throw New ArgumentException("Unknown datum id " & id)
        End Select
        Me.Id = id
    End Sub

    Private Sub Set1(a As Double, rf As Double, Optional dx As Double = 0, Optional dy As Double = 0, Optional dz As Double = 0,
                     Optional rx As Double = 0, Optional ry As Double = 0, Optional rz As Double = 0, Optional ppm As Double = 0)
        SemiMajorAxis = a : InverseFlattening = rf
        Me.Dx = dx : Me.Dy = dy : Me.Dz = dz : Me.Rx = rx : Me.Ry = ry : Me.Rz = rz : Me.Ppm = ppm
    End Sub

    ''' <summary>Latitude/longitude (degrees) on this datum to WGS 84, or back when toWgs84 is False.</summary>
    Friend Sub Shift(ByRef lat As Double, ByRef lon As Double, toWgs84 As Boolean)
        If Dx = 0 AndAlso Dy = 0 AndAlso Dz = 0 AndAlso Rx = 0 AndAlso Ry = 0 AndAlso Rz = 0 AndAlso Ppm = 0 AndAlso
           SemiMajorAxis = 6378137.0 Then Return
        Dim wgs As New GpsDatumParameters
        Dim src = If(toWgs84, Me, wgs), dst = If(toWgs84, wgs, Me)
        Dim x, y, z As Double
        ToGeocentric(src, lat, lon, x, y, z)
        Dim sgn = If(toWgs84, 1.0, -1.0)
        Dim sec = Math.PI / 180 / 3600
        Dim rx1 = sgn * Rx * sec, ry1 = sgn * Ry * sec, rz1 = sgn * Rz * sec, s = 1 + sgn * Ppm * 0.000001
        If Not toWgs84 Then x -= Dx : y -= Dy : z -= Dz
        Dim x2 = s * (x - rz1 * y + ry1 * z), y2 = s * (rz1 * x + y - rx1 * z), z2 = s * (-ry1 * x + rx1 * y + z)
        If toWgs84 Then x2 += Dx : y2 += Dy : z2 += Dz
        FromGeocentric(dst, x2, y2, z2, lat, lon)
    End Sub

    Private Shared Sub ToGeocentric(d As GpsDatumParameters, lat As Double, lon As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double)
        Dim p = lat * Math.PI / 180, l = lon * Math.PI / 180
        Dim n = d.SemiMajorAxis / Math.Sqrt(1 - d.E2 * Math.Sin(p) ^ 2)
        x = n * Math.Cos(p) * Math.Cos(l) : y = n * Math.Cos(p) * Math.Sin(l) : z = n * (1 - d.E2) * Math.Sin(p)
    End Sub

    Private Shared Sub FromGeocentric(d As GpsDatumParameters, x As Double, y As Double, z As Double, ByRef lat As Double, ByRef lon As Double)
        Dim r = Math.Sqrt(x * x + y * y)
        Dim p = Math.Atan2(z, r * (1 - d.E2))
        For i As Integer = 1 To 10
            Dim n = d.SemiMajorAxis / Math.Sqrt(1 - d.E2 * Math.Sin(p) ^ 2)
            p = Math.Atan2(z + d.E2 * n * Math.Sin(p), r)
        Next
        lat = p * 180 / Math.PI : lon = Math.Atan2(y, x) * 180 / Math.PI
    End Sub
End Class

''' <summary>A coordinate system by EPSG id: geographic (a datum only) or a projected grid.</summary>
<ProgId("GpsToolkit.GpsGridParameters")>
Public Class GpsGridParameters
    Public Property Id As Integer
    Public Property Datum As New GpsDatumParameters
    Public Property IsGeographic As Boolean = True
    Public Property IsPolarStereographic As Boolean
    Public Property CentralMeridian As Double
    Public Property LatitudeOfOrigin As Double
    Public Property ScaleFactor As Double = 1
    Public Property FalseEasting As Double
    Public Property FalseNorthing As Double

    Public Sub LoadFromId(id As Integer)
        Me.Id = id
        IsGeographic = False : IsPolarStereographic = False
        Select Case id
            Case 32601 To 32660 : Tm(4326, (id - 32600) * 6 - 183, 0, 0.9996, 500000, 0)
            Case 32701 To 32760 : Tm(4326, (id - 32700) * 6 - 183, 0, 0.9996, 500000, 10000000)
            Case 25828 To 25838 : Tm(4258, (id - 25800) * 6 - 183, 0, 0.9996, 500000, 0)
            Case 2100 : Tm(4121, 24, 0, 0.9996, 500000, 0)
            Case 3006 : Tm(4258, 15, 0, 0.9996, 500000, 0)
            Case 3021 : Tm(4124, 15 + 48 / 60 + 29.8 / 3600, 0, 1, 1500000, 0)
            Case 27700 : Tm(4277, -2, 49, 0.9996012717, 400000, -100000)
            Case 3031 ' Antarctic polar stereographic, true scale at 71 S.
                Datum.LoadFromId(4326) : IsPolarStereographic = True
                LatitudeOfOrigin = -71 : CentralMeridian = 0 : FalseEasting = 0 : FalseNorthing = 0
            Case Else
                Datum.LoadFromId(id)
                IsGeographic = True
        End Select
    End Sub

    Private Sub Tm(datumId As Integer, lon0 As Double, lat0 As Double, k0 As Double, fe As Double, fn As Double)
        Datum.LoadFromId(datumId)
        CentralMeridian = lon0 : LatitudeOfOrigin = lat0 : ScaleFactor = k0 : FalseEasting = fe : FalseNorthing = fn
    End Sub
End Class

''' <summary>Set Latitude and Longitude (degrees), call ToUTM or TransformGrid, read Northing and Easting.</summary>
<ProgId("GpsToolkit.GpsProjection")>
Public Class GpsProjection
    Public Property Latitude As Double
    Public Property Longitude As Double
    Public Property Northing As Double
    Public Property Easting As Double
    Public Property Zone As Integer

    ''' <summary>UTM of Latitude/Longitude on the given datum, in the zone of the longitude.</summary>
    Public Sub ToUTM(datum As GpsDatumParameters)
        Zone = CInt(Math.Floor((Longitude + 180) / 6)) Mod 60 + 1
        Dim e, n As Double
        TransverseMercator(datum, Zone * 6 - 183, 0, 0.9996, Latitude, Longitude, e, n)
        Easting = e + 500000
        Northing = If(Latitude < 0, n + 10000000, n)
    End Sub

    ''' <summary>Latitude/Longitude on the source grid's datum into the target grid.</summary>
    Public Sub TransformGrid(source As GpsGridParameters, target As GpsGridParameters)
        Dim lat = Latitude, lon = Longitude
        source.Datum.Shift(lat, lon, True)
        target.Datum.Shift(lat, lon, False)
        If target.IsGeographic Then
            Northing = lat : Easting = lon
        ElseIf target.IsPolarStereographic Then
            PolarStereographicSouth(target.Datum, target.LatitudeOfOrigin, target.CentralMeridian, lat, lon)
            Easting += target.FalseEasting : Northing += target.FalseNorthing
        Else
            Dim e, n As Double
            TransverseMercator(target.Datum, target.CentralMeridian, target.LatitudeOfOrigin, target.ScaleFactor, lat, lon, e, n)
            Easting = e + target.FalseEasting : Northing = n + target.FalseNorthing
        End If
    End Sub

    ' Meridian arc length from the equator.
    Private Shared Function Arc(a As Double, e2 As Double, p As Double) As Double
        Dim e4 = e2 * e2, e6 = e4 * e2
        Return a * ((1 - e2 / 4 - 3 * e4 / 64 - 5 * e6 / 256) * p - (3 * e2 / 8 + 3 * e4 / 32 + 45 * e6 / 1024) * Math.Sin(2 * p) +
                    (15 * e4 / 256 + 45 * e6 / 1024) * Math.Sin(4 * p) - 35 * e6 / 3072 * Math.Sin(6 * p))
    End Function

    Private Shared Sub TransverseMercator(d As GpsDatumParameters, lon0 As Double, lat0 As Double, k0 As Double,
                                          lat As Double, lon As Double, ByRef easting As Double, ByRef northing As Double)
        Dim a = d.SemiMajorAxis, e2 = d.E2, ep2 = e2 / (1 - e2)
        Dim p = lat * Math.PI / 180
        Dim n = a / Math.Sqrt(1 - e2 * Math.Sin(p) ^ 2)
        Dim t = Math.Tan(p) ^ 2, c = ep2 * Math.Cos(p) ^ 2
        Dim aa = (lon - lon0) * Math.PI / 180 * Math.Cos(p)
        easting = k0 * n * (aa + (1 - t + c) * aa ^ 3 / 6 + (5 - 18 * t + t * t + 72 * c - 58 * ep2) * aa ^ 5 / 120)
        northing = k0 * (Arc(a, e2, p) - Arc(a, e2, lat0 * Math.PI / 180) + n * Math.Tan(p) * (aa ^ 2 / 2 + (5 - t + 9 * c + 4 * c * c) * aa ^ 4 / 24 +
                   (61 - 58 * t + t * t + 600 * c - 330 * ep2) * aa ^ 6 / 720))
    End Sub

    Private Sub PolarStereographicSouth(d As GpsDatumParameters, latTs As Double, lon0 As Double, lat As Double, lon As Double)
        Dim e = Math.Sqrt(d.E2)
        Dim tf = Function(q As Double) Math.Tan(Math.PI / 4 - q / 2) / ((1 - e * Math.Sin(q)) / (1 + e * Math.Sin(q))) ^ (e / 2)
        Dim pc = -latTs * Math.PI / 180, p = -lat * Math.PI / 180
        Dim mc = Math.Cos(pc) / Math.Sqrt(1 - d.E2 * Math.Sin(pc) ^ 2)
        Dim rho = d.SemiMajorAxis * mc * tf(p) / tf(pc)
        Dim l = (lon - lon0) * Math.PI / 180
        Easting = rho * Math.Sin(l)
        Northing = rho * Math.Cos(l)
    End Sub
End Class

<ProgId("GpsToolkit.GpsUtilities")>
Public Class GpsUtilities
    ''' <summary>Held as given; this stand-in has no registration of its own.</summary>
    Public Property RegistrationCode As String = ""

    ''' <summary>Great-circle distance in metres between two latitude/longitude points (degrees).</summary>
    Public Function CalculateDistance(lat1 As Double, lon1 As Double, lat2 As Double, lon2 As Double) As Double
        Dim r = Math.PI / 180
        Dim h = Math.Sin((lat2 - lat1) * r / 2) ^ 2 + Math.Cos(lat1 * r) * Math.Cos(lat2 * r) * Math.Sin((lon2 - lon1) * r / 2) ^ 2
        Return 2 * 6371008.8 * Math.Asin(Math.Min(1, Math.Sqrt(h)))
    End Function
End Class
