''' <summary>
''' Holds one trigger record as plain properties with no logic. It refers by id to a project, task,
''' SpotList_Id and QCList_Id, and has paired source and target fields: Project_Id with
''' ToProject_Id, and TreeId with ToTreeId. Entry_Date is a non-nullable DateTime, so an unset value
''' reads as DateTime.MinValue.
''' </summary>
Public Class QcTriggerEntity
    Public Property QCT_Id As Integer
    Public Property Project_Id As Integer
    Public Property Task_No As Integer
    Public Property SpotList_Id As Integer
    Public Property QCList_Id As Integer
    Public Property QCT_Type_No As Integer
    Public Property QCT_Type_Id As Integer
    Public Property QCMandatory_For As Integer
    Public Property Due_Days As Integer
    Public Property Expiry_in_Days As Integer
    Public Property AssignTo_UCatId_Check As Integer
    Public Property AssignTo_UCatId_App As Integer
    Public Property Remarks As String
    Public Property Entry_Date As DateTime
    Public Property Status As Integer
    Public Property ToProject_Id As Integer
    Public Property TreeId As String
    Public Property ToTreeId As String
    Public Property LibLabourTask As Integer
End Class
