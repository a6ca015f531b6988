Namespace App
''' <summary>
''' The crop window chosen in dlgGorCrop and drawn by the data window.
''' </summary>
Friend NotInheritable Class CropRange
    Public Shared Value1 As Int32
    Public Shared Value2 As Int32
    Public Shared Grad0 As Single
    Public Shared LineRedGrad As Single
End Class
End Namespace
