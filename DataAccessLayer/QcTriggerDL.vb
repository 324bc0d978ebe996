Imports System.Data
Imports HighriseEntityFramework

Public Class QcTriggerDL
    ''' <summary>
    ''' One SQLHelper per QcTriggerDL instance, shared by every method. Each method maps its
    ''' arguments one-to-one onto named procedure parameters and returns the helper's result without
    ''' further processing.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetProjectList(ByVal strUserName As String, ByVal GUID As Integer) As DataTable
        ' Both the user name and the GUID are sent, so any filtering of projects by user or by
        ' GUID happens inside the procedure. RERASubmissionDL has a method with the same name that
        ' also sends a user id.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetProjectList", SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetAllSpotList(ByVal intGuid As Integer) As DataTable
        ' The GUID is the only input for the spot lists.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllSpotList", SQLHelper.Param("@GUID", intGuid))
    End Function

    Public Function GetAllQcList(ByVal intGuid As Integer) As DataTable
        ' This calls SP_Web_QcTrigger_GetAllQcList, a different procedure from the one behind
        ' QcItemListDL.GetAllQcList, although both take only the GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllQcList", SQLHelper.Param("@GUID", intGuid))
    End Function

    Public Function GetAllUsers() As DataTable
        ' Sends no parameters at all, not even the GUID, and GetAllTask below does the same.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllUsers")
    End Function

    Public Function GetAllTaskCategory(ByVal ProjectLibId As Integer) As DataTable
        ' Task categories are keyed by a project library id, while the two labour lookups below
        ' take a project id. The two kinds of id go to differently named parameters and must not
        ' be swapped.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllTaskCategory", SQLHelper.Param("@ProjectLibId", ProjectLibId))
    End Function

    Public Function GetAllTaskByCategory(ByVal Category As Integer, ByVal ProjectLibId As Integer) As DataTable
        ' Takes a category value first and then the same ProjectLibId that GetAllTaskCategory
        ' uses, sent as @Category and @ProjectLibId.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllTaskByCategory", SQLHelper.Param("@Category", Category), SQLHelper.Param("@ProjectLibId", ProjectLibId))
    End Function

    Public Function GetAllLabourCategory(ByVal ProjectId As Integer) As DataTable
        ' Follows the same pattern as the task-category lookup, but it is keyed on ProjectId.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllLabourCategory", SQLHelper.Param("@ProjectId", ProjectId))
    End Function

    Public Function GetAllLabourByLabourCategory(ByVal Category As Integer, ByVal ProjectId As Integer) As DataTable
        ' Takes the category first and the project id second, in the same order as
        ' GetAllTaskByCategory.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllLabourByLabourCategory", SQLHelper.Param("@Category", Category), SQLHelper.Param("@ProjectId", ProjectId))
    End Function

    Public Function GetAllTask() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetAllTask")
    End Function

    Public Function GetTaskForQCTrigger(ByVal intProjectId As Integer, ByVal intTaskCategory As Integer, ByVal intTask As Integer, ByVal strTreeId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' The tree id is passed as a string. The page index and page size go through unchanged,
        ' and the full DataSet is returned for the caller to read.
        Return objSQLHelper.ExecuteDataset("SP_Web_QcTrigger_GetTaskForQCTrigger", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@TaskCategory", intTaskCategory),
                                           SQLHelper.Param("@Task", intTask), SQLHelper.Param("@TreeId", strTreeId), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetLabourForQCTrigger(ByVal intProjectId As Integer, ByVal intTaskCategory As Integer, ByVal intTask As Integer, ByVal strTreeId As String, ByVal strLabourId As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' Takes the same inputs as GetTaskForQCTrigger plus a labour id. Here the labour id is a
        ' string, but in GetManualForQCTrigger it is an integer.
        Return objSQLHelper.ExecuteDataset("SP_Web_QcTrigger_GetLabourForQCTrigger", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@TaskCategory", intTaskCategory),
                                           SQLHelper.Param("@Task", intTask), SQLHelper.Param("@TreeId", strTreeId), SQLHelper.Param("@LabourId", strLabourId),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function QcTriggerInsert(ByVal QcTrigger As QcTriggerEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        ' Every trigger field comes from the entity, including QCT_Id and Entry_Date, so the
        ' caller must fill the entry date before calling. Only the GUID, user name and host name
        ' come from separate arguments. In all, 17 parameters are sent, and the integer result is
        ' returned as the helper gives it.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcTrigger_QcTriggerInsert", SQLHelper.Param("@QCTId", QcTrigger.QCT_Id), SQLHelper.Param("@ProjectId", QcTrigger.Project_Id),
                                           SQLHelper.Param("@TaskNo", QcTrigger.Task_No), SQLHelper.Param("@QCListId", QcTrigger.QCList_Id), SQLHelper.Param("@SpotListId", QcTrigger.SpotList_Id),
                                           SQLHelper.Param("@QCTTypeNo", QcTrigger.QCT_Type_No), SQLHelper.Param("@QCTTypeId", QcTrigger.QCT_Type_Id), SQLHelper.Param("@DueDays", QcTrigger.Due_Days),
                                           SQLHelper.Param("@ExpiryInDays", QcTrigger.Expiry_in_Days), SQLHelper.Param("@AssignToUCatIdCheck", QcTrigger.AssignTo_UCatId_Check),
                                           SQLHelper.Param("@AssignToUCatIdApp", QcTrigger.AssignTo_UCatId_App), SQLHelper.Param("@Remarks", QcTrigger.Remarks), SQLHelper.Param("@EntryDate", QcTrigger.Entry_Date),
                                           SQLHelper.Param("@Status", QcTrigger.Status), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    Public Function CheckDuplicateForTrigger(ByVal intProjectId As Integer, ByVal intTriggerType As Integer, ByVal intTask As Integer, ByVal intQcList As Integer) As DataTable
        ' No GUID is sent. The check uses only the project, trigger type, task and QC list, and
        ' the caller decides from the returned rows whether a duplicate exists.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_CheckDuplicateForTrigger", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@TriggerType", intTriggerType),
                                             SQLHelper.Param("@Task", intTask), SQLHelper.Param("@QcList", intQcList))
    End Function

    Public Function GetManualForQCTrigger(ByVal intProjectId As Integer, ByVal intTriggerType As Integer, ByVal intLabour_id As Integer, ByVal intTask As Integer, ByVal intQcListId As Integer, ByVal intSpotListId As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' The labour id is an integer here. The spot list id and the QC list id are both sent,
        ' followed by the paging values, which pass through unchanged.
        Return objSQLHelper.ExecuteDataset("SP_Web_QcTrigger_GetManualForQCTrigger", SQLHelper.Param("@ProjectId", intProjectId), SQLHelper.Param("@TriggerType", intTriggerType),
                                           SQLHelper.Param("@LabourId", intLabour_id), SQLHelper.Param("@Task", intTask), SQLHelper.Param("@QcListId", intQcListId),
                                           SQLHelper.Param("@SpotListId", intSpotListId), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function QualityCheckInsert(ByVal QcTrigger As ManualQualityCheck, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        ' The entity argument is named QcTrigger but is a ManualQualityCheck. One call sends the
        ' header, reference and item fields together with both the check stage and the approve
        ' stage, and each stage has its own remark, status id, user name and host name taken from
        ' the entity. Those stage user and host names are separate from the UserName and HostName
        ' arguments, which go out as @UserName and @HostName. Party, PO/WO number, debit amount,
        ' and the due and expiry dates also come from the entity.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcTrigger_QualityCheckInsert", SQLHelper.Param("@QCId", QcTrigger.QC_Id), SQLHelper.Param("@QCTId", QcTrigger.QCT_Id),
                                           SQLHelper.Param("@QCDate", QcTrigger.QC_Date), SQLHelper.Param("@QCName", QcTrigger.QC_Name), SQLHelper.Param("@QCDesc", QcTrigger.QC_Desc),
                                           SQLHelper.Param("@TriggerType", QcTrigger.Trigger_Type), SQLHelper.Param("@ProjectId", QcTrigger.Project_Id), SQLHelper.Param("@QCTypeNo", QcTrigger.QC_Type_No),
                                           SQLHelper.Param("@QCTypeRefNo", QcTrigger.QC_Type_RefNo), SQLHelper.Param("@QCTypeId", QcTrigger.QC_Type_Id), SQLHelper.Param("@RefType", QcTrigger.Ref_Type),
                                           SQLHelper.Param("@RefId", QcTrigger.Ref_Id), SQLHelper.Param("@QCItemId", QcTrigger.QCItem_Id), SQLHelper.Param("@SpotItemId", QcTrigger.SpotItem_Id),
                                           SQLHelper.Param("@Description", QcTrigger.Description), SQLHelper.Param("@Observation", QcTrigger.Observation),
                                           SQLHelper.Param("@AssignToCheckUCatId", QcTrigger.AssignTo_CheckUCatId), SQLHelper.Param("@CheckRemark", QcTrigger.Check_Remark),
                                           SQLHelper.Param("@CheckQCStatusId", QcTrigger.Check_QC_Status_Id), SQLHelper.Param("@CheckUserName", QcTrigger.Check_User_Name),
                                           SQLHelper.Param("@CheckHostName", QcTrigger.Check_Host_Name), SQLHelper.Param("@AssignToAppUCatId", QcTrigger.AssignTo_AppUCatId),
                                           SQLHelper.Param("@ApproveRemark", QcTrigger.Approve_Remark), SQLHelper.Param("@ApproveQCStatusId", QcTrigger.Approve_QC_Status_Id),
                                           SQLHelper.Param("@ApproveUserName", QcTrigger.Approve_User_Name), SQLHelper.Param("@ApproveHostName", QcTrigger.Approve_Host_Name),
                                           SQLHelper.Param("@PartyId", QcTrigger.Party_Id), SQLHelper.Param("@POWONo", QcTrigger.PO_WO_No), SQLHelper.Param("@DebitAmount", QcTrigger.Debit_Amount),
                                           SQLHelper.Param("@DueDate", QcTrigger.Due_Date), SQLHelper.Param("@ExpiryDate", QcTrigger.Expiry_Date), SQLHelper.Param("@Status", QcTrigger.Status),
                                           SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    Public Function GetTaskForPlanning(ByVal ProjID As Integer, ByVal ParantTID As String, ByVal UserName As String, ByVal HostName As String) As DataTable
        ' The ParantTID argument is sent as @ParentTreeId, together with the project id and the
        ' caller's user and host names.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetTaskForPlanning", SQLHelper.Param("@ProjId", ProjID), SQLHelper.Param("@ParentTreeId", ParantTID),
                                             SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    Public Function GetTaskForchildPlanning(ByVal ProjID As Integer, ByVal ParantTID As String, ByVal UserName As String, ByVal HostName As String, ByVal level As Integer) As DataTable
        ' Takes the same inputs as GetTaskForPlanning plus an integer level, sent as @Level, and
        ' calls a separate procedure.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcTrigger_GetTaskForchildPlanning", SQLHelper.Param("@ProjId", ProjID), SQLHelper.Param("@ParentTreeId", ParantTID),
                                             SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName), SQLHelper.Param("@Level", level))
    End Function
End Class
