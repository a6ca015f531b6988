Namespace App
''' <summary>
''' The trial check MDIParent1.OpenfileNow consults before a file opens (only when Short01 is 4 or
''' more). This program holds no trial key or licence store, so the trial is never found cleared:
''' IsOpenFile always answers that the check applies (nonzero), and the dongle test that follows
''' (Checks.RunKeyedTest) decides. It makes no key and lets nothing pass.
''' </summary>
Friend Module TrialChecker

    Public Function IsOpenFile() As Integer
        Return -1
    End Function

End Module
End Namespace
