' Module-level fields shared by code in the same assembly, since a module is Friend by default,
' and each field lives for the whole run. Fields without an initializer start at zero, False or
' Nothing, so any array declared with empty parentheses must be allocated with ReDim before it is
' indexed.
Namespace App
Module RuntimeOptions
    ''' <summary>
    ''' Brackets let the Step keyword serve as a field name; after a qualifier it can be written
    ''' plainly, as RuntimeOptions.Step.
    ''' </summary>
    Public [Step] As Short
    Public FrameRate As Short = 60
    Public Threshold As Single
    Public Timestamp As Long
    Public StartTick As Long
    Public EndTick As Long
    Public Ticks() As Long
    Public Elapsed As Long
    Public Mode As Short
    Public Index As Integer
    Public Capacity As Integer
    Public Buffer() As Short
    ''' <summary>
    ''' Declared with upper bound 0, so Ramp, Curve and Rates each hold a single element at index 0
    ''' until resized.
    ''' </summary>
    Public Ramp(0) As Single
    Public Curve(0) As Single
    Public MaxItems As Integer = 100
    Public Verbose As Boolean = False
    Public Samples() As Short
    Public Matrix(0, 0) As Double
    Public Grid(0, 0) As Long
    Public Label As String
    Public Retries As Integer
    Public Gains() As Short
    Public Xs() As Double
    Public Ys() As Double
    Public Zs() As Double
    Public Rates(0) As Single
    Public Scale As Single
    Public Channel As Integer
    Public Pans() As Short
    Public Volumes() As Single
    Public Prefix As String
    Public Suffix As String
    Public Offset As Short
    Public Dirty As Boolean = False
    Public Names() As String
    Public Levels() As Single
    ''' <summary>
    ''' Upper bound 99 gives 100 elements, indices 0 through 99, for Lookup, Table and Scratch;
    ''' index 100 throws IndexOutOfRangeException.
    ''' </summary>
    Public Lookup(99) As Short
    Public Table(99) As Short
    Public Scratch(99) As Short
    Public Gain As Short
    Public Ready As Boolean = False
    Public Connected As Boolean = False
    Public Running As Boolean = False
    Public Failed As Boolean = False
    Public Locked As Boolean = False
    Public Closed As Boolean = False
    Public Dropped As Boolean = False
    Public Header As String
    Public Durations() As Long
    Public Width As Short
    Public Height As Short
    Public Deadline As Long
    Public Interval As Long
    Public Delay As Long
    Public Latency As Long
    Public Timeout As Long
    Public Period As Long
    Public Budget As Long
    Public Window As Long
    Public Epoch As Long
    Public Histogram() As Long
    Public Lifetime As Long
    Public Spacing As Long
    Public Anchor As Long
    Public Phase As Long
    Public Origin As Long
    Public Cursor As Long
    Public Marks() As Long
    Public Bias As Short
    Public Hold As Long
    Public Pitch As Single
    Public Enabled As Boolean
    Public Release As Long
    Public Attack As Long
    Public Damping As Single
    Public Decay As Long
    Public Muted As Boolean
    Public Looping As Boolean
    Public Paused As Boolean
    Public Armed As Boolean
    Public Visible As Boolean
    Public Gamma As Single
    Public Sequence As Long
    Public Tag As String
    Public Codes() As Short
    Public Priority As Short
    Public Rank As Short
    ''' <summary>
    ''' Rank-2 but unallocated: LayerValues and LayerCounts are Nothing until ReDim sets both
    ''' bounds, and ReDim Preserve can then change only the last dimension.
    ''' </summary>
    Public LayerValues(,) As Single
    Public LayerCounts(,) As Int32
    Public LayerNames() As String
    Public LayerVelocities() As Single
    Public PreviousLayerMode As Short
    Public CurrentLayerMode As Short
    Public LastLayerValue As Single
    Public MinimumSpanDivisor As Single
End Module
End Namespace
