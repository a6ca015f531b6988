' Greys out the Close command on a form's window menu through two user32 calls.
Namespace App
Module FormMenuHelper

    Private Const SC_CLOSE As Integer = 61536
    Private Const MF_BYCOMMAND As Integer = 0
    Private Const MF_GRAYED As Integer = 1
    Private Const MF_ENABLED As Integer = 0

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal bRevert As Integer) As Integer
    Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As Integer, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer

    Public Sub SetCloseButtonEnabled(ByVal frm As System.Windows.Forms.Form)
        ' GetSystemMenu with bRevert 0 returns the form's current window menu. EnableMenuItem
        ' returns the item's previous state, 0 or 1 here, or -1 when that menu has no SC_CLOSE
        ' item, and -1 throws.
        Select Case EnableMenuItem(GetSystemMenu(frm.Handle.ToInt32(), 0), SC_CLOSE, MF_BYCOMMAND Or MF_GRAYED)
            Case 0
            Case 1
            Case -1
                Throw New Exception(StringTable.DecodeString(16138))
        End Select
    End Sub

End Module
End Namespace
