Imports System.Data
Imports HighriseEntityFramework

Public Class QcItemListDL
    ''' <summary>
    ''' As in the other data classes here, one SQLHelper per instance serves every method, and each
    ''' method is one stored-procedure call.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetAllQcList(ByVal intGuid As Integer) As DataTable
        ' The GUID is the only input. Any filtering of the lists happens inside the procedure.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcItemList_GetAllQcList", SQLHelper.Param("@GUID", intGuid))
    End Function

    Public Function QcListInsertUpdate(ByVal QcList As QCItemEntity, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        ' One procedure serves both insert and update. QCList_Id is sent along with the name,
        ' description and status, so which path runs is decided inside the procedure, not here.
        ' GUID, user name and host name come from the arguments rather than from the entity.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcItemList_QcListInsertUpdate", SQLHelper.Param("@QCListId", QcList.QCList_Id), SQLHelper.Param("@QCLName", QcList.QCL_Name),
                                           SQLHelper.Param("@QCLDesc", QcList.QCL_Desc), SQLHelper.Param("@Status", QcList.Status), SQLHelper.Param("@GUID", intGuid),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    Public Function GetQcItemByQcList(ByVal intGuid As Integer, ByVal intQCList_Id As Integer) As DataTable
        ' Returns the procedure's rows unchanged as a DataTable, unlike GetNotLinkQcItem, which
        ' maps its rows into entities.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcItemList_GetQcItemByQcList", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@QCListId", intQCList_Id))
    End Function

    Public Function GetNotLinkQcItem(ByVal intGuid As Integer, ByVal intQCList_Id As Integer, ByVal intQCCatId As Integer) As List(Of QCItemEntity)
        ' The list starts empty, so a result with no rows gives an empty list rather than Nothing.
        Dim lstQcItem As New List(Of QCItemEntity)
        For Each dr As DataRow In objSQLHelper.ExecuteDataTable("SP_Web_QcItemList_GetNotLinkQcItem", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@QCListId", intQCList_Id),
                                                                 SQLHelper.Param("@QCCatId", intQCCatId)).Rows
            ' Only QCItem_Id, QCI_Name and QCI_Desc are filled, and every other property of each
            ' entity keeps its default. A DBNull name or description becomes an empty string
            ' through ToString. The id is taken from the row's Object value and converted
            ' implicitly to the property's type.
            lstQcItem.Add(New QCItemEntity With {.QCItem_Id = dr("QCItem_Id"), .QCI_Name = dr("QCI_Name").ToString, .QCI_Desc = dr("QCI_Desc").ToString})
        Next
        Return lstQcItem
    End Function

    Public Function GetQcListByQcListId(ByVal intGuid As Integer, ByVal intQCList_Id As Integer) As DataTable
        ' Takes the same GUID and list id as GetQcItemByQcList but calls a separate procedure.
        Return objSQLHelper.ExecuteDataTable("SP_Web_QcItemList_GetQcListByQcListId", SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@QCListId", intQCList_Id))
    End Function

    Public Function AddItemInQcList(ByVal intQcListId As Integer, ByVal intQcItemId As Integer, ByVal intStatus As Integer, ByVal intGuid As Integer, ByVal UserName As String, ByVal HostName As String) As Integer
        ' Each call passes a single QC item id, so linking several items to a list takes one call
        ' per item. The status goes in as an integer.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcItemList_AddItemInQcList", SQLHelper.Param("@QCListId", intQcListId), SQLHelper.Param("@QCItemId", intQcItemId),
                                           SQLHelper.Param("@Status", intStatus), SQLHelper.Param("@GUID", intGuid), SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName))
    End Function

    Public Function RemoveItemFromQcList(ByVal QCItemId As String, ByVal QCListid As String, ByVal intGuid As Integer) As Integer
        ' Unlike AddItemInQcList, the item id and list id arrive here as strings and are handed to
        ' SQLHelper.Param without conversion. No user or host name is sent for the removal.
        Return objSQLHelper.ExecuteInteger("SP_Web_QcItemList_RemoveItemFromQcList", SQLHelper.Param("@QCItemId", QCItemId), SQLHelper.Param("@QCListId", QCListid), SQLHelper.Param("@GUID", intGuid))
    End Function
End Class
