' Forwards material brand queries and writes to a new MaterialBrandDL per call, and returns its
' tables, DataSet or counts unchanged. MaterialBrandInsert and MaterialBrandDelete identify a link
' by both a material tree ID and a material ID. GetBrandList filters by id, status, name and GUID
' in a single call.
Imports Microsoft.VisualBasic
Public Class MaterialBrandBL
    Public Function GetMaterialBrandforMaterial(ByVal intMaterialNo As Integer) As DataTable
        Dim objMaterialBrandDL As New DataAccessLayer.MaterialBrandDL()
        Return objMaterialBrandDL.GetMaterialBrandforMaterial(intMaterialNo)
    End Function

    Public Function GetMaterialBrandPagewise(ByVal brandName As String) As DataSet

        Dim objMaterialBrandDL As New DataAccessLayer.MaterialBrandDL()
        Return objMaterialBrandDL.GetMaterialBrandPagewise(brandName)
    End Function

    Public Function GetMaterialBrand() As DataTable
        Dim objMaterialBrandDL As New DataAccessLayer.MaterialBrandDL()
        Return objMaterialBrandDL.GetMaterialBrand()
    End Function

    Public Function MaterialBrandInsert(ByVal strMatTreeId As String, ByVal intMatId As Integer) As Integer
        Dim objMaterialBrandDL As New DataAccessLayer.MaterialBrandDL()
        Return objMaterialBrandDL.MaterialBrandInsert(strMatTreeId, intMatId)
    End Function

    Public Function MaterialBrandDelete(ByVal strMatTreeId As String, ByVal intMatId As Integer) As Integer
        Dim objMaterialBrandDL As New DataAccessLayer.MaterialBrandDL()
        Return objMaterialBrandDL.MaterialBrandDelete(strMatTreeId, intMatId)
    End Function

    Public Function GetBrandList(ByVal id As Integer, status As Integer, brandName As String, Guid As Integer) As DataTable
        ' This empty table is replaced as soon as the DL result is assigned.
        Dim objDT = New DataTable()
        Dim objMaterialBrand As New DataAccessLayer.MaterialBrandDL()
        objDT = objMaterialBrand.GetBrandList(id, status, brandName, Guid)
        Return objDT
    End Function

    ''' <summary>
    ''' The parameter is typed Object, so nothing about its shape is checked at compile time before
    ''' it reaches the DL.
    ''' </summary>
    Public Function BrandInsertUpdate(ByVal objMaterialBrands As Object) As Integer

        Dim objMBDL As New DataAccessLayer.MaterialBrandDL

        Return objMBDL.BrandInsertUpdate(objMaterialBrands)

    End Function

End Class
