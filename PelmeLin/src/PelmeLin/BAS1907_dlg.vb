' Lets the user pick an encoder file, scans it for direction markers, and only then lets them pick
' a GSF file, which is loaded if it belongs to the same object. Choosing the encoder file takes
' EncID from its name and runs AnalyzeFile. AnalyzeFile fills Ints03 with a marker code per step,
' and Factors08/Factors09 with a reading and a running depth for each pass in the direction chosen
' by rbForw or rbBack. The GSF button is enabled only after at least 100 such passes. A GSF file
' is accepted when its ID field contains EncID, after which shared flags and paths are set and
' BinaryDataLoader.LoadSampleFile runs.
Imports App
Namespace PelmeLin
Public Class BAS1907_dlg
    Dim pathGSF As String
    Dim pathEnc As String
    ''' <summary>
    ''' Text between the first "B" in the encoder file name and ".Enc"; the GSF ID field must
    ''' contain it.
    ''' </summary>
    Dim EncID As String
    ''' <summary>
    ''' Records appended to Factors08 and Factors09; reset at the start of each analysis.
    ''' </summary>
    Dim countergsf As Long = 0
    ''' <summary>
    ''' Markers matching the selected direction; checked against the 100-pass threshold.
    ''' </summary>
    Dim intNum As Long


    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub btnSelGSF_Click(sender As Object, e As EventArgs) Handles btnSelGSF.Click
        If rbForw.Checked = True Then
            Flag42 = True
        End If
        If rbBack.Checked = True Then
            Flag42 = False
        End If


        OP_GSF.FileName = ""
        pathGSF = ""

        Dim buffer As String
        Dim num As Long
        If OP_GSF.ShowDialog = Windows.Forms.DialogResult.OK Then
            pathGSF = OP_GSF.FileName

            Dim FN As Integer = FreeFile()
            ' FileGet positions are 1-based, so position 101 reads bytes 101 to 112.
            FileOpen(FN, pathGSF, OpenMode.Binary, OpenAccess.Read)
            buffer = Space(12)
            FileGet(FN, buffer, 101, False)
            Text87 = buffer
            buffer = Space(10)

            FileGet(FN, buffer, 121, False)
            ' Null padding is stripped before the ID comparison, while the label shows the
            ' unstripped buffer.
            Text88 = buffer.Replace(Chr(0), "")
            _lblID.Text = buffer
            FileGet(FN, num, 1049)

            FileClose(FN)
            Try
                ' A substring test, so an EncID of "12" also matches an ID of "1234"; an empty ID
                ' is always rejected.
                If Text88 <> "" And Text88.Contains(EncID) Then


                    If rbBack.Checked = True Then Flag42 = False
                    If rbForw.Checked = True Then Flag42 = True

                    ' Close does not end the handler, so the assignments and the load below still
                    ' run.
                    Call Me.Close()

                    OpenedFilePath = pathGSF
                    InputFilePath = pathGSF
                    Text11 = My.Computer.FileSystem.GetParentPath(InputFilePath)
                    Flag07 = True
                    Flag08 = False
                    Flag09 = False
                    Flag10 = False
                    Flag11 = False
                    Flag12 = False
                    Flag13 = False
                    Flag14 = False
                    Flag15 = False
                    Flag16 = False
                    SourceFormatCode = 0

                    AppState.IsLoaded = False
                    Flag40 = True

                    BinaryDataLoader.LoadSampleFile()
                    Call Me.Close()

                Else


                    ' Re-enabling the direction buttons lets the user change direction and pick
                    ' another file.
                    Dim result As System.Windows.Forms.DialogResult = MessageBox.Show("Неверный Файл для объекта")
                    rbBack.Enabled = True
                    rbForw.Enabled = True
                End If
            Catch ex As Exception
                Dim result1 As System.Windows.Forms.DialogResult = MessageBox.Show("Неверный Файл для объекта")
                rbBack.Enabled = True
                rbForw.Enabled = True
            End Try


        End If
    End Sub

    Private Sub OP_GSF_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OP_GSF.FileOk

    End Sub

    Private Sub selEncFile_Click(sender As Object, e As EventArgs) Handles selEncFile.Click
        OP_Enc.FileName = ""
        pathEnc = ""

        If OP_Enc.ShowDialog = Windows.Forms.DialogResult.OK Then
            pathEnc = OP_Enc.FileName
            Dim Namen As String
            Namen = My.Computer.FileSystem.GetName(OP_Enc.FileName)
            Dim SecondP As String
            SecondP = Namen.Replace(".Enc", "")
            Dim first As Integer
            Dim Last As Integer
            Dim Starti As Object
            ' For "XB123.Enc", "B" is at index 1, so first is 2, SecondP is "XB123", length is 3,
            ' and EncID is "123".
            Starti = Namen.IndexOf("B")
            If Starti > -1 Then
                first = Starti + 1
                Last = Namen.IndexOf(".")

                Dim length As Integer = SecondP.Length - first
                EncID = Namen.Substring(first, length)
                rbBack.Enabled = False
                rbForw.Enabled = False
                btnSelGSF.Enabled = False
                AnalyzeFile()
            End If

        End If
    End Sub
    Private Sub AnalyzeFile()
        Dim FN As Integer = FreeFile()

        Dim lengthScanerData As Long = 0
        Dim buff1(5) As Byte
        Dim buff2(3) As Byte
        Dim depth As Single = 0

        Dim upped As Long = 0

        Dim maxByte As Long
        Dim CountMarkers As Object

        intNum = 0
        countergsf = 0

        FileOpen(FN, pathEnc, OpenMode.Binary, OpenAccess.Read)
        ' maxByte is the last 0-based index, so files of 100 bytes or fewer are rejected.
        maxByte = LOF(FN) - 1
        If maxByte < 100 Then
            Dim result As MsgBoxResult
            result = MsgBox("Incorrect file. File is too short.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Error")
            FileClose(FN)
            btnSelGSF.Enabled = False
        Else
            Factor32 = 8.13
            CountMarkers = 2
            Dim buff(maxByte) As Byte
            FileGet(FN, buff, 1)
            ' Either marker kind starts the scan, whatever the direction. Adding 1 turns the
            ' 0-based array index into the 1-based file position used by FileGet.
            For i As Long = 0 To maxByte - 6
                If buff(i) = 15 And buff(i + 1) = 15 Then
                    upped = i + 1
                    Exit For
                End If
                If buff(i) = 240 And buff(i + 1) = 240 Then
                    upped = i + 1
                    Exit For
                End If
            Next
            If upped = 0 Then
                MsgBox("Incorrect data in file.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Error")
                FileClose(FN)
            Else
                Array.Clear(buff, 0, buff.Length)   'clear 1-byte array
                If upped <> 0 Then
                    ' Each step reads 6 bytes: a 2-byte marker, then a 4-byte big-endian value.
                    For i As Long = upped To maxByte - 6
                        Dim buffen As Boolean = False

                        FileGet(FN, buff1, i)
                        ' Code 2 means no marker, 1 a forward hit and 0 a backward hit.
                        CountMarkers = 2
                        ' Depth changes for both marker kinds, whatever the direction. With
                        ' Factor32 at 8.13, the sequence F0F0, F0F0, 0F0F leaves depth at 8.13.
                        If buff1(0) = 240 And buff1(1) = 240 Then
                            depth += Factor32
                        End If
                        If rbForw.Checked = True Then
                            If buff1(0) = 240 And buff1(1) = 240 Then
                                buffen = True
                                intNum = intNum + 1
                                CountMarkers = 1
                            End If
                        End If
                        If buff1(0) = 15 And buff1(1) = 15 Then
                            depth -= Factor32
                        End If
                        If rbBack.Checked = True Then
                            If buff1(0) = 15 And buff1(1) = 15 Then
                                buffen = True
                                intNum = intNum + 1
                                CountMarkers = 0
                            End If
                        End If

                        ' There is one entry per loop step, so a record that was skipped over gets
                        ' a single entry.
                        ReDim Preserve Ints03(lengthScanerData)
                        Ints03(lengthScanerData) = CountMarkers
                        lengthScanerData += 1
                        If buffen Then
                            ' Bytes 00 00 04 D2 give 1234, which becomes 1.234 and is stored as
                            ' 1.23.
                            Array.Copy(buff1, 2, buff2, 0, 4)
                            Array.Reverse(buff2)
                            Dim depth4 As UInt32 = BitConverter.ToUInt32(buff2, 0)
                            Dim Cdepth As Single = depth4 / 1000
                            ReDim Preserve Factors08(countergsf)
                            Factors08(countergsf) = Math.Round(Cdepth, 2)
                            ReDim Preserve Factors09(countergsf)
                            ' Stores the running depth including this marker's own step.
                            Factors09(countergsf) = depth
                            countergsf += 1
                            ' Together with the loop's own increment, this moves 6 bytes ahead,
                            ' past the whole record.
                            i += 5
                        End If

                    Next
                End If

                ' Called without arguments, FileClose closes every file opened with FileOpen.
                FileClose()
                If intNum < 100 Then
                    Dim result As MsgBoxResult
                    result = MsgBox("В выбранном файле мало проходов.", MsgBoxStyle.OkOnly)
                    rbBack.Enabled = True
                    rbForw.Enabled = True
                    btnSelGSF.Enabled = False
                End If
                ' The GSF file can only be chosen once the encoder file has enough passes.
                If intNum >= 100 Then btnSelGSF.Enabled = True



            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts with the GSF button disabled until an encoder file passes analysis.
    ''' </summary>
    Private Sub BAS1907_dlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rbBack.Enabled = True
        rbForw.Enabled = True
        btnSelGSF.Enabled = False
    End Sub

    Private Sub rbForw_CheckedChanged(sender As Object, e As EventArgs) Handles rbForw.CheckedChanged

    End Sub
End Class
End Namespace
