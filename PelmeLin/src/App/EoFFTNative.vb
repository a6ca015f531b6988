' Declares the functions of eofft.dll and the numeric codes used with them. Initialize maps to
' EoFFTInit and returns an Int32. EoFFT, EoFFTGetSize, CopyWindowData, EoFFTGetWindowPtr and
' EoFFTClose each take an Int32 handle. Overloads bind the same export to Single, Double or Int32
' arguments, so the type of the buffer passed picks the binding.
Option Strict Off
Option Explicit On

Namespace App
Module EoFFTNative

    ''' <summary>
    ''' The window argument can be a Single or Double passed ByRef, so passing an array's first
    ''' element gives native code the array's address, or an Int32 passed by value. PREFFTOUT,
    ''' POSTFFTOUT and NLENGTH are ByRef so the native side can write values back.
    ''' </summary>
    Public Declare Function Initialize Lib "eofft.dll" Alias "EoFFTInit" (ByVal N As Int32, ByVal ROWCOL As Int32, ByVal INVRS As Int32, ByVal OPTIONS As Int32, ByRef WINDOWS As Single, ByVal WINPARS As Int32, ByVal preWINDOWS As Int32, ByRef PREFFTOUT As Double, ByRef POSTFFTOUT As Double, ByRef NLENGTH As Int32) As Int32
    Public Declare Function Initialize Lib "eofft.dll" Alias "EoFFTInit" (ByVal N As Int32, ByVal ROWCOL As Int32, ByVal INVRS As Int32, ByVal OPTIONS As Int32, ByRef WINDOWS As Double, ByVal WINPARS As Int32, ByVal preWINDOWS As Int32, ByRef PREFFTOUT As Double, ByRef POSTFFTOUT As Double, ByRef NLENGTH As Int32) As Int32
    Public Declare Function Initialize Lib "eofft.dll" Alias "EoFFTInit" (ByVal N As Int32, ByVal ROWCOL As Int32, ByVal INVRS As Int32, ByVal OPTIONS As Int32, ByVal WINDOWS As Int32, ByVal WINPARS As Int32, ByVal preWINDOWS As Int32, ByRef PREFFTOUT As Double, ByRef POSTFFTOUT As Double, ByRef NLENGTH As Int32) As Int32

    ''' <summary>
    ''' Both data arguments are passed ByRef, so native code gets the addresses of the input and
    ''' output buffers; the overloads below instead take frddata as an Int32 value.
    ''' </summary>
    Public Declare Function EoFFT Lib "eofft.dll" (ByVal Handle As Int32, ByRef gradata As Single, ByRef frddata As Single) As Int32
    Public Declare Function EoFFT Lib "eofft.dll" (ByVal Handle As Int32, ByRef gradata As Double, ByRef frddata As Double) As Int32

    Public Declare Function EoFFT Lib "eofft.dll" (ByVal Handle As Int32, ByRef gradata As Single, ByVal frddata As Int32) As Int32
    Public Declare Function EoFFT Lib "eofft.dll" (ByVal Handle As Int32, ByRef gradata As Double, ByVal frddata As Int32) As Int32

    Public Declare Sub EoFFTClose Lib "eofft.dll" Alias "EoFFTClose" (ByVal Handle As Int32)
    Public Declare Function EoFFTGetSize Lib "eofft.dll" Alias "EoFFTGetSize" (ByVal Handle As Int32) As Int32
    ''' <summary>
    ''' The Single and Double overloads write into the caller's buffer starting at the element
    ''' passed, so that array must be large enough for the window data.
    ''' </summary>
    Public Declare Sub CopyWindowData Lib "eofft.dll" Alias "EoFFTCopyWindowData" (ByVal Handle As Int32, ByRef Arr As Single)
    Public Declare Sub CopyWindowData Lib "eofft.dll" Alias "EoFFTCopyWindowData" (ByVal Handle As Int32, ByRef Arr As Double)
    Public Declare Sub EoFFTGetWindowPtr Lib "eofft.dll" Alias "EoFFTGetWindowPtr" (ByVal Handle As Int32)

    ''' <summary>
    ''' These constants are Short, and they widen to Int32 when passed to the Int32 parameters
    ''' above.
    ''' </summary>
    Public Const Initialize_Const As Short = 1
    Public Const GetSize_Const As Short = 2
    Public Const preWIN_Const As Short = 3
    Public Const postWIN_Const As Short = 4
    Public Const ROWCOL_Const As Short = 1
    Public Const INVRS_Const As Short = -1
    ''' <summary>
    ''' OPT codes run from 0 to 3 and WIN codes from 4 to 14, so no number in the two sets repeats.
    ''' </summary>
    Public Const OPT_FP_Const As Short = 0
    Public Const OPT_KD_Const As Short = 1
    Public Const OPT_ZP_Const As Short = 2
    Public Const OPT_NC_Const As Short = 3
    Public Const WIN_UD_Const As Short = 4
    Public Const WIN_BX_Const As Short = 5
    Public Const WIN_BH_Const As Short = 6
    Public Const WIN_FL_Const As Short = 7
    Public Const WIN_HM_Const As Short = 8
    Public Const WIN_HN_Const As Short = 9
    Public Const WIN_PW_Const As Short = 10
    Public Const WIN_BT_Const As Short = 11
    Public Const WIN_HP_Const As Short = 12
    Public Const WIN_BF_Const As Short = 13
    Public Const WIN_BH2_Const As Short = 14
    ''' <summary>
    ''' The output and call codes are single bits (1, 2, 4, 8), so they can be combined with Or.
    ''' </summary>
    Public Const WIN_Output_336dBDecay_Const As Short = 1
    Public Const WIN_Output_204dBDecay_Const As Short = 2
    Public Const WIN_CALL_INTERNAL_Const As Short = 4
    Public Const WIN_CALL_SCALAR_Const As Short = 8
    ''' <summary>
    ''' Each preWIN value is a distinct power of two, so they combine with Or; for example,
    ''' preWIN_Mean_Const Or preWIN_Pad_Const gives 514.
    ''' </summary>
    Public Const preWIN_None_Const As Short = 1
    Public Const preWIN_Mean_Const As Short = 2
    Public Const preWIN_ChannelStat_Const As Short = 4
    Public Const preWIN_Filter_Const As Short = 8
    Public Const preWIN_LeadEdge_Const As Short = 16
    Public Const preWIN_Clip_Const As Short = 64
    Public Const preWIN_Abs_Const As Short = 128
    Public Const preWIN_Scale_Const As Short = 256
    Public Const preWIN_Pad_Const As Short = 512
End Module
End Namespace
