' Stand-in for the DocumentManagementService web-service client: document folders under the site and
' document records in the site's database.
Imports System.Data
Imports System.IO
Imports System.Web
Imports ServiceStandIns

Namespace DocumentManagementService

    Public Class DocumentManagementService

        ' Column 2 (Document_Path) is the type's folder on disk, under the site root, ending with a separator.
        Public Function GetDocumentPath(ByVal docTypeId As Integer, ByVal GUID As Integer) As DataSet
            Dim dsPath As DataSet = GetDataSet("SP_Web_Document_GetPath", "@DocTypeId", docTypeId)
            Dim strRoot As String = If(HttpContext.Current IsNot Nothing, HttpContext.Current.Server.MapPath("~/"), AppDomain.CurrentDomain.BaseDirectory)
            For Each drPath As DataRow In dsPath.Tables(0).Rows
                Dim strFolder As String = Path.Combine(strRoot, drPath("Default_Location").ToString().Trim()) & Path.DirectorySeparatorChar
                Directory.CreateDirectory(strFolder)
                drPath("Document_Path") = strFolder
            Next
            Return dsPath
        End Function

        Public Function GetDocumentDetails(ByVal docType As String, ByVal refId As Integer, ByVal GUID As Integer) As DataSet
            Return GetDataSet("SP_Web_Document_GetDetails", "@DocType", docType, "@RefId", refId, "@GUID", GUID)
        End Function

        Public Function GetPurchaseDocumentDetails(ByVal docTypeId As Integer, ByVal refId As Integer, ByVal GUID As Integer) As DataSet
            Return GetDataSet("SP_Web_Document_GetDetails", "@DocType", docTypeId.ToString(), "@RefId", refId, "@GUID", GUID)
        End Function

        ' arrDocument: document id (0 = new), document type id, reference id, location (file name), remark.
        Public Function SaveDocument(ByVal arrDocument() As String, ByVal GUID As Integer) As Integer
            Return CInt(GetValue("SP_Web_Document_Save", "@DocId", CInt(arrDocument(0)), "@DocTypeId", CInt(arrDocument(1)), "@RefId", CInt(arrDocument(2)), "@Location", arrDocument(3), "@Remark", arrDocument(4), "@GUID", GUID))
        End Function

        Public Function SavePurchaseDocumentInsertUpdate(ByVal arrDocument() As String, ByVal GUID As Integer) As Integer
            Return SaveDocument(arrDocument, GUID)
        End Function

        Public Function RemoveDocument(ByVal docId As Integer, ByVal GUID As Integer) As Integer
            Return CInt(GetValue("SP_Web_Document_Remove", "@DocId", docId, "@GUID", GUID))
        End Function

    End Class

End Namespace
