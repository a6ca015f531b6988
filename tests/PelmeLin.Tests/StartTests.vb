Imports System.IO

''' <summary>
''' What the program meets at its start: the settings file it ships with, and the licence check,
''' which refuses without a dongle.
''' </summary>
Public Class StartTests
    Inherits FolderTest

    <Fact>
    Public Sub RunKeyedTestRefusesWithTheNoDongleAnswer()
        Dim boxes As New MessageBoxCloser()
        Assert.Equal(401, App.Checks.RunKeyedTest())
        ' The dongle's own message for 401, not the crypt routine's overflow.
        Assert.Contains(App.StringTable.DecodeString(8953), boxes.Texts.Single())
    End Sub
End Class
