Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' Through the running site: EngineeringReports, BuiltUpReports, TaskVarianceReport, MIS, MisHome,
''' BalanceCostReport, the viewers ReportViewer, EngineeringReportViewer and ViewReport, and the cost breakup
''' procedures of HighchartService; each test on a project of its own in library 1.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Prefix of the ASP.NET unique ids of controls inside the content placeholder of the master
    ''' page; posts use it with "$", and the rendered client ids use "_" instead, which is why
    ''' ClickNode swaps the separator.
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"

    ''' <summary>A project with top-level task "Walls &lt;name&gt;" (10 units, category strCategory) holding 10 of a material at 50, 2 of a
    ''' labour at 300; its first estimate version had the material at 40. Returns the project; the task is intTask.</summary>
    Private Shared Function NewProject(ByVal strName As String, ByRef intTask As Integer, Optional ByVal intCategory As Integer = 0) As Integer
        ' Every test gets its own project in library 1, named through Unique, so rows left by
        ' other tests never match its assertions.
        Dim intProj As Integer = NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strName)
        ' The library task carries the category, so a caller passing a category code makes the
        ' project task count under that category in the variance reports.
        Dim intLibTask As Integer = NewId("INSERT INTO Task_Lib (Lib_No, Task_Name, Task_Type, Category_Code, Tree_Id) VALUES (1, @n, 4, @c, '')", "@n", strName, "@c", intCategory)
        ' Tree_Id "<project>.1." makes this the first top-level node, which is what the "like
        ' <project>.1.*" selections and the @TreeId argument later refer to. Status 4 is the value
        ' the completed-status filter of the export test leaves out, and the start date falls
        ' inside the month the MIS and export filters use.
        intTask = NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, VolOfWork, Lib_Task_No, Status, Start_Date) VALUES (@p, 0, CONCAT(@p, '.1.'), @n, 4, 10, @l, 4, '2024-03-05')",
                      "@p", intProj, "@n", "Walls " & strName, "@l", intLibTask)
        ' UUID_SHORT gives each material a distinct Tree_Id under the "1.r" root, so repeated runs
        ' do not collide in library 1.
        Dim intMaterial As Integer = NewId("INSERT INTO Material_Library (Lib_No, Material_Name, Price, Tree_Id) VALUES (1, @n, 50, CONCAT('1.r', UUID_SHORT(), '.'))", "@n", "Brick " & strName)
        Dim intLabour As Integer = NewId("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Tree_Id) VALUES (1, @n, CONCAT('1.r', UUID_SHORT(), '.'))", "@n", "Mason " & strName)
        ' Current cost is 10 × 50 = 500 for material and 2 × 300 = 600 for labour, 1100 in all;
        ' the reports and the chart assert these sums.
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, @m, 10, 50); " &
              "INSERT INTO Project_Task_Labour (Task_No, Labour_No, Qty_Required, Rate) VALUES (@t, @l, 2, 300)", "@t", intTask, "@m", intMaterial, "@l", intLabour)
        ' A first estimate version for the project, holding the figures the variance reports
        ' compare against.
        Dim intVersion As Integer = NewId("INSERT INTO Estimate_Version (Projno, Version_No) VALUES (@p, 1)", "@p", intProj)
        ' Item_Type 2 rows point at the material and 3 at the labour; at the old rate the material
        ' was 10 × 40 = 400, so the version total is 400 + 600 = 1000, the Orig_Amount asserted
        ' later.
        Query("INSERT INTO Estimate_Version_Item (Version_Id, Task_No, Item_Type, Item_No, Qty, Rate) VALUES (@v, @t, 2, @m, 10, 40), (@v, @t, 3, @l, 2, 300)",
              "@v", intVersion, "@t", intTask, "@m", intMaterial, "@l", intLabour)
        Return intProj
    End Function

    ''' <summary>
    ''' Starts a session through EnterModule and fails the test at once unless the page answers with
    ''' HTTP 200.
    ''' </summary>
    Private Shared Function Open(ByVal strPage As String) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(strPage)
        Assert.Equal(200, objBrowser.Status)
        Return objBrowser
    End Function

    ''' <summary>Follows the report window the page opened (window.open of its startup script) in the same browser.</summary>
    Private Shared Function OpenReportWindow(ByVal objBrowser As Browser) As String
        ' Takes the first window.open target that has a query string; Regex.Unescape turns
        ' backslash escapes in the script text back into plain characters before the URL is used.
        Dim strUrl As String = Regex.Unescape(Regex.Match(objBrowser.Body, "window\.open\('([^']*\?[^']*)'").Groups(1).Value).Trim()
        Assert.NotEqual("", strUrl)
        ' The target may be relative, so it is resolved against the URL of the page that emitted
        ' it.
        objBrowser.Open(New Uri(New Uri(objBrowser.Url), strUrl).ToString())
        Assert.Equal(200, objBrowser.Status)
        ' Decoding entities lets the callers match quotes and apostrophes in the report's
        ' parameter table literally.
        Return HttpUtility.HtmlDecode(objBrowser.Body)
    End Function

    ''' <summary>View sits in an UpdatePanel: the page's script manager must post it whole, or its window.open never reaches the browser.</summary>
    Private Shared Sub AssertViewPostsWholePage(ByVal objBrowser As Browser)
        ' The third array of the _updateControls call lists the controls that do a full postback;
        ' the print button must be among them.
        Assert.Contains("'" & F & "imgbtnPrint'", Regex.Match(objBrowser.Body, "_updateControls\(\[[^\]]*\], \[[^\]]*\], \[([^\]]*)\]").Groups(1).Value)
    End Sub

    ''' <summary>
    ''' strTree defaults to the tree inside the content placeholder; the chart page passes a tree
    ''' that sits in the master page.
    ''' </summary>
    Private Shared Sub ClickNode(ByVal objBrowser As Browser, ByVal strText As String, Optional ByVal strTree As String = F & "tvw")
        ' Captures the index path of the node's text anchor, then scans forward without passing
        ' the end of the anchor or another node's id until the encoded node text appears, so the
        ' match cannot jump to a later node.
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""" & strTree.Replace("$", "_") & "_tvHighriseEngineering_([\d_]+)_txt""[^>]*>(?:(?!</a>|_txt"").)*?" & Regex.Escape(HttpUtility.HtmlEncode(strText)))
        Assert.True(objMatch.Success, "no tree node " & strText)
        ' An event argument of "sel|" plus the path selects the node; the group test sends "ec|"
        ' with the same path form to expand one.
        objBrowser.PostBack(strTree & "$tvHighriseEngineering", "sel|" & objMatch.Groups(1).Value)
    End Sub

    ''' <summary>Fetches the Excel file the export offered (the page stays in objBrowser) and checks it is a workbook.</summary>
    Private Shared Sub DownloadExport(ByVal objBrowser As Browser)
        ' The export answers with JSON whose key is spelled "FileNmae"; the captured name is the
        ' file below Temp/.
        Dim strFile As String = Regex.Match(objBrowser.Body, """FileNmae"":""Temp/([^""]+)""").Groups(1).Value
        Assert.Contains("""IsSuccess"":true", objBrowser.Body)
        ' A separate browser fetches the file, so the page state held in objBrowser is left as it
        ' was for further posts.
        Dim objDownload As New Browser()
        objDownload.Open("Temp/" & strFile)
        Assert.Equal(200, objDownload.Status)
        ' An .xlsx workbook is a zip archive, so its bytes start with "PK".
        Assert.StartsWith("PK", objDownload.Body)
    End Sub

    ' ------------------------------------------------------------------ EngineeringReports

    <Fact>
    Public Sub EngineeringReportsOpensTheItemRateReportOfTheProjectInTheViewer()
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(Unique("Rpt Rate"), intTask)
        Dim objBrowser As Browser = Open("ReportPages/EngineeringReports.aspx")
        AssertViewPostsWholePage(objBrowser)
        ' Printing before any project is chosen must stop with a message rather than open a
        ' window.
        objBrowser.PostBack(F & "imgbtnPrint", "")
        Assert.Contains("Please select the project", objBrowser.Body)

        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        Assert.Contains("Walls Rpt Rate", objBrowser.Body)
        ' Excel export with a project but no report chosen gives its own message.
        objBrowser.Post(F & "btnexcel", "Excel")
        Assert.Contains("Please select the report", objBrowser.Body)
        ' Item index 6 of the radio list carries value 7, the item-rate report; the other tests
        ' pair index n with value n + 1 the same way.
        objBrowser.PostBack(F & "rbtnReportList$6", "", F & "rbtnReportList", "7")
        objBrowser.PostBack(F & "imgbtnPrint", "")
        ' Printing writes the estimate to the task: 10 × 50 + 2 × 300 = 1100.
        Assert.Equal(1100D, CDec(Query("SELECT Est_Amount FROM Project_Task WHERE Task_No = @t", "@t", intTask).Rows(0)(0)))
        ' The rate is the amount per unit of work: 1100 / 10 units = 110.
        Assert.Equal(110D, CDec(Query("SELECT Est_Rate FROM Project_Task WHERE Task_No = @t", "@t", intTask).Rows(0)(0)))

        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: itemrate.rpt", strReport)
        ' With no task and no dates chosen, the selection spans the whole project from
        ' Date(1900,1,1) to today, built from today's unpadded year, month and day.
        Assert.Contains("Record selection: {TASK.Tree_Id} like """ & intProj & ".*""And {TASK.Completion_Date} in Date(1900,1,1) To Date(" &
                        DateTime.Today.Year & "," & DateTime.Today.Month & "," & DateTime.Today.Day & ")", strReport)
    End Sub

    <Fact>
    Public Sub EngineeringReportsExportsTheMaterialRequirementsOfTheChosenTaskToExcel()
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(Unique("Rpt Excel"), intTask)
        Dim objBrowser As Browser = Open("ReportPages/EngineeringReports.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        ' Selecting the task node narrows the export to that task's subtree.
        ClickNode(objBrowser, "Walls Rpt Excel")
        objBrowser.PostBack(F & "rbtnReportList$1", "", F & "rbtnReportList", "2")
        objBrowser.Post(F & "btnexcel", "Excel")
        DownloadExport(objBrowser)

        Dim dsExport As DataSet = New DataSet()
        ' Runs the procedure behind the export with the same project, tree and default filters, to
        ' check the content as well as the file.
        Using objAdapter As New SqlClient.SqlDataAdapter("SP_ENGG_ExpRpt_MatReqTaskwise", ConnectionString)
            objAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            objAdapter.SelectCommand.Parameters.AddWithValue("@ProjNo", intProj)
            objAdapter.SelectCommand.Parameters.AddWithValue("@TreeId", intProj & ".1.")
            objAdapter.SelectCommand.Parameters.AddWithValue("@DateType", 0)
            objAdapter.SelectCommand.Parameters.AddWithValue("@StatusList", "")
            objAdapter.SelectCommand.Parameters.AddWithValue("@PageNo", 1)
            objAdapter.Fill(dsExport)
        End Using
        ' The third result set holds the material lines: one line for the single brick.
        Assert.Equal(1, dsExport.Tables(2).Rows.Count)
        ' 10 units × 50 = 500, the current rate, not the version's 40.
        Assert.Equal(500D, CDec(dsExport.Tables(2).Rows(0)("Amount")))

        ' Filtered to completed tasks the started task is left out: nothing to export.
        objBrowser.PostBack(F & "chkApply", "", F & "chkApply", "on")
        ' Status item value 5 does not include the task's status 4, and date type 1 with the
        ' month's range is posted together with it.
        objBrowser.Post(F & "btnexcel", "Excel", F & "chklistStatus$1", "5", F & "ddlDateType", "1",
                        F & "txtFromDate_TaskVar", "01/03/2024", F & "txtToDate_TaskVar", "31/03/2024")
        ' When no row passes the filter the export reports "No Record" instead of offering a file.
        Assert.Contains("""ClientMessage"":""No Record""", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub EngineeringReportsOpensATaskGroupIntoItsTasks()
        ' A bare project, without NewProject, so its tree holds only the group and its child.
        Dim intProj As Integer = NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", Unique("Rpt Group"))
        ' Task_Type 31 makes this node a group that starts collapsed.
        Dim intGroup As Integer = NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Superstructure', 31)", "@p", intProj)
        ' The child hangs under the group through Parent and the deeper Tree_Id "<project>.1.1.".
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, @g, CONCAT(@p, '.1.1.'), 'Roof slab', 4)", "@p", intProj, "@g", intGroup)
        Dim objBrowser As Browser = Open("ReportPages/EngineeringReports.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        ' The child is not rendered until its group is expanded.
        Assert.DoesNotContain("Roof slab", objBrowser.Body)
        ' Same node pattern as ClickNode, written out because this test posts an expand rather
        ' than a select.
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_tvw_tvHighriseEngineering_([\d_]+)_txt""[^>]*>(?:(?!</a>|_txt"").)*?Superstructure")
        Assert.True(objMatch.Success, "no group node")
        objBrowser.PostBack(F & "tvw$tvHighriseEngineering", "ec|" & objMatch.Groups(1).Value)
        Assert.Contains("Roof slab", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub LabourCostBreakupCarriesTheBuiltUpAreaAndTheChosenTaskName()
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(Unique("Rpt Built"), intTask)
        Dim objBrowser As Browser = Open("ReportPages/EngineeringReports.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        ClickNode(objBrowser, "Walls Rpt Built")
        ' Index 11 with value 12 is the labour cost breakup report.
        objBrowser.PostBack(F & "rbtnReportList$11", "", F & "rbtnReportList", "12")
        ' The built-up area travels with the print post and reaches the report as its Builtup
        ' parameter.
        objBrowser.PostBack(F & "imgbtnPrint", "", F & "txtBuiltUpArea", "1200")
        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: LabCostBreakUp.rpt", strReport)
        Assert.Contains("<td>Builtup</td><td>1200</td>", strReport)
        ' String parameters are passed quoted, so the task name starts with an apostrophe.
        Assert.Contains("<td>Task_Name</td><td>'Walls Rpt Built", strReport)
        ' The selection follows the chosen node's Tree_Id rather than the whole project.
        Assert.Contains("{TASK.Tree_Id} like """ & intProj & ".1.*""", strReport)

        ' A fresh page with no task chosen: the export must still produce a workbook for a given
        ' area and for a blank one.
        objBrowser.Open("ReportPages/EngineeringReports.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        objBrowser.PostBack(F & "rbtnReportList$11", "", F & "rbtnReportList", "12")
        objBrowser.Post(F & "btnexcel", "Excel", F & "txtBuiltUpArea", "100")
        DownloadExport(objBrowser)
        objBrowser.Post(F & "btnexcel", "Excel", F & "txtBuiltUpArea", "")
        DownloadExport(objBrowser)
    End Sub

    <Fact>
    Public Sub VarianceSummaryFillsTheUsersVarianceRowsAndOpensTheSummary()
        Dim strName As String = Unique("Rpt Var")
        ' A category of its own, so exactly one variance row can belong to it.
        Dim intCategory As Integer = NewId("INSERT INTO Task_Category (Category_Name, Lib_No, Cat_Type_Id, GUID) VALUES (@n, 1, 1, 1)", "@n", strName)
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(strName, intTask, intCategory)
        Dim objBrowser As Browser = Open("ReportPages/EngineeringReports.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        objBrowser.PostBack(F & "rbtnReportList$13", "", F & "rbtnReportList", "14")
        ' Choosing report 14 fills the category list, which must now offer the new category.
        Assert.Contains(">" & strName & "</option>", objBrowser.Body)
        objBrowser.PostBack(F & "imgbtnPrint", "", F & "ddlCategory", intCategory.ToString())

        ' Variance rows are kept per login name and project; 'engineer' is the login these tests
        ' expect the session to run under.
        Dim dtRows As DataTable = Query("SELECT Taskno, Category_Name, Orig_Amount, Est_Amount FROM Rpt_taskvariance WHERE login_name = 'engineer' AND Projno = @p", "@p", intProj)
        Assert.Equal(1, dtRows.Rows.Count)
        ' In the summary rows Taskno holds the category code, not a task number.
        Assert.Equal(intCategory, CInt(dtRows.Rows(0)("Taskno")))
        ' From the estimate version: 10 × 40 + 2 × 300 = 1000.
        Assert.Equal(1000D, CDec(dtRows.Rows(0)("Orig_Amount")))
        ' From current rates: 10 × 50 + 2 × 300 = 1100, so the variance is 100 on the material.
        Assert.Equal(1100D, CDec(dtRows.Rows(0)("Est_Amount")))
        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: Rpt_taskvariance.rpt", strReport)
        ' Summary_Val '1' asks the shared variance report for its summary layout.
        Assert.Contains("<td>Summary_Val</td><td>'1'</td>", strReport)
        ' Choosing a category adds a clause on Taskno, which holds the category code.
        Assert.Contains("and {Rpt_taskvariance.Taskno} = " & intCategory, strReport)

        objBrowser.Open("ReportPages/EngineeringReports.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        ' Index 15 with value 16 is the variance report exported here.
        objBrowser.PostBack(F & "rbtnReportList$15", "", F & "rbtnReportList", "16")
        objBrowser.Post(F & "btnexcel", "Excel")
        DownloadExport(objBrowser)
        ' The export of report 16 is expected to leave two rows of Type_Id 1 for the project.
        Assert.Equal(2, Query("SELECT Id FROM Rpt_taskvariance WHERE login_name = 'engineer' AND Projno = @p AND Type_Id = 1", "@p", intProj).Rows.Count)
    End Sub

    ' ------------------------------------------------------------------ BuiltUpReports, TaskVarianceReport

    <Fact>
    Public Sub BuiltUpReportsListsItsReportsAndTheProjectsTasks()
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(Unique("Rpt BuA"), intTask)
        ' The query string preselects the project and report 3, which the radio list must show
        ' checked.
        Dim objBrowser As Browser = Open("ReportPages/BuiltUpReports.aspx?Projectno=" & intProj & "&SelectedReport=3")
        Assert.Contains("value=""3"" checked=""checked""", objBrowser.Body)
        Assert.Contains("Labour Cost Breakup", objBrowser.Body)
        Assert.Contains("Walls Rpt BuA", objBrowser.Body)
        ClickNode(objBrowser, "Walls Rpt BuA")
        ' Selecting the node shows its name in the task label.
        Assert.Matches("id=""ctl00_contentMain_lblTaskDetails"">Walls Rpt BuA", objBrowser.Body)
        ' The chosen task's number is kept in a hidden field for the print post.
        Assert.Contains("id=""ctl00_contentMain_hdTaskNo"" name=""ctl00$contentMain$hdTaskNo"" value=""" & intTask & """", objBrowser.Body)
        ' This page is printed with a plain post of the button's value rather than a postback
        ' event.
        objBrowser.Post(F & "imgbtnPrint", "View", F & "txtBuiltUpArea", "1200")
        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: TaskCostBreakUp.rpt", strReport)
        Assert.Contains("<td>Builtup</td><td>1200</td>", strReport)
        Assert.Contains("{TASK.Tree_Id} like """ & intProj & ".1.*""", strReport)
    End Sub

    <Fact>
    Public Sub TaskVarianceReportOpensTheChosenVarianceReport()
        Dim intTask As Integer
        Dim strName As String = Unique("Rpt TVR")
        ' A category is created but the task is not put in it (NewProject gets no category code).
        Query("INSERT INTO Task_Category (Category_Name, Lib_No, Cat_Type_Id, GUID) VALUES (@n, 1, 1, 1)", "@n", strName)
        Dim intProj As Integer = NewProject(strName, intTask)
        Dim objBrowser As Browser = Open("ReportPages/TaskVarianceReport.aspx")
        objBrowser.PostBack(F & "ddlProjectList", "", F & "ddlProjectList", intProj.ToString())
        objBrowser.Post(F & "imgbtnPrint", "View")
        Assert.Contains("Please select the report", objBrowser.Body)

        ' The radio buttons share the group "Variance", so the chosen button's id is the posted
        ' value and must be sent again with the print post.
        objBrowser.PostBack(F & "rbtnTaskVarianceSummary", "", F & "Variance", "rbtnTaskVarianceSummary")
        objBrowser.Post(F & "imgbtnPrint", "View", F & "Variance", "rbtnTaskVarianceSummary")
        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: Rpt_taskvariance.rpt", strReport)
        Assert.Contains("<td>Summary_Val</td><td>'1'</td>", strReport)
        Assert.Contains("{Rpt_taskvariance.login_name} = 'engineer'", strReport)
        ' Filling the summary replaces this user's rows, so only the current project is left under
        ' the login.
        Dim dtProjects As DataTable = Query("SELECT DISTINCT Projno FROM Rpt_taskvariance WHERE login_name = 'engineer'")
        Assert.Equal(1, dtProjects.Rows.Count)
        Assert.Equal(intProj, CInt(dtProjects.Rows(0)(0)))
    End Sub

    ' ------------------------------------------------------------------ MIS, MisHome, BalanceCostReport

    <Fact>
    Public Sub MisOpensTheMaterialOrLabourRequirementOfTheProjectForTheDates()
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(Unique("Rpt MIS"), intTask)
        Dim objBrowser As Browser = Open("ReportPages/MIS.aspx")
        ' Project value 0 stands for no choice and gives the message.
        objBrowser.Post(F & "imgbtnPrint", "View", F & "ddlProjectList", "0")
        Assert.Contains("Please select the Project", objBrowser.Body)

        ' Dates are typed day first, so a from-date on the first of a month becomes
        ' Date(year,month,1) in the selection below.
        objBrowser.Post(F & "imgbtnPrint", "View", F & "ddlProjectList", intProj.ToString(), F & "txtFromDate", "01/03/2024", F & "txtToDate", "31/03/2024")
        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: MatReqProjectwise.rpt", strReport)
        Assert.Contains("<td>FromDate</td><td>'01/03/2024'</td>", strReport)
        ' MIS filters on the task start date and project number, not on Tree_Id.
        Assert.Contains("{TASK.Start_Date} in Date(2024,3,1) To Date(2024,3,31) and {TASK.PROJNO}=" & intProj, strReport)

        objBrowser.Open("ReportPages/MIS.aspx")
        ' Category 1 switches the report from material requirement to labour amount.
        objBrowser.Post(F & "imgbtnPrint", "View", F & "ddlProjectList", intProj.ToString(), F & "rblCategoryList", "1")
        Assert.Contains("Report: LabAmtReqProjectwise.rpt", OpenReportWindow(objBrowser))
    End Sub

    <Fact>
    Public Sub MisHomeListsProjectsAndOpensTheWbsOfTheChosenProject()
        Dim strName As String = Unique("Rpt Home")
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(strName, intTask)
        Dim objBrowser As Browser = Open("MIS/MisHome.aspx")
        ' A page method posted as JSON; an empty argument object lists projects, and the new name
        ' must be among them.
        Assert.Contains(strName, PostJson(objBrowser, "MIS/MisHome.aspx/getProjectListByName", "{}"))
        ' An empty parent id asks for the top-level tasks of the project.
        Dim strPlan As String = PostJson(objBrowser, "MIS/MisHome.aspx/GetTaskForPlanning", "{""ProjID"":" & intProj & ",""ParantTID"":"""",""UserName"":"""",""HostName"":""""}")
        Assert.Contains("""name"":""Walls " & strName & """", strPlan)
        ' The task's status 4 comes back as an active task.
        Assert.Contains("""status"":""STATUS_ACTIVE""", strPlan)

        ' An image button posts its click coordinates as .x and .y; an empty hidden project id
        ' gives the message.
        objBrowser.Post(F & "imgbtnWBSFilter.x", "1", F & "imgbtnWBSFilter.y", "1", F & "hdProjectId", "")
        Assert.Contains("Please select project", objBrowser.Body)
        ' With the project id set, the WBS of that project is rendered with its task.
        objBrowser.Post(F & "imgbtnWBSFilter.x", "1", F & "imgbtnWBSFilter.y", "1", F & "hdProjectId", intProj.ToString())
        Assert.Contains("Walls " & strName, objBrowser.Body)
    End Sub

    <Fact>
    Public Sub BalanceCostStoresTheChosenProjectsAndOpensTheReport()
        Dim intTask As Integer
        Dim intProj As Integer = NewProject(Unique("Rpt Bal"), intTask)
        Dim objBrowser As Browser = Open("ReportPages/BalanceCostReport.aspx")
        AssertViewPostsWholePage(objBrowser)
        ' The select-projects link posts back with the project ticked in the check list.
        objBrowser.PostBack(F & "lnk_btnSelectprojects", "", F & "ProjectCheckList", intProj.ToString())
        ' Printing with nothing ticked stops with a message.
        objBrowser.Post(F & "imgbtnPrint", "View", F & "ProjectCheckList", "")
        Assert.Contains("Select project", objBrowser.Body)

        objBrowser.Post(F & "imgbtnPrint", "View", F & "ProjectCheckList", intProj.ToString())
        ' The ticked projects are stored under GUID 1 before the report opens.
        Assert.Equal(intProj, CInt(Query("SELECT Projno FROM Rpt_BalanceCost_Project WHERE GUID = 1").Rows(0)(0)))
        Dim strReport As String = OpenReportWindow(objBrowser)
        Assert.Contains("Report: BalanceCost.rpt", strReport)
    End Sub

    ' ------------------------------------------------------------------ the viewers

    <Fact>
    Public Sub EngineeringReportViewerRoutesTheEncryptedReportToItsFile()
        Dim objBrowser As Browser = EnterModule()
        ' URLMessage encrypts the whole query string; report 16 maps to the material detail
        ' variance file.
        objBrowser.Open("EngineeringReportViewer.aspx" & New AdminToolSpace.URLMessage("").Encrypt("FileName=VarianceReport&ReportId=16&hostname=h&login_name=engineer" &
                        "&Taskno=0&Projectno=5&ProjectName=Tower&SelectedCategory=0&strSelectedItem=&strTaskName=Tower"))
        Dim strReport As String = HttpUtility.HtmlDecode(objBrowser.Body)
        Assert.Contains("Report: Rpt_taskvariance_Mat_det.rpt", strReport)
        ' Taskno 0 means no task was chosen, so the title is the task name followed by " - ALL
        ' TASK".
        Assert.Contains("<td>Tasknm</td><td>'Tower - ALL TASK'</td>", strReport)

        ' RdstartEnd=start makes the date range apply to ActualStart_Date, and Pattern becomes the
        ' Tree_Id prefix.
        objBrowser.Open("EngineeringReportViewer.aspx" & New AdminToolSpace.URLMessage("").Encrypt("FileName=EngineeringReports&ReportId=2&Projectno=5&Pattern=5.1.&FromDate=01/03/2024&ToDate=31/03/2024&RdstartEnd=start"))
        strReport = HttpUtility.HtmlDecode(objBrowser.Body)
        Assert.Contains("Report: task_matreq.rpt", strReport)
        Assert.Contains("{TASK.Tree_Id} like ""5.1.*""And {TASK.ActualStart_Date} in Date(2024,3,1) To Date(2024,3,31)", strReport)

        ' The category budget selection joins project and budget on the same project number and
        ' task.
        objBrowser.Open("EngineeringReportViewer.aspx" & New AdminToolSpace.URLMessage("").Encrypt("FileName=CategoryBudget&Report_ProjectID=5&Report_Taskno=7"))
        Assert.Contains("{Project.Projno}=5 and {CatBudget.Proj_no}=5 and {CatBudget.TaskNo}=7", HttpUtility.HtmlDecode(objBrowser.Body))
    End Sub

    <Fact>
    Public Sub ViewReportShowsTheLibraryReportAndTheChosenMeasurementBook()
        Dim objBrowser As Browser = EnterModule()
        ' ViewReport takes a plain query string; the library report is limited to the library and
        ' the subtree under Tree_Id.
        objBrowser.Open("ReportPages/ViewReport.aspx?FileName=LabourLibrary&Lib_No=1&Tree_Id=1.4.")
        Dim strReport As String = HttpUtility.HtmlDecode(objBrowser.Body)
        Assert.Contains("Report: Labour.rpt", strReport)
        Assert.Contains("{labour_lib.Lib_No} = 1 and {labour_lib.Tree_Id} like '1.4.'+'*'", strReport)
        ' A comma list of ids becomes an "in [...]" selection.
        objBrowser.Open("ReportPages/ViewReport.aspx?FileName=MB_Steel&MbId=7,9&Mode=1")
        Assert.Contains("Report: TaskMB.Rpt", objBrowser.Body)
        Assert.Contains("Record selection: {TaskMB.TaskMB_Id} in [7,9]", objBrowser.Body)
        objBrowser.Open("ReportPages/ViewReport.aspx?FileName=MIS&ReportId=2&Projectno=5&Report_FromDate=01/03/2024&Report_ToDate=31/03/2024")
        Assert.Contains("Report: LabAmtReqProjectwise.rpt", objBrowser.Body)
        ' The top-level ReportViewer serves the material library report with the same library and
        ' subtree filter.
        objBrowser.Open("ReportViewer.aspx?FileName=MaterialLibrary&Lib_No=1&Tree_Id=1.4.")
        Assert.Contains("{material_lib1.Lib_No}= 1 and {material_lib1.Tree_Id} like '1.4.'+'*'", HttpUtility.HtmlDecode(objBrowser.Body))
    End Sub

    ' ------------------------------------------------------------------ HighchartService's procedures

    <Fact>
    Public Sub BudgetCostChartShowsTheCostOfTheTaskChosenInTheTree()
        Dim intTask As Integer
        Dim strName As String = Unique("Rpt Chart page")
        Dim intProj As Integer = NewProject(strName, intTask)
        Dim objBrowser As Browser = Open("Transactions/BudgetCostChart.aspx")
        ' Before any task is chosen the script that guards on the task number is absent.
        Assert.DoesNotContain("if ('" & intTask & "' != '')", objBrowser.Body)
        ' The project list and the tree of this page sit in the master page, so their ids have
        ' only the "ctl00$" prefix.
        objBrowser.PostBack("ctl00$ddlProject", "", "ctl00$ddlProject", intProj.ToString())
        ClickNode(objBrowser, "Walls " & strName, "ctl00$tvw")
        Assert.Contains("if ('" & intTask & "' != '')", objBrowser.Body)
        ' The service is called with an empty argument object, yet must report the task chosen in
        ' the tree: labour 2 × 300 = 600 and material 10 × 50 = 500.
        Assert.Contains("""TASKNM"":""Walls " & strName & """,""Labour"":600.000000,""Material"":500.000000", PostJson(objBrowser, "HighchartService.asmx/GetEstCostBreakup", "{}"))
    End Sub
End Class
