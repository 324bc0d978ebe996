' Forwards material category and project category operations to a new MaterialCategoriesDL per
' call and returns its results unchanged. Material categories carry a type, name, GUID and HSNSAC
' code on insert and update. CheckMatetrialCategoryISUsed takes the same id and type pair that
' identifies a category. Project categories have one combined insert/update entry point and a
' delete that also takes a username and host name.
Imports System.lang
Public Class MaterialCategoriesBL
    Public Function MaterialCategoriesDelete(ByVal intId As Integer) As Integer
        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL
        Return objMaterialCategoriesDL.MaterialCategoriesDelete(intId)

    End Function

    ''' <summary>
    ''' The HSNSAC code is passed exactly as given, with no trimming or format check here.
    ''' </summary>
    Public Function MaterialCategoriesUpdate(ByVal intId As Integer, ByVal intType As Integer, ByVal strName As String, ByVal GUID As Integer, ByVal HSNSAC_Code As String) As Integer
        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL
        Return objMaterialCategoriesDL.MaterialCategoriesUpdate(intId, intType, strName, GUID, HSNSAC_Code)
    End Function

    Public Function MaterialCategoriesInsert(ByVal intType As Integer, ByVal strName As String, ByVal GUID As Integer, ByVal HSN_Code As String) As Integer
        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL
        Return objMaterialCategoriesDL.MaterialCategoriesInsert(intType, strName, GUID, HSN_Code)
    End Function

    ''' <summary>
    ''' Page index and size pass through unchanged, and the DataSet comes back as the DL builds it.
    ''' </summary>
    Public Function GetMaterialCategories(ByVal intType As Integer, ByVal strMaterialCatName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL
        Return objMaterialCategoriesDL.GetMaterialCategories(intType, strMaterialCatName, intCurrentPageIndex, intPageSize, GUID)
    End Function

    Public Function GetProjectCategories(ByVal intType As Integer, ByVal strCatName As String, ByVal GUID As Integer) As DataSet
        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL
        Return objMaterialCategoriesDL.GetProjectCategories(intType, strCatName, GUID)
    End Function

    ''' <summary>
    ''' One method serves both insert and update. How ProjCat_Id chooses between them is left to the
    ''' DL.
    ''' </summary>
    Public Function ProjectCategory_InsertUpdate(ByVal ProjCat_Id As Integer, ByVal Cat_Type As Integer, ByVal Category As String, ByVal GUID As Integer) As Integer

        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL

        Return objMaterialCategoriesDL.ProjectCategory_InsertUpdate(ProjCat_Id, Cat_Type, Category, GUID)

    End Function

    ''' <summary>
    ''' Returns the DL's table as is, so the caller judges usage from its rows.
    ''' </summary>
    Public Function CheckMatetrialCategoryISUsed(ByVal MCat_Id As Integer, ByVal MCat_Type As Integer) As DataTable

        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL

        Return objMaterialCategoriesDL.CheckMatetrialCategoryISUsed(MCat_Id, MCat_Type)

    End Function

    Public Function ProjectCategoriesDelete(ByVal intId As Integer, ByVal username As String, ByVal hostname As String) As Integer

        Dim objMaterialCategoriesDL As New DataAccessLayer.MaterialCategoriesDL

        Return objMaterialCategoriesDL.ProjectCategoriesDelete(intId, username, hostname)

    End Function

End Class
