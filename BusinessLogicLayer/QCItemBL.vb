' Forwards QC item operations to QCItemDL and returns its results without change. These cover
' category lookup, insert-or-update, listing by category, paged detail, deletion and single-item
' fetch. Every call on one QcItemBL goes through the same data-layer object held in its field.
' Nothing else is stored.
Imports DataAccessLayer
Imports HighriseEntityFramework
Public Class QcItemBL

    ''' <summary>
    ''' Created once for each QcItemBL, so all its methods share one QCItemDL for the life of this
    ''' object.
    ''' </summary>
    Private objQcItemDL As QCItemDL = New QCItemDL()

    ''' <summary>
    ''' Get QcCategoryDetails
    ''' </summary>
    Public Function GetQcCategoryByCatId(intGuid As Integer, intCatTypeId As Integer) As DataTable

        Return objQcItemDL.GetQcCategoryByCatId(intGuid, intCatTypeId)

    End Function

    ''' <summary>
    ''' QcItemInsert or Update
    ''' </summary>
    Public Function QcItemInsertUpdate(QcItem As QCItemEntity, intGuid As Integer, UserName As String, HostName As String) As Integer

        ' The data layer's integer is returned as is; nothing here shows whether an insert or an
        ' update took place.
        Return objQcItemDL.QcItemInsertUpdate(QcItem, intGuid, UserName, HostName)

    End Function
    ''' <summary>
    ''' getQcItemListByCategory
    ''' </summary>
    Public Function getQcItemListByCategory(intGuid As Integer, intQcType As Integer, intCatTypeId As Integer, intCatNameId As Integer) As DataTable

        Return objQcItemDL.getQcItemListByCategory(intGuid, intQcType, intCatTypeId, intCatNameId)

    End Function

    ''' <summary>
    ''' GetQcItemDetails
    ''' </summary>
    Public Function GetQcItemDetails(intGuid As Integer, intQcType As Integer, intCatTypeId As Integer, intCatNameId As Integer, intItemId As Integer, intCurrentPageIndex As Integer, intPageSize As Integer) As DataSet

        ' Page index and page size pass straight through; their base and allowed range are
        ' whatever QCItemDL applies.
        Return objQcItemDL.GetQcItemDetails(intGuid, intQcType, intCatTypeId, intCatNameId, intItemId, intCurrentPageIndex, intPageSize)

    End Function

    ''' <summary>
    ''' DeleteQCItem
    ''' </summary>
    Public Function DeleteQCItem(QcItem As QCItemEntity, intGuid As Integer) As Integer

        Return objQcItemDL.DeleteQCItem(QcItem, intGuid)

    End Function

    ''' <summary>
    ''' GetQcItemByItemID
    ''' </summary>
    Public Function GetQcItemByItemID(intGuid As Integer, intItemId As Integer) As DataTable

        Return objQcItemDL.GetQcItemByItemID(intGuid, intItemId)

    End Function


End Class
