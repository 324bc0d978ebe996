Imports System.Data
Imports HighriseEntityFramework

Public Class SpotListDL
    ''' <summary>
    ''' Fixed at construction to the connection string current at that moment.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetAllSpotList(ByVal intGuid As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_SpotList_GetAllSpotList", SQLHelper.Param("@GUID", intGuid))
    End Function

    ''' <summary>
    ''' A single procedure call with no branching here. SpotList_Id, name, description and Status
    ''' come from a SpotItemEntity, and whether a row is added or changed is decided inside the
    ''' procedure.
    ''' </summary>
    Public Function SpotListInsertUpdate(ByVal SpotList As SpotItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotList_SpotListInsertUpdate", SQLHelper.Param("@SpotList_Id", SpotList.SpotList_Id), SQLHelper.Param("@Spot_Name", SpotList.Spot_Name),
                                           SQLHelper.Param("@Spot_Description", SpotList.Spot_Description), SQLHelper.Param("@Status", SpotList.Status),
                                           SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    Public Function GetSpotItemBySpotList(ByVal intGuid As Integer, ByVal intSpotList_Id As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_SpotList_GetSpotItemBySpotList", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@SpotList_Id", intSpotList_Id))
    End Function

    ''' <summary>
    ''' Turns the first result set into SpotItemEntity objects, one per row in row order. An empty
    ''' result gives an empty list, never Nothing.
    ''' </summary>
    Public Function GetNotLinkSpotItem(ByVal intGuid As Integer, ByVal intSpotList_Id As Integer, ByVal intSpotCatId As Integer) As List(Of SpotItemEntity)
        Dim lstSpotItem As New List(Of SpotItemEntity)
        Dim dt As DataTable = objSQLHelper.ExecuteDataTable("SP_Web_SpotList_GetNotLinkSpotItem", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@SpotList_Id", intSpotList_Id),
                                                            SQLHelper.Param("@SpotCatId", intSpotCatId))
        ' Each column is read by name, so a column missing from the procedure's result raises an
        ' ArgumentException from the DataRow indexer.
        For Each dr As DataRow In dt.Rows
            Dim objSpot As New SpotItemEntity
            ' Spot_Id, the three category ids and Status are assigned straight from the row. These
            ' rely on implicit conversion to the entity's property types, with no NULL handling
            ' here.
            objSpot.Spot_Id = dr("Spot_Id")
            ' ToString turns a DBNull into an empty string, so the name and description never fail
            ' on NULL.
            objSpot.Spot_Name = dr("Spot_Name").ToString()
            objSpot.Spot_Description = dr("Spot_Description").ToString()
            objSpot.SpotCat1_Id = dr("SpotCat1_Id")
            objSpot.SpotCat2_Id = dr("SpotCat2_Id")
            objSpot.SpotCat3_Id = dr("SpotCat3_Id")
            objSpot.Status = dr("Status")
            ' Taken from the argument rather than the row, so every returned item is tagged with
            ' the list it was checked against.
            objSpot.SpotList_Id = intSpotList_Id
            lstSpotItem.Add(objSpot)
        Next
        ' Returns the filled list, which may be empty.
        Return lstSpotItem
    End Function

    Public Function GetSpotListBySpotListId(ByVal intGuid As Integer, ByVal SpotListId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_SpotList_GetSpotListBySpotListId", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@SpotList_Id", SpotListId))
    End Function

    ''' <summary>
    ''' Links one item to a list with a status. The result is the first selected cell as Integer, or
    ''' 0.
    ''' </summary>
    Public Function AddItemInSpotList(ByVal intSpotListId As Integer, ByVal intSpotItemId As Integer, ByVal intStatus As Integer, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotList_AddItemInSpotList", SQLHelper.Param("@SpotList_Id", intSpotListId), SQLHelper.Param("@Spot_Id", intSpotItemId),
                                           SQLHelper.Param("@Status", intStatus), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    ''' <summary>
    ''' The two ids are Strings, so they go as string parameters and SQL Server converts them to the
    ''' procedure's declared parameter types when the call runs.
    ''' </summary>
    Public Function RemoveItemFromSpotList(ByVal SpotListId As String, ByVal SpotItemId As String, ByVal intGuid As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SpotList_RemoveItemFromSpotList", SQLHelper.Param("@SpotList_Id", SpotListId), SQLHelper.Param("@Spot_Id", SpotItemId),
                                           SQLHelper.Param("@GUID", intGuid))
    End Function
End Class
