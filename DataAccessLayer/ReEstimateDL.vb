Imports System.Data

Public Class ReEstimateDL
    ''' <summary>
    ''' One SQLHelper per instance, shared by every method. Seven re-estimate methods below all end
    ''' with the same user name, computer name, LibTaskNo and typeNo arguments.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetMaterialLibListForReEstimate(ByVal intLibNo As Integer) As DataTable
        ' The three library-list getters differ only in the procedure they call, and each takes
        ' just a library number.
        Return objSQLHelper.ExecuteDataTable("SP_Web_ReEstimate_GetMaterialLibListForReEstimate", SQLHelper.Param("@LibNo", intLibNo))
    End Function

    Public Function GetLabourLibListForReEstimate(ByVal intLibNo As Integer) As DataTable
        ' Uses the same LibNo input as the material list.
        Return objSQLHelper.ExecuteDataTable("SP_Web_ReEstimate_GetLabourLibListForReEstimate", SQLHelper.Param("@LibNo", intLibNo))
    End Function

    Public Function GetEquipmentLibListForReEstimate(ByVal intLibNo As Integer) As DataTable
        ' Uses the same LibNo input as the material list.
        Return objSQLHelper.ExecuteDataTable("SP_Web_ReEstimate_GetEquipmentLibListForReEstimate", SQLHelper.Param("@LibNo", intLibNo))
    End Function

    ' SqlClient has no mapping for Char, so the Y/N flags go as one-character strings.
    Public Function ReEstimateAllQty(ByVal strTreeID As String, ByVal addMissing As Char, ByVal removeExtra As Char, ByVal reasonId As Integer, ByVal strRemark As String, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' Takes no item number, unlike the material, labour and equipment quantity methods, but
        ' otherwise sends the same parameters in the same order. A Char cannot be Nothing: a
        ' Nothing argument becomes ChrW(0), which CStr turns into a one-character string, not an
        ' empty one.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateAllQty", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@AddMissing", CStr(addMissing)),
                                           SQLHelper.Param("@RemoveExtra", CStr(removeExtra)), SQLHelper.Param("@ReasonId", reasonId), SQLHelper.Param("@Remark", strRemark),
                                           SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function ReEstimateMaterialQty(ByVal strTreeID As String, ByVal intMaterialNo As Integer, ByVal addMissing As Char, ByVal removeExtra As Char, ByVal reasonId As Integer, ByVal strRemark As String, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' Sends the material number straight after the tree id, then the same flags, reason,
        ' remark and trailing values as ReEstimateAllQty.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateMaterialQty", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@MaterialNo", intMaterialNo),
                                           SQLHelper.Param("@AddMissing", CStr(addMissing)), SQLHelper.Param("@RemoveExtra", CStr(removeExtra)), SQLHelper.Param("@ReasonId", reasonId),
                                           SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName),
                                           SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function ReEstimateLabourQty(ByVal strTreeID As String, ByVal intLabourNo As Integer, ByVal addMissing As Char, ByVal removeExtra As Char, ByVal reasonId As Integer, ByVal strRemark As String, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' Has the same layout as ReEstimateMaterialQty, with a labour number in place of the
        ' material number.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateLabourQty", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@LabourNo", intLabourNo),
                                           SQLHelper.Param("@AddMissing", CStr(addMissing)), SQLHelper.Param("@RemoveExtra", CStr(removeExtra)), SQLHelper.Param("@ReasonId", reasonId),
                                           SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName),
                                           SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function ReEstimateEquipmentQty(ByVal strTreeID As String, ByVal intEquipmentNo As Integer, ByVal addMissing As Char, ByVal removeExtra As Char, ByVal reasonId As Integer, ByVal strRemark As String, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' Has the same layout as ReEstimateMaterialQty, with an equipment number in place of the
        ' material number.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateEquipmentQty", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@EquipmentNo", intEquipmentNo),
                                           SQLHelper.Param("@AddMissing", CStr(addMissing)), SQLHelper.Param("@RemoveExtra", CStr(removeExtra)), SQLHelper.Param("@ReasonId", reasonId),
                                           SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName),
                                           SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function ReEstimateMaterialCost(ByVal strTreeID As String, ByVal intMaterialNo As Integer, ByVal reasonId As Integer, ByVal strRemark As String, ByVal intAllTasks As Integer, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' The cost methods take no AddMissing or RemoveExtra flags. Instead, an integer AllTasks
        ' sits between the remark and the user name, so calls by position cannot be copied between
        ' the quantity and cost methods.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateMaterialCost", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@MaterialNo", intMaterialNo),
                                           SQLHelper.Param("@ReasonId", reasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@AllTasks", intAllTasks),
                                           SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function ReEstimateLabourCost(ByVal strTreeID As String, ByVal intLabourNo As Integer, ByVal reasonId As Integer, ByVal strRemark As String, ByVal intAllTasks As Integer, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' Has the same layout as ReEstimateMaterialCost, with a labour number.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateLabourCost", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@LabourNo", intLabourNo),
                                           SQLHelper.Param("@ReasonId", reasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@AllTasks", intAllTasks),
                                           SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function ReEstimateEquipmentCost(ByVal strTreeID As String, ByVal intEquipmentNo As Integer, ByVal reasonId As Integer, ByVal strRemark As String, ByVal intAllTasks As Integer, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        ' Has the same layout as ReEstimateMaterialCost, with an equipment number.
        Return objSQLHelper.ExecuteInteger("SP_Web_ReEstimate_ReEstimateEquipmentCost", SQLHelper.Param("@TreeId", strTreeID), SQLHelper.Param("@EquipmentNo", intEquipmentNo),
                                           SQLHelper.Param("@ReasonId", reasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@AllTasks", intAllTasks),
                                           SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@LibTaskNo", LibTaskNo), SQLHelper.Param("@TypeNo", typeNo))
    End Function

    Public Function GetUserRightsForReEstimateCompletedAndStartedTasks(ByVal strUserName As String, ByVal UserId As String) As DataTable
        ' Calls SP_Web_ReEstimate_GetUserRightsReEstimateStartedTasks with both the user name and
        ' a string user id, the same user id form used in RERASubmissionDL.GetProjectList.
        Return objSQLHelper.ExecuteDataTable("SP_Web_ReEstimate_GetUserRightsReEstimateStartedTasks", SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function GetTaskLibraryList(ByVal PROJNO As Integer) As DataTable
        ' The project number is the only input, sent as @ProjNo.
        Return objSQLHelper.ExecuteDataTable("SP_Web_ReEstimate_GetTaskLibraryList", SQLHelper.Param("@ProjNo", PROJNO))
    End Function

    Public Function GetProjectWiseRate(ByVal PROJNO As Integer) As DataTable
        ' Takes the same single project number as GetTaskLibraryList.
        Return objSQLHelper.ExecuteDataTable("SP_Web_ReEstimate_GetProjectWiseRate", SQLHelper.Param("@ProjNo", PROJNO))
    End Function
End Class
