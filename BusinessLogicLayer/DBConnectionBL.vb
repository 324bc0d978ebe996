''' <summary>
''' Sets the shared connection string of the data layer. Data-layer objects created after this
''' use the new string.
''' </summary>
Public Class DBConnectionBL

    Public Shared WriteOnly Property SetConnectionString As String
        Set(ByVal value As String)
            DataAccessLayer.SQLHelper.strConnectionString = value
        End Set
    End Property

End Class
