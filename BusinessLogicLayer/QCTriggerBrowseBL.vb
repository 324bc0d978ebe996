' Forwards QC trigger browsing calls to one QCTriggerBrowseDL held for the life of the object. It
' covers task categories, library tasks, checkers and approvers, and paged trigger lists. It also
' handles trigger deletion and saving trigger data between projects. No method checks or converts
' its arguments.
Imports DataAccessLayer
Imports HighriseEntityFramework

Public Class QCTriggerBrowseBL
    ''' <summary>
    ''' Shared by every method, so all calls on one QCTriggerBrowseBL use the same data-layer
    ''' instance.
    ''' </summary>
    Private objQCTriggerBrowseDL As New QCTriggerBrowseDL
    Public Function GetQcTaskCategory(ByVal ProjectId As Integer, ByVal intTriggerType As Integer, ByVal intType As Integer) As DataTable
        Return objQCTriggerBrowseDL.GetQcTaskCategory(ProjectId, intTriggerType, intType)
    End Function

    Public Function GetQcTaskLibByCategory(ByVal Category As Integer, intType As Integer) As DataTable
        Return objQCTriggerBrowseDL.GetQcTaskLibByCategory(Category, intType)
    End Function

    Public Function GetQCApprover_Checker(ByVal ProjectId As Integer, intType As Integer) As DataTable
        Return objQCTriggerBrowseDL.GetQCApprover_Checker(ProjectId, intType)
    End Function

    ''' <summary>
    ''' Eleven filters and paging values go to the data layer in the same order they are received.
    ''' Swapping two Integer arguments at a call site still compiles, so argument order must match
    ''' the signature exactly.
    ''' </summary>
    Public Function GetQCTriggerBrowse(ByVal intProjectId As Integer, ByVal intQcTriggerType As Integer, ByVal intTask As Integer, ByVal intLibLabourTask As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer, ByVal intCheckedBy As Integer, ByVal intApprovedBy As Integer, ByVal strTreeId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objQCTriggerBrowseDL.GetQCTriggerBrowse(intProjectId, intQcTriggerType, intTask, intLibLabourTask, intQcList, intSpotList, intCheckedBy, intApprovedBy, strTreeId, intCurrentPageIndex, intPageSize)
    End Function

    ''' <summary>
    ''' Returns a DataTable rather than a count; the caller reads any outcome from its rows.
    ''' </summary>
    Public Function QcTriggerDelete(intQct_id As Integer, intGUID As Integer) As DataTable

        Return objQCTriggerBrowseDL.QcTriggerDelete(intQct_id, intGUID)

    End Function

    Public Function GetQcTask(intCategoryd As Integer, intLabourLibTaskId As Integer) As DataTable
        Return objQCTriggerBrowseDL.GetQcTask(intCategoryd, intLabourLibTaskId)
    End Function

    ''' <summary>
    ''' Save QC Trigger Data
    ''' </summary>
    Public Function SaveQCData(ByVal intProjectId As Integer, ByVal strTreeId As String, ByVal intToProjectId As Integer, ByVal strToTreeId As String, ByVal intLibLabourTask As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        ' Takes a source project and tree id and a target project and tree id ("To" parameters),
        ' plus the library labour task and audit user and host.
        Return objQCTriggerBrowseDL.SaveQCData(intProjectId, strTreeId, intToProjectId, strToTreeId, intLibLabourTask, UserName, HostName)
    End Function

    ''' <summary>
    ''' Same parameter list as GetQCTriggerBrowse but calls a different data-layer method, so the
    ''' two are not interchangeable.
    ''' </summary>
    Public Function GetQCTriggerBrowseDetails(ByVal intProjectId As Integer, ByVal intQcTriggerType As Integer, ByVal intTask As Integer, ByVal intLibLabourTask As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer, ByVal intCheckedBy As Integer, ByVal intApprovedBy As Integer, ByVal strTreeId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objQCTriggerBrowseDL.GetQCTriggerBrowseDetails(intProjectId, intQcTriggerType, intTask, intLibLabourTask, intQcList, intSpotList, intCheckedBy, intApprovedBy, strTreeId, intCurrentPageIndex, intPageSize)
    End Function

End Class
