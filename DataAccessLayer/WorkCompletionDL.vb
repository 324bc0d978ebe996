Imports System.Data

Public Class WorkCompletionDL
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' Returns every work completion row for the task in one DataTable. GetWorkCompletionPageWise
    ''' returns the same task's data page by page.
    ''' </summary>
    Public Function GetWorkCompletion(ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_WorkCompletion_GetWorkCompletion", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' A single procedure handles both insert and update. It receives the numeric task number and
    ''' the string task id together, plus the remark and the quantity as a Decimal.
    ''' </summary>
    Public Function InsertUpdateWorkCompletion(ByVal intTaskNo As Integer, ByVal strTaskRemark As String, ByVal decQty As Decimal, ByVal strTaskId As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_WorkCompletion_InsertUpdateWorkCompletion", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@TaskRemark", strTaskRemark),
                                           SQLHelper.Param("@Qty", decQty), SQLHelper.Param("@TaskId", strTaskId))
    End Function

    ''' <summary>
    ''' The page index and size pass through unchanged. The DataSet carries every result set the
    ''' procedure returns.
    ''' </summary>
    Public Function GetWorkCompletionPageWise(ByVal intTaskNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_WorkCompletion_GetWorkCompletionPageWise", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize))
    End Function
End Class
