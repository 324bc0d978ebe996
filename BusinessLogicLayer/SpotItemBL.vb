' Passes spot item queries and changes to one SpotItemDL kept for the life of the SpotItemBL,
' returning its DataTables and integers as they come. Insert and update carry a user name and host
' name alongside the entity and guid. Delete carries only the entity and a user name string.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Public Class SpotItemBL
    ''' <summary>
    ''' Created along with the object, so every call on this instance uses the same data-layer
    ''' object.
    ''' </summary>
    Dim SpotItemDL As New DataAccessLayer.SpotItemDL

    Public Function GetSpotCategoryByCatId(ByVal intGuid As Integer, ByVal intCatTypeId As Integer) As DataTable
        Return SpotItemDL.GetSpotCategoryByCatId(intGuid, intCatTypeId)
    End Function
    Public Function SpotItemInsert(ByVal Spot As HighriseEntityFramework.SpotItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return SpotItemDL.SpotItemInsert(Spot, intGuid, UserName, HostName)
    End Function
    Public Function SpotItemUpdate(ByVal Spot As HighriseEntityFramework.SpotItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return SpotItemDL.SpotItemUpdate(Spot, intGuid, UserName, HostName)
    End Function
    ''' <summary>
    ''' Filters by guid, category type and category name id without paging. GetSpotItemDetails adds
    ''' an item id and the paging pair.
    ''' </summary>
    Public Function getSpotItemListByCategory(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCatNameId As Integer) As DataTable
        Return SpotItemDL.getSpotItemListByCategory(intGuid, intCatTypeId, intCatNameId)
    End Function
    Public Function GetSpotItemDetails(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCatNameId As Integer, ByVal intItemId As Integer, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return SpotItemDL.GetSpotItemDetails(intGuid, intCatTypeId, intCatNameId, intItemId, intCurrentPageIndex, intPageSize)
    End Function
    ''' <summary>
    ''' The second parameter is named intUseName but is a String; it passes straight to
    ''' DeleteSpotItem.
    ''' </summary>
    Public Function DeleteSpotItem(ByVal SpotItem As HighriseEntityFramework.SpotItemEntity, ByVal intUseName As String) As Integer
        Return SpotItemDL.DeleteSpotItem(SpotItem, intUseName)
    End Function
    Public Function GetSpotItemByItemID(ByVal intGuid As Integer, ByVal intItemId As Integer) As DataTable
        Return SpotItemDL.GetSpotItemByItemID(intGuid, intItemId)
    End Function
End Class
