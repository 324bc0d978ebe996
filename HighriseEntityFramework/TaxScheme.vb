''' <summary>
''' Pairs a tax scheme id with its name as plain stored values with no validation, so an unset
''' object has id 0 and name Nothing.
''' </summary>
Public Class TaxScheme
   Private _Tax_Scheme_Id As Integer
    Public Property Tax_Scheme_Id() As Integer
        Get
            Return _Tax_Scheme_Id
        End Get
        Set(ByVal value As Integer)
            _Tax_Scheme_Id = value
        End Set
    End Property

    Private _Tax_Scheme_Name As String
    Public Property Tax_Scheme_Name() As String
        Get
            Return _Tax_Scheme_Name
        End Get
        Set(ByVal value As String)
            _Tax_Scheme_Name = value
        End Set
    End Property
End Class
