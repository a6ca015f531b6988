Public Class FFTX
    Public globalisign As Long
    Public m_Window_Welch As Boolean

    Private Function setisign2(ByVal isign As Long) As Long
        globalisign = isign
    End Function
    Public M_RegKey As Long
    Private registerok As Boolean
    Public Property RegKey() As Long
        Get
            RegKey = M_RegKey
        End Get

        Set(ByVal Value As Long)
            M_RegKey = Value
            SaveSetting("NCS3", "Ran2", "Number", CStr(M_RegKey))
        End Set
    End Property

    Private Sub FFTX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim reg As Long

        registerok = registercheck(DesignMode, reg)

    End Sub
    Private Function rfft(ByRef data() As Double, ByVal ntemp As Long, ByVal isign As Long) As Long

        Dim n As Long
        Dim theta, wi, wr, wpi, wpr, wtemp As Double
        Dim h1r, h1i, h2r, h2i As Double
        Dim c1 As Double
        Dim c2 As Double
        Dim i As Long
        Dim i1 As Long
        Dim i2 As Long
        Dim i3 As Long
        Dim i4 As Long
        Dim N2p1 As Long

        c1 = 0.5
        If (isign <> 0) Then
            globalisign = isign
        End If

        If (globalisign = 2) Then
            Call f1c(data, ntemp / 2, 1)

            Exit Function

        End If


        If (globalisign = -2) Then
            Call f1c(data, ntemp / 2, -1)
            Exit Function
        End If
        '   Real FFT (forward or backward) for n real points.
        '   The real data are packed into n/2 complex values.
        '   For forward transform (isign=1), f1c is called for a complex FFT of
        '   length n/2, then data is partially unpacked to give the result.
        '   For the backward transform (isign=-1), the quantities h1r, h1i, h2r and h2i
        '   are re-constructed and then f1c is called for an inverse complex FFT of
        '   length n/2.
        MsgBox("here")

        n = ntemp
        theta = Math.PI / (n / 2)
        MsgBox(theta)
        If (globalisign = 1) Then
            c2 = -0.5
            '   Complex FFT of length n/2.
            Call f1c(data, n / 2, 1)
        Else
            c2 = 0.5
            theta = -theta
        End If

        wtemp = Math.Sin(0.5 * theta)
        wpr = -2 * wtemp * wtemp
        wpi = Math.Sin(theta)
        wr = 1 + wpr
        wi = wpi
        N2p1 = n + 3

        For i = 2 To (n / 4)
            i4 = 1 + (i3 = N2p1 - (i2 = 1 + (i1 = i + i - 1)))
            h1r = c1 * (data(i1) + data(i3))
            h1i = c1 * (data(i2) - data(i4))
            h2r = -c2 * (data(i2) + data(i4))
            h2i = c2 * (data(i1) - data(i3))
            data(i1) = h1r + wr * h2r - wi * h2i
            data(i2) = h1i + wr * h2i + wi * h2r
            data(i3) = h1r - wr * h2r + wi * h2i
            data(i4) = -h1i + wr * h2i + wi * h2r

            wr = (wtemp = wr) * wpr - wi * wpi + wr
            wi = wi * wpr + wtemp * wpi + wi
        Next i

        If (globalisign = 1) Then
            data(1) = (h1r = data(1)) + data(2)
            data(2) = h1r - data(2)
        Else
            data(1) = c1 * ((h1r = data(1)) + data(2))
            data(2) = c1 * (h1r - data(2))
            Call f1c(data, n / 2, -1)

        End If
    End Function
    Private Function f1c(ByRef data1() As Double, ByVal nn As Long, ByVal isign As Long)
        Dim data(0 To 1) As Double

        ReDim data((nn * 2))
        Dim i As Long

        '    data1(0:2*nn-1) is a complex array of length nn stored as a real array of
        '    length 2*nn. It is replaced by its discrete Fourier transform if isign is 1,
        '    or by nn times its inverse discrete Fourier transform if isign is -1.
        '    nn must be an integer power of 2.
        Dim nn2, m, r As Long
        Dim j As Long
        Dim theta2, wtemp2 As Double
        Dim tempr, tempi As Double
        Dim wr2, wi2, wpr2, wpi2 As Double


        Dim n2 As Long              ' Number of real values (2 per complex data point)
        n2 = 2 * nn

        For i = 1 To n2                        ' Set up for serial loop
            data(i) = data1(i - 1)                   ' Save input array
        Next i

        '   Do Bit Reversal to rearrange data into their bit-reversed order.
        j = 1                          ' Initialize output array
        For i = 1 To n2 Step 2
            If (j > i) Then             ' If j>i then the j-th input element
                tempr = data(j)           '          goes to the i-th output element
                tempi = data(j + 1)       '          and the i-th input element to
                data(j) = data(i)         '          the j-th output element.
                data(j + 1) = data(i + 1) '          Otherwise, both are unchanged and
                data(i) = tempr           '          no switches are needed.
                data(i + 1) = tempi       '
            End If                      '
            m = nn                      '
            Do While ((m >= 2) And (j > m)) ' Bump output pointer.
                j = j - m                 '
                m = m / 2                 '
            Loop                        '
            j = j + m                   '
        Next i                         '
        ' End of Bit reversal


        ' Start the two decomposition loops. These loops do the direct FFT for the
        '   individual DFT's that make up the full DFT length n2.
        '   The outermost loop steps through the various DFT sizes r = 2, 4, 8, ...
        '   while r is less than n2. nn2 is the step to the next DFT of the same size.
        '   theta2 is the angular argument for the basis function at the current
        '   level. The actual trig values are then computed in the block from wtemp2
        '   to wi2. The next values of wi2 and wr2 are computed by a scalar rotation
        '   by theta2 in the block from wtemp2 to wi2.
        r = 2
        Do While (n2 > r)
            nn2 = 2 * r
            theta2 = 6.28318530717959 / (isign * r)
            wtemp2 = Math.Sin(0.5 * theta2)
            wpr2 = -2 * wtemp2 * wtemp2 'implements cos(theta) by a more accurate reconstruction
            wpi2 = Math.Sin(theta2)
            wr2 = 1
            wi2 = 0

            For m = 1 To r Step 2              ' Outer loop through the DFTs
                For i = m To n2 Step nn2       ' Inner loop through the DFT elements
                    j = i + r                 ' j points at 2nd DFT type member
                    ' Here is the rotation calculation
                    tempr = wr2 * data(j) - wi2 * data(j + 1)
                    tempi = wr2 * data(j + 1) + wi2 * data(j)
                    ' Here is the Danielson-Lanczos calculation
                    data(j) = data(i) - tempr
                    data(j + 1) = data(i + 1) - tempi
                    data(i) = data(i) + tempr
                    data(i + 1) = data(i + 1) + tempi
                Next i
                wtemp2 = wr2
                wr2 = wr2 * wpr2 - wi2 * wpi2 + wr2
                wi2 = wi2 * wpr2 + wtemp2 * wpi2 + wi2
            Next m
            r = nn2
        Loop

        For i = 1 To n2
            data1(i - 1) = data(i)
        Next i
    End Function

    Private Function FFT2(ByRef Data() As Double, ByVal number_of_data As Long) As Long
        Dim i As Long
        Dim ilayers As Long
        Dim b1 As Long
        If Window_Welch = True Then

            For i = 0 To number_of_data - 1
                Data(i * 2) = Data(i * 2) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
                Data(i * 2 + 1) = Data(i * 2 + 1) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
            Next
        End If

        ilayers = setisign2(2)
        ilayers = 2
        b1 = rfft(Data, number_of_data * 2, ilayers)
        FFT2 = b1
    End Function
    Public Function FFT(ByRef Data() As Double, ByVal number_of_data As Long) As Long


        Dim i As Long
        Dim ilayers As Long
        Dim b1 As Long
        Dim reg As Long
        On Error GoTo L0
        registerok = registercheck(DesignMode, reg)
        If registerok = False And reg <> 1 Then
            popupwarning(iseed)
        End If


        ilayers = -1

        If Window_Welch = True Then

            For i = 0 To number_of_data - 1
                Data(i * 2) = Data(i * 2) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
                Data(i * 2 + 1) = Data(i * 2 + 1) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
            Next
        End If
        ilayers = setisign2(2)
        ilayers = 2

        b1 = rfft(Data, number_of_data * 2, ilayers)
        FFT = b1
        Exit Function
