Imports System.Data
Imports DataAccessLayer

''' <summary>
''' Project list and project selection for the balance cost report. Each method creates a new
''' BalanceCostRepDL for the call.
''' </summary>
Public Class BalanceCostRepBL

    Public Function GetProjectist(ByVal RoleId As String, ByVal GUID As Integer, ByVal UserId As String) As DataTable
        Dim objBalanceCostRepDL As New BalanceCostRepDL
        Return objBalanceCostRepDL.GetProjectist(RoleId, GUID, UserId)
    End Function

    ''' <summary>
    ''' strProjectList is the comma-separated list of project numbers the report prints.
    ''' </summary>
    Public Function SelectedProjectList(ByVal strProjectList As String, ByVal GUID As Integer) As Integer
        Dim objBalanceCostRepDL As New BalanceCostRepDL
        Return objBalanceCostRepDL.SelectedProjectList(strProjectList, GUID)
    End Function

End Class
