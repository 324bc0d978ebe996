''' <summary>
''' A material brand as the brand page saves it through MaterialBrandBL.BrandInsertUpdate.
''' </summary>
Public Class MaterialBrands
    Public Property Id As Integer
    Public Property Brand As String
    Public Property Guid As Integer
    Public Property UserName As String
End Class
