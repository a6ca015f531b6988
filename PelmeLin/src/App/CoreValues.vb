' Shared module values; Weights and Offsets each start as one-element (0, 0) arrays.
Namespace App
Module CoreValues

    Public Ratio As Double
    Public Weights(0, 0) As Integer
    Public Offsets(0, 0) As Integer
    Public Level As Short = 6
End Module
End Namespace
