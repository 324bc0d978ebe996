' Forwards QC list operations to one QcItemListDL created with the object. These include listing
' all lists, insert-or-update of a list, and fetching the items in a list. They also cover
' fetching items not yet linked to a list, adding items to a list and removing them. Results are
' returned as the data layer gives them.
Imports System.Collections.Generic
Imports DataAccessLayer
Imports HighriseEntityFramework
Public Class QcItemListBL

    ''' <summary>
    ''' The field has the same name as its type; calls inside the class resolve to this instance.
    ''' </summary>
    Private QcItemListDL As QcItemListDL = New QcItemListDL()


    ''' <summary>
    ''' Get QCItemList 
    ''' </summary>
    Public Function GetAllQcList(intGuid As Integer) As DataTable

        Return QcItemListDL.GetAllQcList(intGuid)

    End Function

    ''' <summary>
    ''' QcListInsert or Update
    ''' </summary>
    Public Function QcListInsertUpdate(QcList As QCItemEntity, intGuid As Integer, UserName As String, HostName As String) As Integer

        Return QcItemListDL.QcListInsertUpdate(QcList, intGuid, UserName, HostName)

    End Function

    ''' <summary>
    ''' GetQcItemByQcList
    ''' </summary>
    Public Function GetQcItemByQcList(intGuid As Integer, intQCList_Id As Integer) As DataTable

        Return QcItemListDL.GetQcItemByQcList(intGuid, intQCList_Id)

    End Function

    ''' <summary>
    ''' GetNotLinkQcItem
    ''' </summary>
    Public Function GetNotLinkQcItem(intGuid As Integer, intQCList_Id As Integer, intQCCatId As Integer) As List(Of QCItemEntity)

        ' The only method here that returns a typed List of QCItemEntity instead of a DataTable.
        Return QcItemListDL.GetNotLinkQcItem(intGuid, intQCList_Id, intQCCatId)

    End Function

    ''' <summary>
    ''' GetQcListByQcListId
    ''' </summary>
    Public Function GetQcListByQcListId(intGuid As Integer, intQCList_Id As Integer) As DataTable

        Return QcItemListDL.GetQcListByQcListId(intGuid, intQCList_Id)

    End Function

    ''' <summary>
    ''' AddItemInQcList
    ''' </summary>
    Public Function AddItemInQcList(intQcListId As Integer, intQcItemId As Integer, intStatus As Integer, intGuid As Integer, UserName As String, HostName As String) As Integer

        ' The status value is passed through without being checked.
        Return QcItemListDL.AddItemInQcList(intQcListId, intQcItemId, intStatus, intGuid, UserName, HostName)

    End Function

    ''' <summary>
    ''' RemoveItemFromQcList
    ''' </summary>
    Public Function RemoveItemFromQcList(QCItemId As String, QCListid As String, intGuid As Integer) As Integer

        ' Item and list ids are Strings here, while AddItemInQcList takes Integers; no conversion
        ' happens in this class.
        Return QcItemListDL.RemoveItemFromQcList(QCItemId, QCListid, intGuid)

    End Function

End Class
