Imports System.Data

Public Class ReportsDL
    ''' <summary>
    ''' Created with each ReportsDL, so every call here uses the connection string that was current
    ''' when this object was constructed. A later change to SQLHelper.strConnectionString does not
    ''' reach an existing instance.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' Returns the first cell the procedure selects, converted to Integer. It returns 0 when the
    ''' procedure selects nothing or NULL, so a real 0 cannot be told apart from no result.
    ''' </summary>
    Public Function UpdateEstimatedCost(ByVal intProjectId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Reports_UpdateEstimatedCost", SQLHelper.Param("@ProjectId", intProjectId))
    End Function

    Public Function GetCategoryListLibraryWise(ByVal intLibno As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Reports_GetCategoryListLibraryWise", SQLHelper.Param("@LibNo", intLibno))
    End Function

    ''' <summary>
    ''' The procedure binds all eleven values by parameter name, so their order inside the call does
    ''' not matter, but callers must follow this signature's positional order. A Nothing string is
    ''' sent as NULL. A Nothing DateTime becomes DateTime.MinValue, which is below the SQL datetime
    ''' range and fails when the command runs.
    ''' </summary>
    Public Function TaskVaraince_Insert(ByVal intTaskNo As Integer, ByVal strLoginname As String, ByVal intTypeid As Integer, ByVal intProjectId As Integer, ByVal HostName As String, ByVal Status As String, ByVal DateType As Integer, ByVal From_date As DateTime, ByVal To_date As DateTime, ByVal GUID As Integer, ByVal AmtWithoutTax As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Reports_TaskVaraince_Insert", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LoginName", strLoginname), SQLHelper.Param("@TypeId", intTypeid),
                                           SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@HostName", HostName), SQLHelper.Param("@Status", Status), SQLHelper.Param("@DateType", DateType),
                                           SQLHelper.Param("@FromDate", From_date), SQLHelper.Param("@ToDate", To_date), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@AmtWithoutTax", AmtWithoutTax))
    End Function

    ''' <summary>
    ''' Only the first result set comes back; any later sets are dropped. An empty DataTable is
    ''' returned when the procedure selects none, so callers can test Rows.Count without a null
    ''' check.
    ''' </summary>
    Public Function GetOnApply(ByVal type As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Reports_GetOnApply", SQLHelper.Param("@Type", type))
    End Function

    Public Function GetTaskName(ByVal intTaskno As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Reports_GetTaskName", SQLHelper.Param("@TaskNo", intTaskno))
    End Function
End Class
