Imports System.Data

Public Class CategoryBudgetDL
    Private objSQLHelper As New SQLHelper

    Public Function GetMaterialDetails(ByVal intType As Integer, ByVal intTaskNo As Integer, ByVal intProjNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_CategoryBudget_GetMaterialDetails", SQLHelper.Param("@Type", intType), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@ProjNo", intProjNo))
    End Function

    Public Function GetLabourDetails(ByVal intType As Integer, ByVal intTaskNo As Integer, ByVal intProjNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_CategoryBudget_GetLabourDetails", SQLHelper.Param("@Type", intType), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@ProjNo", intProjNo))
    End Function

    ''' <summary>
    ''' The procedure name string has to match the database name character for character, so it
    ''' cannot be changed just to follow a renamed method.
    ''' </summary>
    Public Function GetEquipmetDetails(ByVal intType As Integer, ByVal intTaskNo As Integer, ByVal intProjNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_CategoryBudget_GetEquipmetDetails", SQLHelper.Param("@Type", intType), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@ProjNo", intProjNo))
    End Function

End Class
