' Forwards task locking, lock reset, baseline version updates and project, lock and tree id
' lookups to TaskLockDL. Each method creates a new data-access object and returns its Integer or
' DataTable result unchanged.
Imports System.Data
Imports HighriseEntityFramework
Imports DataAccessLayer
Public Class TaskLockBL

    ''' <summary>
    ''' The task is named by a string id here, while the lookup methods below take an integer task
    ''' number.
    ''' </summary>
    Public Function TaskLock(strTID As String, intLock As Integer, intType As Integer) As Integer
        Dim objTaskLockDL As New TaskLockDL
        Return objTaskLockDL.TaskLock(strTID, intLock, intType)
    End Function
    Public Function UpdateBaseLineVersion(taskno As Integer, projectno As Integer, versionno As Integer) As Integer
        Dim objTaskLockDL As New TaskLockDL
        Return objTaskLockDL.UpdateBaseLineVersion(taskno, projectno, versionno)
    End Function
    ''' <summary>
    ''' Takes the same id and type as TaskLock but no lock value.
    ''' </summary>
    Public Function ResetTaskLock(strTID As String, intType As Integer) As Integer
        Dim objTaskLockDL As New TaskLockDL
        Return objTaskLockDL.ResetTaskLock(strTID, intType)
    End Function

    Public Function GetAllProject() As DataTable
        Dim objTaskLockDL As New TaskLockDL
        Return objTaskLockDL.GetAllProject()
    End Function
    Public Function GetTaskLock(intTaskNo As Integer) As DataTable
        Dim objTaskLockDL As New TaskLockDL
        Return objTaskLockDL.GetTaskLock(intTaskNo)
    End Function


    Public Function GetTreeId(intTaskNo As Integer) As DataTable
        Dim objTaskLockDL As New TaskLockDL
        Return objTaskLockDL.GetTreeId(intTaskNo)
    End Function
End Class
