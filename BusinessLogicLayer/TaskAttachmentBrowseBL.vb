' Forwards task attachment listing and deletion to a TaskAttachmentBrowseDL, creating a new one
' inside each method, so the class holds no state.
Imports DataAccessLayer
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class TaskAttachmentBrowseBL

    ''' <summary>
    ''' Tree id text, paging values, mode, project id and two document type values pass through in
    ''' this order, and a DataTable comes back.
    ''' </summary>
    Public Function GetAllTask(ByVal strTreeId As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer, ByVal Mode As Integer, ByVal ProjectId As Integer, ByVal DocType1 As Integer, ByVal DocType2 As Integer) As DataTable
        Dim TaskAttachmentBrowseDL As New DataAccessLayer.TaskAttachmentBrowseDL
        Return TaskAttachmentBrowseDL.GetAllTask(strTreeId, intpageindex, intpagesize, Mode, ProjectId, DocType1, DocType2)
    End Function

    ''' <summary>
    ''' Returns the data layer's integer for the given document id.
    ''' </summary>
    Public Function DeleteAttachment(ByVal DocId As Integer) As Integer
        Dim TaskAttachmentBrowseDL As New DataAccessLayer.TaskAttachmentBrowseDL
        Return TaskAttachmentBrowseDL.DeleteAttachment(DocId)
    End Function

End Class
