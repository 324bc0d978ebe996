' Forwards QC category operations to one QcCategoriesDL created with the object. These are paged
' listing, duplicate-name lookup, insert, update and delete. Each result is returned unchanged.
Imports DataAccessLayer

Imports HighriseEntityFramework
Public Class QcCategoriesBL

    ''' <summary>
    ''' Declared with Dim at class level, which makes it private; every method uses this one
    ''' instance.
    ''' </summary>
    Dim QcCategoryDL As QcCategoriesDL = New QcCategoriesDL()

    ''' <summary>
    ''' Get Quality Check Category details
    ''' </summary>
    Public Function GetCategoryDetails(intGuid As Integer, intCatTypeId As Integer, intCurrentPageIndex As Integer, intPageSize As Integer) As DataSet
        Return QcCategoryDL.GetCategoryDetails(intGuid, intCatTypeId, intCurrentPageIndex, intPageSize)
    End Function

    ''' <summary>
    ''' Get Duplicate Category Name
    ''' </summary>
    Public Function GetDuplicateQcCategory(intGuid As Integer, strCategoryName As String, intCatTypeId As Integer) As DataTable

        ' Returns the matching rows as a DataTable and leaves any decision about duplicates to the
        ' caller.
        Return QcCategoryDL.GetDuplicateQcCategory(intGuid, strCategoryName, intCatTypeId)

    End Function

    ''' <summary>
    ''' Insert QcCategory
    ''' </summary>
    Public Function InsertQcCategory(ByVal QcCat As QcCategoryEntity, intGuid As Integer, UserName As String) As Integer

        Return QcCategoryDL.InsertQcCategory(QcCat, intGuid, UserName)

    End Function

    ''' <summary>
    '''Delete QCCategory  
    ''' </summary>
    Public Function DeleteQCCategory(ByVal QcCat As QcCategoryEntity) As Integer

        ' Unlike insert and update, delete passes only the entity, with no guid or user name.
        Return QcCategoryDL.DeleteQCCategory(QcCat)

    End Function
    ''' <summary>
    ''' Update QcCategory
    ''' </summary>
    Public Function UpdateQcCategory(QcCat As QcCategoryEntity, intGuid As Integer, UserName As String) As Integer

        Return QcCategoryDL.UpdateQcCategory(QcCat, intGuid, UserName)

    End Function


End Class
