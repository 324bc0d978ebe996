Imports System.Data
Imports HighriseEntityFramework

Public Class QcCategoriesDL
    ''' <summary>
    ''' One SQLHelper is created for each QcCategoriesDL instance and every method below shares it.
    ''' Each method is a single stored-procedure call with no checks of its own, so input validation
    ''' and error handling rest with the caller and with SQLHelper.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetCategoryDetails(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' The page index and page size go to the procedure exactly as given, with no range check
        ' here. The whole DataSet is returned, so the caller can read every result set the
        ' procedure produces.
        Return objSQLHelper.ExecuteDataset("SP_Web_QcCategories_GetCategoryDetails", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CatTypeId", intCatTypeId),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetDuplicateQcCategory(ByVal intGuid As Integer, ByVal strCategoryName As String, ByVal intCatTypeId As Integer) As DataTable
        ' No category id is sent, so the lookup cannot leave out the record being edited. A caller
        ' using this before an update must decide for itself whether a returned row is that same
        ' category.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcCategories_GetDuplicateQcCategory", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CategoryName", strCategoryName),
                                             SQLHelper.Param("@CatTypeId", intCatTypeId))
    End Function

    Public Function InsertQcCategory(ByVal QcCat As QcCategoryEntity, ByVal intGuid As Integer, ByVal UserName As String) As Integer
        ' Only Category_Name and CatType_Id are read from the entity. QCCat_Id is not sent on
        ' insert, unlike UpdateQcCategory.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcCategories_InsertQcCategory", SQLHelper.Param("@CategoryName", QcCat.Category_Name), SQLHelper.Param("@CatTypeId", QcCat.CatType_Id),
                                           SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function DeleteQCCategory(ByVal QcCat As QcCategoryEntity) As Integer
        ' Only QCCat_Id is read from the entity. No GUID or user name is passed, unlike the insert
        ' and update calls.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcCategories_DeleteQCCategory", SQLHelper.Param("@QCCatId", QcCat.QCCat_Id))
    End Function

    Public Function UpdateQcCategory(ByVal QcCat As QcCategoryEntity, ByVal intGuid As Integer, ByVal UserName As String) As Integer
        ' Sends the same values as InsertQcCategory plus QCCat_Id.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcCategories_UpdateQcCategory", SQLHelper.Param("@QCCatId", QcCat.QCCat_Id), SQLHelper.Param("@CategoryName", QcCat.Category_Name),
                                           SQLHelper.Param("@CatTypeId", QcCat.CatType_Id), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName))
    End Function
End Class
