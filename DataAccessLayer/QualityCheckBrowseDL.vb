Imports System.Data

Public Class QualityCheckBrowseDL
    ''' <summary>
    ''' One SQLHelper per instance, shared by all five methods. This class works only with plain
    ''' values and uses no entity types.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetQCBrowse_QcList(ByVal intProjectId As Integer) As DataTable
        ' Only the project id is sent for the QC lists.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QualityCheckBrowse_GetQCBrowse_QcList", SQLHelper.Param("@ProjectId", intProjectId))
    End Function

    Public Function GetQCBrowse_SpotList(ByVal intProjectId As Integer) As DataTable
        ' Only the project id is sent for the spot lists.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QualityCheckBrowse_GetQCBrowse_SpotList", SQLHelper.Param("@ProjectId", intProjectId))
    End Function

    Public Function GetQcBrowse_TaskCategory(ByVal ProjectId As Integer, ByVal intTriggerType As Integer, ByVal intType As Integer) As DataTable
        ' The project id comes first here, followed by the trigger type and a type value.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QualityCheckBrowse_GetQcBrowse_TaskCategory", SQLHelper.Param("@ProjectId", ProjectId), SQLHelper.Param("@TriggerType", intTriggerType),
                                             SQLHelper.Param("@Type", intType))
    End Function

    Public Function GetQcBrowse_TaskLibByCategory(ByVal Category As Integer, ByVal intType As Integer, ByVal intProjectId As Integer) As DataTable
        ' The argument order is category, type, then project id, so the project id is last, unlike
        ' GetQcBrowse_TaskCategory where it comes first. Callers passing values by position must
        ' follow each method's own order.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QualityCheckBrowse_GetQcBrowse_TaskLibByCategory", SQLHelper.Param("@Category", Category), SQLHelper.Param("@Type", intType),
                                             SQLHelper.Param("@ProjectId", intProjectId))
    End Function

    Public Function GetQCBrowse(ByVal intProjectId As Integer, ByVal intQcTriggerType As Integer, ByVal intLibLabourTask As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer, ByVal strTaskStatus As String, ByVal StrQCStageStatus As String, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' The task status and QC stage status are passed as strings. The from and to dates are
        ' Date values, so a caller passing Nothing sends Date.MinValue rather than a null. The
        ' paging values go through unchanged, and the full DataSet is returned.
        Return objSQLHelper.ExecuteDataset("SP_Web_QualityCheckBrowse_GetQCBrowse", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@QcTriggerType", intQcTriggerType),
                                           SQLHelper.Param("@LibLabourTask", intLibLabourTask), SQLHelper.Param("@QcList", intQcList), SQLHelper.Param("@SpotList", intSpotList),
                                           SQLHelper.Param("@TaskStatus", strTaskStatus), SQLHelper.Param("@QCStageStatus", StrQCStageStatus), SQLHelper.Param("@FromDate", dtFromDate),
                                           SQLHelper.Param("@ToDate", dtToDate), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function
End Class
