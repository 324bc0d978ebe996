Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The project master (project.aspx), the project search pop-up (ProjectSearch), the pager (Pager.ascx), CommonService
''' (AdminToolSpace) and the task tree pop-up (TasksTreeviewPopup), and the data pager (datapager.ascx) on the unit library,
''' driven through the running site as a browser does.
''' Each test's names are unique and removed after it.
''' </summary>
Public Class ProjectTests
    Implements IDisposable
    ''' <summary>
    ''' "%20" encodes the space in the folder name, so the path can be opened as a URL as it stands.
    ''' </summary>
    Private Const Page As String = "Master%20Library/project.aspx"
    ''' <summary>
    ''' Naming-container prefix that ASP.NET puts in front of the content page's control names.
    ''' Every posted field and postback target of the project page starts with it; for example, P
    ''' &amp; "txtName" posts as "ctl00$contentMain$txtName".
    ''' </summary>
    Private Const P As String = "ctl00$contentMain$"

    ''' <summary>
    ''' Names handed out by Unique, kept so Dispose can delete what the test created. xUnit builds a
    ''' new instance for each test, so the list only ever holds the current test's names.
    ''' </summary>
    Private ReadOnly lstNames As New List(Of String)

    ''' <summary>
    ''' Appends the current tick count, so "Tower" becomes "Tower " followed by that count, which
    ''' keeps names apart between runs. The name is recorded before it is returned, so Dispose still
    ''' removes its rows when a later assertion fails.
    ''' </summary>
    Private Function Unique(ByVal strName As String) As String
        lstNames.Add(strName & " " & DateTime.Now.Ticks.ToString())
        Return lstNames.Last()
    End Function

    ''' <summary>Removes the projects (with their tasks, rights and stores), libraries and units the test named.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Child rows go before their parents: materials through tasks, then tasks, rights and
        ' stores, then projects, then library tasks before libraries, and units last. The trailing
        ' "%" in the LIKE also catches longer names that begin with a stored one, so the "Pg
        ' <ticks> 01" to "Pg <ticks> 45" projects are removed through the single "Pg" entry.
        For Each strName As String In lstNames
            Query("DELETE m FROM Project_Task_Material m JOIN Project_Task t ON t.Task_No = m.Task_No JOIN Project_Master p ON p.Projno = t.Projno WHERE p.Projnm LIKE @n; " &
                  "DELETE t FROM Project_Task t JOIN Project_Master p ON p.Projno = t.Projno WHERE p.Projnm LIKE @n; " &
                  "DELETE r FROM Project_Right r JOIN Project_Master p ON p.Projno = r.Projno WHERE p.Projnm LIKE @n; " &
                  "DELETE s FROM Store_Master s JOIN Project_Master p ON p.Projno = s.Projno WHERE p.Projnm LIKE @n; " &
                  "DELETE FROM Project_Master WHERE Projnm LIKE @n; " &
                  "DELETE t FROM Task_Lib t JOIN Library_Master l ON l.Lib_No = t.Lib_No WHERE l.Lib_Name LIKE @n; " &
                  "DELETE FROM Library_Master WHERE Lib_Name LIKE @n; DELETE FROM Unit_Master WHERE Unit_Name LIKE @n", "@n", strName & "%")
        Next
    End Sub

    ''' <summary>The postback target of the first grid link with that command text.</summary>
    Private Shared Function LinkTarget(ByVal objBrowser As Browser, ByVal strId As String) As String
        ' The postback call is matched in either form: HTML-encoded (&#39;) inside an attribute,
        ' or with plain quotes in script. Skip(1) drops the whole-match group and First takes
        ' whichever alternative captured. strId is a regex fragment, so callers write "$" as "\$".
        ' When nothing matches, First throws and the test fails there.
        Return Regex.Match(objBrowser.Body, "__doPostBack\(&#39;([^&]*\$" & strId & ")&#39;|__doPostBack\('([^']*\$" & strId & ")'").Groups.Cast(Of Group).Skip(1).First(Function(g) g.Success).Value
    End Function

    ''' <summary>
    ''' Opens the project list in the browser that EnterModule returns and presses New, so the next
    ''' Save posts into an empty entry form.
    ''' </summary>
    Private Shared Function NewProjectForm() As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(Page)
        objBrowser.PostBack(P & "imgbtnNew", "")
        Return objBrowser
    End Function

    ''' <summary>
    ''' Every save posts company 1, library 1 and state 2; the caller's name/value pairs follow, so
    ''' tests only pass the fields they check.
    ''' </summary>
    Private Shared Sub Save(ByVal objBrowser As Browser, ByVal ParamArray arrFields() As String)
        Dim lstFields As New List(Of String) From {P & "ddlCompany", "1", P & "ddlLibrary", "1", P & "ddlState", "2"}
        lstFields.AddRange(arrFields)
        objBrowser.PostBack(P & "imgbtnSave", "", lstFields.ToArray())
    End Sub

    ''' <summary>
    ''' Looks projects up by their exact name, so the row count shows how many saves actually wrote
    ''' a row. The duplicate checks rely on this.
    ''' </summary>
    Private Shared Function Projects(ByVal strName As String) As DataTable
        Return Query("SELECT Projno, Lib_No, Company_No, State_Id, Job_No, Builtup_Area FROM Project_Master WHERE Projnm = @n", "@n", strName)
    End Function

    <Fact>
    Public Sub NewProjectIsSavedOnceAndListed()
        Dim strName As String = Unique("Tower")
        Dim objBrowser As Browser = NewProjectForm()
        ' An empty name must be rejected with a message before anything is written.
        Save(objBrowser, P & "txtName", "")
        Assert.Contains("Please enter project name", objBrowser.Body)

        ' The built-up area is posted as the text "1250.5" and read back as a decimal. This checks
        ' that the value is stored without rounding.
        Save(objBrowser, P & "txtName", strName, P & "txtJobNo", "J-1", P & "txtBuiltupArea", "1250.5")
        Assert.Contains("Record saved successfully!", objBrowser.Body)
        Dim dtSaved As DataTable = Projects(strName)
        Assert.Equal(1, dtSaved.Rows.Count)
        ' Lib_No 1 and State_Id 2 come from the defaults that Save posts, not from this call.
        Assert.Equal(1, CInt(dtSaved.Rows(0)("Lib_No")))
        Assert.Equal(2, CInt(dtSaved.Rows(0)("State_Id")))
        Assert.Equal(1250.5D, CDec(dtSaved.Rows(0)("Builtup_Area")))
        ' Saving must also add exactly one Project_Right row for RoleId on the new project number.
        Assert.Equal(1, Query("SELECT 1 FROM Project_Right WHERE Role_Id = @r AND Projno = @p", "@r", RoleId, "@p", dtSaved.Rows(0)("Projno")).Rows.Count)

        ' A second New followed by a save under the same name must give the duplicate message and
        ' leave the count at one.
        objBrowser.PostBack(P & "imgbtnNew", "")
        Save(objBrowser, P & "txtName", strName)
        Assert.Contains("Project name already exists", objBrowser.Body)
        Assert.Equal(1, Projects(strName).Rows.Count)

        ' Cancel leaves the entry form. Posting with txtSearchName as the event target runs the
        ' name search. The ">" and "<" around the text make each check match a whole cell rather
        ' than part of a longer value.
        objBrowser.PostBack(P & "imgbtnCancel", "")
        objBrowser.PostBack(P & "txtSearchName", "", P & "txtSearchName", strName)
        Assert.Contains(">" & strName & "<", objBrowser.Body)
        Assert.Contains(">" & dtSaved.Rows(0)("Projno").ToString() & "<", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub ProjectIsEditedThenDeletedOnlyWithoutTasks()
        Dim strName As String = Unique("Villa")
        Dim objBrowser As Browser = NewProjectForm()
        Save(objBrowser, P & "txtName", strName, P & "txtJobNo", "J-2")
        ' The project number is read back so tasks can be added and removed straight in the
        ' database further down.
        Dim intProjNo As Integer = CInt(Projects(strName).Rows(0)("Projno"))

        objBrowser.PostBack(P & "txtSearchName", "", P & "txtSearchName", strName)
        ' The edit link's target is taken from the row that the search returned. The form must
        ' come back filled with the saved name and job number.
        objBrowser.PostBack(LinkTarget(objBrowser, "lnkEdit"), "")
        Assert.Contains("value=""" & strName & """", objBrowser.Body)
        Assert.Contains("value=""J-2""", objBrowser.Body)
        ' Only the job number is posted. The count staying at one shows that this save updated the
        ' row instead of adding another.
        Save(objBrowser, P & "txtJobNo", "J-2B")
        Assert.Equal("J-2B", Projects(strName).Rows(0)("Job_No"))
        Assert.Equal(1, Projects(strName).Rows.Count)

        ' A top-level task (Parent 0, Tree_Id "<projno>.1.") must block deletion. The search is
        ' run again first, so the delete link comes from a fresh list.
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Site', 31)", "@p", intProjNo)
        objBrowser.PostBack(P & "txtSearchName", "", P & "txtSearchName", strName)
        objBrowser.PostBack(LinkTarget(objBrowser, "lnkDelete"), "")
        Assert.Contains("Please delete all tasks under the project before deleting Project.", objBrowser.Body)
        Assert.Equal(1, Projects(strName).Rows.Count)

        ' With the task gone, the same delete must succeed and remove the project from both the
        ' list and the table.
        Query("DELETE FROM Project_Task WHERE Projno = @p", "@p", intProjNo)
        objBrowser.PostBack(P & "txtSearchName", "", P & "txtSearchName", strName)
        objBrowser.PostBack(LinkTarget(objBrowser, "lnkDelete"), "")
        ' The text is matched together with "type:'success'", so it must be the success message
        ' script and not some other echo of the words.
        Assert.Contains("Project Deleted Successfully!', type:'success'", objBrowser.Body)
        Assert.DoesNotContain(">" & strName & "<", objBrowser.Body)
        Assert.Equal(0, Projects(strName).Rows.Count)
    End Sub

    <Fact>
    Public Sub NewProjectCopiesTheWbsOfAnExistingProject()
        Dim strSource As String = Unique("Source")
        Dim strCopy As String = Unique("Copy")
        Dim objBrowser As Browser = NewProjectForm()
        Save(objBrowser, P & "txtName", strSource)
        Dim intSource As Integer = CInt(Projects(strSource).Rows(0)("Projno"))
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Structure', 31)", "@p", intSource)
        ' MAX(Task_No) here is the "Structure" group, since it is the only task the new source
        ' project has so far. It becomes the parent of "Footing", whose Tree_Id extends the
        ' group's.
        Dim intGroup As Integer = CInt(Query("SELECT MAX(Task_No) FROM Project_Task WHERE Projno = @p", "@p", intSource).Rows(0)(0))
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, VolOfWork) VALUES (@p, @g, CONCAT(@p, '.1.1.'), 'Footing', 4, 12.5)", "@p", intSource, "@g", intGroup)
        ' Attaches material 7 with quantity 3 to the highest-numbered task of the source. The
        ' checks below expect to find it on the ".1.1." row.
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required) SELECT MAX(Task_No), 7, 3 FROM Project_Task WHERE Projno = @p", "@p", intSource)

        objBrowser.PostBack(P & "imgbtnNew", "")
        ' The checkbox is posted again with every request, because an unticked box sends nothing.
        ' Choosing library 1 reloads the copy-from list, which must then offer the source
        ' project's number as an option value.
        objBrowser.PostBack(P & "chkExiProject", "", P & "chkExiProject", "on")
        objBrowser.PostBack(P & "ddlLibrary", "", P & "chkExiProject", "on", P & "ddlLibrary", "1")
        Assert.Contains("value=""" & intSource & """", objBrowser.Body)
        ' Saves with the picked source in ddlProjects, so the new project is built from that
        ' project's tasks.
        Save(objBrowser, P & "chkExiProject", "on", P & "ddlProjects", intSource.ToString(), P & "txtName", strCopy)

        Dim intCopy As Integer = CInt(Projects(strCopy).Rows(0)("Projno"))
        ' The left joins keep tasks that have no parent or no material. Ordering by Tree_Id puts
        ' "<copy>.1." before "<copy>.1.1.", so row 1 is the child.
        Dim dtTasks As DataTable = Query("SELECT t.Tree_Id, t.TaskNm, p.TaskNm AS ParentNm, m.Qty_Required FROM Project_Task t LEFT JOIN Project_Task p ON p.Task_No = t.Parent " &
                                         "LEFT JOIN Project_Task_Material m ON m.Task_No = t.Task_No WHERE t.Projno = @p ORDER BY t.Tree_Id", "@p", intCopy)
        ' The copy must hold two tasks. The child's Tree_Id is rebased on the new number (copy 502
        ' gives "502.1.1."), its parent is the copied "Structure", and its material quantity 3 is
        ' carried over. The source must keep its own two tasks.
        Assert.Equal(2, dtTasks.Rows.Count)
        Assert.Equal(intCopy & ".1.1.", dtTasks.Rows(1)("Tree_Id"))
        Assert.Equal("Structure", dtTasks.Rows(1)("ParentNm"))
        Assert.Equal(3D, CDec(dtTasks.Rows(1)("Qty_Required")))
        Assert.Equal(2, CInt(Query("SELECT COUNT(*) FROM Project_Task WHERE Projno = @p", "@p", intSource).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub PagerMovesTheProjectListToTheChosenPage()
        Dim strPrefix As String = Unique("Pg")
        ' Forty-five projects share the prefix, numbered with two digits ("01" to "45") so that
        ' text order matches number order.
        For i As Integer = 1 To 45
            Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strPrefix & " " & i.ToString("D2"))
        Next
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(Page)
        ' A browser submits an image button by sending its click coordinates as ".x" and ".y". The
        ' first page must end at row 40 and offer a page 2.
        objBrowser.Post(P & "txtSearchName", strPrefix, P & "btnSearch.x", "1", P & "btnSearch.y", "1")
        Assert.Contains(strPrefix & " 40<", objBrowser.Body)
        Assert.DoesNotContain(strPrefix & " 41<", objBrowser.Body)
        ' Replacing "</a>" with "</span>" lets one check find page 2 whether it is rendered as a
        ' link or as plain text.
        Assert.Contains(">2</span>", objBrowser.Body.Replace("</a>", "</span>"))

        ' Clicking the pager's page link must show rows 41 to 45 and nothing from page 1.
        objBrowser.PostBack(LinkTarget(objBrowser, "ctl01\$lnkPage"), "")
        Assert.Contains(strPrefix & " 41<", objBrowser.Body)
        Assert.Contains(strPrefix & " 45<", objBrowser.Body)
        Assert.DoesNotContain(strPrefix & " 40<", objBrowser.Body)

        ' Typing 1 in the page box and pressing Go must jump back to the first page.
        objBrowser.Post(P & "GridViewPager1$txtPageNumber", "1", P & "GridViewPager1$BtnSerchPage", "Go")
        Assert.Contains(strPrefix & " 01<", objBrowser.Body)
        Assert.DoesNotContain(strPrefix & " 41<", objBrowser.Body)

        ' Ten a page: five pages in windows of three. Next from page 2 opens the next window (page 5), and Previous
        ' from there steps back one window (page 2).
        objBrowser.PostBack(P & "GridViewPager1$ddlPagerGridSize", "", P & "GridViewPager1$ddlPagerGridSize", "10")
        objBrowser.Post(P & "GridViewPager1$txtPageNumber", "2", P & "GridViewPager1$BtnSerchPage", "Go")
        objBrowser.Post(P & "GridViewPager1$btnNext", "Next")
        Assert.Contains(strPrefix & " 41<", objBrowser.Body)
        objBrowser.Post(P & "GridViewPager1$btnPrev", "Prev")
        Assert.Contains(strPrefix & " 11<", objBrowser.Body)
        Assert.DoesNotContain(strPrefix & " 01<", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub DataPagerMovesTheUnitListByBlocksOfTenPages()
        ' 110 units sorting first fill pages 1 to 11; the seed units follow them.
        Dim strPrefix As String = Unique("000dp")
        ' seq_1_to_110 is a MariaDB sequence table yielding 1 to 110. LPAD pads to three digits,
        ' so "-001" to "-110" sort in number order ahead of the seed units.
        Query("INSERT INTO Unit_Master (Unit_Name, GUID, Created_By) SELECT CONCAT(@n, '-', LPAD(seq, 3, '0')), 1, 'tester' FROM seq_1_to_110", "@n", strPrefix)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/UnitLibrary.aspx")
        ' The first page must open on unit 001.
        Assert.Contains(">" & strPrefix & "-001<", objBrowser.Body)

        ' With ten rows a page, Next moves a block of ten pages, from page 1 to page 11. Page 11
        ' holds only units 101 to 110.
        objBrowser.PostBack(P & "GridViewPager$btnNext", "")
        Assert.Contains(">" & strPrefix & "-101<", objBrowser.Body)
        Assert.Contains(">" & strPrefix & "-110<", objBrowser.Body)
        Assert.DoesNotContain(">" & strPrefix & "-100<", objBrowser.Body)

        ' Prev moves back a whole block to page 1, which ends at unit 010.
        objBrowser.PostBack(P & "GridViewPager$btnPrev", "")
        Assert.Contains(">" & strPrefix & "-010<", objBrowser.Body)
        Assert.DoesNotContain(">" & strPrefix & "-101<", objBrowser.Body)

        ' Last must show the final page. The name expected there is read from the database, since
        ' the seed units sort after the test's units.
        objBrowser.PostBack(P & "GridViewPager$btnLast", "")
        Dim strLast As String = Query("SELECT Unit_Name FROM Unit_Master WHERE GUID = 1 ORDER BY Unit_Name DESC LIMIT 1").Rows(0)(0).ToString()
        Assert.Contains(">" & strLast & "<", objBrowser.Body)
        Assert.DoesNotContain(">" & strPrefix & "-110<", objBrowser.Body)

        ' First must return to page 1, so the last unit is no longer shown.
        objBrowser.PostBack(P & "GridViewPager$btnFirst", "")
        Assert.Contains(">" & strPrefix & "-001<", objBrowser.Body)
        Assert.DoesNotContain(">" & strLast & "<", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub ProjectListIsExportedToExcel()
        Dim strName As String = Unique("Export")
        ' Inserted directly with company 1 and GUID 1 so that the list search on the page finds
        ' it.
        Query("INSERT INTO Project_Master (Projnm, Lib_No, Company_No, GUID) VALUES (@n, 1, 1, 1)", "@n", strName)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(Page)
        ' The export answers with JSON. The file name is read from the FileNmae key, and IsSuccess
        ' must be true.
        objBrowser.PostBack(P & "btnexcel", "", P & "txtSearchName", strName)
        Dim strFile As String = Regex.Match(objBrowser.Body, """FileNmae"":""Temp/([^""]+)""").Groups(1).Value
        Assert.Contains("""IsSuccess"":true", objBrowser.Body)
        Assert.NotEqual("", strFile)
        ' Fetching the file from Temp must give status 200 and a body starting with "PK", the zip
        ' signature of an .xlsx file.
        objBrowser.Open("Temp/" & strFile)
        Assert.Equal(200, objBrowser.Status)
        Assert.StartsWith("PK", objBrowser.Body)
        objBrowser.Open(Page)
        ' A search that matches nothing must return the "No Record" client message instead of a
        ' file.
        objBrowser.PostBack(P & "btnexcel", "", P & "txtSearchName", "no such project " & strName)
        Assert.Contains("""ClientMessage"":""No Record""", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub ProjectSearchReturnsThePickToTheOpener()
        Dim strName As String = Unique("Search")
        Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strName)
        Dim intProjNo As Integer = CInt(Projects(strName).Rows(0)("Projno"))
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/ProjectSearch.aspx?SearchTypeId=3")
        ' The pop-up has no master page, so its field names are posted without a prefix.
        objBrowser.Post("txtSearch", strName, "imgSearch.x", "1", "imgSearch.y", "1")
        ' ctl02 is the grid's first data row, with ctl01 being the header. The button's name is
        ' read from the page and posted with a value, as a click would send it.
        Dim strButton As String = Regex.Match(objBrowser.Body, "name=""(gvSearch\$ctl02\$btnGridName)""").Groups(1).Value
        Assert.Contains("value=""" & strName & """", objBrowser.Body)
        objBrowser.Post("txtSearch", strName, strButton, strName)
        ' The return value is the SearchTypeId (3), the project number, the name and a trailing 1,
        ' joined with "|".
        Assert.Contains("window.returnValue='3|" & intProjNo & "|" & strName & "|1';", objBrowser.Body)

        objBrowser.Open("Master%20Library/ProjectSearch.aspx?SearchTypeId=3")
        ' A search that matches nothing must render no row buttons.
        objBrowser.Post("txtSearch", "no such project " & strName, "imgSearch.x", "1", "imgSearch.y", "1")
        Assert.DoesNotContain("btnGridName", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub TaskTreePopupLoadsGroupsOnDemandAndReturnsThePick()
        Dim strName As String = Unique("Tree")
        Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strName)
        Dim intProjNo As Integer = CInt(Projects(strName).Rows(0)("Projno"))
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Foundation', 31)", "@p", intProjNo)
        Dim intGroup As Integer = CInt(Query("SELECT MAX(Task_No) FROM Project_Task WHERE Projno = @p", "@p", intProjNo).Rows(0)(0))
        Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, VolOfWork, Status) VALUES (@p, @g, CONCAT(@p, '.1.1.'), 'Excavation', 4, 12.5, 2)", "@p", intProjNo, "@g", intGroup)
        ' This assumes the child "Excavation" took the next task number after its group.
        Dim intLeaf As Integer = intGroup + 1

        Dim objBrowser As Browser = EnterModule()
        ' Only the top level is rendered at first: the group appears, and its child stays hidden
        ' until the group is expanded.
        objBrowser.Open("TasksTreeviewPopup.aspx?ProjectNo=" & intProjNo)
        Assert.Contains("Foundation", objBrowser.Body)
        Assert.DoesNotContain("Excavation", objBrowser.Body)

        ' Mono's TreeView posts "ec|<index path>" to expand a node and "sel|<index path>" to select one.
        objBrowser.PostBack("tvTasks", "ec|0_0")
        ' A child's label joins its name and volume with " - ".
        Assert.Contains("Excavation - 12.5", objBrowser.Body)

        objBrowser.PostBack("tvTasks", "sel|0_0_0")
        ' The pick returns the Tree_Id, task number, label and volume, the volume with four
        ' decimals (12.5000).
        Assert.Contains("window.returnValue='" & intProjNo & ".1.1.|" & intLeaf & "|Excavation - 12.5|12.5000';", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub LibrarySearchPopupReturnsThePickedTask()
        Dim strName As String = Unique("Plaster")
        Query("INSERT INTO Library_Master (Lib_Name, GUID) VALUES (@n, 1)", "@n", strName)
        Dim intLib As Integer = CInt(Query("SELECT Lib_No FROM Library_Master WHERE Lib_Name = @n", "@n", strName).Rows(0)(0))
        Query("INSERT INTO Task_Lib (Lib_No, Lib_Parent_No, Task_Name, Task_Type, Tree_Id) VALUES (@l, 0, @n, 2, '1.')", "@l", intLib, "@n", strName)
        ' The lookup by Lib_No can return only this task, since the library was just created with
        ' one task.
        Dim intTask As Integer = CInt(Query("SELECT Lib_Task_No FROM Task_Lib WHERE Lib_No = @l", "@l", intLib).Rows(0)(0))

        Dim objBrowser As Browser = EnterModule()
        ' The NodeType value 4 comes back as the first field of the return value.
        objBrowser.Open("search1.aspx?LibNo=" & intLib & "&NodeType=4")
        Assert.Contains(strName, objBrowser.Body)
        ' Finds the tree link whose text is the task name and captures its postback target and
        ' "sel|…" argument, which are then posted as a click would send them.
        Dim objPick As Match = Regex.Match(objBrowser.Body, "__doPostBack\(&#39;([^&]*)&#39;,&#39;(sel\|[0-9_]+)&#39;\)"">" & strName & "<")
        objBrowser.PostBack(objPick.Groups(1).Value, objPick.Groups(2).Value)
        ' The return value must start with the node type, the task number and the Tree_Id "1.".
        Assert.Contains("window.returnValue='4|" & intTask & "|1.|", objBrowser.Body)
    End Sub

End Class
