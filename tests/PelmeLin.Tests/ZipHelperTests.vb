Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper

''' <summary>
''' The archive writer of the KMZ exports (ZipHelper, on SharpZipLib): the branches besides the new
''' archive that MainFormTests' KMZ export takes.
''' </summary>
Public Class ZipHelperTests
    Inherits FolderTest

    <Fact>
    Public Sub ZipHelperKeepsTheEntriesOfAnExistingArchive()
        ' The first call finds only a.kml and writes a new archive. The file is then deleted and
        ' b.kml added, so the second call sees only b.kml and must add it to the existing archive.
        Dim source = Path.Combine(_folder, "more")
        Directory.CreateDirectory(source)
        Dim archive = Path.Combine(_folder, "profile.kmz")
        File.WriteAllText(Path.Combine(source, "a.kml"), "first")
        Assert.True(New ZipHelper().AddFilesToZip(archive, source, "*.kml", False, ""))
        File.Delete(Path.Combine(source, "a.kml"))
        File.WriteAllText(Path.Combine(source, "b.kml"), "second")

        Assert.True(New ZipHelper().AddFilesToZip(archive, source, "*.kml", False, ""))

        Using zip As New ZipFile(archive)
            ' There are two entries because a.kml, now gone from the folder, survives from the
            ' first call alongside b.kml.
            Assert.Equal(2L, zip.Count)
            Assert.NotNull(zip.GetEntry("a.kml"))
        End Using
    End Sub

    <Fact>
    Public Sub ZipHelperAnswersFalseForAMissingFolder()
        ' The folder "none" is never created under _folder, so this call covers the missing-source
        ' branch.
        Assert.False(New ZipHelper().AddFilesToZip(Path.Combine(_folder, "profile.kmz"), Path.Combine(_folder, "none"), "*.kml", True, ""))
    End Sub
End Class
