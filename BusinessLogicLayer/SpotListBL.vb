' Forwards spot list work to one SpotListDL field, created with each SpotListBL and reused across
' its calls. Results come back as DataTables, except unlinked items, which come back as a List of
' SpotItemEntity. Insert, add and remove return the data layer's integer as is.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Public Class SpotListBL
    Dim SpotListDL As New DataAccessLayer.SpotListDL
    Public Function GetAllSpotList(ByVal intGuid As Integer) As DataTable
        Return SpotListDL.GetAllSpotList(intGuid)
    End Function
    ''' <summary>
    ''' The entity type here is SpotItemEntity; the guid, user name and host name travel alongside
    ''' it.
    ''' </summary>
    Public Function SpotListInsertUpdate(ByVal SpotList As HighriseEntityFramework.SpotItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return SpotListDL.SpotListInsertUpdate(SpotList, intGuid, UserName, HostName)
    End Function
    Public Function GetSpotItemBySpotList(ByVal intGuid As Integer, ByVal intSpotList_Id As Integer) As DataTable
        Return SpotListDL.GetSpotItemBySpotList(intGuid, intSpotList_Id)
    End Function
    Public Function GetNotLinkSpotItem(ByVal intGuid As Integer, ByVal intSpotList_Id As Integer, ByVal intSpotCatId As Integer) As List(Of HighriseEntityFramework.SpotItemEntity)
        Return SpotListDL.GetNotLinkSpotItem(intGuid, intSpotList_Id, intSpotCatId)
    End Function
    Public Function GetSpotListBySpotListId(ByVal intGuid As Integer, ByVal SpotListId As Integer) As DataTable
        Return SpotListDL.GetSpotListBySpotListId(intGuid, SpotListId)
    End Function
    Public Function AddItemInSpotList(ByVal intSpotListId As Integer, ByVal intSpotItemId As Integer, ByVal intStatus As Integer, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return SpotListDL.AddItemInSpotList(intSpotListId, intSpotItemId, intStatus, intGuid, UserName, HostName)
    End Function
    ''' <summary>
    ''' The ids arrive as Strings, while AddItemInSpotList takes Integers. No conversion happens in
    ''' this layer, so the data layer receives the text as given.
    ''' </summary>
    Public Function RemoveItemFromSpotList(ByVal SpotListId As String, ByVal SpotItemId As String, ByVal intGuid As Integer) As Integer
        Return SpotListDL.RemoveItemFromSpotList(SpotListId, SpotItemId, intGuid)
    End Function
End Class
