' Business-layer wrapper for task categories. Each method creates its own TaskCategoriesDL,
' forwards its arguments unchanged and returns the result, so nothing is shared between calls. An
' insert ties a new category to a library, category type and GUID. An update changes only the name
' and SAC code of an existing id.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient

Public Class TaskCategoriesBL
    Public Function TaskCategoriesDelete(ByVal intId As Integer) As Integer
        Dim objTaskCategoriesDL As New TaskCategoriesDL

        Return objTaskCategoriesDL.TaskCategoriesDelete(intId)
    End Function
    Public Function TaskCategoriesUpdate(ByVal intId As Integer, ByVal strName As String, ByVal SAC_Code As String) As Integer
        Dim objTaskCategoriesDL As New TaskCategoriesDL

        Return objTaskCategoriesDL.TaskCategoriesUpdate(intId, strName, SAC_Code)
    End Function
    Public Function TaskCategoriesInsert(ByVal strName As String, ByVal intLibNo As Integer, ByVal intCatTypeId As Integer, ByVal GUID As Integer, ByVal SAC_Code As String) As Integer
        Dim objTaskCategoriesDL As New TaskCategoriesDL

        Return objTaskCategoriesDL.TaskCategoriesInsert(strName, intLibNo, intCatTypeId, GUID, SAC_Code)
    End Function

    ''' <summary>
    ''' Library, category type, name filter and paging values pass straight through. The DataSet
    ''' returned is whatever the data layer builds for that page.
    ''' </summary>
    Public Function GetTaskCategories(ByVal intLibNo As Integer, ByVal intCatTypeId As Integer, ByVal strCatName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objTaskCategoriesDL As New TaskCategoriesDL

        Return objTaskCategoriesDL.GetTaskCategories(intLibNo, intCatTypeId, strCatName, intCurrentPageIndex, intPageSize)
    End Function

    Public Function CheckCategoryLibrary(ByVal intCategoryCode As Integer) As DataTable

        Dim objTaskCategoriesDL As New TaskCategoriesDL

        Return objTaskCategoriesDL.CheckCategoryLibrary(intCategoryCode)

    End Function

    ''' <summary>
    ''' The code type is forwarded as is; this layer does not check its value.
    ''' </summary>
    Public Function GetHSNSAC_Code(ByVal Code_Type As Integer) As DataTable
        Dim objTaskCategoriesDL As New TaskCategoriesDL

        Return objTaskCategoriesDL.GetHSNSAC_Code(Code_Type)
    End Function


End Class
