Imports System.Data

Public Class EstimateChangeBrowseDL
    ''' <summary>
    ''' Each instance makes its own SQLHelper, which every method here shares. None of the methods
    ''' keeps data of its own, so calls can be made in any order.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetParentTask(ByVal intTaskNo As Integer, ByVal GUID As Integer) As DataTable
        ' GUID is sent as an Integer alongside the task number, so the lookup of a parent task is
        ' scoped by that value as well as by the task.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetParentTask", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetAllTaskDetails(ByVal intTaskNo As Integer) As DataTable
        ' Unlike GetTaskDetails, this sends no date range or reason filter. It returns whatever
        ' the procedure yields for the whole task.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetAllTaskDetails", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    Public Function GetTaskDetails(ByVal intTaskNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer) As DataTable
        ' The four task-level filters here, the task, both dates and the reason id, are sent again
        ' by the material, labour and equipment methods below. Those three differ from this one
        ' only by adding an item number. The dates go as Date values, whereas estimatechangedata
        ' takes them as strings.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetTaskDetails", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@FromDate", dtFromDate),
                                             SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@ReasonId", intReasonId))
    End Function

    Public Function GetMaterialDetails(ByVal intTaskNo As Integer, ByVal intMaterialNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer) As DataTable
        ' This uses the same filter set as GetTaskDetails plus @MaterialNo, so it narrows the
        ' task's change rows to one material.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetMaterialDetails", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@MaterialNo", intMaterialNo),
                                             SQLHelper.Param("@FromDate", dtFromDate), SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@ReasonId", intReasonId))
    End Function

    Public Function GetLabourDetails(ByVal intTaskNo As Integer, ByVal intLabourNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer) As DataTable
        ' This uses the same filter set as GetTaskDetails plus @LabourNo, so it narrows the task's
        ' change rows to one labour item.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetLabourDetails", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@LabourNo", intLabourNo),
                                             SQLHelper.Param("@FromDate", dtFromDate), SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@ReasonId", intReasonId))
    End Function

    Public Function GeEquipmentDetails(ByVal intTaskNo As Integer, ByVal intEquipmentNo As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intReasonId As Integer) As DataTable
        ' The method name and the procedure string both read "GeEquipment". Renaming the method
        ' does not require changing the string, but the string must keep matching the procedure as
        ' it is named.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GeEquipmentDetails", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@EquipmentNo", intEquipmentNo),
                                             SQLHelper.Param("@FromDate", dtFromDate), SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@ReasonId", intReasonId))
    End Function

    Public Function GetEstimateVersionBrowseDetails(ByVal projNo As Integer, ByVal treeID As String, ByVal parentId As Integer) As DataTable
        ' The project number, a string tree id and an integer parent id are all sent. The tree id
        ' travels as text, so its format is whatever the caller and the procedure agree on.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetEstVersionBrowseDetails", SQLHelper.Param("@ProjNo", projNo), SQLHelper.Param("@TreeId", treeID),
                                             SQLHelper.Param("@ParentId", parentId))
    End Function

    Public Function GetVersionCountProjectwise(ByVal projNo As Integer) As DataTable
        ' Only the project number is sent. The returned table holds the procedure's per-project
        ' version count, so the caller reads the value out of its rows rather than getting an
        ' Integer.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetVersionCountProjectwise", SQLHelper.Param("@ProjNo", projNo))
    End Function

    Public Function GetProjectVersionList(ByVal projNo As Integer) As DataTable
        ' This takes the same single project key as GetVersionCountProjectwise but calls a
        ' different procedure, which lists the versions rather than counting them.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetProjectVersionList", SQLHelper.Param("@ProjNo", projNo))
    End Function

    Public Function GetMatLabEqp_EstimateVersionBrowseDetails(ByVal projNo As Integer, ByVal treeId As String, ByVal categoryId As Integer, ByVal vertreeid As String) As DataTable
        ' Two tree ids are sent as separate strings, @TreeId and @VerTreeId, along with a category
        ' id that selects among the material, labour and equipment rows the procedure returns.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetMatLabEqpEstVersionBrowse", SQLHelper.Param("@ProjNo", projNo), SQLHelper.Param("@TreeId", treeId),
                                             SQLHelper.Param("@CategoryId", categoryId), SQLHelper.Param("@VerTreeId", vertreeid))
    End Function

    Public Function GetMatLabEqpTreeId(ByVal No As Integer, ByVal categoryId As Integer) As DataTable
        ' The argument No is sent as @ItemNo. Together with the category id it identifies the item
        ' whose tree id the procedure returns in a table.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_GetMatLabEqpTreeId", SQLHelper.Param("@ItemNo", No), SQLHelper.Param("@CategoryId", categoryId))
    End Function

    ''' <summary>
    ''' The caller fills arrList with 24 values in this order.
    ''' </summary>
    Public Function RptEstimateversion_Insert(ByVal arrList As ArrayList) As Integer
        ' The list is read by position, so index 3 starts four blocks of four values each: Qty,
        ' EstimatedCost, ActualCost and Spare for versions 1 to 4. For example, version 3's
        ' ActualCost sits at 3 + (3 − 1) × 4 + 2 = 13. A list shorter than 24 items makes the
        ' ArrayList indexer throw before any call is made, and items past index 23 are ignored.
        ' Each value goes to the procedure with whatever type the caller stored in it.
        Return objSQLHelper.ExecuteInteger("SP_Web_EstimateChangeBrowse_RptEstimateversion_Insert",
            SQLHelper.Param("@ItemNo", arrList(0)), SQLHelper.Param("@Name", arrList(1)), SQLHelper.Param("@RowType", arrList(2)),
            SQLHelper.Param("@Ver1Qty", arrList(3)), SQLHelper.Param("@Ver1EstimatedCost", arrList(4)), SQLHelper.Param("@Ver1ActualCost", arrList(5)), SQLHelper.Param("@Ver1Spare", arrList(6)),
            SQLHelper.Param("@Ver2Qty", arrList(7)), SQLHelper.Param("@Ver2EstimatedCost", arrList(8)), SQLHelper.Param("@Ver2ActualCost", arrList(9)), SQLHelper.Param("@Ver2Spare", arrList(10)),
            SQLHelper.Param("@Ver3Qty", arrList(11)), SQLHelper.Param("@Ver3EstimatedCost", arrList(12)), SQLHelper.Param("@Ver3ActualCost", arrList(13)), SQLHelper.Param("@Ver3Spare", arrList(14)),
            SQLHelper.Param("@Ver4Qty", arrList(15)), SQLHelper.Param("@Ver4EstimatedCost", arrList(16)), SQLHelper.Param("@Ver4ActualCost", arrList(17)), SQLHelper.Param("@Ver4Spare", arrList(18)),
            SQLHelper.Param("@UserName", arrList(19)), SQLHelper.Param("@CompName", arrList(20)), SQLHelper.Param("@TreeId", arrList(21)),
            SQLHelper.Param("@ProjNo", arrList(22)), SQLHelper.Param("@Spare", arrList(23)))
    End Function

    Public Function RptEstimateversion_Delete(ByVal username As String, ByVal GUID As Integer) As Integer
        ' The delete is keyed by user name and GUID, the same user name that Insert takes at index
        ' 19. It can clear the rows that user's inserts added.
        Return objSQLHelper.ExecuteInteger("SP_Web_EstimateChangeBrowse_RptEstimateversion_Delete", SQLHelper.Param("@UserName", username), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function estimatechangedata(ByVal projNo As Integer, ByVal taskno As Integer, ByVal fromdate As String, ByVal todate As String, ByVal reasonid As Integer, ByVal itemtype As Integer, ByVal ItemNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataTable
        ' Here the dates are strings, not Date values, so their format must be one the procedure
        ' can convert. @PageIndex and @PageSize make the procedure return one page of rows, and
        ' ItemType with ItemNo picks the item whose changes are listed.
        Return objSQLHelper.ExecuteDataTable("SP_Web_EstimateChangeBrowse_estimatechangedata", SQLHelper.Param("@ProjNo", projNo), SQLHelper.Param("@TaskNo", taskno),
                                             SQLHelper.Param("@FromDate", fromdate), SQLHelper.Param("@ToDate", todate), SQLHelper.Param("@ReasonId", reasonid),
                                             SQLHelper.Param("@ItemType", itemtype), SQLHelper.Param("@ItemNo", ItemNo), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                             SQLHelper.Param("@PageSize", intPageSize))
    End Function
End Class
