Imports System.Data

Public Class TaskAttachmentBrowseDL
    ''' <summary>
    ''' Each instance creates its own SQLHelper, and both methods run their stored procedures
    ''' through it.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' All seven arguments go to the procedure unchanged as named parameters. Nothing here checks
    ''' the tree id, page index, page size, mode or the two document types, so zero, negative or
    ''' empty values reach the procedure exactly as given.
    ''' </summary>
    Public Function GetAllTask(ByVal strTreeId As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer, ByVal Mode As Integer, ByVal ProjectId As Integer, ByVal DocType1 As Integer, ByVal DocType2 As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskAttachmentBrowse_GetAllTask", SQLHelper.Param("@TreeId", strTreeId), SQLHelper.Param("@PageIndex", intpageindex),
                                             SQLHelper.Param("@PageSize", intpagesize), SQLHelper.Param("@Mode", Mode), SQLHelper.Param("@ProjectId", ProjectId),
                                             SQLHelper.Param("@DocType1", DocType1), SQLHelper.Param("@DocType2", DocType2))
    End Function

    Public Function DeleteAttachment(ByVal DocId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskAttachmentBrowse_DeleteAttachment", SQLHelper.Param("@DocId", DocId))
    End Function
End Class
