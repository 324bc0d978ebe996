' Stand-in for the AlertService web-service client (Service1): the alert events an organisation has on,
' read from the site's database.
Imports System.Data
Imports ServiceStandIns

Namespace AlertService

    Public Class Service1

        Public Function Get_EventList(ByVal GUID As Integer) As DataTable
            Return GetTable("SP_Web_Alert_GetEventList", "@GUID", GUID)
        End Function

    End Class

End Namespace
