Imports System.Data
Imports HighriseEntityFramework

Public Class SpotCategoryDL
    ''' <summary>
    ''' Fixed at construction to the connection string current at that moment.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetCategoryDetails(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_SpotCategory_GetCategoryDetails", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CatTypeId", intCatTypeId),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Only Category_Name and CatType_Id are read from the entity; SpotCat_Id is not sent on
    ''' insert. The result is the first selected cell as Integer, or 0.
    ''' </summary>
    Public Function InsertSpotCategory(ByVal SpotCat As SpotCategoryEntity, ByVal intGuid As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotCategory_InsertSpotCategory", SQLHelper.Param("@Category_Name", SpotCat.Category_Name), SQLHelper.Param("@CatType_Id", SpotCat.CatType_Id),
                                           SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' Only SpotCat_Id is read from the entity, so the entity's other fields need not be filled in
    ''' for a delete.
    ''' </summary>
    Public Function DeleteSpotCategory(ByVal SpotCat As SpotCategoryEntity) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotCategory_DeleteSpotCategory", SQLHelper.Param("@SpotCat_Id", SpotCat.SpotCat_Id))
    End Function

    ''' <summary>
    ''' Sends SpotCat_Id together with the same fields as InsertSpotCategory. A Nothing
    ''' Category_Name is sent as NULL.
    ''' </summary>
    Public Function UpdateSpotCategory(ByVal SpotCat As SpotCategoryEntity, ByVal intGuid As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotCategory_UpdateSpotCategory", SQLHelper.Param("@SpotCat_Id", SpotCat.SpotCat_Id), SQLHelper.Param("@Category_Name", SpotCat.Category_Name),
                                           SQLHelper.Param("@CatType_Id", SpotCat.CatType_Id), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName))
    End Function
End Class
