Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper

''' <summary>
''' The jobs that rest on the stand-ins for outside code: settings kept in INI files (App.IniFile,
''' kernel32 stand-in), the spectrum and the FFT filter (App.EoFFTNative, eofft stand-in) and the
''' KMZ archive (ZipHelper on SharpZipLib). The native stand-ins are reached through PelmeLin.exe's
''' dllmaps, as the program reaches them.
''' </summary>
Public Class StubsTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "pelmelin-stubs-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_folder, True)
    End Sub

    <Fact>
    Public Sub IniValueIsWrittenAndReadBack()
        Dim file = Path.Combine(_folder, "PelmeLin.ini")
        Assert.True(App.IniFile.WriteIniString("Settings", "Language", "de", file))
        App.IniFile.WriteIniString("Settings", "Units", "m", file)
        App.IniFile.WriteIniString("Settings", "Language", "en", file)
        Assert.Equal("en", App.IniFile.ReadIniString("Settings", "Language", "", file))
        Assert.Equal("m", App.IniFile.ReadIniString("Settings", "Units", "", file))
        Assert.Equal("", App.IniFile.ReadIniString("Settings", "Missing", "", file))
    End Sub

    ''' <summary>The spectrum reads twice each bin's magnitude as the amplitude of that frequency.</summary>
    <Fact>
    Public Sub FftOfACosineGivesItsAmplitudeAtItsBin()
        Dim re(8) As Single, im(8) As Single
        For i = 0 To 7
            re(i + 1) = CSng(3 * Math.Cos(2 * Math.PI * 2 * i / 8))
        Next
        Dim pre, post As Double, length As Integer
        Dim handle = App.EoFFTNative.Initialize(2, 8, 1, 0, 0, 1, 130, pre, post, length)
        App.EoFFTNative.EoFFT(handle, re(1), im(1))
        App.EoFFTNative.EoFFTClose(handle)
        Assert.Equal(8, length)
        Assert.Equal(3.0, Math.Sqrt(re(3) ^ 2 + im(3) ^ 2) * 2, 4)
        Assert.Equal(0.0, Math.Sqrt(re(2) ^ 2 + im(2) ^ 2), 4)
    End Sub

    ''' <summary>The FFT filter (dlgFilters) transforms forward, then back, and expects its samples again.</summary>
    <Fact>
    Public Sub ForwardThenInverseFftGivesTheSamplesBack()
        Dim samples = {1.0F, -2.0F, 0.5F, 4.0F, 0.0F, 3.0F}
        Dim re(6) As Single, im(6) As Single
        Array.Copy(samples, 0, re, 1, 6)
        Dim pre, post As Double, length As Integer
        Dim forward = App.EoFFTNative.Initialize(2, 6, 1, 0, 0, 1, 130, pre, post, length)
        App.EoFFTNative.EoFFT(forward, re(1), im(1))
        Dim inverse = App.EoFFTNative.Initialize(2, 6, -1, 0, 0, 10, 130, 0, 0, length)
        App.EoFFTNative.EoFFT(inverse, re(1), im(1))
        App.EoFFTNative.EoFFTClose(forward)
        App.EoFFTNative.EoFFTClose(inverse)
        For i = 0 To 5
            Assert.Equal(samples(i), re(i + 1), 4)
        Next
    End Sub

    ''' <summary>A KMZ is the folder's KML and images zipped by ZipHelper (the mask is the job's own, hidden).</summary>
    <Fact>
    Public Sub KmzHoldsTheFolderFilesWithTheirContent()
        Dim source = Path.Combine(_folder, "kmz")
        Directory.CreateDirectory(Path.Combine(source, "files"))
        File.WriteAllText(Path.Combine(source, "doc.kml"), "<kml/>")
        File.WriteAllText(Path.Combine(source, "files", "track.kml"), "<kml>track</kml>")
        Dim archive = Path.Combine(_folder, "profile.kmz")

        Assert.True(New ZipHelper().AddFilesToZip(archive, source, "*.kml", True, ""))

        Using zip As New ZipFile(archive)
            Assert.True(zip.TestArchive(True))
            Dim names = zip.Cast(Of ZipEntry)().Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray()
            Assert.Equal({"doc.kml", "files/track.kml"}, names)
            Using reader As New StreamReader(zip.GetInputStream(zip.GetEntry("files/track.kml")))
                Assert.Equal("<kml>track</kml>", reader.ReadToEnd())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ZipHelperKeepsTheEntriesOfAnExistingArchive()
        Dim source = Path.Combine(_folder, "more")
        Directory.CreateDirectory(source)
        Dim archive = Path.Combine(_folder, "profile.kmz")
        File.WriteAllText(Path.Combine(source, "a.kml"), "first")
        Assert.True(New ZipHelper().AddFilesToZip(archive, source, "*.kml", False, ""))
        File.Delete(Path.Combine(source, "a.kml"))
        File.WriteAllText(Path.Combine(source, "b.kml"), "second")

        Assert.True(New ZipHelper().AddFilesToZip(archive, source, "*.kml", False, ""))

        Using zip As New ZipFile(archive)
            Assert.Equal(2L, zip.Count)
            Assert.NotNull(zip.GetEntry("a.kml"))
        End Using
    End Sub

    <Fact>
    Public Sub ZipHelperAnswersFalseForAMissingFolder()
        Assert.False(New ZipHelper().AddFilesToZip(Path.Combine(_folder, "profile.kmz"), Path.Combine(_folder, "none"), "*.kml", True, ""))
    End Sub
End Class
