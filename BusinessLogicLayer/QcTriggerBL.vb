' Forwards QC trigger set-up calls to one QcTriggerDL held for the life of the object. The calls
' fall into three groups. Lookups fill selection lists: projects, spot lists, QC lists, users,
' task and labour categories, and tasks. Paged queries list tasks, labour or manual candidates for
' a trigger. Writes cover trigger insert, manual quality check insert and the duplicate check. No
' method transforms arguments or results.
Imports DataAccessLayer
Imports HighriseEntityFramework
Public Class QcTriggerBL

    ''' <summary>
    ''' Every method uses this single instance, so one QcTriggerBL always talks to the same
    ''' data-layer object.
    ''' </summary>
    Private objQcTriggerDL As QcTriggerDL = New QcTriggerDL()


    ''' <summary>
    ''' GetProjectList
    ''' </summary>
    Public Function GetProjectList(ByVal strUserName As String, ByVal GUID As Integer) As DataTable
        ' Takes both a user name and GUID and returns the data layer's project table as is.
        Return objQcTriggerDL.GetProjectList(strUserName, GUID)
    End Function

    ''' <summary>
    ''' GetAllSpotList 
    ''' </summary>
    Public Function GetAllSpotList(intGuid As Integer) As DataTable

        Return objQcTriggerDL.GetAllSpotList(intGuid)

    End Function



    ''' <summary>
    ''' Get QC_LIst
    ''' </summary>
    Public Function GetAllQcList(intGuid As Integer) As DataTable

        Return objQcTriggerDL.GetAllQcList(intGuid)

    End Function


    ''' <summary>
    ''' GetAllUsers
    ''' </summary>
    Public Function GetAllUsers() As DataTable

        ' Takes no arguments, so no filter is applied here.
        Return objQcTriggerDL.GetAllUsers()

    End Function

    ''' <summary>
    ''' GetAllTaskCategory
    ''' </summary>
    Public Function GetAllTaskCategory(ProjectLibId As Integer) As DataTable

        ' Task categories are keyed by a library id here, while labour categories are keyed by a
        ' project id.
        Return objQcTriggerDL.GetAllTaskCategory(ProjectLibId)

    End Function

    ''' <summary>
    ''' GetAllTaskByCategory
    ''' </summary>
    Public Function GetAllTaskByCategory(Category As Integer, ProjectLibId As Integer) As DataTable

        Return objQcTriggerDL.GetAllTaskByCategory(Category, ProjectLibId)

    End Function

    Public Function GetAllLabourCategory(ProjectId As Integer) As DataTable
        Return objQcTriggerDL.GetAllLabourCategory(ProjectId)
    End Function

    Public Function GetAllLabourByLabourCategory(Category As Integer, ProjectId As Integer) As DataTable
        Return objQcTriggerDL.GetAllLabourByLabourCategory(Category, ProjectId)
    End Function


    ''' <summary>
    ''' GetAllTask
    ''' </summary>
    Public Function GetAllTask() As DataTable

        ' Takes no arguments, so no filter is applied here.
        Return objQcTriggerDL.GetAllTask()

    End Function


    ''' <summary>
    ''' Get Task For Trigger
    ''' </summary>
    Public Function GetTaskForQCTrigger(intProjectId As Integer, intTaskCategory As Integer, intTask As Integer, strTreeId As String, intCurrentPageIndex As Integer, intPageSize As Integer) As DataSet

        ' Paging values and tree id pass straight through; the DataSet comes back as built by the
        ' data layer.
        Return objQcTriggerDL.GetTaskForQCTrigger(intProjectId, intTaskCategory, intTask, strTreeId, intCurrentPageIndex, intPageSize)

    End Function

    ''' <summary>
    ''' GetLabourForQCTrigger
    ''' </summary>
    Public Function GetLabourForQCTrigger(intProjectId As Integer, intTaskCategory As Integer, intTask As Integer, strTreeId As String, strLabourId As String, intCurrentPageIndex As Integer, intPageSize As Integer) As DataSet

        ' The labour id arrives as a String and is not parsed here.
        Return objQcTriggerDL.GetLabourForQCTrigger(intProjectId, intTaskCategory, intTask, strTreeId, strLabourId, intCurrentPageIndex, intPageSize)

    End Function

    ''' <summary>
    ''' QcTriggerInsert
    ''' </summary>
    Public Function QcTriggerInsert(QcTrigger As QcTriggerEntity, intGuid As Integer, UserName As String, HostName As String) As Integer

        Return objQcTriggerDL.QcTriggerInsert(QcTrigger, intGuid, UserName, HostName)

    End Function

    ''' <summary>
    ''' Check Duplicate For Trigger
    ''' </summary>
    Public Function CheckDuplicateForTrigger(intProjectId As Integer, intTriggerType As Integer, intTask As Integer, intQcList As Integer) As DataTable

        ' Takes project, trigger type, task and QC list, and returns matching rows for the caller
        ' to inspect.
        Return objQcTriggerDL.CheckDuplicateForTrigger(intProjectId, intTriggerType, intTask, intQcList)

    End Function

    ''' <summary>
    ''' GetManualForQCTrigger
    ''' </summary>
    Public Function GetManualForQCTrigger(intProjectId As Integer, intTriggerType As Integer, intLabour_id As Integer, intTask As Integer, intQcListId As Integer, intSpotListId As Integer, intCurrentPageIndex As Integer, intPageSize As Integer) As DataSet

        ' Eight filter and paging values are forwarded in the order received.
        Return objQcTriggerDL.GetManualForQCTrigger(intProjectId, intTriggerType, intLabour_id, intTask, intQcListId, intSpotListId, intCurrentPageIndex, intPageSize)

    End Function

    ''' <summary>
    ''' QualityCheckInsert
    ''' </summary>
    Public Function QualityCheckInsert(QcTrigger As ManualQualityCheck, intGuid As Integer, UserName As String, HostName As String) As Integer

        ' Takes a ManualQualityCheck entity, not the QcTriggerEntity used by QcTriggerInsert.
        Return objQcTriggerDL.QualityCheckInsert(QcTrigger, intGuid, UserName, HostName)

    End Function

    'For QC by Planning
    Public Function GetTaskForPlanning(ProjID As Integer, ParantTID As String, UserName As String, HostName As String) As DataTable
        ' Takes a parent tree id as a String and passes user and host name with the lookup.
        Return objQcTriggerDL.GetTaskForPlanning(ProjID, ParantTID, UserName, HostName)
    End Function

    'For QC by Planning
    Public Function GetTaskForchildPlanning(ProjID As Integer, ParantTID As String, UserName As String, HostName As String, level As Integer) As DataTable
        ' Same as GetTaskForPlanning plus a level argument passed through unchanged.
        Return objQcTriggerDL.GetTaskForchildPlanning(ProjID, ParantTID, UserName, HostName, level)
    End Function

End Class
