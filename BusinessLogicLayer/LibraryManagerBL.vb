' Passes library manager operations straight to a LibraryManagerDL and returns its integer or
' table results unchanged: insert, rename, delete, copy, paged search, existence checks and lists.
' Each method creates its own DL instance, so the class keeps no state between calls and imposes
' no call order. No method here checks names or existence before writing. Callers that want such
' checks must call CheckLibFileExistance, CheckLibNameExists or CheckLibraryManager themselves and
' read the returned table.
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic
Public Class LibraryManagerBL
    Public Function LibraryManagerDelete(ByVal intId As Integer) As Integer
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.LibraryManagerDelete(intId)

    End Function

    Public Function LibraryManagerUpdate(ByVal intId As Integer, ByVal strName As String) As Integer
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.LibraryManagerUpdate(intId, strName)
    End Function

    ''' <summary>
    ''' Passes the name together with GUID and username. The integer result comes from the DL
    ''' untouched.
    ''' </summary>
    Public Function LibraryManagerInsert(ByVal strName As String, GUID As Integer, username As String) As Integer
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.LibraryManagerInsert(strName, GUID, username)
    End Function
    ''' <summary>
    ''' Returns the DL's table as is, so the caller decides from its rows whether the name exists
    ''' for that GUID.
    ''' </summary>
    Public Function CheckLibFileExistance(ByVal strName As String, GUID As Integer) As DataTable
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.CheckLibFileExistance(strName, GUID)
    End Function

    ''' <summary>
    ''' Takes the source library number and the new name plus GUID. The DL's integer result is
    ''' returned unchanged.
    ''' </summary>
    Public Function LibraryManagerCopy(ByVal Lib_No As Integer, ByVal Lib_Name As String, GUID As Integer) As Integer
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.LibraryManagerCopy(Lib_No, Lib_Name, GUID)
    End Function

    ''' <summary>
    ''' Page index and page size pass through untouched, so whether the index starts at 0 or 1 is
    ''' whatever the DL expects.
    ''' </summary>
    Public Function GetLibraryManagerWithPaging(ByVal strLibName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.GetLibraryManagerWithPaging(strLibName, intCurrentPageIndex, intPageSize, GUID)
    End Function

    Public Function CheckLibraryManager(ByVal intLibNo As Integer) As DataTable
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.CheckLibraryManager(intLibNo)
    End Function
    Public Function GetLibraryManager(ByVal GUID As Integer) As DataTable
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.GetLibraryManager(GUID)
    End Function

    Public Function GetLibraryList(ByVal GUID As Integer) As DataTable
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.GetLibraryList(GUID)
    End Function
    ''' <summary>
    ''' Unlike CheckLibFileExistance, this takes no GUID, so the name check is not narrowed by one
    ''' here.
    ''' </summary>
    Public Function CheckLibNameExists(ByVal LibName As String) As DataTable
        Dim objLibraryManagerDL As New DataAccessLayer.LibraryManagerDL
        Return objLibraryManagerDL.CheckLibNameExists(LibName)
    End Function

End Class
