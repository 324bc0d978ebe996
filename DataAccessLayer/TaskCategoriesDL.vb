Imports System.Data

Public Class TaskCategoriesDL
    ''' <summary>
    ''' Each instance owns its own helper, and every method below runs its stored procedure through
    ''' it.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function TaskCategoriesDelete(ByVal intId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskCategories_TaskCategoriesDelete", SQLHelper.Param("@Id", intId))
    End Function

    ''' <summary>
    ''' Only the id, name and SAC code are sent. The library number, category type and GUID given at
    ''' insert cannot be changed through this call.
    ''' </summary>
    Public Function TaskCategoriesUpdate(ByVal intId As Integer, ByVal strName As String, ByVal SAC_Code As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskCategories_TaskCategoriesUpdate", SQLHelper.Param("@Id", intId), SQLHelper.Param("@Name", strName), SQLHelper.Param("@SAC_Code", SAC_Code))
    End Function

    ''' <summary>
    ''' The library number, category type and GUID are supplied only here. The returned integer is
    ''' whatever ExecuteInteger produces for this procedure; nothing in this class interprets it.
    ''' </summary>
    Public Function TaskCategoriesInsert(ByVal strName As String, ByVal intLibNo As Integer, ByVal intCatTypeId As Integer, ByVal GUID As Integer, ByVal SAC_Code As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskCategories_TaskCategoriesInsert", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@CatTypeId", intCatTypeId), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@SAC_Code", SAC_Code))
    End Function

    ''' <summary>
    ''' This returns a DataSet rather than a DataTable, so it can carry more than one result set.
    ''' The name filter, page index and page size are passed through unchanged, with no range
    ''' checks.
    ''' </summary>
    Public Function GetTaskCategories(ByVal intLibNo As Integer, ByVal intCatTypeId As Integer, ByVal strCatName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_TaskCategories_GetTaskCategories", SQLHelper.Param("@LibNo", intLibNo), SQLHelper.Param("@CatTypeId", intCatTypeId),
                                           SQLHelper.Param("@CatName", strCatName), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function CheckCategoryLibrary(ByVal intCategoryCode As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskCategories_CheckCategoryLibrary", SQLHelper.Param("@CategoryCode", intCategoryCode))
    End Function

    ''' <summary>
    ''' The code type goes through as given, and the rows come back exactly as the procedure returns
    ''' them.
    ''' </summary>
    Public Function GetHSNSAC_Code(ByVal Code_Type As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskCategories_GetHSNSAC_Code", SQLHelper.Param("@Code_Type", Code_Type))
    End Function
End Class
