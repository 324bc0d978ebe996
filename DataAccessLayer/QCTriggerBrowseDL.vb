Imports System.Data

''' <summary>
''' Supports browsing QC triggers. Lookups for task categories, task libraries and checkers or
''' approvers sit beside two paged browse queries, a delete and a save, all sharing one helper.
''' </summary>
Public Class QCTriggerBrowseDL
    Private objSQLHelper As New SQLHelper

    Public Function GetQcTaskCategory(ByVal ProjectId As Integer, ByVal intTriggerType As Integer, ByVal intType As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCTriggerBrowse_GetQcTaskCategory", SQLHelper.Param("@ProjectId", ProjectId), SQLHelper.Param("@TriggerType", intTriggerType),
                                             SQLHelper.Param("@Type", intType))
    End Function

    Public Function GetQcTaskLibByCategory(ByVal Category As Integer, ByVal intType As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCTriggerBrowse_GetQcTaskLibByCategory", SQLHelper.Param("@Category", Category), SQLHelper.Param("@Type", intType))
    End Function

    Public Function GetQCApprover_Checker(ByVal ProjectId As Integer, ByVal intType As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCTriggerBrowse_GetQCApprover_Checker", SQLHelper.Param("@ProjectId", ProjectId), SQLHelper.Param("@Type", intType))
    End Function

    ''' <summary>
    ''' Takes eleven arguments in a fixed order. All nine filters are sent on every call, including
    ''' any zero or empty values, and the last two are the paging pair.
    ''' </summary>
    Public Function GetQCTriggerBrowse(ByVal intProjectId As Integer, ByVal intQcTriggerType As Integer, ByVal intTask As Integer, ByVal intLibLabourTask As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer, ByVal intCheckedBy As Integer, ByVal intApprovedBy As Integer, ByVal strTreeId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_QCTriggerBrowse_GetQCTriggerBrowse", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@QcTriggerType", intQcTriggerType),
                                           SQLHelper.Param("@Task", intTask), SQLHelper.Param("@LibLabourTask", intLibLabourTask), SQLHelper.Param("@QcList", intQcList), SQLHelper.Param("@SpotList", intSpotList),
                                           SQLHelper.Param("@CheckedBy", intCheckedBy), SQLHelper.Param("@ApprovedBy", intApprovedBy), SQLHelper.Param("@TreeId", strTreeId),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Although this is a delete, it returns a DataTable, so whatever the command reports comes
    ''' back as rows rather than as a count.
    ''' </summary>
    Public Function QcTriggerDelete(ByVal intQct_id As Integer, ByVal intGUID As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCTriggerBrowse_QcTriggerDelete", SQLHelper.Param("@QCTId", intQct_id), SQLHelper.Param("@GUID", intGUID))
    End Function

    Public Function GetQcTask(ByVal intCategoryd As Integer, ByVal intLabourLibTaskId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCTriggerBrowse_GetQcTask", SQLHelper.Param("@CategoryId", intCategoryd), SQLHelper.Param("@LabourLibTaskId", intLabourLibTaskId))
    End Function

    Public Function SaveQCData(ByVal intProjectId As Integer, ByVal strTreeId As String, ByVal intToProjectId As Integer, ByVal strToTreeId As String, ByVal intLibLabourTask As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QCTriggerBrowse_SaveQCData", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@TreeId", strTreeId),
                                           SQLHelper.Param("@ToProjectId", intToProjectId), SQLHelper.Param("@ToTreeId", strToTreeId), SQLHelper.Param("@LibLabourTask", intLibLabourTask),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    ''' <summary>
    ''' Uses the same eleven arguments and parameter names as GetQCTriggerBrowse, in the same order,
    ''' and only the command name differs. A filter added to one of the two needs adding to the
    ''' other to keep them matching.
    ''' </summary>
    Public Function GetQCTriggerBrowseDetails(ByVal intProjectId As Integer, ByVal intQcTriggerType As Integer, ByVal intTask As Integer, ByVal intLibLabourTask As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer, ByVal intCheckedBy As Integer, ByVal intApprovedBy As Integer, ByVal strTreeId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_QCTriggerBrowse_GetQCTriggerBrowseDetails", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@QcTriggerType", intQcTriggerType),
                                           SQLHelper.Param("@Task", intTask), SQLHelper.Param("@LibLabourTask", intLibLabourTask), SQLHelper.Param("@QcList", intQcList), SQLHelper.Param("@SpotList", intSpotList),
                                           SQLHelper.Param("@CheckedBy", intCheckedBy), SQLHelper.Param("@ApprovedBy", intApprovedBy), SQLHelper.Param("@TreeId", strTreeId),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function
End Class
