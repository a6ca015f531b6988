Namespace App
''' <summary>
''' Module members are implicitly Shared, so each field is one process-wide value that any code can
''' read or change without an instance.
''' </summary>
Module AppSettings2
    Public TitleText As String
    Public FooterText As String
    Public RetryCount As Integer
    Public TimeoutSeconds As Integer
    Public MaxItems As Integer
    Public PageSize As Integer
    Public Priority As Short
    ''' <summary>
    ''' This array and the other bound-less arrays below stay Nothing until assigned, so indexing
    ''' them first throws NullReferenceException.
    ''' </summary>
    Public LabelNames() As String
    Public ItemKeys() As String
    Public ErrorMessages() As String
    Public Weights() As Double
    Public Prices() As Double
    Public Ratios() As Double
    Public Thresholds() As Double
    Public IsEnabled As Boolean
    Public IsVisible As Boolean
    Public SelectedIndex As Integer
    Public UserLabel As String
    Public OverrideText As String = Nothing
    ''' <summary>
    ''' Upper bound 4 gives five elements, indices 0 through 4, each starting at zero.
    ''' </summary>
    Public SlotValues(4) As Short
    Public DefaultPath As String
    Public LastMessage As String
    Public ByteCount As Long
    Public ScaleFactor As Single
    Public FlagStates() As Boolean
    Public IsReady As Boolean
    Public IsLocked As Boolean
    Public IsDirty As Boolean
    Public IsActive As Boolean
    Public Separator As String
    Public TrackName As String
End Module
End Namespace
