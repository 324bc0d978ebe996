' Thin business layer over WorkCompletionDL, giving a task's completion records in full or by
' page, and saving a completion entry. Each call makes its own DL object. The paged read also adds
' two empty columns for the caller to fill.
Imports System.Data.SqlClient
Imports DataAccessLayer
Imports System.Data

Public Class WorkCompletionBL

#Region " Get WorkCompletion "
    Public Function GetWorkCompletion(ByVal intTaskNo As Integer) As DataTable
        Dim objWorkCompletiondl As New WorkCompletionDL()
        Return objWorkCompletiondl.GetWorkCompletion(intTaskNo)
    End Function
#End Region

#Region "Insert Update WorkCompletion"
    ''' <summary>
    ''' Arguments go to the DL untouched; whether the call inserts or updates, and what the returned
    ''' integer means, depends on the DL.
    ''' </summary>
    Public Function InsertUpdateWorkCompletion(ByVal intTaskNo As Integer, ByVal strTaskRemark As String, ByVal decQty As Decimal, ByVal strTaskId As String) As Integer
        Dim objWorkCompletiondl As New WorkCompletionDL()
        Return objWorkCompletiondl.InsertUpdateWorkCompletion(intTaskNo, strTaskRemark, decQty, strTaskId)
    End Function
#End Region

#Region " Get Work Completion PageWise"

    ''' <summary>
    ''' The first table of the DL set must exist, because columns are added to Tables(0) without a
    ''' check.
    ''' </summary>
    Public Function GetWorkCompletionPageWise(ByVal intTaskNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objWorkCompletiondl As New WorkCompletionDL()
        Dim dsAllData As DataSet
        dsAllData = objWorkCompletiondl.GetWorkCompletionPageWise(intTaskNo, intCurrentPageIndex, intPageSize)

        'Add Extra Column For Total %
        dsAllData.Tables(0).Columns.Add(New DataColumn("TotalCompletionPer", Type.GetType("System.Decimal")))
        dsAllData.Tables(0).Columns.Add(New DataColumn("TaskName", Type.GetType("System.String")))
        ' Every existing row holds DBNull in both new columns, since nothing here computes a total
        ' percentage or a task name.
        dsAllData.Tables(0).AcceptChanges()
        Return dsAllData
    End Function

#End Region

End Class
