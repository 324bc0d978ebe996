' Forwards spot category reads and writes to a DataAccessLayer.SpotCategoryDL and returns its
' results unchanged. One data-layer object is created per SpotCategoryBL instance and reused by
' all of its methods. The integers from insert, update and delete are whatever the data layer
' reports.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Public Class SpotCategoryBL
    ''' <summary>
    ''' A class-level Dim makes this a private field, built when the SpotCategoryBL is constructed
    ''' and shared by its calls.
    ''' </summary>
    Dim SpotCategoryDL As New DataAccessLayer.SpotCategoryDL
    Public Function GetCategoryDetails(ByVal intGuid As Integer, ByVal intCatTypeId As Integer, ByVal intCurrentPageIndex As Int32, ByVal intPageSize As Integer) As DataSet
        Return SpotCategoryDL.GetCategoryDetails(intGuid, intCatTypeId, intCurrentPageIndex, intPageSize)
    End Function
    Public Function InsertSpotCategory(ByVal SpotCat As HighriseEntityFramework.SpotCategoryEntity, ByVal intGuid As Integer, ByVal UserName As String) As Integer
        Return SpotCategoryDL.InsertSpotCategory(SpotCat, intGuid, UserName)
    End Function
    Public Function DeleteSpotCategory(ByVal SpotCat As HighriseEntityFramework.SpotCategoryEntity) As Integer
        Return SpotCategoryDL.DeleteSpotCategory(SpotCat)
    End Function
    Public Function UpdateSpotCategory(ByVal SpotCat As HighriseEntityFramework.SpotCategoryEntity, ByVal intGuid As Integer, ByVal UserName As String) As Integer
        Return SpotCategoryDL.UpdateSpotCategory(SpotCat, intGuid, UserName)
    End Function
End Class
