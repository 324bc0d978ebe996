Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Item images through the running site: the pop-up UploadImage.aspx opened with the URL
''' CommonFunctions.UploadImageScript builds.
''' </summary>
Public Class ImageUploadTests
    ''' <summary>
    ''' Root under which MaterialFile looks for uploads, as Documents\Material\&lt;name&gt;.
    ''' </summary>
    Private Shared ReadOnly SiteRoot As String = WebFolder
    Private Shared ReadOnly Png As Byte() = {137, 80, 78, 71, 13, 10, 26, 10}

    Private Shared Function MaterialFile(ByVal strName As String) As String
        Return Path.Combine(SiteRoot, "Documents", "Material", strName)
    End Function

    <Fact>
    Public Sub UploadImagePageUploadsAnImage()
        ' One reference number feeds both the pop-up URL and the file name. For example, 42 gives
        ' side42.png.
        Dim intRef As Integer = UniqueNo()
        Dim strFile As String = "side" & intRef & ".png"
        Try
            Dim objBrowser As Browser = EnterModule()
            ' The pop-up address is taken from the showModalDialog('...') call in the generated
            ' script. Group 1 captures everything up to the next single quote.
            objBrowser.Open(Regex.Match(AdminToolSpace.CommonFunctions.UploadImageScript(intRef, "Material", 20), "showModalDialog\('([^']*)'").Groups(1).Value)
            ' A post with no file name and no bytes comes first: the page must not answer it with
            ' window.close().
            objBrowser.PostFile("FileUpload1", "", {}, "btn_upload", "Upload")
            Assert.DoesNotContain("window.close()", objBrowser.Body)
            objBrowser.PostFile("FileUpload1", strFile, Png, "btn_upload", "Upload")
            ' window.close() in the response marks a completed upload, and the file on disk must
            ' hold exactly the posted bytes.
            Assert.Contains("window.close()", objBrowser.Body)
            Assert.Equal(Png, File.ReadAllBytes(MaterialFile(strFile)))
        Finally
            ' Runs even when an assertion fails. File.Delete does not throw when the file was
            ' never written.
            File.Delete(MaterialFile(strFile))
        End Try
    End Sub
End Class
