Imports System.Data

Public Class MaterialBrandDL
    ''' <summary>
    ''' Each instance owns its SQLHelper. Every method here makes one stored-procedure call through
    ''' it and keeps no other state.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetMaterialBrandforMaterial(ByVal intMaterialNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialBrand_GetMaterialBrandforMaterial", SQLHelper.Param("@MaterialNo", intMaterialNo))
    End Function

    Public Function GetMaterialBrandPagewise(ByVal brandName As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_MaterialBrand_GetMaterialBrandPagewise", SQLHelper.Param("@BrandName", brandName))
    End Function

    Public Function GetMaterialBrand() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialBrand_GetMaterialBrand")
    End Function

    Public Function MaterialBrandInsert(ByVal strMatTreeId As String, ByVal intMatId As Integer) As Integer
        ' Links a material tree node to a brand. The intMatId argument is sent as @BrandId.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialBrand_MaterialBrandInsert", SQLHelper.Param("@MatTreeId", strMatTreeId), SQLHelper.Param("@BrandId", intMatId))
    End Function

    Public Function MaterialBrandDelete(ByVal strMatTreeId As String, ByVal intMatId As Integer) As Integer
        ' Takes the same pair as MaterialBrandInsert, with the same @BrandId naming.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialBrand_MaterialBrandDelete", SQLHelper.Param("@MatTreeId", strMatTreeId), SQLHelper.Param("@BrandId", intMatId))
    End Function

    Public Function GetBrandList(ByVal id As Integer, ByVal status As Integer, ByVal brandName As String, ByVal Guid As Integer) As DataTable
        ' The id argument goes out as @MaterialNo, alongside a status filter, a brand-name filter
        ' and the GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialBrand_GetBrandList", SQLHelper.Param("@MaterialNo", id), SQLHelper.Param("@Status", status),
                                             SQLHelper.Param("@BrandName", brandName), SQLHelper.Param("@GUID", Guid))
    End Function

    Public Function BrandInsertUpdate(ByVal objMaterialBrands As HighriseEntityFramework.MaterialBrands) As Integer
        ' Reads Id, Brand, Guid and UserName from the entity. Its other properties are not sent.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialBrand_BrandInsertUpdate", SQLHelper.Param("@Id", objMaterialBrands.Id), SQLHelper.Param("@Brand", objMaterialBrands.Brand),
                                           SQLHelper.Param("@GUID", objMaterialBrands.Guid), SQLHelper.Param("@UserName", objMaterialBrands.UserName))
    End Function
End Class
