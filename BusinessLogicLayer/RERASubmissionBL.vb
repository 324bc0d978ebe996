' Forwards submission calls to one RERASubmissionDL held for the object's life. These read
' submissions, projects and submission detail. They also create a submission, update its status,
' submit it, and insert header and detail rows. Every argument and result passes through
' unchanged.
Imports DataAccessLayer
Imports HighriseEntityFramework

Public Class RERASubmissionBL

    ''' <summary>
    ''' Shared by every method in the class.
    ''' </summary>
    Private objRERASubmissionDL As New RERASubmissionDL

    Public Function GetRERA_Submission(ByVal intProjID As Integer) As DataTable
        Return objRERASubmissionDL.GetRERA_Submission(intProjID)
    End Function
    ''' <summary>
    ''' Returns the data layer's String result directly; the same holds for the status update and
    ''' submit calls.
    ''' </summary>
    Public Function NewRERASubmission(ByVal intProjID As Integer, ByVal strUserName As String) As String
        Return objRERASubmissionDL.NewRERASubmission(intProjID, strUserName)
    End Function
    Public Function UpdateRERASubmissionStatus(ByVal intSubmissionId As Integer, ByVal strApprovedBy As String, ByVal intStatus As Integer) As String
        Return objRERASubmissionDL.UpdateRERASubmissionStatus(intSubmissionId, strApprovedBy, intStatus)
    End Function
    ''' <summary>
    ''' The submission date is passed as the caller gives it; no current time is read here.
    ''' </summary>
    Public Function SubmitRERA(ByVal intSubmissionId As Integer, ByVal dateSubmissionDate As DateTime) As String
        Return objRERASubmissionDL.SubmitRERA(intSubmissionId, dateSubmissionDate)
    End Function

    Public Function GetProjectList(ByVal strUserName As String, ByVal GUID As Integer, ByVal UserId As String) As DataTable
        Return objRERASubmissionDL.GetProjectList(strUserName, GUID, UserId)
    End Function

    Public Function GetSubmitionDetails(intProjID As Integer) As DataTable
        Return objRERASubmissionDL.GetSubmitionDetails(intProjID)
    End Function

    Public Function GetSubmitionTaskDetails(intProjID As Integer, Building_Id As Integer, Stage_ID As Integer) As DataTable
        Return objRERASubmissionDL.GetSubmitionTaskDetails(intProjID, Building_Id, Stage_ID)
    End Function

    ''' <summary>
    ''' Returns an Integer from the header insert, unlike the String results of the methods above.
    ''' </summary>
    Public Function RERASubmissionHeaderInsert(ByVal intProjID As Integer, ByVal NowDate As DateTime, Created_By As String) As Integer
        Return objRERASubmissionDL.RERASubmissionHeaderInsert(intProjID, NowDate, Created_By)
    End Function

    ''' <summary>
    ''' Detail rows are linked by Submission_Id. Counts are Integers and costs are Strings, and
    ''' neither is converted or checked.
    ''' </summary>
    Public Function RERASubmissionDetailInsert(Submission_Id As Integer, Building_Name As String, Task_Identification_1 As Integer, Task_Identification_4 As Integer, Tasks_Count As Integer, Tasks_Completed As Integer, Cost_Estimated As String, Cost_Incurred As String) As Integer
        Return objRERASubmissionDL.RERASubmissionDetailInsert(Submission_Id, Building_Name, Task_Identification_1, Task_Identification_4, Tasks_Count, Tasks_Completed, Cost_Estimated, Cost_Incurred)
    End Function
End Class