L0:
        FFT = -1
    End Function
    Public Function IFFT(ByRef Data() As Double, ByVal number_of_data As Long) As Long

        Dim ilayers As Long

        ilayers = setisign2(-2)
        ilayers = -2
        IFFT = rfft(Data, number_of_data * 2, ilayers)
    End Function
    Private Function IFFT2(ByVal Data() As Double, ByVal number_of_data As Long) As Long

        Dim ilayers As Long

        ilayers = setisign2(-2)
        ilayers = -2
        IFFT2 = rfft(Data, number_of_data * 2, ilayers)
    End Function

    Public Property Window_Welch() As Long

        Get
            If Me.m_Window_Welch Then
                Window_Welch = -1
            Else
                Window_Welch = 0
            End If

        End Get

        Set(ByVal value As Long)
            m_Window_Welch = (value <> 0)
        End Set

    End Property

    Private Function CFFT2(ByVal Datareal() As Double, ByVal Dataimaginary() As Double, ByVal number_of_data As Long) As Long

        Dim Dataoutput(2 * number_of_data) As Double
        Dim i As Long
        Dim ilayers As Long
        Dim b1 As Long

        ReDim Dataoutput(0 To 2 * number_of_data)
        For i = 0 To number_of_data - 1
            Dataoutput(i * 2) = Datareal(i)
            Dataoutput(i * 2 + 1) = Dataimaginary(i)
            If Window_Welch = True Then
                Dataoutput(i * 2) = Dataoutput(i * 2) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
                Dataoutput(i * 2 + 1) = Dataoutput(i * 2 + 1) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
            End If
        Next

        ilayers = setisign2(2)
        ilayers = 2
        b1 = rfft(Dataoutput, number_of_data * 2, ilayers)

        For i = 0 To number_of_data - 1
            Datareal(i) = Dataoutput(i * 2)
            Dataimaginary(i) = Dataoutput(i * 2 + 1)
        Next


        CFFT2 = b1
    End Function
    Public Function CFFT(ByRef Datareal() As Double, ByRef Dataimaginary() As Double, ByVal number_of_data As Long) As Long

        Dim Dataoutput(2 * number_of_data + 10) As Double
        Dim i As Long
        Dim ii As Long
        Dim ilayers As Long
        Dim b1 As Long
        Dim reg As Long
        ReDim Dataoutput(0 To 2 * number_of_data + 10)

        On Error GoTo L0
        registerok = registercheck(DesignMode, reg)
        If registerok = False And reg <> 1 Then
            popupwarning(iseed)
        End If
        ilayers = -1


        For i = 0 To number_of_data - 1
            ii = i
            Dataoutput(i * 2) = Datareal(ii)
            Dataoutput(i * 2 + 1) = Dataimaginary(ii)
            If Window_Welch = True Then
                Dataoutput(i * 2) = Dataoutput(i * 2) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
                Dataoutput(i * 2 + 1) = Dataoutput(i * 2 + 1) * (1 - ((i - 0.5 * (number_of_data - 1)) / (0.5 * (number_of_data - 1))) ^ (2))
            End If
        Next

        ilayers = setisign2(2)


        ilayers = 2
        b1 = rfft(Dataoutput, number_of_data * 2, ilayers)

        For i = 0 To number_of_data - 1
            ii = i
            Datareal(ii) = Dataoutput(i * 2)
            Dataimaginary(ii) = Dataoutput(i * 2 + 1)
        Next

        CFFT = b1
        Exit Function
