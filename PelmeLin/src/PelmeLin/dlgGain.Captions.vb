' Fills dlgGain's captions and its function list at run time. Each text comes from one round trip
' through App.StatusMessages: a key, decoded from App.StringTable or taken from a control's Tag,
' goes into StatusText, Show2 is called, and Value2 is read back. StatusText and Value2 are
' shared, so each result must be read before the next key overwrites it.
Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form


    Private Sub LoadCaptionsAndItems()
        Label5.Text = ""
        App.StatusMessages.StatusText = App.StringTable.DecodeString(18070)
        App.StatusMessages.Show2()
        ' Label5 is built from two lookups: this first result replaces the cleared text, and the
        ' next lookup is appended to it.
        Label5.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(18085)
        App.StatusMessages.Show2()
        ' The result is Label5 = first value, decoded text, second value, decoded text.
        Label5.Text = Label5.Text & App.StringTable.DecodeString(16334) & App.StatusMessages.Value2 & App.StringTable.DecodeString(65483)

        ' Each control carries its own lookup key in Tag, so its caption follows whatever key the
        ' Tag holds.
        App.StatusMessages.StatusText = CStr(GroupBox2.Tag)
        App.StatusMessages.Show2()
        GroupBox2.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Label3.Tag)
        App.StatusMessages.Show2()
        Label3.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Label4.Tag)
        App.StatusMessages.Show2()
        Label4.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(GroupBox3.Tag)
        App.StatusMessages.Show2()
        GroupBox3.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Label6.Tag)
        App.StatusMessages.Show2()
        Label6.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Label8.Tag)
        App.StatusMessages.Show2()
        Label8.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Button5.Tag)
        App.StatusMessages.Show2()
        Button5.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Button2.Tag)
        App.StatusMessages.Show2()
        Button2.Text = App.StatusMessages.Value2

        App.StatusMessages.StatusText = CStr(Button1.Tag)
        App.StatusMessages.Show2()
        Button1.Text = App.StatusMessages.Value2

        ' These names must be fetched before cmbFunction is filled below, because the Add calls
        ' use the fields' values at that moment.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(17943)
        App.StatusMessages.Show2()
        _firstFunctionName = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(17958)
        App.StatusMessages.Show2()
        _dacFunctionName = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(17973)
        App.StatusMessages.Show2()
        _dacFunctionAltName = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(18003)
        App.StatusMessages.Show2()
        _secondFunctionName = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(17988)
        App.StatusMessages.Show2()
        _averageModeName = App.StatusMessages.Value2

        ' Clearing first stops repeated calls from stacking items. The first name is always added,
        ' so the list is never empty even when no branch below matches.
        cmbFunction.Items.Clear()
        Dim items As Int32 = cmbFunction.Items.Add(_firstFunctionName)

        ' Or evaluates every comparison. Any of these four Int01 values adds all four remaining
        ' names, while Int01 = 1 adds them without _averageModeName.
        If App.Globals.Int01 = 2 Or App.Globals.Int01 = 3 Or App.Globals.Int01 = 16 Or App.Globals.Int01 = -1 Then
            items = cmbFunction.Items.Add(_dacFunctionName)
            items = cmbFunction.Items.Add(_dacFunctionAltName)
            items = cmbFunction.Items.Add(_secondFunctionName)
            items = cmbFunction.Items.Add(_averageModeName)
        End If

        If App.Globals.Int01 = 1 Then
            items = cmbFunction.Items.Add(_dacFunctionName)
            items = cmbFunction.Items.Add(_dacFunctionAltName)
            items = cmbFunction.Items.Add(_secondFunctionName)
        End If

        ' Int01 = 32 adds nothing and only disables the combo, so its existing items stay in the
        ' list.
        If App.Globals.Int01 = 32 Then
            cmbFunction.Enabled = False
        End If

        ' This check is independent of Int01, so its names are added on top of any added above.
        ' For example, Int01 = 1 with Short01 = 2 gives 1 + 3 + 4 = 8 entries.
        If App.Globals.Short01 > 1 Then
            items = cmbFunction.Items.Add(_dacFunctionName)
            items = cmbFunction.Items.Add(_dacFunctionAltName)
            items = cmbFunction.Items.Add(_secondFunctionName)
            items = cmbFunction.Items.Add(_averageModeName)
        End If

        If App.Globals.Int01 = 0 Then
            items = cmbFunction.Items.Add(_dacFunctionName)
            items = cmbFunction.Items.Add(_dacFunctionAltName)
            items = cmbFunction.Items.Add(_secondFunctionName)
            items = cmbFunction.Items.Add(_averageModeName)
        End If

        ' These four results are stored in fields and are not read anywhere in this method.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(65488)
        App.StatusMessages.Show2()
        _extraTextOne = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(65503)
        App.StatusMessages.Show2()
        _extraTextTwo = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(65518)
        App.StatusMessages.Show2()
        _dataFilePath = App.StatusMessages.Value2

        App.StatusMessages.StatusText = App.StringTable.DecodeString(65533)
        App.StatusMessages.Show2()
        _extraTextFour = App.StatusMessages.Value2

    End Sub
End Class
End Namespace
