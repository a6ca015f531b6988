Namespace App
''' <summary>
''' Open-file lists and print/report settings shared by the export and report dialogs.
''' </summary>
Friend NotInheritable Class AppSettings
    ''' <summary>
    ''' Every field here is Shared, so the whole program shares one copy of each. Assigning a field
    ''' from any form or module changes what every other reader sees. Until assigned, numbers read
    ''' as zero, Booleans as False, and strings and arrays as Nothing.
    ''' </summary>
    Public Shared nn As Int64
    Public Shared ScanTotal As Int32
    Public Shared HasLayers As Boolean
    Public Shared Count2 As Int32
    ''' <summary>
    ''' An array declared without a size, like this one, stays Nothing until it is ReDimmed or
    ''' assigned. Indexing it before then throws NullReferenceException.
    ''' </summary>
    Public Shared Ranges() As String
    Public Shared Samples() As String
    Public Shared ScaleMetrics() As String
    Public Shared Flags() As Int32
    Public Shared TempLabels() As String
    Public Shared DConsts() As String
    Public Shared AmScans() As String
    Public Shared Titles() As String
    Public Shared BitDepths() As String
    Public Shared Tags() As Object
    Public Shared RecMarkerUsers() As String
    Public Shared RecMarkers() As String
    Public Shared Indexes() As Int32
    Public Shared MaxBy() As String
    Public Shared LayerTotal As Int32
    Public Shared BackgroundRed As Int32
    Public Shared BackgroundGreen As Int32
    Public Shared BackgroundBlue As Int32
    ''' <summary>
    ''' This Color is stored apart from the three Int32 components above. It reads as Color.Empty
    ''' until assigned, and setting those components does not change it.
    ''' </summary>
    Public Shared BackgroundColor As Color
    Public Shared ViewOption1 As Int16
    Public Shared ViewOption2 As Int16
    Public Shared ViewOption3 As Int16
    Public Shared ViewOption4 As Int16
    Public Shared ViewOption5 As Int16
    Public Shared ViewOption6 As Int16
    Public Shared ViewFlag As Byte
    Public Shared IsActive As Boolean
    Public Shared TempF As String
    Public Shared NsmpX As Int64
    Public Shared NavgX As Int64
    Public Shared NumHorSmth As Int32
    Public Shared Txy As Boolean
    Public Shared SamplesPerTrace As Int32
    Public Shared TraceCount As Int32
    Public Shared EemdTool_check As Boolean
    Public Shared newNsamples As Int64
    Public Shared ChannelCount As Int16
    Public Shared GridDivisions As Int32
    Public Shared GridColorRed As Int32
    Public Shared GridColorGreen As Int32
    Public Shared GridColorBlue As Int32
    ''' <summary>
    ''' The 3 is the upper index, so this holds four elements, 0 through 3. The same holds for the
    ''' fixed-size Left and Right tick arrays below.
    ''' </summary>
    Public Shared ChannelIndex(3) As Int16
    Public Shared SampleTotal As Int32
    Public Shared LeftScaleMode As Int16
    Public Shared LeftTickSteps(3) As Single
    Public Shared LeftScaleDivisors(3) As Single
    Public Shared LeftTickCounts(3) As Single
    Public Shared LeftTickLabels() As Single
    Public Shared RightScaleMode As Int16
    Public Shared RightTickSteps(3) As Single
    Public Shared RightScaleDivisors(3) As Single
    Public Shared RightTickCounts(3) As Single
    Public Shared RightTickLabels() As Single
    ''' <summary>
    ''' This array is two-dimensional and unsized, so it stays Nothing until a ReDim gives both
    ''' bounds. After that, ReDim Preserve can resize only the second dimension.
    ''' </summary>
    Public Shared MarkerFlagsA(,) As Int16
    Public Shared MarkerFlagsB(,) As Int16
    Public Shared DistanceUnit As String
    Public Shared DistanceScale As Single
    Public Shared AutoSave As Boolean
End Class
End Namespace
