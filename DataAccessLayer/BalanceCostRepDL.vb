Imports System.Data

Public Class BalanceCostRepDL
    ''' <summary>
    ''' Each instance owns one SQLHelper. The BL builds a new instance for every call, so no helper
    ''' is shared between calls.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetProjectist(ByVal RoleId As String, ByVal GUID As Integer, ByVal UserId As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_BalanceCostRep_GetProjectist", SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@UserId", UserId))
    End Function

    Public Function SelectedProjectList(ByVal strProjectList As String, ByVal GUID As Integer) As Integer
        ' The whole comma-separated list travels as one @ProjectList string, and nothing here
        ' splits it.
        Return objSQLHelper.ExecuteInteger("SP_Web_BalanceCostRep_SelectedProjectList", SQLHelper.Param("@ProjectList", strProjectList), SQLHelper.Param("@GUID", GUID))
    End Function

End Class
