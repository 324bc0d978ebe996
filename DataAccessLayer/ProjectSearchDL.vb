Imports System.Data

''' <summary>
''' Looks up projects, materials, contractors, libraries and stores for the search screens. Each
''' method is a single pass-through that names a database command and hands its arguments over
''' unchanged, with no checks or conversions in between.
''' </summary>
Public Class ProjectSearchDL
    ''' <summary>
    ''' One helper instance per object, created when the class is constructed and shared by all five
    ''' methods.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' The page index and page size go through as given, so zero or negative values reach the
    ''' database side untouched; the result comes back as a DataSet.
    ''' </summary>
    Public Function GetProjectist(ByVal strPojName As String, ByVal strPCUserName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_ProjectSearch_GetProjectist", SQLHelper.Param("@ProjName", strPojName), SQLHelper.Param("@UserName", strPCUserName),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    ''' <summary>
    ''' The library number narrows the material lookup together with the name filter, followed by
    ''' the same paging pair as the project search.
    ''' </summary>
    Public Function GetMaterialList(ByVal strMaterialName As String, ByVal intLibNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_ProjectSearch_GetMaterialList", SQLHelper.Param("@MaterialName", strMaterialName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetContractorList(ByVal strContName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_ProjectSearch_GetContractorList", SQLHelper.Param("@ContName", strContName), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function GetLibraryNo(ByVal intProjNo As Integer, ByVal guid As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_ProjectSearch_GetLibraryNo", SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@GUID", guid))
    End Function

    Public Function GetStoreList(ByVal intProjNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_ProjectSearch_GetStoreList", SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize))
    End Function
End Class
