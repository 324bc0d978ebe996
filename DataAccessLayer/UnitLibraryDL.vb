Imports System.Data

Public Class UnitLibraryDL
    Private objSQLHelper As New SQLHelper

    Public Function UnitMasterDelete(ByVal intId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UnitLibrary_UnitMasterDelete", SQLHelper.Param("@Id", intId))
    End Function

    Public Function UnitLibDelete(ByVal intId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UnitLibrary_UnitLibDelete", SQLHelper.Param("@Id", intId))
    End Function

    ''' <summary>
    ''' Same pattern as the delete pair: id plus new name. The update goes to the master or the
    ''' library procedure depending on the method called.
    ''' </summary>
    Public Function UnitMasterUpdate(ByVal intId As Integer, ByVal strName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UnitLibrary_UnitMasterUpdate", SQLHelper.Param("@Id", intId), SQLHelper.Param("@Name", strName))
    End Function

    Public Function UnitLibUpdate(ByVal intId As Integer, ByVal strName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UnitLibrary_UnitLibUpdate", SQLHelper.Param("@Id", intId), SQLHelper.Param("@Name", strName))
    End Function

    Public Function UnitMasterInsert(ByVal strName As String, ByVal intLibNo As Integer, ByVal GUID As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UnitLibrary_UnitMasterInsert", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function UnitLibInsert(ByVal strName As String, ByVal intLibNo As Integer, ByVal MasterNo As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_UnitLibrary_UnitLibInsert", SQLHelper.Param("@Name", strName), SQLHelper.Param("@LibNo", intLibNo),
                                           SQLHelper.Param("@MasterNo", MasterNo), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' The name filter, page index and page size are passed through unchanged, so filtering and
    ''' paging happen in the procedure. The result is a DataSet, and callers read each result set it
    ''' returns by table index.
    ''' </summary>
    Public Function GetUnitMaster(ByVal strUnitName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_UnitLibrary_GetUnitMaster", SQLHelper.Param("@UnitName", strUnitName), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize), SQLHelper.Param("@GUID", GUID))
    End Function

    ''' <summary>
    ''' Same paging shape as GetUnitMaster, but scoped by library number instead of GUID.
    ''' </summary>
    Public Function GetUnitFormUnitLIb(ByVal strUnitName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal LibNo As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_UnitLibrary_GetUnitFormUnitLIb", SQLHelper.Param("@UnitName", strUnitName), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize), SQLHelper.Param("@LibNo", LibNo))
    End Function

    ''' <summary>
    ''' Looks up by unit number and hands back the procedure's full DataSet without inspecting it.
    ''' </summary>
    Public Function CheckUnitMaster(ByVal intUnitNo As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_UnitLibrary_CheckUnitMaster", SQLHelper.Param("@UnitNo", intUnitNo))
    End Function
End Class
