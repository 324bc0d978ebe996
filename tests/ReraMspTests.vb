Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Xml
Imports Xunit

''' <summary>
''' Through the running site: RERASubmission and RERASubmissionDetails (page methods), MSPInterface
''' (MS Project XML export, .xlsx import, update of the XML from progress), each test on a project of its own.
''' </summary>
Public Class ReraMspTests
    ''' <summary>
    ''' Posted field names are built as F plus the control ID, because ASP.NET prefixes every
    ''' control inside the master page's contentMain placeholder with this string.
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"
    ''' <summary>
    ''' Physical folder of the site, taken from WebFolder; the tests read back and delete files that
    ''' the pages write under its Documents folder, and check for files under MSPFiles.
    ''' </summary>
    Private Shared ReadOnly SiteRoot As String = WebFolder

    ''' <summary>
    ''' Inserts one Project_Task row and returns what NewId gives for that insert. Tree_Id is the
    ''' project number joined to strTree, so project 57 with ".1.2." stores "57.1.2.". The building
    ''' and stage ids go into Identification1 and Identification4. The defaults give status 1, no
    ''' estimate, and no building or stage.
    ''' </summary>
    Private Shared Function NewTask(ByVal intProj As Integer, ByVal intParent As Integer, ByVal strTree As String, ByVal strName As String, ByVal intType As Integer,
                                    Optional ByVal intStatus As Integer = 1, Optional ByVal decAmount As Decimal = 0, Optional ByVal intBuilding As Integer = 0, Optional ByVal intStage As Integer = 0) As Integer
        Return NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, Status, Est_Amount, Identification1, Identification4) VALUES (@p, @g, CONCAT(@p, @t), @n, @y, @s, @a, @b, @st)",
                     "@p", intProj, "@g", intParent, "@t", strTree, "@n", strName, "@y", intType, "@s", intStatus, "@a", decAmount, "@b", intBuilding, "@st", intStage)
    End Function

    Private Shared Function NewIdentification(ByVal strName As String, ByVal intType As Integer) As Integer
        Return NewId("INSERT INTO Task_Identification (Name, Type, GUID, Is_Building) VALUES (@n, @t, 1, @t = 1)", "@n", strName, "@t", intType)
    End Function

    ''' <summary>A project with building A (stages Plinth, Slab) and building B (Plinth): four tasks, one of A's completed.</summary>
    Private Shared Function ReraProject(ByVal strName As String) As Integer
        Dim intA As Integer = NewIdentification(Unique("Wing A"), 1), intB As Integer = NewIdentification(Unique("Wing B"), 1)
        Dim intPlinth As Integer = NewIdentification(Unique("Plinth"), 4), intSlab As Integer = NewIdentification(Unique("Slab"), 4)
        Dim intProj As Integer = NewProject(strName)
        ' Footing A is the only task at status 5, which the RERA pages count as completed; Plinth
        ' beam A at status 4 is not counted. Building A holds 1000 + 3000 + 4000 = 8000 over three
        ' tasks, and building B holds 2000 over one, giving three building/stage pairs: A/Plinth,
        ' A/Slab, B/Plinth.
        NewTask(intProj, 0, ".1.", "Footing A", 4, 5, 1000, intA, intPlinth)
        NewTask(intProj, 0, ".2.", "Plinth beam A", 4, 4, 3000, intA, intPlinth)
        NewTask(intProj, 0, ".3.", "Slab A", 4, 1, 4000, intA, intSlab)
        NewTask(intProj, 0, ".4.", "Footing B", 4, 1, 2000, intB, intPlinth)
        Return intProj
    End Function

    ' ------------------------------------------------------------------ RERASubmission

    <Fact>
    Public Sub NewRERASubmissionTakesTheProjectByBuildingAndStageAndWaitsForApproval()
        Dim strName As String = Unique("Rera new")
        Dim intProj As Integer = ReraProject(strName)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("RERASubmission.aspx")
        ' The page renders with its document-upload control, and its project list already includes
        ' the project just inserted.
        Assert.Equal(200, objBrowser.Status)
        Assert.Contains("DocUpload1$txtDocRemark", objBrowser.Body)
        Assert.Contains(strName, PageMethod(objBrowser, "RERASubmission.aspx/GetProjectList", "{}"))

        ' The reply is a message, not an id. A second call for the same project is refused while
        ' the first submission is still Not Approved.
        Dim strMessage As String = PageMethod(objBrowser, "RERASubmission.aspx/NewRERASubmission", "{""intProjID"":" & intProj & "}")
        Assert.Matches("^Submission \d+ created$", strMessage)
        Assert.Equal("The last submission of this project is not approved yet", PageMethod(objBrowser, "RERASubmission.aspx/NewRERASubmission", "{""intProjID"":" & intProj & "}"))

        Dim strList As String = PageMethod(objBrowser, "RERASubmission.aspx/GetRERA_Submission", "{""intProjID"":" & intProj & "}")
        Assert.Contains("""Status"":""Not Approved""", strList)
        ' The list formats the submission date as dd/MM/yyyy, so it is compared with today's date
        ' in that form.
        Assert.Contains("""Date"":""" & DateTime.Now.ToString("dd/MM/yyyy") & """", strList)
        Dim dtDetail As DataTable = Query("SELECT d.Tasks_Count, d.Tasks_Completed, d.Cost_Estimated, d.Cost_Incurred FROM RERA_Submission_Detail d JOIN RERA_Submission s ON s.Submission_Id = d.Submission_Id " &
                                          "WHERE s.Project_No = @p ORDER BY d.Detail_Id", "@p", intProj)
        ' One detail row per building/stage pair, in Detail_Id order. The first row is A/Plinth:
        ' Footing A and Plinth beam A make 2 tasks, only Footing A is completed, so the incurred
        ' cost is its 1000 and not the 3000 of the unfinished beam.
        Assert.Equal(3, dtDetail.Rows.Count)
        Assert.Equal(2, CInt(dtDetail.Rows(0)("Tasks_Count")))
        Assert.Equal(1, CInt(dtDetail.Rows(0)("Tasks_Completed")))
        Assert.Equal(1000D, CDec(dtDetail.Rows(0)("Cost_Incurred")))
    End Sub

    <Fact>
    Public Sub OnlyAnApprovedSubmissionIsSubmitted()
        Dim intProj As Integer = ReraProject(Unique("Rera submit"))
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("RERASubmission.aspx")
        PageMethod(objBrowser, "RERASubmission.aspx/NewRERASubmission", "{""intProjID"":" & intProj & "}")
        ' The id is read from the database as the project's newest submission, because
        ' NewRERASubmission only returns a message.
        Dim intId As Integer = CInt(Scalar("SELECT MAX(Submission_Id) FROM RERA_Submission WHERE Project_No = @p", "@p", intProj))

        ' SubmissionIds is a comma-separated list sent with a trailing comma. A fresh submission
        ' that is not approved is refused by SubmitRERA.
        Assert.Equal("Only an approved submission not yet submitted can be submitted", PageMethod(objBrowser, "RERASubmission.aspx/SubmitRERA", "{""SubmissionIds"":""" & intId & ",""}"))
        ' Status id 1 approves the submission, after which the same submit succeeds. The row keeps
        ' status 1, records the signed-in user as approver, and stamps today as the submission
        ' date.
        Assert.Equal("Status updated", PageMethod(objBrowser, "RERASubmission.aspx/UpdateRERASubmissionStatus", "{""intStatusID"":1,""SubmissionIds"":""" & intId & ",""}"))
        Assert.Equal("Submitted successfully", PageMethod(objBrowser, "RERASubmission.aspx/SubmitRERA", "{""SubmissionIds"":""" & intId & ",""}"))
        Dim drRow As DataRow = Query("SELECT Status, Approved_By, Submission_Date FROM RERA_Submission WHERE Submission_Id = @i", "@i", intId).Rows(0)
        Assert.Equal(1, CInt(drRow("Status")))
        Assert.Equal("engineer", drRow("Approved_By"))
        Assert.Equal(DateTime.Today, CDate(drRow("Submission_Date")))
        Assert.Contains("""Status"":""Approved""", PageMethod(objBrowser, "RERASubmission.aspx/GetRERA_Submission", "{""intProjID"":" & intProj & "}"))
        ' Once submitted, a change back to status 0 is refused. Here the id is sent without the
        ' trailing comma.
        Assert.Equal("A submitted submission cannot be changed", PageMethod(objBrowser, "RERASubmission.aspx/UpdateRERASubmissionStatus", "{""intStatusID"":0,""SubmissionIds"":""" & intId & """}"))
    End Sub

    ''' <summary>The workbook is written to the server's temp folder; opening it there (Process.Start) cannot work on this host.</summary>
    <Fact>
    Public Sub ExportToExcelWritesTheSubmissionsWorkbookOnTheServer()
        Dim intProj As Integer = ReraProject(Unique("Rera excel"))
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("RERASubmission.aspx")
        PageMethod(objBrowser, "RERASubmission.aspx/NewRERASubmission", "{""intProjID"":" & intProj & "}")
        ' The window opens one second early so that a file stamped within the same second as the
        ' call still passes the filter.
        Dim datStart As DateTime = DateTime.Now.AddSeconds(-1)
        ' The reply is the error text even though the workbook is written, so the test checks the
        ' file itself rather than the reply.
        Assert.Equal("Error in ExportToExcel", PageMethod(objBrowser, "RERASubmission.aspx/ExportToExcel", "{""intProjID"":" & intProj & "}"))

        ' Among temp files whose names are six underscore-separated groups of 4-2-2-2-2-2
        ' characters with .xls, this takes the newest one written since the call. Last throws when
        ' nothing matches, which fails the test.
        Dim objFile As FileInfo = New DirectoryInfo(Path.GetTempPath()).GetFiles("????_??_??_??_??_??.xls").Where(Function(f) f.LastWriteTime >= datStart).OrderBy(Function(f) f.LastWriteTime).Last()
        Using objPackage As New OfficeOpenXml.ExcelPackage(objFile)
            Dim objSheet As OfficeOpenXml.ExcelWorksheet = objPackage.Workbook.Worksheets(1)
            ' Row 1 holds the bold headers; row 2 holds the new submission, created by the
            ' signed-in user and still Not Approved.
            Assert.Equal("Created By", objSheet.Cells(1, 1).Text)
            Assert.Equal("Submission Date", objSheet.Cells(1, 3).Text)
            Assert.True(objSheet.Cells(1, 4).Style.Font.Bold)
            Assert.Equal("engineer", objSheet.Cells(2, 1).Text)
            Assert.Equal("4", objSheet.Cells(2, 2).Text)
            Assert.Equal("Not Approved", objSheet.Cells(2, 4).Text)
        End Using
        ' The workbook is removed from the temp folder once its contents are checked.
        objFile.Delete()
    End Sub

    ''' <summary>Upload documents opens uploaddoc.aspx (FileAttachment) for the checked submission; the pop-up stores the file under it.</summary>
    <Fact>
    Public Sub UploadDocumentsOpensTheUploadPopUpForTheSubmission()
        Dim intProj As Integer = ReraProject(Unique("Rera documents"))
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("RERASubmission.aspx")
        ' In the markup the button's quotes are HTML-encoded as &#39;. It passes the first checked
        ' id with document type RERA and type id 55 to openAttachment, which builds the
        ' uploaddoc.aspx URL checked next.
        Assert.Contains("onclick=""return openAttachment(ids().split(&#39;,&#39;)[0], &#39;RERA&#39;, 55);""", objBrowser.Body)
        Assert.Contains("window.open('/highrise/uploaddoc.aspx?DocRefID=' + encodeURIComponent(ref) + '&DocType=' + encodeURIComponent(docType) + '&DocTypeId=' + docTypeId", objBrowser.Body)
        PageMethod(objBrowser, "RERASubmission.aspx/NewRERASubmission", "{""intProjID"":" & intProj & "}")
        Dim intId As Integer = CInt(Scalar("SELECT MAX(Submission_Id) FROM RERA_Submission WHERE Project_No = @p", "@p", intProj))

        ' The pop-up is opened directly with the same query string the script would build.
        objBrowser.Open("uploaddoc.aspx?DocRefID=" & intId & "&DocType=RERA&DocTypeId=55")
        objBrowser.PostFile("FileUpload1", "letter.txt", Encoding.UTF8.GetBytes("approval"), "btn_upload", "Upload", "txtRemark", "approval letter")
        ' The stored name is the submission id, then _RERA_, then the uploaded name: submission 12
        ' gives 12_RERA_letter.txt under Documents/RERA. The Document row records that name in
        ' Location together with the remark.
        Dim strFile As String = Path.Combine(SiteRoot, "Documents", "RERA", intId & "_RERA_letter.txt")
        Assert.Equal("approval letter", Scalar("SELECT Remark FROM Document WHERE Doc_Type_Id = 55 AND Doc_Ref_Id = @r AND Location = @l", "@r", intId, "@l", intId & "_RERA_letter.txt"))
        Assert.Equal("approval", File.ReadAllText(strFile))
        ' The Document rows and the stored file are removed so that nothing of this test stays on
        ' the site.
        Query("DELETE FROM Document WHERE Doc_Type_Id = 55 AND Doc_Ref_Id = @r", "@r", intId)
        File.Delete(strFile)
    End Sub

    ' ------------------------------------------------------------------ RERASubmissionDetails

    <Fact>
    Public Sub SubmissionDetailsTotalEachBuildingAndAreSavedAsASubmission()
        Dim intProj As Integer = ReraProject(Unique("Rera details"))
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/RERASubmissionDetails.aspx")
        Assert.Equal(200, objBrowser.Status)
        Dim strJson As String = PageMethod(objBrowser, "Transactions/RERASubmissionDetails.aspx/GetSubmitionDetailsData", "{""intProjID"":" & intProj & "}")
        Dim arrRows As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JArray.Parse(strJson)
        ' Each building yields a total row followed by its stage rows, giving five rows: A total,
        ' A/Plinth, A/Slab, B total, B/Plinth.
        Assert.Equal(5, arrRows.Count)
        ' The total row has a null Stage_ID. For building A it counts 3 tasks estimated at 8000,
        ' and Work_Done is the completed 1000 / 8000 × 100 = 12.5, returned as text with two
        ' decimals.
        Dim dicTotal As Newtonsoft.Json.Linq.JToken = arrRows(0)
        Assert.Equal(Newtonsoft.Json.Linq.JTokenType.Null, dicTotal("Stage_ID").Type)
        Assert.Equal(3, CInt(dicTotal("Task_Count")))
        Assert.Equal(8000D, CDec(dicTotal("Estimation_Total")))
        Assert.Equal("12.50", CStr(dicTotal("Work_Done")))
        ' The task listing for building A, taken from the total row's Building_Id, and the first
        ' stage, Plinth, includes Footing A.
        Assert.Contains("Footing A", PageMethod(objBrowser, "Transactions/RERASubmissionDetails.aspx/GetSubmitionTaskDetailsData",
                        "{""intProjID"":" & intProj & ",""build_no"":" & CInt(dicTotal("Building_Id")) & ",""stageID"":" & CInt(arrRows(1)("Stage_ID")) & "}"))

        ' The payload is rebuilt from the returned rows. Total rows send only their building name
        ' as Stage; stage rows send ids, counts and costs, with Actual_Cost taken from
        ' Estimation_Completed.
        Dim sbDetails As New StringBuilder()
        For Each dicRow As Newtonsoft.Json.Linq.JToken In arrRows
            If sbDetails.Length > 0 Then sbDetails.Append(",")
            If dicRow("Stage_ID").Type = Newtonsoft.Json.Linq.JTokenType.Null Then
                sbDetails.Append("{""Stage"":""" & CStr(dicRow("Building_Name")) & """}")
            Else
                sbDetails.Append("{""Stage"":""" & CStr(dicRow("Stage")) & """,""Building_Id"":""" & CStr(dicRow("Building_Id")) & """,""Stage_ID"":""" & CStr(dicRow("Stage_ID")) &
                                 """,""Total_Tasks"":" & CStr(dicRow("Task_Count")) & ",""Complete_Tasks"":" & CStr(dicRow("Task_Completed")) &
                                 ",""Estimated_Cost"":" & CStr(dicRow("Estimation_Total")) & ",""Actual_Cost"":" & CStr(dicRow("Estimation_Completed")) & "}")
            End If
        Next
        ' An empty reply means the header and its details were saved.
        Assert.Equal("", PageMethod(objBrowser, "Transactions/RERASubmissionDetails.aspx/RERASubmitHeaderInsert", "{""objReraObject"":{""ProjID"":" & intProj & ",""RERADetails"":[" & sbDetails.ToString() & "]}}"))
        Dim dtDetail As DataTable = Query("SELECT d.Building_Name, d.Tasks_Count, d.Cost_Estimated FROM RERA_Submission_Detail d JOIN RERA_Submission s ON s.Submission_Id = d.Submission_Id " &
                                          "WHERE s.Project_No = @p ORDER BY d.Detail_Id", "@p", intProj)
        ' Only the three stage rows are stored, not the totals. Row 1 is A/Slab: its building name
        ' equals the name on A's total row, and its estimate is the 4000 of Slab A.
        Assert.Equal(3, dtDetail.Rows.Count)
        Assert.Equal(CStr(dicTotal("Building_Name")), CStr(dtDetail.Rows(1)("Building_Name")))
        Assert.Equal(4000D, CDec(dtDetail.Rows(1)("Cost_Estimated")))
    End Sub

    <Fact>
    Public Sub SubmissionDetailsOfAProjectWithoutBuildingsAreAMessage()
        Dim intProj As Integer = NewProject(Unique("Rera none"))
        ' The only task keeps the defaults of building 0 and stage 0, so the reply is a single
        ' message row instead of data.
        NewTask(intProj, 0, ".1.", "Site clearing", 4)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/RERASubmissionDetails.aspx")
        Assert.Equal("[{""Message"":""No task of this project has a building and a stage""}]",
                     PageMethod(objBrowser, "Transactions/RERASubmissionDetails.aspx/GetSubmitionDetailsData", "{""intProjID"":" & intProj & "}"))
    End Sub

    ' ------------------------------------------------------------------ MSPInterface

    ''' <summary>A project with a group and three tasks; Plaster follows Brickwork (FS, 2 days lag).</summary>
    Private Shared Function MspProject(ByVal strName As String, ByRef arrTasks As Integer()) As Integer
        ' Builds a type 31 group at ".1." with three child tasks and returns their ids through
        ' arrTasks in the order Brickwork, Plaster, Painting.
        Dim intProj As Integer = NewProject(strName)
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Masonry", 31)
        arrTasks = {NewTask(intProj, intGroup, ".1.1.", "Brickwork", 4), NewTask(intProj, intGroup, ".1.2.", "Plaster", 4), NewTask(intProj, intGroup, ".1.3.", "Painting", 4)}
        ' Only Brickwork has dates: Monday 3 March to Friday 7 March 2025, five working days.
        Query("UPDATE Project_Task SET Start_Date = '2025-03-03', Finish_Date = '2025-03-07' WHERE Task_No = @t", "@t", arrTasks(0))
        ' Plaster depends on Brickwork with Reference 1 and Lag 2, which the exports show as FS
        ' with a 2-day lag.
        Query("INSERT INTO Task_Dependency (Task_No, Dependancy, Reference, Lag) VALUES (@t, @d, 1, 2)", "@t", arrTasks(1), "@d", arrTasks(0))
        Return intProj
    End Function

    Private Shared Function OpenMsp(ByVal intProj As Integer) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/MSPInterface.aspx")
        Assert.Equal(200, objBrowser.Status)
        ' The control named imageUpdateHighrise is not rendered on this page.
        Assert.DoesNotContain("imageUpdateHighrise", objBrowser.Body)
        ' A postback from ddlProject with the project number selects the project on the server, so
        ' the later export and upload posts work on it.
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProj.ToString())
        Return objBrowser
    End Function

    ' The page's own markup still follows the file: Response.End does not stop the page on this host (see the README).
    Private Shared Function ExportXml(ByVal objBrowser As Browser) As String
        objBrowser.Post(F & "imgbtnExport", "Export", F & "rbtLstType", "XML")
        ' IndexOf gives -1 when the closing tag is missing, which leaves only the first nine
        ' characters and makes the XML load fail.
        Return objBrowser.Body.Substring(0, objBrowser.Body.IndexOf("</Project>") + "</Project>".Length)
    End Function

    <Fact>
    Public Sub ExportWritesTheProjectTasksAsMSProjectXml()
        Dim arrTasks As Integer() = Nothing
        Dim intProj As Integer = MspProject(Unique("Msp export"), arrTasks)
        Dim objBrowser As Browser = OpenMsp(intProj)
        Dim objXml As New XmlDocument()
        objXml.LoadXml(ExportXml(objBrowser))
        Dim objNs As New XmlNamespaceManager(objXml.NameTable)
        objNs.AddNamespace("p", "http://schemas.microsoft.com/project")
        ' There are four Task elements: the group and its three tasks.
        Assert.Equal(4, objXml.SelectNodes("//p:Tasks/p:Task", objNs).Count)
        Dim objPlaster As XmlNode = objXml.SelectSingleNode("//p:Task[p:Name='Plaster']", objNs)
        ' The first ExtendedAttribute value holds the task's Task_No.
        Assert.Equal(arrTasks(1).ToString(), objPlaster.SelectSingleNode("p:ExtendedAttribute/p:Value", objNs).InnerText)
        Assert.Equal(arrTasks(0).ToString(), objPlaster.SelectSingleNode("p:PredecessorLink/p:PredecessorUID", objNs).InnerText)
        ' LinkLag is in tenths of a minute, as MS Project XML defines it: 2 days × 8 h × 60 × 10 =
        ' 9600.
        Assert.Equal("9600", objPlaster.SelectSingleNode("p:PredecessorLink/p:LinkLag", objNs).InnerText)
        ' OutlineNumber is the tree path ".1.2." without its outer dots.
        Assert.Equal("1.2", objPlaster.SelectSingleNode("p:OutlineNumber", objNs).InnerText)
        ' Brickwork runs Monday to Friday, five working days of 8 h, which gives 40 h.
        Assert.Equal("PT40H0M0S", objXml.SelectSingleNode("//p:Task[p:Name='Brickwork']/p:Duration", objNs).InnerText)
        ' The project start is the earliest task start, Brickwork's 3 March, at 08:00.
        Assert.Equal("2025-03-03T08:00:00", objXml.SelectSingleNode("/p:Project/p:StartDate", objNs).InnerText)

        ' A fresh page is opened because the previous response was the export rather than the
        ' form.
        objBrowser = OpenMsp(intProj)
        objBrowser.Post(F & "imgbtnExport", "Export", F & "rbtLstType", "XLS")
        Dim arrLines As String() = objBrowser.Body.Split(ChrW(10))
        Assert.Equal("ID" & vbTab & "task_no" & vbTab & "Name" & vbTab & "Outline_Number" & vbTab & "Outline_Level" & vbTab & "Predecessors" & vbTab & "Duration" & vbTab & "Summary", arrLines(0))
        Assert.Equal(arrTasks(1) & vbTab & arrTasks(1) & vbTab & "Plaster" & vbTab & "1.2." & vbTab & "2" & vbTab & arrTasks(0) & "FS+2d" & vbTab & "0" & vbTab & "False", arrLines(3))
    End Sub

    ''' <summary>An .xlsx with one sheet of text cells.</summary>
    Private Shared Function Xlsx(ByVal arrRows As String()()) As Byte()
        ' Cells are 1-based, so array entry (0)(0) lands in A1. Every value is a string, so every
        ' cell holds text.
        Using objPackage As New OfficeOpenXml.ExcelPackage()
            Dim objSheet As OfficeOpenXml.ExcelWorksheet = objPackage.Workbook.Worksheets.Add("Sheet1")
            For r As Integer = 0 To arrRows.Length - 1
                For c As Integer = 0 To arrRows(r).Length - 1
                    objSheet.Cells(r + 1, c + 1).Value = arrRows(r)(c)
                Next
            Next
            ' As a workbook made in Excel, with an empty second sheet.
            objPackage.Workbook.Worksheets.Add("Sheet2")
            Return objPackage.GetAsByteArray()
        End Using
    End Function

    Private Shared Function SwalText(ByVal objBrowser As Browser) As String
        ' Returns the text of the first SweetAlert swal call with an empty title. A failed match
        ' gives an empty group, so an assertion then reports an empty message.
        Return Regex.Match(objBrowser.Body, "swal\(\{title:'', text:'([^']*)'").Groups(1).Value
    End Function

    <Fact>
    Public Sub ImportSetsTheTaskDatesAndDurationsFromAnXlsx()
        Dim arrTasks As Integer() = Nothing
        Dim intProj As Integer = MspProject(Unique("Msp import"), arrTasks)
        Dim objBrowser As Browser = OpenMsp(intProj)
        ' A non-.xlsx upload is refused, and no engineer_dates.txt is left under MSPFiles.
        objBrowser.PostFile(F & "MSPFileUpload", "dates.txt", Encoding.UTF8.GetBytes("dates"), F & "imgBtnImport", "Import tasks (.xlsx)")
        Assert.Equal("Please Select XLSX File Only!", SwalText(objBrowser))
        Assert.False(File.Exists(Path.Combine(SiteRoot, "MSPFiles", "engineer_dates.txt")))

        ' The header names the columns the import reads. Dates are dd/MM/yyyy and durations are
        ' text such as "4 days"; the data rows cover Plaster and Painting.
        Dim arrBook As Byte() = Xlsx({New String() {"task_no", "start_date", "Duration", "finish_date"},
                                      New String() {arrTasks(1).ToString(), "10/03/2025", "4 days", "13/03/2025"},
                                      New String() {arrTasks(2).ToString(), "17/03/2025", "2 days", "18/03/2025"}})
        objBrowser.PostFile(F & "MSPFileUpload", "dates.xlsx", arrBook, F & "imgBtnImport", "Import tasks (.xlsx)")
        Assert.Equal("File Imported successfully !!", SwalText(objBrowser))
        Dim drPlaster As DataRow = Query("SELECT Start_Date, Finish_Date, Duration FROM Project_Task WHERE Task_No = @t", "@t", arrTasks(1)).Rows(0)
        Assert.Equal(New DateTime(2025, 3, 10), CDate(drPlaster("Start_Date")))
        Assert.Equal(New DateTime(2025, 3, 13), CDate(drPlaster("Finish_Date")))
        ' Duration is stored in tenths of a minute of 8-hour days: 4 days × 4800 = 19200.
        Assert.Equal(4 * 4800, CInt(drPlaster("Duration")))
        Assert.Equal(New DateTime(2025, 3, 17), CDate(Scalar("SELECT Start_Date FROM Project_Task WHERE Task_No = @t", "@t", arrTasks(2))))
    End Sub

    <Fact>
    Public Sub UpdateMspWritesTheProgressIntoTheXmlOnTheServer()
        Dim arrTasks As Integer() = Nothing
        Dim intProj As Integer = MspProject(Unique("Msp update msp"), arrTasks)
        ' Brickwork is in progress with a volume of 20, and TaskMB measures 5 of it, so its
        ' progress is 5 / 20 = 25%.
        Query("UPDATE Project_Task SET Status = 4, ActualStart_Date = '2025-03-04', VolOfWork = 20 WHERE Task_No = @t", "@t", arrTasks(0))
        Query("INSERT INTO TaskMB (Task_No, Description, Qty) VALUES (@t, 'Wall 1', 5)", "@t", arrTasks(0))
        ' Painting is completed, running Tuesday 4 March to Monday 10 March.
        Query("UPDATE Project_Task SET Status = 5, ActualStart_Date = '2025-03-04', Completion_Date = '2025-03-10' WHERE Task_No = @t", "@t", arrTasks(2))
        Dim objBrowser As Browser = OpenMsp(intProj)
        ' The project's current XML export serves as the file to upload.
        Dim strXml As String = ExportXml(objBrowser)

        objBrowser = OpenMsp(intProj)
        ' Finds the tree-view anchor whose text reaches Masonry before its closing tag. Group 1 is
        ' the node's path suffix, which the "sel|" postback uses to select that group before the
        ' upload.
        Dim objNode As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_tvw_tvHighriseEngineering_([\d_]+)_txt""[^>]*>(?:(?!</a>|_txt"").)*?Masonry")
        Assert.True(objNode.Success)
        objBrowser.PostBack(F & "tvw$tvHighriseEngineering", "sel|" & objNode.Groups(1).Value)
        Dim strFile As String = "progress" & intProj & ".xml"
        ' The page writes the updated file under Documents/MSPXML with the uploaded name,
        ' progress<project>.xml.
        objBrowser.PostFile(F & "MSPFileUpload", strFile, Encoding.UTF8.GetBytes(strXml), F & "imgUpdateMSP", "Update MSP XML from progress")
        Assert.Equal("Updated successfully!", SwalText(objBrowser))

        Dim objXml As New XmlDocument()
        objXml.Load(Path.Combine(SiteRoot, "Documents", "MSPXML", strFile))
        Dim objNs As New XmlNamespaceManager(objXml.NameTable)
        objNs.AddNamespace("p", "http://schemas.microsoft.com/project")
        Dim objBrick As XmlNode = objXml.SelectSingleNode("//p:Task[p:Name='Brickwork']", objNs)
        ' Brickwork shows 25 from 5/20, both its actual start and its start move to 4 March, and
        ' its 40 h duration is kept.
        Assert.Equal("25", objBrick.SelectSingleNode("p:PercentComplete", objNs).InnerText)
        Assert.Equal("2025-03-04", objBrick.SelectSingleNode("p:ActualStart", objNs).InnerText)
        Assert.Equal("2025-03-04", objBrick.SelectSingleNode("p:Start", objNs).InnerText)
        Assert.Equal("PT40H0M0S", objBrick.SelectSingleNode("p:Duration", objNs).InnerText)
        ' Plaster has no progress recorded, so it stays at 0.
        Assert.Equal("0", objXml.SelectSingleNode("//p:Task[p:Name='Plaster']/p:PercentComplete", objNs).InnerText)
        ' Painting, done Tuesday to Monday: five working days.
        Assert.Equal("PT40H0M0S", objXml.SelectSingleNode("//p:Task[p:Name='Painting']/p:Duration", objNs).InnerText)
        ' The file written by the page is deleted after the checks.
        File.Delete(Path.Combine(SiteRoot, "Documents", "MSPXML", strFile))
    End Sub
End Class
