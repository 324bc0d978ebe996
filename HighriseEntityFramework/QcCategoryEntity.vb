''' <summary>
''' Holds a category's id, name and CatType_Id as plain properties.
''' </summary>
Public Class QcCategoryEntity
    Public Property QCCat_Id As Integer
    Public Property Category_Name As String
    Public Property CatType_Id As Integer
End Class
