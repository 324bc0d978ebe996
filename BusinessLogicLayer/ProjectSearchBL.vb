' Passes paged searches for projects, materials, contractors and stores, plus a library-number
' lookup, to a new DataAccessLayer.ProjectSearchDL on each call, returning its DataSet or
' DataTable unchanged. Page index and page size are forwarded with no range check. No state is
' kept between calls.
Imports DataAccessLayer
Imports HighriseEntityFramework
Public Class ProjectSearchBL
    ''' <summary>
    ''' The method name is spelled the same as the ProjectSearchDL method it calls, so renaming one
    ''' means renaming both.
    ''' </summary>
    Public Function GetProjectist(ByVal strPojName As String, ByVal strPCUserName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objProjectSearchDl As New ProjectSearchDL
        Return objProjectSearchDl.GetProjectist(strPojName, strPCUserName, intCurrentPageIndex, intPageSize)
    End Function

    Public Function GetMaterialList(ByVal strMaterialName As String, ByVal intLibNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objProjectSearchDl As New ProjectSearchDL
        Return objProjectSearchDl.GetMaterialList(strMaterialName, intLibNo, intCurrentPageIndex, intPageSize)
    End Function

    Public Function GetContractorList(ByVal strContName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objProjectSearchDl As New ProjectSearchDL
        Return objProjectSearchDl.GetContractorList(strContName, intCurrentPageIndex, intPageSize)
    End Function

    ''' <summary>
    ''' Unlike the search methods, this takes no paging arguments and returns a single DataTable.
    ''' </summary>
    Public Function GetLibraryNo(ByVal intProjNo As Integer, ByVal guid As Integer) As DataTable
        Dim objProjectSearchDl As New ProjectSearchDL
        Return objProjectSearchDl.GetLibraryNo(intProjNo, guid)
    End Function

    Public Function GetStoreList(ByVal intProjNo As Integer, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objProjectSearchDl As New ProjectSearchDL
        Return objProjectSearchDl.GetStoreList(intProjNo, intCurrentPageIndex, intPageSize)
    End Function

End Class
