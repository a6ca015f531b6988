Imports VB = Microsoft.VisualBasic
Public Class EncriptX

    Private Sub EncriptX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Function encrypt(ByVal Password As String, ByRef stringdata As String, ByVal forward As Boolean) As Boolean
        ' **    Routine that will encrypt or decrypt data strings based on a
        ' **    user specified password. Encrypted data has no resemblance
        ' **    to the original data, while decryption recreates the original
        ' **    data exactly as it was before the encryption took place.

        '   Usage:
        '                  encrypt("password", sData, True)
        '                  - To encrypt the string assign to sData using the user
        '                  specified password and return the result in sData.
        '                  encrypt("password", sData, False)
        '                  - To decrypt the string assign to sData using the user
        '                  specified password and return the result in sData.

        ' Declare all our local variables.
        Dim t As Single
        Dim sa As String, sb As String, sc As String
        Dim se As String, lpw As Int64, lPas As Int64, i As Int64
        Dim iEncrRj As Int64
        Dim JumpChar As Integer = 256
        Dim Range As Long
        Dim LargestAmount As Integer = 200
        On Error GoTo EncrErr
        encrypt = False
        sb = ""
        ' Password is converted to a number by adding all the characters
        ' in the password together.
        For i = 1 To Len(Password)
            sa = ""
            sa = Mid(Password, i, 1)
            lpw = lpw + Asc(sa)
        Next i
        t = VB.Rnd(-lpw)
        ' The password number is used to create a "seed" number for our
        ' random number series. Doing this ensures a repeatable set of
        ' random numbers, meaning the same "random" numbers can be regenerated
        ' when the data string is to be decrypted.
        Randomize(lpw)
        ' If we are encrypting the data then we need to insert the password
        ' at the start of the data.
        If forward = True Then
            sc = Password & stringdata
        Else
            sc = stringdata
        End If
        ' Start the main encryption/decryption routine.
        ' If we are decrypting the data, then check a trap to ensure the
        ' password given is correct.
        If Not forward Then
            se = ""
            For i = 1 To Len(Password)
                ' This is a crucial step. Here we compute the next random number,
                ' and we take psuedo-random jumps through the ascii values.
                ' This is how we encrypt the data, but because we are always using
                ' the same seed number, our random number set will allways be the
                ' same, to enable us to decrypt the data.
                iEncrRj = VB.Rnd() * LargestAmount
                sa = Mid(sc, i, 1)
                ' take the ascii value to decrypt and do a jump on it
                lPas = Asc(sa)
                lPas = lPas - iEncrRj
                If lPas < 0 Then
                    lPas = lPas + JumpChar
                End If
                If lPas > JumpChar Then
                    lPas = lPas - JumpChar
                End If
                ' Now convert the new ascii value back to its character.
                sa = Chr(lPas)
                se = se & sa
            Next i
            ' Compare the password with our new resultant string. If doesn't match
            ' then the data has not been decrypted.
            If StrComp(Password, se, 1) <> 0 Then
                Exit Function
            End If
        End If
        se = ""
        ' This is just our main loop. We start the looping position,
        ' based if we are encrypting or decrypting. When we are encrypting
        ' we begin with the first character, so the password is encrypted too.

        ' If decrypting we need to start with the second set of characters
        ' because the first set will be those of the password.
        If forward Then
            Range = 1
        Else
            Range = Len(Password) + 1
        End If
        For i = Range To Len(sc)
            iEncrRj = VB.Rnd() * LargestAmount
            ' Like the previous routine, here we take jumps through all
            ' the ascii values in the string.
            sa = Mid(sc, i, 1)
            lPas = Asc(sa)
            ' Encrypt or decrypt based on user choice.

            If forward = True Then
                lPas = lPas + iEncrRj
            Else
                lPas = lPas - iEncrRj
            End If
            ' Bounds check.
            If (lPas < 0) Then
                lPas = lPas + JumpChar
            End If
            If lPas >= JumpChar Then
                lPas = lPas - JumpChar
            End If
            ' Convert the result to it's character value and append to our
            ' resulting string.
            sa = Chr(lPas)
            se = se & sa
        Next i
        ' Return the result to the user.

        stringdata = se
        encrypt = True
        Exit Function
EncrErr:
        encrypt = False
        Exit Function
    End Function
End Class
