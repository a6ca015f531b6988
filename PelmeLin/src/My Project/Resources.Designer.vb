''' <summary>
''' The project's own string resources, named by id. Like StringTable, each gives back its id
''' (the digits in its name, or the name as given) and nothing more; no resource text is written
''' in its place. Callers use them as message keys (StatusMessages.StatusText) and captions.
''' </summary>
Namespace My.Resources

    Friend Module Resources
        Friend ReadOnly Property IDS_STRING43145 As String
            Get
                Return "43145"
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING54121 As String
            Get
                Return "54121"
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING54136 As String
            Get
                Return "54136"
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING54151 As String
            Get
                Return "54151"
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING54166 As String
            Get
                Return "54166"
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING54181 As String
            Get
                Return "54181"
            End Get
        End Property
        Friend ReadOnly Property IDS_STRING54190 As String
            Get
                Return "54190"
            End Get
        End Property
        Friend ReadOnly Property str0754 As String
            Get
                Return "0754"
            End Get
        End Property
        Friend ReadOnly Property str0756 As String
            Get
                Return "0756"
            End Get
        End Property
    End Module

    Friend Module Resource
        Friend ReadOnly Property ID_125 As String
            Get
                Return "125"
            End Get
        End Property
        Friend ReadOnly Property ID_126 As String
            Get
                Return "126"
            End Get
        End Property
        Friend ReadOnly Property ID_127 As String
            Get
                Return "127"
            End Get
        End Property
        Friend ReadOnly Property ID_128 As String
            Get
                Return "128"
            End Get
        End Property
        Friend ReadOnly Property ID_129 As String
            Get
                Return "129"
            End Get
        End Property
        Friend ReadOnly Property ID_131 As String
            Get
                Return "131"
            End Get
        End Property
    End Module

    Friend Module msg
        Friend ReadOnly Property str_dlg_PointInfo As String
            Get
                Return "str_dlg_PointInfo"
            End Get
        End Property
    End Module

End Namespace