L0:
        CFFT = -1
    End Function
    Public Function ICFFT(ByRef Datareal() As Double, ByRef Dataimaginary() As Double, ByVal number_of_data As Long) As Long

        Dim Dataoutput(2 * number_of_data + 10) As Double
        Dim i As Long
        Dim ii As Long
        Dim ilayers As Long
        Dim b1 As Long
        ReDim Dataoutput(0 To 2 * number_of_data + 10)
        For i = 0 To number_of_data - 1
            ii = i
            Dataoutput(i * 2) = Datareal(ii)
            Dataoutput(i * 2 + 1) = Dataimaginary(ii)
        Next

        ilayers = setisign2(-2)
        ilayers = -2

        b1 = rfft(Dataoutput, number_of_data * 2, ilayers)

        For i = 0 To number_of_data - 1
            ii = i
            Datareal(ii) = Dataoutput(i * 2) / number_of_data
            Dataimaginary(ii) = Dataoutput(i * 2 + 1) / number_of_data
        Next

        ICFFT = b1
    End Function
    Private Function ICFFT2(ByRef Datareal() As Double, ByRef Dataimaginary() As Double, ByVal number_of_data As Long) As Long

        Dim Dataoutput(2 * number_of_data) As Double
        Dim i As Long
        Dim ilayers As Long
        Dim b1 As Long
        ReDim Dataoutput(0 To 2 * number_of_data)

        For i = 0 To number_of_data - 1
            Dataoutput(i * 2) = Datareal(i)
            Dataoutput(i * 2 + 1) = Dataimaginary(i)

        Next

        ilayers = setisign2(-2)
        ilayers = -2

        b1 = rfft(Dataoutput, number_of_data * 2, ilayers)

        For i = 0 To number_of_data - 1
            Datareal(i) = Dataoutput(i * 2) / number_of_data
            Dataimaginary(i) = Dataoutput(i * 2 + 1) / number_of_data
        Next

        ICFFT2 = b1
    End Function

End Class
