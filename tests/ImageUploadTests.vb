Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Issue 9, item images through the running site: the control 079 imageupload.ascx (on a plain host page written
''' under Web/Temp for the run, saving, showing and removing through CommonFunctions as the library pages do) and
''' the pop-up 025 UploadImage.aspx opened with the URL CommonFunctions.UploadImageScript builds.
''' </summary>
Public Class ImageUploadTests
    Private Const C As String = "ImageUpload1$"
    Private Shared ReadOnly SiteRoot As String = WebFolder
    Private Shared ReadOnly Png As Byte() = {137, 80, 78, 71, 13, 10, 26, 10}

    Private Shared Function UniqueNo() As Integer
        Return 100000 + CInt(DateTime.Now.Ticks \ 10000 Mod 800000000)
    End Function

    Private Shared Function MaterialFile(ByVal strName As String) As String
        Return Path.Combine(SiteRoot, "Documents", "Material", strName)
    End Function

    ''' <summary>A host page with the control and the Save/Remove image calls of a library page, for material intRef.</summary>
    Private Shared Function WriteHost(ByVal intRef As Integer, ByVal blnShowControl As Boolean) As String
        Dim strName As String = "h9_" & Guid.NewGuid().ToString("N") & ".aspx"
        File.WriteAllText(Path.Combine(SiteRoot, "Temp", strName),
            "<%@ Page Language=""VB"" AutoEventWireup=""false"" %>" & vbLf &
            "<%@ Register Src=""~/UserControls/imageupload.ascx"" TagPrefix=""uc"" TagName=""ImageUpload"" %>" & vbLf &
            "<script runat=""server"">" & vbLf & "Dim strPath As String" & vbLf &
            "Sub Host_Load(sender As Object, e As EventArgs) Handles Me.Load" & vbLf &
            "strPath = New DocumentManagementService.DocumentManagementService().GetDocumentPath(20, AdminToolSpace.SessionManager.GUID).Tables(0).Rows(0)(2)" & vbLf & "End Sub" & vbLf &
            "Sub Host_LoadComplete(sender As Object, e As EventArgs) Handles Me.LoadComplete" & vbLf &
            If(blnShowControl, "If Not IsPostBack Then ImageUpload1.DocTypeID = 20 : ImageUpload1.DocType = ""Material"" : ImageUpload1.DocReferenceID = " & intRef & vbLf, "") & "End Sub" & vbLf &
            "Sub btnSave_Click(sender As Object, e As EventArgs)" & vbLf &
            "AdminToolSpace.CommonFunctions.SaveImage(""Material"", 20, " & intRef & ", strPath, imgItem)" & vbLf &
            "AdminToolSpace.CommonFunctions.ShowImage(""20"", " & intRef & ", strPath, imgItem, btnUpload, btnRemove)" & vbLf & "End Sub" & vbLf &
            "Sub btnRemove_Click(sender As Object, e As ImageClickEventArgs)" & vbLf &
            "AdminToolSpace.CommonFunctions.RemoveImage(""Material"", " & intRef & ", 20, imgItem)" & vbLf &
            "AdminToolSpace.CommonFunctions.ShowImage(""20"", " & intRef & ", strPath, imgItem, btnUpload, btnRemove)" & vbLf & "End Sub" & vbLf &
            "</script>" & vbLf &
            "<html><body><form id=""form1"" runat=""server""><uc:ImageUpload ID=""ImageUpload1"" runat=""server"" />" &
            "<asp:Image ID=""imgItem"" runat=""server"" /><asp:ImageButton ID=""btnUpload"" runat=""server"" /><asp:ImageButton ID=""btnRemove"" runat=""server"" OnClick=""btnRemove_Click"" />" &
            "<asp:Button ID=""btnSave"" runat=""server"" Text=""Save"" OnClick=""btnSave_Click"" /></form></body></html>")
        Return "Temp/" & strName
    End Function

    Private Shared Sub CleanUp(ByVal strHost As String, ByVal intRef As Integer, ByVal strFile As String, ByVal strSaved As String)
        File.Delete(Path.Combine(SiteRoot, strHost))
        File.Delete(MaterialFile(strFile))
        File.Delete(MaterialFile(strSaved))
        File.Delete(Path.Combine(SiteRoot, "Temp", strSaved))
        Query("DELETE FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @r", "@r", intRef)
    End Sub

    <Fact>
    Public Sub ImageUploadControlUploadsAnImageThatIsSavedShownAndRemoved()
        Dim intRef As Integer = UniqueNo()
        Dim strFile As String = "front" & intRef & ".png"
        Dim strSaved As String = intRef & "_Material_" & strFile
        Dim strHost As String = WriteHost(intRef, True)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open(strHost)
            objBrowser.PostFile(C & "FileUpload1", "", {}, C & "btn_upload", "Upload")
            Assert.Contains(C & "FileUpload1", objBrowser.Body)
            objBrowser.PostFile(C & "FileUpload1", strFile, Png, C & "btn_upload", "Upload")
            Assert.Equal(Png, File.ReadAllBytes(MaterialFile(strFile)))
            Assert.DoesNotContain(C & "FileUpload1", objBrowser.Body)

            objBrowser.Post("btnSave", "Save")
            Assert.Equal(strSaved, Query("SELECT Location FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @r", "@r", intRef).Rows(0)(0))
            Assert.True(File.Exists(MaterialFile(strSaved)))
            Assert.Contains("src=""../Temp/" & strSaved & """", objBrowser.Body)

            objBrowser.Post("btnRemove.x", "1", "btnRemove.y", "1")
            Assert.Equal(0, Query("SELECT Doc_Id FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @r", "@r", intRef).Rows.Count)
            Assert.False(File.Exists(MaterialFile(strSaved)))
            Assert.DoesNotContain(strSaved, objBrowser.Body)
        Finally
            CleanUp(strHost, intRef, strFile, strSaved)
        End Try
    End Sub

    <Fact>
    Public Sub UploadImagePageUploadsAnImageThatTheOpenerSavesAndShows()
        Dim intRef As Integer = UniqueNo()
        Dim strFile As String = "side" & intRef & ".png"
        Dim strSaved As String = intRef & "_Material_" & strFile
        Dim strHost As String = WriteHost(intRef, False)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open(strHost)
            objBrowser.Open(Regex.Match(AdminToolSpace.CommonFunctions.UploadImageScript(intRef, "Material", 20), "showModalDialog\('([^']*)'").Groups(1).Value)
            objBrowser.PostFile("FileUpload1", "", {}, "btn_upload", "Upload")
            Assert.DoesNotContain("window.close()", objBrowser.Body)
            objBrowser.PostFile("FileUpload1", strFile, Png, "btn_upload", "Upload")
            Assert.Contains("window.close()", objBrowser.Body)
            Assert.Equal(Png, File.ReadAllBytes(MaterialFile(strFile)))

            objBrowser.Open(strHost)
            objBrowser.Post("btnSave", "Save")
            Assert.Equal(strSaved, Query("SELECT Location FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @r", "@r", intRef).Rows(0)(0))
            Assert.Equal(Png, File.ReadAllBytes(MaterialFile(strSaved)))
            Assert.Contains("src=""../Temp/" & strSaved & """", objBrowser.Body)
        Finally
            CleanUp(strHost, intRef, strFile, strSaved)
        End Try
    End Sub
End Class
