' Stands in for CrystalDecisions.Shared: the connection settings a report table logs on with.
Namespace [Shared]

    Public Class ConnectionInfo

        Public Property ServerName() As String

        Public Property DatabaseName() As String

        Public Property UserID() As String

        Public Property Password() As String

        Public Property IntegratedSecurity() As Boolean

    End Class

    Public Class TableLogOnInfo

        Public Property ConnectionInfo() As New ConnectionInfo

    End Class

End Namespace
