Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' Through the running site: UploadDoc, TaskAttachmentBrowse with the controls DocumentUpload and
''' MeasurementBook it hosts for the chosen task, FileAttachment (which has no host page in the program:
''' its test writes a plain host page under Web/Temp for the run) and MeasurementBook.asmx. Files land in the document
''' folders of 20_services.sql.
''' </summary>
Public Class DocumentTests
    ''' <summary>
    ''' Prefix the master page gives the names of controls inside its contentMain placeholder;
    ''' joined with a control's ID it forms the form field and postback target names the pages
    ''' expect.
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"

    ''' <summary>
    ''' Files the site writes are read back from disk under this folder, so the asserts see the very
    ''' files the uploads produced.
    ''' </summary>
    Private Shared ReadOnly SiteRoot As String = WebFolder

    ''' <summary>
    ''' Sends strContent as UTF-8 bytes under strFileName in the file field; arrFields holds further
    ''' name/value pairs, such as the button that triggers the upload. An empty name and content
    ''' post the field with no file in it.
    ''' </summary>
    Private Shared Sub PostFile(ByVal objBrowser As Browser, ByVal strFileField As String, ByVal strFileName As String, ByVal strContent As String, ByVal ParamArray arrFields() As String)
        objBrowser.PostFile(strFileField, strFileName, Encoding.UTF8.GetBytes(strContent), arrFields)
    End Sub

    Private Shared Function Text(ByVal objBrowser As Browser, ByVal strId As String) As String
        ' Takes the text between the opening tag of the element with that id and the next tag,
        ' then decodes entities; when no element matches, the failed match's group is empty, so
        ' the result is "" and the caller's assert fails on the text instead of throwing.
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""" & strId & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Private Shared Function DocumentFile(ByVal strFolder As String, ByVal strName As String) As String
        ' Stored Location values are bare file names; Documents\<folder>\<name> under the site's
        ' folder turns them into paths.
        Return Path.Combine(SiteRoot, "Documents", strFolder, strName)
    End Function

    Private Shared Sub RemoveDocuments(ByVal intRef As Integer, ByVal strFolder As String)
        ' Files are deleted before the rows, since the rows are the only record of their names;
        ' File.Delete does nothing for a file already gone, so cleanup also works after a test
        ' removed its own upload.
        For Each drDoc As DataRow In Query("SELECT Location FROM Document WHERE Doc_Ref_Id = @r", "@r", intRef).Rows
            File.Delete(DocumentFile(strFolder, drDoc("Location").ToString()))
        Next
        Query("DELETE FROM Document WHERE Doc_Ref_Id = @r", "@r", intRef)
    End Sub

    ''' <summary>A new project with the task "Excavation"; returns the project (its task in intTask).</summary>
    Private Shared Function NewTaskProject(ByRef intTask As Integer) As Integer
        ' The clock-based number makes the name distinct, so the SELECT by name below finds only
        ' this run's project.
        Dim strProject As String = "Attachment tower " & UniqueNo()
        Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strProject)
        Dim intProject As Integer = CInt(Query("SELECT Projno FROM Project_Master WHERE Projnm = @n", "@n", strProject).Rows(0)(0))
        ' A single top-level task (Parent 0) whose Tree_Id is the project number followed by
        ' ".1.", e.g. project 512 gives "512.1.".
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Excavation', 4)", "@p", intProject)
        ' The project has just this one task, so the first row is it.
        intTask = CInt(Query("SELECT Task_No FROM Project_Task WHERE Projno = @p", "@p", intProject).Rows(0)(0))
        Return intProject
    End Function

    ''' <summary>Opens TaskAttachmentBrowse and chooses the project's task "Excavation" in its tree.</summary>
    Private Shared Sub ChooseTask(ByVal objBrowser As Browser, ByVal intProject As Integer)
        objBrowser.Open("Transactions/TaskAttachmentBrowse.aspx")
        ' Posts the dropdown as its change event would, with the project as the selected value,
        ' which loads that project's task tree.
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProject.ToString())
        ' Tree links carry their __doPostBack arguments HTML-encoded (&#39;); group 1 is the event
        ' target and group 2 the "sel" argument of the node whose text starts "Excavation - ".
        Dim objNode As Match = Regex.Match(objBrowser.Body, "__doPostBack\(&#39;([^&]*)&#39;,&#39;(sel[^&]*)&#39;\)""[^>]*>Excavation - [^<]*</a>")
        Assert.True(objNode.Success, "no task node")
        ' Posting that target and argument selects the task, which makes the page host the upload
        ' and measurement controls for it.
        objBrowser.PostBack(objNode.Groups(1).Value, objNode.Groups(2).Value)
    End Sub

    Private Shared Sub RemoveProject(ByVal intProject As Integer)
        ' Tasks go first, so no task row is left pointing at a deleted project.
        Query("DELETE FROM Project_Task WHERE Projno = @p", "@p", intProject)
        Query("DELETE FROM Project_Master WHERE Projno = @p", "@p", intProject)
    End Sub

    ' ------------------------------------------------------------------ UploadDoc

    <Fact>
    Public Sub UploadDocUploadsListsPicksAndDeletesDocuments()
        ' The reference number keys every Document row and prefixes the stored file names, so each
        ' run's documents stay apart.
        Dim intRef As Integer = UniqueNo()
        Dim objBrowser As Browser = EnterModule()
        Try
            objBrowser.Open("uploaddoc.aspx?DocRefID=" & intRef & "&DocType=Material&DocTypeId=20")
            PostFile(objBrowser, "FileUpload1", "site-plan.txt", "plan", "btn_upload", "Upload", "txtRemark", "plan")
            PostFile(objBrowser, "FileUpload1", "bill.txt", "bill", "btn_upload", "Upload", "txtRemark", "bill")
            ' Stored names are reference, "_", DocType, "_", original name, e.g.
            ' 123456_Material_site-plan.txt.
            Dim strPlan As String = intRef & "_Material_site-plan.txt"
            ' Doc_Type_Id is taken from the DocTypeId in the query string.
            Assert.Equal(2, Query("SELECT COUNT(*) FROM Document WHERE Doc_Ref_Id = @r AND Doc_Type_Id = 20", "@r", intRef).Rows(0)(0))
            Assert.Equal("plan", File.ReadAllText(DocumentFile("Material", strPlan)))
            ' The grid's first data row gets the ctl02 naming part and row index 0; it shows the
            ' first upload.
            Assert.Equal(strPlan, Text(objBrowser, "gvDocument_ctl02_lblFileName_0"))

            objBrowser.PostBack("gvDocument", "Select$0")
            ' Selecting a row writes a script that hands "1:" plus the stored name back through
            ' window.returnValue.
            Assert.Contains("window.returnValue='1:" & strPlan & "'", objBrowser.Body)

            objBrowser.Open("uploaddoc.aspx?DocRefID=" & intRef & "&DocType=Material&DocTypeId=20")
            ' Row 0 is site-plan.txt, so only bill.txt must remain, both in the table and on disk.
            objBrowser.PostBack("gvDocument", "Delete$0")
            Assert.Equal(intRef & "_Material_bill.txt", Query("SELECT Location FROM Document WHERE Doc_Ref_Id = @r", "@r", intRef).Rows(0)(0))
            Assert.False(File.Exists(DocumentFile("Material", strPlan)))
            Assert.DoesNotContain(strPlan, objBrowser.Body)
        Finally
            ' Runs even when an assert fails, removing files and rows for this reference.
            RemoveDocuments(intRef, "Material")
        End Try
    End Sub

    <Fact>
    Public Sub UploadDocRefusesAFileNameTheReferenceAlreadyHas()
        Dim intRef As Integer = UniqueNo()
        Dim objBrowser As Browser = EnterModule()
        Try
            objBrowser.Open("uploaddoc.aspx?DocRefID=" & intRef & "&DocType=Material&DocTypeId=20")
            PostFile(objBrowser, "FileUpload1", "grid.txt", "first", "btn_upload", "Upload")
            ' The same name a second time for the same reference; the page refuses it before
            ' writing, which the unchanged file content "first" proves.
            PostFile(objBrowser, "FileUpload1", "grid.txt", "second", "btn_upload", "Upload")
            Assert.Equal("File Already Exist", Text(objBrowser, "lblErrorMessage"))
            Assert.Equal(1, CInt(Query("SELECT COUNT(*) FROM Document WHERE Doc_Ref_Id = @r", "@r", intRef).Rows(0)(0)))
            Assert.Equal("first", File.ReadAllText(DocumentFile("Material", intRef & "_Material_grid.txt")))
        Finally
            RemoveDocuments(intRef, "Material")
        End Try
    End Sub

    ' ------------------------------------------------------------------ DocumentUpload, FileAttachment

    <Fact>
    Public Sub DocumentUploadAttachesListsDownloadsAndRemovesTheTasksDocuments()
        Dim intTask As Integer
        Dim intProject As Integer = NewTaskProject(intTask)
        ' Fields of the DocumentUpload control are named with the page prefix plus the control's
        ' ID.
        Dim C As String = F & "DocumentUpload1$"
        Try
            Dim objBrowser As Browser = EnterModule()
            ChooseTask(objBrowser, intProject)
            ' This button brings up the control's upload fields that the posts below fill.
            objBrowser.Post(C & "btnAttachDoc", "Attach document")
            ' An empty file name posts the field without a file, which the control answers with an
            ' error and no row.
            PostFile(objBrowser, C & "FileUpload1", "", "", C & "btn_upload", "Upload")
            Assert.Equal("Browse File To Upload", Text(objBrowser, "ctl00_contentMain_DocumentUpload1_lblErrorMessage"))
            PostFile(objBrowser, C & "FileUpload1", "layout.txt", "layout", C & "btn_upload", "Upload", C & "txtRemark", "layout")
            PostFile(objBrowser, C & "FileUpload1", "levels.txt", "levels", C & "btn_upload", "Upload", C & "txtRemark", "levels")
            ' The control stores task documents with Doc_Type_Id 23 and the task number as the
            ' reference.
            Assert.Equal(2, CInt(Query("SELECT COUNT(*) FROM Document WHERE Doc_Ref_Id = @r AND Doc_Type_Id = 23", "@r", intTask).Rows(0)(0)))
            ' Names here are task number, "_Engineering_Task_", original name; the files lie in
            ' the EngineeringTask folder.
            Assert.Equal(intTask & "_Engineering_Task_layout.txt", Text(objBrowser, "ctl00_contentMain_DocumentUpload1_gvDocument_ctl02_lblLocation_0"))

            objBrowser.PostBack(C & "gvDocument$ctl02$imgbtnDownload", "")
            ' The download answers with the file's bytes alone, so the body is just the content.
            Assert.Equal("layout", objBrowser.Body)

            ' After the download the body holds no form, so the task is chosen again to get a page
            ' to post back on.
            ChooseTask(objBrowser, intProject)
            ' Row ctl02 is layout.txt, leaving levels.txt as the one remaining row.
            objBrowser.PostBack(C & "gvDocument$ctl02$lnkDelete", "")
            Assert.Equal(intTask & "_Engineering_Task_levels.txt", Query("SELECT Location FROM Document WHERE Doc_Ref_Id = @r", "@r", intTask).Rows(0)(0))
            Assert.False(File.Exists(DocumentFile("EngineeringTask", intTask & "_Engineering_Task_layout.txt")))
        Finally
            ' Documents go before the project because their reference is the task number.
            RemoveDocuments(intTask, "EngineeringTask")
            RemoveProject(intProject)
        End Try
    End Sub

    ' ------------------------------------------------------------------ MeasurementBook, MeasurementBook.asmx

    <Fact>
    Public Sub MeasurementBookRecordsTheTasksMeasurementsAndSteelAndPrintsTheSteel()
        Dim intTask As Integer
        Dim intProject As Integer = NewTaskProject(intTask)
        ' Appending the task number keeps the material name distinct, so the lookup by name finds
        ' this row.
        Dim strSteel As String = "TMT bar 12 mm " & intTask
        Query("INSERT INTO Material_Library (Lib_No, Material_Name) VALUES (1, @n)", "@n", strSteel)
        Dim intMaterial As Integer = CInt(Query("SELECT Material_No FROM Material_Library WHERE Material_Name = @n", "@n", strSteel).Rows(0)(0))
        ' Steel data for the material: rod diameter 12 and unit weight 0.888, the values the steel
        ' row's posted figures are built from.
        Query("INSERT INTO MB_Steel_Data (Material_No, Dia_Of_Rod, Unit_Weight) VALUES (@m, 12, 0.888)", "@m", intMaterial)
        Dim B As String = F & "MeasurementBook1$"
        ' M and S name the first row (ctl02) of the measurement grid and of the steel grid.
        Dim M As String = B & "gvDocument$ctl02$"
        Dim S As String = B & "gvMBSteel$ctl02$"
        Try
            Dim objBrowser As Browser = EnterModule()
            ChooseTask(objBrowser, intProject)
            Assert.StartsWith("Excavation - ", Text(objBrowser, "ctl00_contentMain_MeasurementBook1_lblTaskName"))
            ' Posts the first measurement row as the page's script would, hdQty included: 2 × 3.5
            ' × 1.2 × 0.3 = 2.52.
            objBrowser.Post(B & "imgbtnSave", "Save", M & "textDescription", "Footing F1", M & "textNumber", "2", M & "textLength", "3.5",
                            M & "textBreadth", "1.2", M & "textDepth", "0.3", M & "hdQty", "2.52", M & "textRemark", "grid A",
                            M & "txtChainageFrom", "0+100", M & "txtChainageTo", "0+120", M & "ddlSide", "LHS")
            ' The task has only this row so far, so Rows(0) is it.
            Dim drRow As DataRow = Query("SELECT Description, Number, Length, Qty, Road_Side, Chainage_From, Material_Id FROM TaskMB WHERE Task_No = @t", "@t", intTask).Rows(0)
            Assert.Equal("Footing F1", drRow("Description"))
            Assert.Equal(3.5D, CDec(drRow("Length")))
            Assert.Equal("LHS", drRow("Road_Side"))
            ' A plain measurement row is stored with Material_Id 0, which is how the steel row is
            ' told apart below.
            Assert.Equal(0, CInt(drRow("Material_Id")))
            ' The total box is rendered with its value before its name; with one row the total
            ' equals that row's 2.52.
            Assert.Equal(2.52D, CDec(Regex.Match(objBrowser.Body, "value=""([^""]*)"" name=""ctl00\$contentMain\$MeasurementBook1\$textTotalQty""").Groups(1).Value))
            Assert.Matches("selected=""selected"" value=""LHS""", objBrowser.Body)

            ' The steel row posts the rod diameter in hdDiaofrod and hdQty 53.28, which is 6 × 10
            ' × 0.888 with the material's unit weight.
            objBrowser.Post(B & "btnSave_MBSteel", "Save", S & "textDescription", "F1 bars", S & "ddlMaterial", intMaterial.ToString(),
                            S & "hdDiaofrod", "12", S & "textLength", "6", S & "textBreadth", "10", S & "textDepth", "1", S & "hdQty", "53.28")
            Dim drSteel As DataRow = Query("SELECT TaskMB_Id, Number, Qty FROM TaskMB WHERE Task_No = @t AND Material_Id = @m", "@t", intTask, "@m", intMaterial).Rows(0)
            ' The posted diameter 12 is stored in Number.
            Assert.Equal(12D, CDec(drSteel("Number")))
            Assert.Equal(53.28D, CDec(drSteel("Qty")))
            Assert.Equal(2, CInt(Query("SELECT COUNT(*) FROM TaskMB WHERE Task_No = @t", "@t", intTask).Rows(0)(0)))

            ' hdAllTaskMB_Id carries the ids to print as a comma-terminated list, here just the
            ' steel row.
            objBrowser.Post(B & "btnPrint_MBSteel", "Print", B & "hdAllTaskMB_Id", drSteel("TaskMB_Id").ToString() & ",")
            Assert.Contains("ReportPages/ViewReport.aspx?FileName=MB_Steel&MbId=" & drSteel("TaskMB_Id").ToString() & "&Mode=1", objBrowser.Body)
        Finally
            ' Project and tasks go first; MB_Steel_Data goes before its Material_Library row.
            RemoveProject(intProject)
            Query("DELETE FROM TaskMB WHERE Task_No = @t", "@t", intTask)
            Query("DELETE FROM MB_Steel_Data WHERE Material_No = @m", "@m", intMaterial)
            Query("DELETE FROM Material_Library WHERE Material_No = @m", "@m", intMaterial)
        End Try
    End Sub

    <Fact>
    Public Sub MeasurementBookServiceGivesRoadSidesAndSteelDataAsJson()
        Dim objBrowser As Browser = EnterModule()
        ' The service returns its JSON as a string inside "d", so the inner quotes come back
        ' escaped as \".
        Dim strSides As String = PostJson(objBrowser, "MeasurementBook.asmx/GetSideName", "{}")
        Assert.Contains("{\""road_side\"":\""LHS\""},{\""road_side\"":\""RHS\""}", strSides)
        ' A material id with no steel data gives an empty SteelData array.
        Assert.Equal("{""d"":""{\""SteelData\"":[]}""}", PostJson(objBrowser, "MeasurementBook.asmx/GetMBSteelData", "{""MaterialId"":-1}"))
    End Sub

    ' ------------------------------------------------------------------ TaskAttachmentBrowse

    <Fact>
    Public Sub TaskAttachmentBrowseOpensATaskGroupIntoItsTasks()
        ' One batch inserts the project and reads its id with LAST_INSERT_ID on the same
        ' connection.
        Dim intProject As Integer = CInt(Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1); SELECT LAST_INSERT_ID()", "@n", "Attachment group " & UniqueNo()).Rows(0)(0))
        ' The second insert takes LAST_INSERT_ID, the Foundations task just made, as its parent,
        ' so Raft sits under Foundations with the tree id ending ".1.1.".
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Foundations', 31); " &
              "INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, LAST_INSERT_ID(), CONCAT(@p, '.1.1.'), 'Raft', 4)", "@p", intProject)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/TaskAttachmentBrowse.aspx")
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProject.ToString())
        ' Before expanding, the child task is not rendered.
        Assert.DoesNotContain(">Raft", objBrowser.Body)
        ' The expand link's argument starts "ec" and its image has the alt text "Expand
        ' Foundations"; posting it renders the children.
        Dim objNode As Match = Regex.Match(objBrowser.Body, "__doPostBack\(&#39;([^&]*)&#39;,&#39;(ec[^&]*)&#39;\)""><img alt=""Expand Foundations""")
        Assert.True(objNode.Success, "no group node")
        objBrowser.PostBack(objNode.Groups(1).Value, objNode.Groups(2).Value)
        Assert.Contains(">Raft", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub TaskAttachmentsAreUploadedListedDownloadedAndRemoved()
        Dim intTask As Integer
        Dim intProject As Integer = NewTaskProject(intTask)
        ' Attachments are stored as "0_", task number, "_", original name.
        Dim strFile As String = "0_" & intTask & "_soil-report.txt"
        Try
            Dim objBrowser As Browser = EnterModule()
            ChooseTask(objBrowser, intProject)
            ' Opens the upload fields on the page itself; each upload below is preceded by this
            ' post.
            objBrowser.Post(F & "imgbtnAdd", "Add attachment")
            PostFile(objBrowser, F & "FileUpload1", "soil-report.txt", "soil", F & "btn_upload", "Upload", F & "txtRemark", "soil")
            Assert.Equal("Document Uploaded Successfully", Text(objBrowser, "ctl00_contentMain_lblMessage"))
            Assert.Equal(strFile, Query("SELECT Location FROM Document WHERE Doc_Ref_Id = @t AND Doc_Type_Id = 8", "@t", intTask).Rows(0)(0))
            Assert.Equal("soil", File.ReadAllText(DocumentFile("InstrumentBook", strFile)))

            objBrowser.Post(F & "imgbtnAdd", "Add attachment")
            PostFile(objBrowser, F & "FileUpload1", "soil-report.txt", "again", F & "btn_upload", "Upload")
            Assert.Equal("File Already Exist", Text(objBrowser, "ctl00_contentMain_lblMessage"))
            Assert.Equal(1, CInt(Query("SELECT COUNT(*) FROM Document WHERE Doc_Ref_Id = @t", "@t", intTask).Rows(0)(0)))
            ' The refused upload leaves no file under the bare original name either.
            Assert.False(File.Exists(DocumentFile("InstrumentBook", "soil-report.txt")))

            objBrowser.Post(F & "imgbtnRefresh", "Show attachments")
            Assert.Equal(strFile, Text(objBrowser, "ctl00_contentMain_gvAllTask_ctl02_lblFileName_0"))
            ' Row ctl02 of the attachment list is the one attachment; its download returns the
            ' content alone.
            objBrowser.PostBack(F & "gvAllTask$ctl02$imgbtnDownload", "")
            Assert.Equal("soil", objBrowser.Body)

            ' The download replaced the body, so the page is opened and the project chosen again
            ' before listing.
            objBrowser.Open("Transactions/TaskAttachmentBrowse.aspx")
            objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProject.ToString())
            objBrowser.Post(F & "imgbtnRefresh", "Show attachments")
            objBrowser.PostBack(F & "gvAllTask$ctl02$lnkRemove", "")
            Assert.Equal("Attachment Deleted Successfully", Text(objBrowser, "ctl00_contentMain_lblMessage"))
            Assert.Equal(0, CInt(Query("SELECT COUNT(*) FROM Document WHERE Doc_Ref_Id = @t", "@t", intTask).Rows(0)(0)))
            Assert.False(File.Exists(DocumentFile("InstrumentBook", strFile)))
        Finally
            RemoveDocuments(intTask, "InstrumentBook")
            ' Clears a bare-named file in case a refused upload wrote one.
            File.Delete(DocumentFile("InstrumentBook", "soil-report.txt"))
            RemoveProject(intProject)
        End Try
    End Sub

End Class
