Imports System.Data

Public Class RERASubmissionDL
    ''' <summary>
    ''' One SQLHelper per instance, shared by every method in this class.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetRERA_Submission(ByVal intProjID As Integer) As DataTable
        ' The project id is the only input.
        Return objSQLHelper.ExecuteDataTable("SP_Web_RERASubmission_GetRERA_Submission", SQLHelper.Param("@ProjId", intProjID))
    End Function

    Public Function NewRERASubmission(ByVal intProjID As Integer, ByVal strUserName As String) As String
        ' Convert.ToString turns a Nothing or DBNull scalar into String.Empty, so the caller gets
        ' text in every case and cannot tell a missing result from an empty one. The next two
        ' methods return their results the same way.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_RERASubmission_NewRERASubmission", SQLHelper.Param("@ProjId", intProjID), SQLHelper.Param("@UserName", strUserName)))
    End Function

    Public Function UpdateRERASubmissionStatus(ByVal intSubmissionId As Integer, ByVal strApprovedBy As String, ByVal intStatus As Integer) As String
        ' The approver's name and an integer status are sent with the submission id, and the
        ' scalar result is returned as text.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_RERASubmission_UpdateRERASubmissionStatus", SQLHelper.Param("@SubmissionId", intSubmissionId),
                                                           SQLHelper.Param("@ApprovedBy", strApprovedBy), SQLHelper.Param("@Status", intStatus)))
    End Function

    Public Function SubmitRERA(ByVal intSubmissionId As Integer, ByVal dateSubmissionDate As DateTime) As String
        ' The submission date is supplied by the caller rather than taken here.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_RERASubmission_SubmitRERA", SQLHelper.Param("@SubmissionId", intSubmissionId), SQLHelper.Param("@SubmissionDate", dateSubmissionDate)))
    End Function

    Public Function GetProjectList(ByVal strUserName As String, ByVal GUID As Integer, ByVal UserId As String) As DataTable
        ' Unlike QcTriggerDL.GetProjectList, this also sends a UserId string alongside the user
        ' name and GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_RERASubmission_GetProjectList", SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function GetSubmitionDetails(ByVal intProjID As Integer) As DataTable
        ' The project id is the only input for the submission details.
        Return objSQLHelper.ExecuteDataTable("SP_Web_RERASubmission_GetSubmitionDetails", SQLHelper.Param("@ProjId", intProjID))
    End Function

    Public Function GetSubmitionTaskDetails(ByVal intProjID As Integer, ByVal Building_Id As Integer, ByVal Stage_ID As Integer) As DataTable
        ' Narrows the project's task details by building id and stage id.
        Return objSQLHelper.ExecuteDataTable("SP_Web_RERASubmission_GetSubmitionTaskDetails", SQLHelper.Param("@ProjId", intProjID), SQLHelper.Param("@BuildingId", Building_Id),
                                             SQLHelper.Param("@StageId", Stage_ID))
    End Function

    Public Function RERASubmissionHeaderInsert(ByVal intProjID As Integer, ByVal NowDate As DateTime, ByVal Created_By As String) As Integer
        ' The date is passed in as NowDate rather than read here, so the caller controls the
        ' timestamp recorded for the header. The result is whatever ExecuteInteger returns for the
        ' procedure.
        Return objSQLHelper.ExecuteInteger("SP_Web_RERASubmission_RERASubmissionHeaderInsert", SQLHelper.Param("@ProjId", intProjID), SQLHelper.Param("@NowDate", NowDate),
                                           SQLHelper.Param("@CreatedBy", Created_By))
    End Function

    Public Function RERASubmissionDetailInsert(ByVal Submission_Id As Integer, ByVal Building_Name As String, ByVal Task_Identification_1 As Integer, ByVal Task_Identification_4 As Integer, ByVal Tasks_Count As Integer, ByVal Tasks_Completed As Integer, ByVal Cost_Estimated As String, ByVal Cost_Incurred As String) As Integer
        ' Each detail row carries a Submission_Id, which ties it to a submission header. The
        ' estimated and incurred costs are passed as strings with no parsing here. The task counts
        ' are integers.
        Return objSQLHelper.ExecuteInteger("SP_Web_RERASubmission_RERASubmissionDetailInsert", SQLHelper.Param("@SubmissionId", Submission_Id), SQLHelper.Param("@BuildingName", Building_Name),
                                           SQLHelper.Param("@TaskIdentification1", Task_Identification_1), SQLHelper.Param("@TaskIdentification4", Task_Identification_4),
                                           SQLHelper.Param("@TasksCount", Tasks_Count), SQLHelper.Param("@TasksCompleted", Tasks_Completed), SQLHelper.Param("@CostEstimated", Cost_Estimated),
                                           SQLHelper.Param("@CostIncurred", Cost_Incurred))
    End Function
End Class
