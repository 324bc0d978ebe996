Imports System.Data

Public Class LibraryManagerDL
    ''' <summary>
    ''' One SQLHelper is held per instance and shared by every method. Each method is one
    ''' stored-procedure call with no local state.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function LibraryManagerDelete(ByVal intId As Integer) As Integer
        ' intId is sent as @LibNo. The Integer comes from ExecuteInteger, and this method does not
        ' interpret it.
        Return objSQLHelper.ExecuteInteger("SP_Web_LibraryManager_LibraryManagerDelete", SQLHelper.Param("@LibNo", intId))
    End Function

    Public Function LibraryManagerUpdate(ByVal intId As Integer, ByVal strName As String) As Integer
        ' The library is picked by number and renamed to strName. No name check is done here, so
        ' callers use CheckLibFileExistance or CheckLibNameExists first if they need one.
        Return objSQLHelper.ExecuteInteger("SP_Web_LibraryManager_LibraryManagerUpdate", SQLHelper.Param("@LibNo", intId), SQLHelper.Param("@LibName", strName))
    End Function

    Public Function LibraryManagerInsert(ByVal strName As String, ByVal GUID As Integer, ByVal username As String) As Integer
        ' The new library's name is sent together with GUID and the user name. The procedure's
        ' Integer result is returned as is.
        Return objSQLHelper.ExecuteInteger("SP_Web_LibraryManager_LibraryManagerInsert", SQLHelper.Param("@LibName", strName), SQLHelper.Param("@GUID", GUID),
                                           SQLHelper.Param("@UserName", username))
    End Function

    Public Function CheckLibFileExistance(ByVal strName As String, ByVal GUID As Integer) As DataTable
        ' This check sends GUID as well as the name, so it is scoped more narrowly than
        ' CheckLibNameExists, which sends the name alone. Either way the caller reads the answer
        ' from the table rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LibraryManager_CheckLibFileExistance", SQLHelper.Param("@LibName", strName), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function LibraryManagerCopy(ByVal Lib_No As Integer, ByVal Lib_Name As String, ByVal GUID As Integer) As Integer
        ' Lib_No picks the library to copy, and Lib_Name gives the name for the copy, sent as
        ' @LibName with GUID.
        Return objSQLHelper.ExecuteInteger("SP_Web_LibraryManager_LibraryManagerCopy", SQLHelper.Param("@LibNo", Lib_No), SQLHelper.Param("@LibName", Lib_Name),
                                           SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetLibraryManagerWithPaging(ByVal strLibName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        ' The name filter, page index, page size and GUID are all handled by the procedure, and
        ' the whole DataSet comes back.
        Return objSQLHelper.ExecuteDataset("SP_Web_LibraryManager_GetLibraryManagerWithPaging", SQLHelper.Param("@LibName", strLibName), SQLHelper.Param("@PageIndex", intCurrentPageIndex),
                                           SQLHelper.Param("@PageSize", intPageSize), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function CheckLibraryManager(ByVal intLibNo As Integer) As DataTable
        ' Only the library number is sent. The caller decides what the returned rows mean for that
        ' library.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LibraryManager_CheckLibraryManager", SQLHelper.Param("@LibNo", intLibNo))
    End Function

    Public Function GetLibraryManager(ByVal GUID As Integer) As DataTable
        ' GetLibraryManager and GetLibraryList both send only GUID but call different procedures,
        ' so their row shapes can differ.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LibraryManager_GetLibraryManager", SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetLibraryList(ByVal GUID As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_LibraryManager_GetLibraryList", SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function CheckLibNameExists(ByVal LibName As String) As DataTable
        ' The name is the only input here, with no GUID, so this check is not scoped the way
        ' CheckLibFileExistance is.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LibraryManager_CheckLibNameExists", SQLHelper.Param("@LibName", LibName))
    End Function
End Class
