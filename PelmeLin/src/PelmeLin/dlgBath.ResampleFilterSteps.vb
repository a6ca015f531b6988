' Turns one parameter span of the current macro line into App.RunFlags values, then either
' describes the step or carries it out. Each method copies the characters of _currentLine that lie
' after _startIndex and before the first occurrence of a decoded delimiter. It splits that text on
' commas and stores the first three fields in App.RunFlags. When _listMode is True it adds
' readable lines to lstMacro2. Otherwise it sets FunctionLabel and calls the routine on another
' form. Both methods rely on the caller having set _currentLine and _startIndex first.
Namespace PelmeLin
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form

    Private Sub FillMacroList()
        Dim str As String = Nothing
        Dim ch As Char
        Dim n As Short
        ' If the delimiter is missing, IndexOf returns -1 and the loop below copies nothing. str
        ' then stays Nothing, so the Split call fails. A Short counter also limits the indices to
        ' 32767.
        _endIndex = _currentLine.IndexOf(App.StringTable.DecodeString(17291))
        For n = _startIndex + 1 To _endIndex - 1
            ch = _currentLine.Substring(n, 1)
            str = str & ch
        Next
        ' At least three comma fields are required; fewer makes s(1) or s(2) throw. Extra fields
        ' are ignored.
        Dim separator() As Char = {","c}
        Dim s() As String
        s = str.Split(separator)
        ' Val reads only a leading number, and text that is not numeric gives 0. For example,
        ' "2,1,5" gives Category 2, Subtype 1 and Extra 5.
        App.RunFlags.Category = Val(s(0))
        App.RunFlags.Subtype = Val(s(1))
        App.RunFlags.Extra = Val(s(2))
        ' Each text is found by setting StatusText, calling Show2 and then reading Value2, so
        ' these three steps must stay in that order. The Category checks and the Subtype checks
        ' are independent. With "2,1,5" two items are added: the Category 2 text, then the Subtype
        ' 1 text followed by a separator and 5. A Category outside 0 to 3 adds nothing for the
        ' category.
        If _listMode = True Then
            If App.RunFlags.Category = 0 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(17706)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                Dim index As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage)

            End If
            If App.RunFlags.Category = 1 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(17721)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                Dim index As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage)

            End If
            If App.RunFlags.Category = 2 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(17736)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                Dim index As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage)

            End If
            If App.RunFlags.Category = 3 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(17751)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                Dim index As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage)

            End If
            ' Only Subtype lines append Extra; a Subtype other than 0 or 1 adds no line.
            If App.RunFlags.Subtype = 0 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(17766)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                Dim index As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.RunFlags.Extra)

            End If
            If App.RunFlags.Subtype = 1 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(17781)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                Dim index As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.RunFlags.Extra)

            End If
        End If
        ' Outside list mode, only a fixed label is set and the work is passed to Resampling.ResR;
        ' the parsed RunFlags values are already stored for it.
        If _listMode = False Then
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17796)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            FunctionLabel.Text = App.StatusMessages.PreviousMessage
            My.Forms.Resampling.ResR()
        End If
    End Sub
    ''' <summary>
    ''' Uses the same span extraction and split as FillMacroList, with the same failures on a
    ''' missing delimiter or fewer than three fields. The fields are assigned as they are, without
    ''' Val.
    ''' </summary>
    Private Sub FillMacroDetails()
        Dim str As String = Nothing
        Dim ch As Char
        Dim n As Short
        _endIndex = _currentLine.IndexOf(App.StringTable.DecodeString(17291))
        For n = _startIndex + 1 To _endIndex - 1
            ch = _currentLine.Substring(n, 1)
            str = str & ch
        Next
        Dim separator() As Char = {","c}
        Dim s() As String
        s = str.Split(separator)
        App.RunFlags.Style = s(0)
        App.RunFlags.Width2 = s(1)
        App.RunFlags.Height2 = s(2)
        ' All six texts are looked up before any item is added, because every format line below
        ' uses Amount, Unit and Suffix. Style then picks which of the first three texts starts the
        ' line.
        If _listMode = True Then
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17811)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17826)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17841)
            App.StatusMessages.Show2()
            App.StatusMessages.Code = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17856)
            App.StatusMessages.Show2()
            App.StatusMessages.Amount = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17871)
            App.StatusMessages.Show2()
            App.StatusMessages.Unit = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17886)
            App.StatusMessages.Show2()
            App.StatusMessages.Suffix = App.StatusMessages.Value2
            ' Builds one line: the chosen prefix and a separator, then Amount, a joiner, Width2
            ' and Suffix, then another joiner, then Unit, a joiner, Height2 and Suffix. A Style
            ' other than 0, 1 or 2 adds nothing.
            If App.RunFlags.Style = 0 Then lstMacro2.Items.Add(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.StatusMessages.Amount & App.StringTable.DecodeString(17901) & App.RunFlags.Width2 & App.StatusMessages.Suffix & App.StringTable.DecodeString(17908) & App.StatusMessages.Unit & App.StringTable.DecodeString(17901) & App.RunFlags.Height2 & App.StatusMessages.Suffix)
            If App.RunFlags.Style = 1 Then lstMacro2.Items.Add(App.StatusMessages.LastMessage & App.StringTable.DecodeString(3773) & App.StatusMessages.Amount & App.StringTable.DecodeString(17901) & App.RunFlags.Width2 & App.StatusMessages.Suffix & App.StringTable.DecodeString(17908) & App.StatusMessages.Unit & App.StringTable.DecodeString(17901) & App.RunFlags.Height2 & App.StatusMessages.Suffix)
            If App.RunFlags.Style = 2 Then lstMacro2.Items.Add(App.StatusMessages.Code & App.StringTable.DecodeString(3773) & App.StatusMessages.Amount & App.StringTable.DecodeString(17901) & App.RunFlags.Width2 & App.StatusMessages.Suffix & App.StringTable.DecodeString(17908) & App.StatusMessages.Unit & App.StringTable.DecodeString(17901) & App.RunFlags.Height2 & App.StatusMessages.Suffix)
            ' This Return ends list mode here, so the block below runs only when _listMode is
            ' False.
            Return
        End If
        If _listMode = False Then
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17913)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            FunctionLabel.Text = App.StatusMessages.PreviousMessage
            ' The label is set before dlgFilters.FMacro runs, so it shows while the filter step
            ' runs.
            My.Forms.dlgFilters.FMacro()
        End If
    End Sub

End Class
End Namespace
