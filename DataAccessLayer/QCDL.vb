Imports System.Data
Imports HighriseEntityFramework

''' <summary>
''' Create, update, delete and lookup calls for QC library entries, each a single named command
''' built from a QualityCheck entity or from plain ids.
''' </summary>
Public Class QCDL
    Private objSQLHelper As New SQLHelper

    Public Function QCInsert(ByVal objQCLib As QualityCheck, ByVal UserName As String, ByVal GUID As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QC_QCInsert", SQLHelper.Param("@QCName", objQCLib.QCName), SQLHelper.Param("@Description", objQCLib.Description),
                                           SQLHelper.Param("@DocumentId", objQCLib.DocumentId), SQLHelper.Param("@QCTypeId", objQCLib.QCTypeId), SQLHelper.Param("@QCParentNo", objQCLib.QCParentNo),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@GUID", GUID))
    End Function

    ''' <summary>
    ''' The entry is identified by QCLibId taken from the entity; only the name, description,
    ''' document id and user name travel with it.
    ''' </summary>
    Public Function QCUpdate(ByVal objQCLib As QualityCheck, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QC_QCUpdate", SQLHelper.Param("@QCLibId", objQCLib.QCLibId), SQLHelper.Param("@QCName", objQCLib.QCName),
                                           SQLHelper.Param("@Description", objQCLib.Description), SQLHelper.Param("@DocumentId", objQCLib.DocumentId), SQLHelper.Param("@UserName", UserName))
    End Function

    Public Function QCDelete(ByVal intQCLibId As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QC_QCDelete", SQLHelper.Param("@QCLibId", intQCLibId), SQLHelper.Param("@UserName", UserName))
    End Function

    ''' <summary>
    ''' Both the GUID and the parent node number are passed, and the rows come back as one table for
    ''' the caller to read.
    ''' </summary>
    Public Function GetQCLibraryDetails(ByVal intGUID As Integer, ByVal intParentNodeNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QC_GetQCLibraryDetails", SQLHelper.Param("@GUID", intGUID), SQLHelper.Param("@ParentNodeNo", intParentNodeNo))
    End Function

    Public Function GetQualityCheck(ByVal intQCLibId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QC_GetQualityCheck", SQLHelper.Param("@QCLibId", intQCLibId))
    End Function

    ''' <summary>
    ''' Returns a table rather than a flag, so the caller decides from its rows whether the name is
    ''' already taken.
    ''' </summary>
    Public Function CheckQualityAlreadyExists(ByVal strQualityName As String, ByVal GUID As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_QC_CheckQualityAlreadyExists", SQLHelper.Param("@QualityName", strQualityName), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function QCRemove(ByVal intQCId As Integer, ByVal UserName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_QC_QCRemove", SQLHelper.Param("@QCId", intQCId), SQLHelper.Param("@UserName", UserName))
    End Function
End Class
