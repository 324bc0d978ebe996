' Wraps UnitLibraryDL for two parallel sets of unit records: a master set scoped by GUID and a
' library set scoped by library number. Each set has insert, update, delete and paged lookup, plus
' a check by unit number. Every method builds its own data-access object and returns the data
' layer's Integer or DataSet as is.
Imports System.Data
Imports HighriseEntityFramework
Imports DataAccessLayer
Public Class UnitLibraryBL
    Public Function UnitMasterDelete(ByVal intId As Integer) As Integer
        Dim objUnitLibraryDL As New UnitLibraryDL
        Return objUnitLibraryDL.UnitMasterDelete(intId)
    End Function
    Public Function UnitLibDelete(ByVal intId As Integer) As Integer
        Dim objUnitLibraryDL As New UnitLibraryDL
        Return objUnitLibraryDL.UnitLibDelete(intId)
    End Function

    ''' <summary>
    ''' Both updates change only the name; no library number, GUID or user name is passed.
    ''' </summary>
    Public Function UnitMasterUpdate(ByVal intId As Integer, ByVal strName As String) As Integer
        Dim objUnitLibraryDL As New UnitLibraryDL
        Return objUnitLibraryDL.UnitMasterUpdate(intId, strName)
    End Function
    Public Function UnitLibUpdate(ByVal intId As Integer, ByVal strName As String) As Integer
        Dim objUnitLibraryDL As New UnitLibraryDL
        Return objUnitLibraryDL.UnitLibUpdate(intId, strName)
    End Function
    ''' <summary>
    ''' The master insert takes a GUID where the library insert takes MasterNo; both also pass the
    ''' library number and user name.
    ''' </summary>
    Public Function UnitMasterInsert(ByVal strName As String, ByVal intLibNo As Integer, GUID As Integer, UserName As String) As Integer
        Dim objUnitLibraryDL As New UnitLibraryDL
        Return objUnitLibraryDL.UnitMasterInsert(strName, intLibNo, GUID, UserName)
    End Function
    Public Function UnitLibInsert(ByVal strName As String, ByVal intLibNo As Integer, MasterNo As Integer, UserName As String) As Integer
        Dim objUnitLibraryDL As New UnitLibraryDL
        Return objUnitLibraryDL.UnitLibInsert(strName, intLibNo, MasterNo, UserName)
    End Function
    ''' <summary>
    ''' Both paged lookups take a name filter, page index and page size; this one scopes by GUID,
    ''' the library one by LibNo.
    ''' </summary>
    Public Function GetUnitMaster(ByVal strUnitName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, GUID As Integer) As DataSet
        Dim objUnitLibraryDL As New UnitLibraryDL
        Dim dt As DataSet
        dt = objUnitLibraryDL.GetUnitMaster(strUnitName, intCurrentPageIndex, intPageSize, GUID)
        Return dt
    End Function
    Public Function GetUnitFormUnitLIb(ByVal strUnitName As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, LibNo As Integer) As DataSet
        Dim objUnitLibraryDL As New UnitLibraryDL
        Dim dt As DataSet
        dt = objUnitLibraryDL.GetUnitFormUnitLIb(strUnitName, intCurrentPageIndex, intPageSize, LibNo)
        Return dt
    End Function
    ''' <summary>
    ''' Returns the DataSet the data layer builds for the unit number; it is not interpreted here.
    ''' </summary>
    Public Function CheckUnitMaster(intUnitNo As Integer) As DataSet
        Dim objUnitLibraryDL As New UnitLibraryDL
        Dim dt As DataSet
        dt = objUnitLibraryDL.CheckUnitMaster(intUnitNo)
        Return dt

    End Function
End Class
