Imports System.Data
Imports DataAccessLayer

''' <summary>
''' Material, labour and equipment rows of a project task. Each method creates a new
''' CategoryBudgetDL for the call.
''' </summary>
Public Class CategoryBudgetBL

    Public Function GetMaterialDetails(ByVal intType As Integer, ByVal intTaskNo As Integer, ByVal intProjNo As Integer) As DataTable
        Dim objCategoryBudgetDL As New CategoryBudgetDL
        Return objCategoryBudgetDL.GetMaterialDetails(intType, intTaskNo, intProjNo)
    End Function

    Public Function GetLabourDetails(ByVal intType As Integer, ByVal intTaskNo As Integer, ByVal intProjNo As Integer) As DataTable
        Dim objCategoryBudgetDL As New CategoryBudgetDL
        Return objCategoryBudgetDL.GetLabourDetails(intType, intTaskNo, intProjNo)
    End Function

    Public Function GetEquipmetDetails(ByVal intType As Integer, ByVal intTaskNo As Integer, ByVal intProjNo As Integer) As DataTable
        Dim objCategoryBudgetDL As New CategoryBudgetDL
        Return objCategoryBudgetDL.GetEquipmetDetails(intType, intTaskNo, intProjNo)
    End Function

End Class
