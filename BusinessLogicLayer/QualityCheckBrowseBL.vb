' Forwards quality-check browse queries to one QualityCheckBrowseDL held for the object's life.
' The lookups return QC lists, spot lists, task categories and library tasks. The paged browse
' does the one conversion here, turning its date strings into Date values before the data call.
Imports DataAccessLayer
Imports HighriseEntityFramework

Public Class QualityCheckBrowseBL
    Private objQualityCheckBrowseDL As New QualityCheckBrowseDL
    Public Function GetQCBrowse_QcList(ByVal intProjectId As Integer) As DataTable
        Return objQualityCheckBrowseDL.GetQCBrowse_QcList(intProjectId)
    End Function
    Public Function GetQCBrowse_SpotList(ByVal intProjectId As Integer) As DataTable
        Return objQualityCheckBrowseDL.GetQCBrowse_SpotList(intProjectId)
    End Function

    Public Function GetQcBrowse_TaskCategory(ByVal ProjectId As Integer, ByVal intTriggerType As Integer, ByVal intType As Integer) As DataTable
        Return objQualityCheckBrowseDL.GetQcBrowse_TaskCategory(ProjectId, intTriggerType, intType)
    End Function

    Public Function GetQcBrowse_TaskLibByCategory(ByVal Category As Integer, intType As Integer, ByVal intProjectId As Integer) As DataTable
        Return objQualityCheckBrowseDL.GetQcBrowse_TaskLibByCategory(Category, intType, intProjectId)
    End Function
    Public Function GetQCBrowse(ByVal intProjectId As Integer, ByVal intQcTriggerType As Integer, ByVal intLibLabourTask As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer, ByVal strTaskStatus As String, ByVal StrQCStageStatus As String,
                                ByVal dtFromDate As String, ByVal dtToDate As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' CDate parses the from and to strings using the current culture. Empty or unparseable
        ' text raises InvalidCastException before the data layer is reached.
        Return objQualityCheckBrowseDL.GetQCBrowse(intProjectId, intQcTriggerType, intLibLabourTask, intQcList, intSpotList, strTaskStatus, StrQCStageStatus, CDate(dtFromDate), CDate(dtToDate), intCurrentPageIndex, intPageSize)
    End Function

End Class
