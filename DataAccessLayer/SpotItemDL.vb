Imports System.Data
Imports HighriseEntityFramework

Public Class SpotItemDL
    ''' <summary>
    ''' Holds the connection string current when this SpotItemDL was constructed.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' First result set only, with an empty DataTable when the procedure selects none.
    ''' </summary>
    Public Function GetSpotCategoryByCatId(ByVal intGuid As Integer, ByVal intCatTypeId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_SpotItem_GetSpotCategoryByCatId", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CatTypeId", intCatTypeId))
    End Function

    ''' <summary>
    ''' Reads the name, description, three category ids and Status from the entity; Spot_Id is not
    ''' sent on insert. The result is the first selected cell converted to Integer, or 0 when
    ''' nothing or NULL is selected.
    ''' </summary>
    Public Function SpotItemInsert(ByVal Spot As SpotItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotItem_SpotItemInsert", SQLHelper.Param("@Spot_Name", Spot.Spot_Name), SQLHelper.Param("@Spot_Description", Spot.Spot_Description),
                                           SQLHelper.Param("@SpotCat1_Id", Spot.SpotCat1_Id), SQLHelper.Param("@SpotCat2_Id", Spot.SpotCat2_Id), SQLHelper.Param("@SpotCat3_Id", Spot.SpotCat3_Id),
                                           SQLHelper.Param("@Status", Spot.Status), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    ''' <summary>
    ''' Sends the same fields as SpotItemInsert, plus Spot_Id to pick the row. All ten values bind
    ''' by parameter name.
    ''' </summary>
    Public Function SpotItemUpdate(ByVal Spot As SpotItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotItem_SpotItemUpdate", SQLHelper.Param("@Spot_Id", Spot.Spot_Id), SQLHelper.Param("@Spot_Name", Spot.Spot_Name),
                                           SQLHelper.Param("@Spot_Description", Spot.Spot_Description), SQLHelper.Param("@SpotCat1_Id", Spot.SpotCat1_Id),
                                           SQLHelper.Param("@SpotCat2_Id", Spot.SpotCat2_Id), SQLHelper.Param("@SpotCat3_Id", Spot.SpotCat3_Id), SQLHelper.Param("@Status", Spot.Status),
                                           SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    ''' <summary>
    ''' Unpaged list for one category type and category name id, returned as the procedure's first
    ''' result set.
    ''' </summary>
    Public Function getSpotItemListByCategory(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCatNameId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_SpotItem_getSpotItemListByCategory", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CatTypeId", intCatTypeId),
                                             SQLHelper.Param("@CatNameId", intCatNameId))
    End Function

    ''' <summary>
    ''' Four filters come before the paging values, and every filter is sent on each call. All
    ''' result sets come back in a DataSet.
    ''' </summary>
    Public Function GetSpotItemDetails(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCatNameId As Integer, ByVal intItemId As Integer, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_SpotItem_GetSpotItemDetails", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CatTypeId", intCatTypeId),
                                           SQLHelper.Param("@CatNameId", intCatNameId), SQLHelper.Param("@ItemId", intItemId),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function DeleteSpotItem(ByVal SpotItem As SpotItemEntity, ByVal intUseName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotItem_DeleteSpotItem", SQLHelper.Param("@Spot_Id", SpotItem.Spot_Id), SQLHelper.Param("@UserName", intUseName))
    End Function

    ''' <summary>
    ''' Lookup of a single item. A missing item yields a table with no rows, or an empty table,
    ''' rather than Nothing, so check Rows.Count.
    ''' </summary>
    Public Function GetSpotItemByItemID(ByVal intGuid As Integer, ByVal intItemId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_SpotItem_GetSpotItemByItemID", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@ItemId", intItemId))
    End Function
End Class
