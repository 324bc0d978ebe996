Imports System.Data

Public Class TaskLockDL
    ''' <summary>
    ''' Each instance creates its own SQLHelper. Every method runs one stored procedure through it
    ''' and passes its arguments as named parameters, so the names here must match the procedure's
    ''' parameter names.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' The tree id goes to the procedure as a string, and the lock and type values as integers. The
    ''' integer returned is whatever SQLHelper.ExecuteInteger reports for the procedure.
    ''' </summary>
    Public Function TaskLock(ByVal strTID As String, ByVal intLock As Integer, ByVal intType As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLock_TaskLock", SQLHelper.Param("@TreeId", strTID), SQLHelper.Param("@Lock", intLock), SQLHelper.Param("@Type", intType))
    End Function

    Public Function UpdateBaseLineVersion(ByVal taskno As Integer, ByVal projectno As Integer, ByVal versionno As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLock_UpdateBaseLineVersion", SQLHelper.Param("@TaskNo", taskno), SQLHelper.Param("@ProjectNo", projectno), SQLHelper.Param("@VersionNo", versionno))
    End Function

    ''' <summary>
    ''' Takes the same tree id and type pair as TaskLock, but no lock value.
    ''' </summary>
    Public Function ResetTaskLock(ByVal strTID As String, ByVal intType As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskLock_ResetTaskLock", SQLHelper.Param("@TreeId", strTID), SQLHelper.Param("@Type", intType))
    End Function

    Public Function GetAllProject() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLock_GetAllProject")
    End Function

    Public Function GetTaskLock(ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLock_GetTaskLock", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' Returns a DataTable rather than the single string tree id that TaskLock and ResetTaskLock
    ''' take, so callers read the id out of its rows.
    ''' </summary>
    Public Function GetTreeId(ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskLock_GetTreeId", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function
End Class
