''' <summary>
''' Holds one spot category as an id, a name and a category type id, each stored directly in its own
''' field with no validation.
''' </summary>
Public Class SpotCategoryEntity
    Private _SpotCat_Id As Integer
    Public Property SpotCat_Id() As Integer
        Get
            Return _SpotCat_Id
        End Get
        Set(ByVal value As Integer)
            _SpotCat_Id = value
        End Set
    End Property
    Private _Category_Name As String
    Public Property Category_Name() As String
        Get
            Return _Category_Name
        End Get
        Set(ByVal value As String)
            _Category_Name = value
        End Set
    End Property
    ''' <summary>
    ''' CatType_Id is a bare Integer that defaults to 0, and no enum limits it.
    ''' </summary>
    Private _CatType_Id As Integer
    Public Property CatType_Id() As Integer
        Get
            Return _CatType_Id
        End Get
        Set(ByVal value As Integer)
            _CatType_Id = value
        End Set
    End Property
End Class
