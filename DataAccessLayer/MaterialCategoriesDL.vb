Imports System.Data

Public Class MaterialCategoriesDL
    ''' <summary>
    ''' Each instance owns its SQLHelper, and all methods call stored procedures through it.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function MaterialCategoriesDelete(ByVal intId As Integer) As Integer
        ' Deletes by id alone. Whether the category is still in use is answered separately by
        ' CheckMatetrialCategoryISUsed, which also takes the type.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialCategories_MaterialCategoriesDelete", SQLHelper.Param("@Id", intId))
    End Function

    Public Function MaterialCategoriesUpdate(ByVal intId As Integer, ByVal intType As Integer, ByVal strName As String, ByVal GUID As Integer, ByVal HSNSAC_Code As String) As Integer
        ' The HSNSAC_Code argument is sent under the same @HSNSACCode name that
        ' MaterialCategoriesInsert uses for its HSN_Code argument.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialCategories_MaterialCategoriesUpdate", SQLHelper.Param("@Id", intId), SQLHelper.Param("@Type", intType),
                                           SQLHelper.Param("@Name", strName), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@HSNSACCode", HSNSAC_Code))
    End Function

    Public Function MaterialCategoriesInsert(ByVal intType As Integer, ByVal strName As String, ByVal GUID As Integer, ByVal HSN_Code As String) As Integer
        ' Sends no @Id, unlike MaterialCategoriesUpdate. Any new id is produced by the procedure
        ' and reported through ExecuteInteger.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialCategories_MaterialCategoriesInsert", SQLHelper.Param("@Type", intType), SQLHelper.Param("@Name", strName),
                                           SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@HSNSACCode", HSN_Code))
    End Function

    Public Function GetMaterialCategories(ByVal intType As Integer, ByVal strMaterialCatName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        ' The page index and page size go through unchanged. No conversion between zero-based and
        ' one-based numbering happens in this method.
        Return objSQLHelper.ExecuteDataset("SP_Web_MaterialCategories_GetMaterialCategories", SQLHelper.Param("@Type", intType), SQLHelper.Param("@Name", strMaterialCatName),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetProjectCategories(ByVal intType As Integer, ByVal strCatName As String, ByVal GUID As Integer) As DataSet
        ' Project categories use the same procedure prefix as material categories, but this call
        ' sends no paging values.
        Return objSQLHelper.ExecuteDataset("SP_Web_MaterialCategories_GetProjectCategories", SQLHelper.Param("@Type", intType), SQLHelper.Param("@Name", strCatName),
                                           SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function ProjectCategory_InsertUpdate(ByVal ProjCat_Id As Integer, ByVal Cat_Type As Integer, ByVal Category As String, ByVal GUID As Integer) As Integer
        ' Unlike the material side, with its separate insert and update methods, project
        ' categories use one call that carries the id alongside type, name and GUID.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialCategories_ProjectCategory_InsertUpdate", SQLHelper.Param("@Id", ProjCat_Id), SQLHelper.Param("@Type", Cat_Type),
                                           SQLHelper.Param("@Name", Category), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function CheckMatetrialCategoryISUsed(ByVal MCat_Id As Integer, ByVal MCat_Type As Integer) As DataTable
        ' Sends id and type, so the same id can be checked against different category types.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialCategories_CheckMatetrialCategoryISUsed", SQLHelper.Param("@Id", MCat_Id), SQLHelper.Param("@Type", MCat_Type))
    End Function

    Public Function ProjectCategoriesDelete(ByVal intId As Integer, ByVal username As String, ByVal hostname As String) As Integer
        ' Unlike MaterialCategoriesDelete, this delete also carries the caller's user and host
        ' names.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialCategories_ProjectCategoriesDelete", SQLHelper.Param("@Id", intId), SQLHelper.Param("@UserName", username),
                                           SQLHelper.Param("@HostName", hostname))
    End Function
End Class
