Imports System.Data
Imports HighriseEntityFramework

''' <summary>
''' Handles QC items and their categories. The category lookup sits beside the item list and detail
''' queries, which share the same GUID, QC type and category filters.
''' </summary>
Public Class QCItemDL
    Private objSQLHelper As New SQLHelper

    Public Function GetQcCategoryByCatId(ByVal intGuid As Integer, ByVal intCatTypeId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCItem_GetQcCategoryByCatId", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@CatTypeId", intCatTypeId))
    End Function

    ''' <summary>
    ''' Insert and update share one command. The entity's QCItem_Id goes along with all of its
    ''' fields, and the three category ids, status, GUID, user name and host name are sent on every
    ''' call.
    ''' </summary>
    Public Function QcItemInsertUpdate(ByVal QcItem As QCItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QCItem_QcItemInsertUpdate", SQLHelper.Param("@QCItemId", QcItem.QCItem_Id), SQLHelper.Param("@QCIName", QcItem.QCI_Name),
                                           SQLHelper.Param("@QCIDesc", QcItem.QCI_Desc), SQLHelper.Param("@QCIDocId", QcItem.QCI_Doc_Id), SQLHelper.Param("@QCIClassId", QcItem.QCI_Class_Id),
                                           SQLHelper.Param("@QCICat1Id", QcItem.QCICat1_Id), SQLHelper.Param("@QCICat2Id", QcItem.QCICat2_Id), SQLHelper.Param("@QCICat3Id", QcItem.QCICat3_Id),
                                           SQLHelper.Param("@Status", QcItem.Status), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    ''' <summary>
    ''' Takes the same first four filters as GetQcItemDetails but returns one unpaged table.
    ''' </summary>
    Public Function getQcItemListByCategory(ByVal intGuid As Integer, ByVal intQcType As Integer, ByVal intCatTypeId As Integer, ByVal intCatNameId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCItem_getQcItemListByCategory", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@QcType", intQcType),
                                             SQLHelper.Param("@CatTypeId", intCatTypeId), SQLHelper.Param("@CatNameId", intCatNameId))
    End Function

    ''' <summary>
    ''' Adds an item id and the paging pair to the four list filters, and returns a DataSet instead
    ''' of a single table.
    ''' </summary>
    Public Function GetQcItemDetails(ByVal intGuid As Integer, ByVal intQcType As Integer, ByVal intCatTypeId As Integer, ByVal intCatNameId As Integer, ByVal intItemId As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_QCItem_GetQcItemDetails", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@QcType", intQcType), SQLHelper.Param("@CatTypeId", intCatTypeId),
                                           SQLHelper.Param("@CatNameId", intCatNameId), SQLHelper.Param("@ItemId", intItemId), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' Only QCItem_Id is read from the entity and its other fields are ignored, so an entity with
    ''' just the id filled in is enough.
    ''' </summary>
    Public Function DeleteQCItem(ByVal QcItem As QCItemEntity, ByVal intGuid As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QCItem_DeleteQCItem", SQLHelper.Param("@QCItemId", QcItem.QCItem_Id), SQLHelper.Param("@GUID", intGuid))
    End Function

    ''' <summary>
    ''' Looks up one item by its id within the given GUID and returns the result as a table.
    ''' </summary>
    Public Function GetQcItemByItemID(ByVal intGuid As Integer, ByVal intItemId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QCItem_GetQcItemByItemID", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@ItemId", intItemId))
    End Function
End Class
