' Passes task estimate approval work straight to TaskEstimateApprovalDL. Each method creates a new
' data-access object per call and returns its result unchanged: a paged DataTable for a project
' and tree id, or the string from approve or unapprove.
Imports System.Data
Imports HighriseEntityFramework
Imports DataAccessLayer

Public Class TaskEstimateApprovalBL
    Public Function GetTaskEstimateApproval(ByVal ProjNo As Integer, ByVal Treeid As String, ByVal PageIndex As Integer, ByVal PageSize As Integer) As DataTable
        Dim TaskEstimateApproval As TaskEstimateApprovalDL = New TaskEstimateApprovalDL()
        Return TaskEstimateApproval.GetTaskEstimateApproval(ProjNo, Treeid, PageIndex, PageSize)
    End Function

    Public Function ApproveUnapprove(ByVal objTaskEstimateApproval As TaskEstimateApproval) As String
        Dim TaskEstimateApproval As TaskEstimateApprovalDL = New TaskEstimateApprovalDL()
        Return TaskEstimateApproval.ApproveUnapprove(objTaskEstimateApproval)
    End Function
End Class
