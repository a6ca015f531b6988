' Copies bytes from the file named in App.Globals.Text71 into Bytes03, Bytes04 and Bytes05, which
' must already be sized. It reads every fourth byte from position 25, and each array starts one
' byte further on than the one before. Any runtime error shows a message box and closes the file.
Option Strict Off
Option Explicit On

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Public Sub ReadGoogPalette()
        ' This program will extract into an array,a valid
        ' palette set ( R,G,B values) from any bitmap
        ' image.

        Const celllen As Short = 25 ' record pointer in 4 bytes with divisor at 25
        Dim i As Integer
        Dim tbyte As Byte
        Dim j As Short = 0
        On Error GoTo err_Renamed
        j = 0
        Dim hndle As Integer = FreeFile()
        ' When Text71 is empty, the file is not opened and all three arrays keep their old
        ' contents.
        If App.Globals.Text71 <> "" Then
            FileOpen(hndle, App.Globals.Text71, OpenMode.Binary)

            ' FileGet positions are 1-based, so Bytes03(0) gets byte 25 and Bytes03(1) gets byte
            ' 29. Min ends the loop at the file's length or at index UBound, whichever comes
            ' first.
            For i = celllen To System.Math.Min(LOF(hndle), celllen + 4 * UBound(App.Globals.Bytes03)) Step 4
                FileGet(hndle, tbyte, i)
                App.Globals.Bytes03(j) = tbyte
                j = j + 1
            Next

            ' j is reset so that each array fills from index 0.
            j = 0
            For i = celllen + 1 To System.Math.Min(LOF(hndle), celllen + 1 + 4 * UBound(App.Globals.Bytes04)) Step 4
                FileGet(hndle, tbyte, i)
                App.Globals.Bytes04(j) = tbyte
                j = j + 1
            Next

            j = 0
            For i = celllen + 2 To System.Math.Min(LOF(hndle), celllen + 2 + 4 * UBound(App.Globals.Bytes05)) Step 4
                FileGet(hndle, tbyte, i)
                App.Globals.Bytes05(j) = tbyte
                j = j + 1
            Next
            FileClose(hndle)
        End If
        ' Exit Sub stops a normal run from falling into the error handler below.
        Exit Sub

err_Renamed:
        MsgBox("Rgbval " & Err.Number & " " & Err.Description)
        FileClose(hndle)
    End Sub

    Private Sub HandleFormEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.HandleDestroyed
    End Sub
End Class
End Namespace
