Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' Spot lists (QC/QC_SpotList.aspx), QC triggers (QC/addQCTrigger.aspx, QC/QCTriggerBrowse.aspx), quality checks
''' (QC/QualityCheckBrowse.aspx) and the WBS tree pop-up (WbsTreePopUpQC.ascx), driven as a browser does. Each test
''' makes its own project, library task, QC list and spot list (names begin with the test's tag) and removes them after.
''' </summary>
Public Class QcTests
    Implements IDisposable
    ''' <summary>
    ''' Same naming-container prefix as the project page tests. Every posted field below is built
    ''' from it.
    ''' </summary>
    Private Const P As String = "ctl00$contentMain$"
    ''' <summary>
    ''' The tag keeps the tick count without its first six digits. Every name a test makes starts
    ''' with it, for example "QC&lt;digits&gt; Tower", so Dispose can find that test's rows with one
    ''' LIKE.
    ''' </summary>
    Private ReadOnly strTag As String = "QC" & DateTime.Now.Ticks.ToString().Substring(6)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A single batch keyed on the tag. Quality checks and triggers go first, then labour
        ' estimates and tasks through their project, then projects and library rows. List items go
        ' before their lists, and categories last. Spot items, checks and categories are found by
        ' their own tagged names.
        Query("DELETE q FROM Quality_Check q JOIN Project_Master p ON p.Projno = q.Project_Id WHERE p.Projnm LIKE @n; " &
              "DELETE g FROM QC_Trigger g JOIN Project_Master p ON p.Projno = g.Project_Id WHERE p.Projnm LIKE @n; " &
              "DELETE l FROM Project_Task_Labour l JOIN Project_Task t ON t.Task_No = l.Task_No JOIN Project_Master p ON p.Projno = t.Projno WHERE p.Projnm LIKE @n; " &
              "DELETE t FROM Project_Task t JOIN Project_Master p ON p.Projno = t.Projno WHERE p.Projnm LIKE @n; " &
              "DELETE FROM Project_Master WHERE Projnm LIKE @n; DELETE FROM Task_Lib WHERE Task_Name LIKE @n; DELETE FROM Labour_Lib WHERE Labour_Name LIKE @n; " &
              "DELETE i FROM QC_List_Item i JOIN QC_List l ON l.QCList_Id = i.QCList_Id WHERE l.QCL_Name LIKE @n; DELETE FROM QC_List WHERE QCL_Name LIKE @n; " &
              "DELETE FROM QC_Lib WHERE QC_Name LIKE @n; DELETE i FROM Spot_List_Item i JOIN Spot_List l ON l.SpotList_Id = i.SpotList_Id WHERE l.Spot_Name LIKE @n; " &
              "DELETE FROM Spot_List WHERE Spot_Name LIKE @n; DELETE FROM Spot_Item WHERE Spot_Name LIKE @n; DELETE FROM Spot_Category WHERE Category_Name LIKE @n; " &
              "DELETE FROM Task_Category WHERE Category_Name LIKE @n; DELETE FROM Labour_Category WHERE Cat_Name LIKE @n",
              "@n", strTag & "%")
    End Sub

    ''' <summary>
    ''' Every row a test creates is named through this, so the asserts can pick out the test's own
    ''' data among shared seed rows.
    ''' </summary>
    Private Function Name(ByVal strName As String) As String
        Return strTag & " " & strName
    End Function

    Private Function NewProject(ByVal strName As String) As Integer
        ' Projects are made in library 1 with GUID 1. The number returned is what NewId yields for
        ' the insert.
        Return NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", Name(strName))
    End Function

    Private Function NewLibTask(ByVal strName As String) As Integer
        ' UUID_SHORT gives a fresh number on each call, so every library task gets its own Tree_Id
        ' "1.q<n>." and tests do not clash.
        Return NewId("INSERT INTO Task_Lib (Lib_No, Task_Name, Task_Type, Tree_Id) VALUES (1, @n, 4, CONCAT('1.q', UUID_SHORT(), '.'))", "@n", Name(strName))
    End Function

    Private Function NewLabour(ByVal strName As String) As Integer
        ' Labour items get their own Tree_Id "1.q<n>." in the same way.
        Return NewId("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Tree_Id) VALUES (1, @n, CONCAT('1.q', UUID_SHORT(), '.'))", "@n", Name(strName))
    End Function

    ''' <summary>A QC list of new checks of the QC library.</summary>
    Private Function NewQcList(ByVal strName As String, ByVal ParamArray arrChecks() As String) As Integer
        ' Each check becomes a new QC_Lib row with a tagged name and is linked through
        ' QC_List_Item. Later steps look checks up by those names.
        Dim intList As Integer = NewId("INSERT INTO QC_List (QCL_Name, GUID) VALUES (@n, 1)", "@n", Name(strName))
        For Each strCheck As String In arrChecks
            Dim intCheck As Integer = NewId("INSERT INTO QC_Lib (GUID, QC_Name) VALUES (1, @n)", "@n", Name(strCheck))
            Query("INSERT INTO QC_List_Item (QCList_Id, QCItem_Id) VALUES (@l, @c)", "@l", intList, "@c", intCheck)
        Next
        Return intList
    End Function

    Private Function NewSpotItem(ByVal strName As String, Optional ByVal intCategory As Integer = 0) As Integer
        ' An item made without a category gets SpotCat1_Id 0. This keeps "Door" out of the
        ' category listing in the spot-list test.
        Return NewId("INSERT INTO Spot_Item (Spot_Name, SpotCat1_Id, GUID) VALUES (@n, @c, 1)", "@n", Name(strName), "@c", intCategory)
    End Function

    Private Function NewSpotList(ByVal strName As String, ByVal ParamArray arrSpots() As String) As Integer
        ' Each name makes a fresh spot item and links it to the list. With no names the list stays
        ' empty.
        Dim intList As Integer = NewId("INSERT INTO Spot_List (Spot_Name, GUID) VALUES (@n, 1)", "@n", Name(strName))
        For Each strSpot As String In arrSpots
            Query("INSERT INTO Spot_List_Item (SpotList_Id, Spot_Id, GUID) VALUES (@l, @s, 1)", "@l", intList, "@s", NewSpotItem(strSpot))
        Next
        Return intList
    End Function

    Private Shared Function NewTrigger(ByVal intProjNo As Integer, ByVal intTask As Integer, ByVal intType As Integer, ByVal intTypeId As Integer, ByVal intQcList As Integer,
                                       ByVal intSpotList As Integer, Optional ByVal intDueDays As Integer = 2) As Integer
        ' Expiry is fixed at 10 days, the checker at 1 and the approver at 3, while due days
        ' default to 2. Later tests read back the 10 and the 3.
        Return NewId("INSERT INTO QC_Trigger (Project_Id, Task_No, QCList_Id, SpotList_Id, QCT_Type_No, QCT_Type_Id, Due_Days, Expiry_in_Days, AssignTo_UCatId_Check, " &
                     "AssignTo_UCatId_App, Entry_Date, GUID) VALUES (@p, @t, @q, @s, @y, @i, @d, 10, 1, 3, NOW(), 1)",
                     "@p", intProjNo, "@t", intTask, "@q", intQcList, "@s", intSpotList, "@y", intType, "@i", intTypeId, "@d", intDueDays)
    End Function

    ''' <summary>Posts JSON to a page method with the browser's cookies; returns the answer with the inner JSON unescaped.</summary>
    Private Shared Function PageMethod(ByVal objBrowser As Browser, ByVal strPage As String, ByVal strMethod As String, ByVal strJson As String) As String
        ' An ASP.NET page method returning a string wraps it as escaped JSON. Regex.Unescape turns
        ' its "\"" back into quotes, so asserts can look for fragments such as "RecordCount":2.
        Return Regex.Unescape(PostJson(objBrowser, strPage & "/" & strMethod, strJson))
    End Function

    ''' <summary>The value of the input of that name.</summary>
    Private Shared Function HiddenValue(ByVal objBrowser As Browser, ByVal strName As String) As String
        ' Takes the whole input tag first, since attribute order varies, then reads its value and
        ' decodes HTML entities. A missing input gives an empty string.
        Dim strInput As String = Regex.Match(objBrowser.Body, "<input[^>]*name=""" & Regex.Escape(strName) & """[^>]*>").Value
        Return HttpUtility.HtmlDecode(Regex.Match(strInput, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>The naming prefix ("ctl00$contentMain$grid$ctl03") of the grid row whose hidden field has that value.</summary>
    Private Shared Function Row(ByVal objBrowser As Browser, ByVal strGrid As String, ByVal strHidden As String, ByVal strValue As String) As String
        ' Each match is a row prefix such as "ctl00$contentMain$grid$ctl03" that owns a field
        ' named strHidden. The first row whose field holds strValue wins. If none does, the
        ' assertion fails the test, so the Return Nothing after it is not reached.
        For Each objMatch As Match In Regex.Matches(objBrowser.Body, "name=""(" & Regex.Escape(P & strGrid) & "\$ctl\d+)\$" & strHidden & """")
            If HiddenValue(objBrowser, objMatch.Groups(1).Value & "$" & strHidden) = strValue Then Return objMatch.Groups(1).Value
        Next
        Assert.True(False, "no row " & strValue & " in " & strGrid)
        Return Nothing
    End Function

    ''' <summary>The lines of an Excel export (without any page markup that follows it).</summary>
    Private Shared Function ExportLines(ByVal objBrowser As Browser) As String()
        ' The export's tab-separated lines come before any page markup. Cutting at "<!DOCTYPE" and
        ' trimming the last line break makes Split give exactly one entry per row, header
        ' included.
        Dim intEnd As Integer = objBrowser.Body.IndexOf("<!DOCTYPE")
        Return If(intEnd < 0, objBrowser.Body, objBrowser.Body.Substring(0, intEnd)).Trim().Split(ChrW(10))
    End Function

    ''' <summary>Opens the WBS pop-up with its image button, clicks the node with that text and presses Select.</summary>
    Private Shared Sub PickWbsNode(ByVal objBrowser As Browser, ByVal strButton As String, ByVal strPopup As String, ByVal strNode As String)
        ' Posting the image button's coordinates opens the pop-up. Its tree is then rendered under
        ' the pop-up's naming container.
        objBrowser.Post(P & strButton & ".x", "1", P & strButton & ".y", "1")
        Dim strTree As String = P & strPopup & "$tvTasks$tvHighriseEngineering"
        ' Rendered node ids use "_" in place of "$" and end in the node's index path and "_txt".
        ' That path, for example "0_1", is what the "sel|" postback expects.
        Dim strId As String = strTree.Replace("$", "_")
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""" & strId & "_([0-9_]+)_txt""[^>]*>" & Regex.Escape(strNode))
        Assert.True(objMatch.Success, "no node " & strNode)
        ' Select is pressed only after the node is selected. Pressing it copies the node into the
        ' page's fields, such as txttreeid.
        objBrowser.PostBack(strTree, "sel|" & objMatch.Groups(1).Value)
        objBrowser.Post(P & strPopup & "$btnSelect", "Select")
    End Sub

    ' ------------------------------------------------------------------ QC_SpotList

    <Fact>
    Public Sub SpotListIsAddedAndRenamedOnceByName()
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/QC_SpotList.aspx")
        ' The page must open with status 200 before anything is posted.
        Assert.Equal(200, objBrowser.Status)
        ' A new name is added. Its id is then looked up under GUID 1 for the rename further down.
        objBrowser.Post(P & "txtSpotListName", Name("Columns"), P & "txtDesc", "Ground floor columns", P & "btnSave", "Save")
        Assert.Contains("MsgBox('success', 'Item Added Sucessfully');", objBrowser.Body)
        Dim intList As Integer = CInt(Scalar("SELECT SpotList_Id FROM Spot_List WHERE Spot_Name = @n AND GUID = 1", "@n", Name("Columns")))
        ' GetAllSpotList takes no arguments, hence the empty JSON object.
        Assert.Contains(Name("Columns"), PageMethod(objBrowser, "QC/QC_SpotList.aspx", "GetAllSpotList", "{}"))

        ' Saving the same name again must be refused and must leave a single row.
        objBrowser.Post(P & "txtSpotListName", Name("Columns"), P & "btnSave", "Save")
        Assert.Contains("Spot list name already exists", objBrowser.Body)
        Assert.Equal(1L, Convert.ToInt64(Scalar("SELECT COUNT(*) FROM Spot_List WHERE Spot_Name = @n", "@n", Name("Columns"))))

        ' Posting hdInsertUpdate 1 together with the list id turns the same Save button into an
        ' update of that list instead of an insert.
        objBrowser.Post(P & "hdInsertUpdate", "1", P & "hdSpotListId", intList.ToString(), P & "txtSpotListName", Name("Columns GF"), P & "txtDesc", "", P & "btnSave", "Save")
        Assert.Contains("MsgBox('success', 'Item Updated Sucessfully');", objBrowser.Body)
        Assert.Equal(Name("Columns GF"), Scalar("SELECT Spot_Name FROM Spot_List WHERE SpotList_Id = @id", "@id", intList))
        ' Fetching the list by id after the rename must return the new name.
        Assert.Contains(Name("Columns GF"), PageMethod(objBrowser, "QC/QC_SpotList.aspx", "GetSpotListBySpotListId", "{""SpotListId"":" & intList & "}"))
    End Sub

    <Fact>
    Public Sub SpotItemsAreLinkedByCategoryPageByPageAndUnlinked()
        ' C1 and C2 belong to the new category, while Door has no category. Only C1 and C2 can
        ' therefore appear as unlinked items of the category.
        Dim intCategory As Integer = NewId("INSERT INTO Spot_Category (Category_Name, CatType_Id, GUID) VALUES (@n, 1, 1)", "@n", Name("Structure"))
        Dim intC1 As Integer = NewSpotItem("C1", intCategory), intC2 As Integer = NewSpotItem("C2", intCategory), intOther As Integer = NewSpotItem("Door")
        Dim intList As Integer = NewSpotList("Frame")
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/QC_SpotList.aspx")
        Const Page As String = "QC/QC_SpotList.aspx"
        ' Listing categories of type 1 must include the new one, which was made with CatType_Id 1.
        Assert.Contains(Name("Structure"), PageMethod(objBrowser, Page, "GetSpotCategoryByCatId", "{""Category"":1}"))

        ' With one row a page, page 1 holds C1 and page 2 holds C2, while RecordCount counts both.
        ' PageNo and RowperPage are sent as strings.
        Dim strFirst As String = PageMethod(objBrowser, Page, "GetNotLinkSpotItem", "{""SpotList_Id"":" & intList & ",""Category"":" & intCategory & ",""PageNo"":""1"",""RowperPage"":""1""}")
        Assert.Contains("""RecordCount"":2", strFirst)
        Assert.Contains(Name("C1"), strFirst)
        Assert.DoesNotContain(Name("C2"), strFirst)
        Assert.DoesNotContain(Name("Door"), strFirst)
        Assert.Contains(Name("C2"), PageMethod(objBrowser, Page, "GetNotLinkSpotItem", "{""SpotList_Id"":" & intList & ",""Category"":" & intCategory & ",""PageNo"":""2"",""RowperPage"":""1""}"))

        ' C1 and Door are linked in one call, even though Door has no category. After this, only
        ' C2 is unlinked in the category, so RecordCount drops to 1.
        Dim strAdd As String = "{""objSpot"":{""lstSpotItemList"":[{""SpotList_Id"":" & intList & ",""Spot_Id"":" & intC1 & ",""Status"":0},{""SpotList_Id"":" & intList & ",""Spot_Id"":" & intOther & ",""Status"":0}]}}"
        Assert.Contains("Success", PageMethod(objBrowser, Page, "AddItemInSpotList", strAdd))
        Dim strLinked As String = PageMethod(objBrowser, Page, "GetSpotItemBySpotList", "{""SpotList_Id"":" & intList & "}")
        Assert.Contains(Name("C1"), strLinked)
        Assert.Contains(Name("Door"), strLinked)
        Assert.Contains("""RecordCount"":1", PageMethod(objBrowser, Page, "GetNotLinkSpotItem", "{""SpotList_Id"":" & intList & ",""Category"":" & intCategory & ",""PageNo"":""1"",""RowperPage"":""10""}"))

        ' Ids go as strings here. Removing C1 leaves only Door, so GROUP_CONCAT yields a single id
        ' that parses as Door's number.
        Assert.Contains("Success", PageMethod(objBrowser, Page, "RemoveItemFromSpotList", "{""SpotListId"":""" & intList & """,""SpotItemId"":""" & intC1 & """}"))
        Assert.Equal(intOther, CInt(Scalar("SELECT GROUP_CONCAT(Spot_Id) FROM Spot_List_Item WHERE SpotList_Id = @l", "@l", intList)))
    End Sub

    ' ------------------------------------------------------------------ addQCTrigger

    <Fact>
    Public Sub TaskTriggersAreSavedForTheTasksUnderThePickedWbsNode()
        Dim intLib As Integer = NewLibTask("Plaster")
        Dim intProj As Integer = NewProject("Tower")
        Dim intBlock As Integer = NewTask(intProj, 0, ".1.", "Block A", 31)
        ' Three tasks use the Plaster library task: the wall and ceiling under "Block A", and the
        ' lobby at ".4." outside it. A Block A filter must therefore show the first two only.
        Dim intWall As Integer = NewTask(intProj, intBlock, ".1.2.", "Wall plaster", 4, intLibTask:=intLib)
        Dim intCeiling As Integer = NewTask(intProj, intBlock, ".1.3.", "Ceiling plaster", 4, intLibTask:=intLib)
        NewTask(intProj, 0, ".4.", "Lobby plaster", 4, intLibTask:=intLib)
        Dim intQcList As Integer = NewQcList("Plaster checks", "Thickness")
        Dim intSpotList As Integer = NewSpotList("Walls", "North wall")
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/addQCTrigger.aspx")
        ' Assert.Matches reads the text as a pattern. Both new lists must be offered as options,
        ' with their ids as values.
        Assert.Matches("<option value=""" & intQcList & """>" & Name("Plaster checks") & "</option>", objBrowser.Body)
        Assert.Matches("<option value=""" & intSpotList & """>" & Name("Walls") & "</option>", objBrowser.Body)

        ' Opening the WBS filter before any project is chosen must be refused.
        objBrowser.Post(P & "imgbtnWBSFilter.x", "1", P & "imgbtnWBSFilter.y", "1")
        Assert.Contains("Please select project", objBrowser.Body)
        ' Project, QC type "Task" and trigger type 1 are set by posting the hidden fields
        ' directly.
        objBrowser.Post(P & "hdProjectId", intProj.ToString(), P & "hdQcType", "Task", P & "hdQcTriggerType", "1")
        PickWbsNode(objBrowser, "imgbtnWBSFilter", "WbsTreePopUpQC1", "Block A")
        ' The picked node's tree id, "<projno>.1.", must land in txttreeid.
        Assert.Equal(intProj & ".1.", HiddenValue(objBrowser, P & "txttreeid"))
        ' Show lists the tasks under that node together with the chosen QC list. Due and expiry
        ' days are posted with it and saved later.
        objBrowser.Post(P & "hd_QcListName", Name("Plaster checks"), P & "txtDueDays", "3", P & "txtExpiryDays", "7", P & "imgbtnAdd", "Show")
        Assert.Contains(">Wall plaster</span>", objBrowser.Body)
        Assert.Contains(">Ceiling plaster</span>", objBrowser.Body)
        Assert.DoesNotContain(">Lobby plaster</span>", objBrowser.Body)
        Assert.Contains(">" & Name("Plaster checks") & "<", objBrowser.Body)

        ' Row finds the wall task's grid row by its hidden task number. Ticking only that box must
        ' save a single trigger.
        objBrowser.Post(Row(objBrowser, "gvQcTaskData", "hdtaskno", intWall.ToString()) & "$chkTask", "on", P & "ddlQcList", intQcList.ToString(),
                        P & "ddlSpotList", intSpotList.ToString(), P & "hdCheckedBy", "1", P & "hdApprovedBy", "3", P & "txtRemark", "Before painting", P & "btnSaveTask", "Save")
        Assert.Contains("MsgBox('success', 'Save Sucessfully');", objBrowser.Body)
        ' The trigger must store the library task as QCT_Type_Id with type 1, plus the spot list,
        ' days, approver, remark and "engineer" as creator.
        Dim dtTrigger As DataTable = Query("SELECT * FROM QC_Trigger WHERE Project_Id = @p", "@p", intProj)
        Assert.Equal(1, dtTrigger.Rows.Count)
        Assert.Equal(intWall, CInt(dtTrigger.Rows(0)("Task_No")))
        Assert.Equal(intLib, CInt(dtTrigger.Rows(0)("QCT_Type_Id")))
        Assert.Equal(1, CInt(dtTrigger.Rows(0)("QCT_Type_No")))
        Assert.Equal(intSpotList, CInt(dtTrigger.Rows(0)("SpotList_Id")))
        Assert.Equal(3, CInt(dtTrigger.Rows(0)("Due_Days")))
        Assert.Equal(7, CInt(dtTrigger.Rows(0)("Expiry_in_Days")))
        Assert.Equal(3, CInt(dtTrigger.Rows(0)("AssignTo_UCatId_App")))
        Assert.Equal("Before painting", dtTrigger.Rows(0)("Remarks"))
        Assert.Equal("engineer", dtTrigger.Rows(0)("Created_By"))

        ' The same QC list again on the same task is refused; the other task is not saved after it.
        objBrowser.Open("QC/addQCTrigger.aspx")
        ' Reopening the page starts from a clean form, so all hidden fields and days are posted
        ' again along with Show.
        objBrowser.Post(P & "hdProjectId", intProj.ToString(), P & "hdQcType", "Task", P & "hdQcTriggerType", "1", P & "txtDueDays", "3", P & "txtExpiryDays", "7", P & "imgbtnAdd", "Show")
        objBrowser.Post(Row(objBrowser, "gvQcTaskData", "hdtaskno", intWall.ToString()) & "$chkTask", "on", Row(objBrowser, "gvQcTaskData", "hdtaskno", intCeiling.ToString()) & "$chkTask", "on",
                        P & "ddlQcList", intQcList.ToString(), P & "ddlSpotList", intSpotList.ToString(), P & "btnSaveTask", "Save")
        Assert.Contains("MsgBox('error', 'QC List Already exist in Trigger For this Task", objBrowser.Body)
        Assert.Equal(1L, Convert.ToInt64(Scalar("SELECT COUNT(*) FROM QC_Trigger WHERE Project_Id = @p", "@p", intProj)))
    End Sub

    <Fact>
    Public Sub LabourTriggersAreSavedForTheTasksEstimatingThatLabour()
        ' The mason works only on the wall, while the helper works on both tasks. That gives three
        ' task and labour pairs.
        Dim intMason As Integer = NewLabour("Mason"), intHelper As Integer = NewLabour("Helper")
        Dim intProj As Integer = NewProject("Labour site")
        Dim intWall As Integer = NewTask(intProj, 0, ".1.", "Brick wall", 4)
        Dim intFloor As Integer = NewTask(intProj, 0, ".2.", "Floor tiling", 4)
        Query("INSERT INTO Project_Task_Labour (Task_No, Labour_No) VALUES (@w, @m), (@w, @h), (@f, @h)", "@w", intWall, "@f", intFloor, "@m", intMason, "@h", intHelper)
        Dim intQcList As Integer = NewQcList("Masonry checks", "Plumb")
        Dim intSpotList As Integer = NewSpotList("Brick spots", "Corner")
        ' A separate module browser is enough for a page-method call. The project's labour lookup
        ' must include the mason.
        Assert.Contains(Name("Mason"), PageMethod(EnterModule(), "QC/addQCTrigger.aspx", "GetAllLabourByLabourCategory", "{""Category"":0,""ProjectId"":" & intProj & "}"))

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/addQCTrigger.aspx")
        ' hd_Labour carries the picked labour numbers separated by commas. Show lists one row per
        ' task and labour pair, which is three here.
        objBrowser.Post(P & "hdProjectId", intProj.ToString(), P & "hdQcType", "Labour", P & "hdQcTriggerType", "2", P & "hd_Labour", intMason & "," & intHelper,
                        P & "txtDueDays", "1", P & "txtExpiryDays", "4", P & "imgbtnAdd", "Show")
        Assert.Equal(3, Regex.Matches(objBrowser.Body, "\$gvQcLabourData\$ctl\d+\$chkTask""").Count)
        Assert.Contains(">Floor tiling<", objBrowser.Body)
        ' In the labour grid, hdLibTaskNo holds the labour number, so Row finds the mason's row by
        ' it.
        Dim strMasonRow As String = Row(objBrowser, "gvQcLabourData", "hdLibTaskNo", intMason.ToString())
        ' The list and spot list for this grid are posted through hdQcList and hdSpotList, not
        ' through the drop-downs.
        objBrowser.Post(strMasonRow & "$chkTask", "on", P & "hdQcList", intQcList.ToString(), P & "hdSpotList", intSpotList.ToString(), P & "hdCheckedBy", "2",
                        P & "hdApprovedBy", "3", P & "btnSaveTask", "Save")
        Assert.Contains("MsgBox('success', 'Save Sucessfully');", objBrowser.Body)
        ' A labour trigger must have type 2 and the mason's number as QCT_Type_Id, on the wall,
        ' the mason's only task.
        Dim dtTrigger As DataTable = Query("SELECT * FROM QC_Trigger WHERE Project_Id = @p", "@p", intProj)
        Assert.Equal(1, dtTrigger.Rows.Count)
        Assert.Equal(intWall, CInt(dtTrigger.Rows(0)("Task_No")))
        Assert.Equal(2, CInt(dtTrigger.Rows(0)("QCT_Type_No")))
        Assert.Equal(intMason, CInt(dtTrigger.Rows(0)("QCT_Type_Id")))
        Assert.Equal(intQcList, CInt(dtTrigger.Rows(0)("QCList_Id")))
    End Sub

    <Fact>
    Public Sub ManualRowsOfTheTriggersRecordQualityChecks()
        Dim intLib As Integer = NewLibTask("Concreting")
        Dim intProj As Integer = NewProject("Manual site")
        Dim intSlab As Integer = NewTask(intProj, 0, ".1.", "Slab", 4, intLibTask:=intLib)
        Dim intQcList As Integer = NewQcList("Concrete checks", "Slump", "Cube test")
        Dim intSpotList As Integer = NewSpotList("Bays", "Bay 1", "Bay 2")
        ' A single trigger with two checks, two spots and 3 due days.
        Dim intTrigger As Integer = NewTrigger(intProj, intSlab, 1, intLib, intQcList, intSpotList, 3)

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/addQCTrigger.aspx")
        ' Manual mode lists one row per check and spot of the trigger: 2 × 2 = 4.
        objBrowser.Post(P & "hdProjectId", intProj.ToString(), P & "hdQcType", "Manual", P & "hdQcTriggerType", "1", P & "imgbtnAdd", "Show")
        Assert.Equal(4, Regex.Matches(objBrowser.Body, "\$gvManualLabourData\$ctl\d+\$chkTask""").Count)
        Dim intBay2 As Integer = CInt(Scalar("SELECT Spot_Id FROM Spot_Item WHERE Spot_Name = @n", "@n", Name("Bay 2")))
        Dim intSlump As Integer = CInt(Scalar("SELECT QC_Lib_Id FROM QC_Lib WHERE QC_Name = @n", "@n", Name("Slump")))
        Dim strRow As String = Nothing
        ' Scans the rows for the Slump and Bay 2 pair through their hidden ids. strRow stays
        ' Nothing if no row matches.
        For Each objMatch As Match In Regex.Matches(objBrowser.Body, "name=""(" & Regex.Escape(P) & "gvManualLabourData\$ctl\d+)\$chkTask""")
            Dim strPrefix As String = objMatch.Groups(1).Value
            If HiddenValue(objBrowser, strPrefix & "$hdQCItem_Id") = intSlump.ToString() AndAlso HiddenValue(objBrowser, strPrefix & "$hdSpotItem_Id") = intBay2.ToString() Then strRow = strPrefix
        Next
        Assert.NotNull(strRow)
        ' Ticking that one row and saving must record exactly one quality check.
        objBrowser.Post(strRow & "$chkTask", "on", P & "txtRemark", "Pour 1", P & "btnSaveTask", "Save")
        Assert.Contains("MsgBox('success', 'Save Sucessfully');", objBrowser.Body)
        ' DATEDIFF counts days from QC_Date. Due must be 3 (the trigger's Due_Days) and expiry 10
        ' (its Expiry_in_Days). QC_Name joins the task name and the spot-list name with "_".
        Dim dtCheck As DataTable = Query("SELECT *, DATEDIFF(Due_Date, QC_Date) AS Due, DATEDIFF(Expiry_Date, QC_Date) AS Expiry FROM Quality_Check WHERE Project_Id = @p", "@p", intProj)
        Assert.Equal(1, dtCheck.Rows.Count)
        Assert.Equal(intTrigger, CInt(dtCheck.Rows(0)("QCT_Id")))
        Assert.Equal(intSlump, CInt(dtCheck.Rows(0)("QCItem_Id")))
        Assert.Equal(intBay2, CInt(dtCheck.Rows(0)("SpotItem_Id")))
        Assert.Equal(intSlab, CInt(dtCheck.Rows(0)("QC_Type_RefNo")))
        Assert.Equal("Slab_" & Name("Bays"), dtCheck.Rows(0)("QC_Name"))
        Assert.Equal(3, CInt(dtCheck.Rows(0)("Due")))
        Assert.Equal(10, CInt(dtCheck.Rows(0)("Expiry")))
        Assert.Equal(3, CInt(dtCheck.Rows(0)("AssignTo_AppUCatId")))
    End Sub

    ' ------------------------------------------------------------------ QCTriggerBrowse

    ''' <summary>A project with a group holding two tasks and a task outside it, each with a trigger of the library task.</summary>
    Private Function TriggerSite(ByVal strProject As String, ByVal intLib As Integer, ByVal intQcList As Integer, ByVal intSpotList As Integer) As Integer
        ' F1 and F2 sit under "Block B", and F3 at ".4." outside it. Each gets one trigger on the
        ' same library task with the default 2 due days.
        Dim intProj As Integer = NewProject(strProject)
        Dim intBlock As Integer = NewTask(intProj, 0, ".1.", "Block B", 31)
        NewTrigger(intProj, NewTask(intProj, intBlock, ".1.2.", "Footing F1", 4, intLibTask:=intLib), 1, intLib, intQcList, intSpotList)
        NewTrigger(intProj, NewTask(intProj, intBlock, ".1.3.", "Footing F2", 4, intLibTask:=intLib), 1, intLib, intQcList, intSpotList)
        NewTrigger(intProj, NewTask(intProj, 0, ".4.", "Footing F3", 4, intLibTask:=intLib), 1, intLib, intQcList, intSpotList)
        Return intProj
    End Function

    <Fact>
    Public Sub TriggersAreBrowsedUnderTheWbsNodeInDetailDeletedAndExported()
        Dim intLib As Integer = NewLibTask("Footing")
        Dim intQcList As Integer = NewQcList("Footing checks", "Cover", "Level")
        Dim intSpotList As Integer = NewSpotList("Footing spots", "Edge")
        Dim intProj As Integer = TriggerSite("Browse site", intLib, intQcList, intSpotList)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/QCTriggerBrowse.aspx")
        ' Refreshing for the project must list all three triggers, with the library task and the
        ' checker and approver shown by name.
        objBrowser.Post(P & "hdProjectId", intProj.ToString(), P & "imgbtnRefresh", "Refresh")
        Assert.Contains("Total Record : 3", objBrowser.Body)
        Assert.Contains(">Footing F3<", objBrowser.Body)
        Assert.Contains(">" & Name("Footing") & "<", objBrowser.Body)
        Assert.Contains(">Site Engineer<", objBrowser.Body)
        Assert.Contains(">Project Manager<", objBrowser.Body)

        ' Select on the tree as it opens ("All" selected) sets no WBS filter.
        objBrowser.Post(P & "imgbtnWBSFilter.x", "1", P & "imgbtnWBSFilter.y", "1")
        objBrowser.Post(P & "WbsTreePopUpQC1$btnSelect", "Select")
        objBrowser.Post(P & "imgbtnRefresh", "Refresh")
        Assert.Contains("Total Record : 3", objBrowser.Body)
        ' Picking Block B puts its name on the page and limits the refresh to F1 and F2.
        PickWbsNode(objBrowser, "imgbtnWBSFilter", "WbsTreePopUpQC1", "Block B")
        Assert.Contains(">Block B<", objBrowser.Body)
        objBrowser.Post(P & "imgbtnRefresh", "Refresh")
        Assert.Contains("Total Record : 2", objBrowser.Body)
        Assert.DoesNotContain(">Footing F3<", objBrowser.Body)

        ' ChkAllDetails expands each trigger into one row per check. F1 and F2, with two checks
        ' each, give 4 rows shown as "list / check".
        objBrowser.PostBack(P & "ChkAllDetails", "", P & "ChkAllDetails", "on")
        Assert.Contains("Total Record : 4", objBrowser.Body)
        Assert.Contains(Name("Footing checks") & " / " & Name("Cover"), objBrowser.Body)

        ' F1's trigger id comes from the database. Details are switched off first so the grid rows
        ' are trigger rows that carry hdQCT_Id.
        Dim intF1Trigger As Integer = CInt(Scalar("SELECT g.QCT_Id FROM QC_Trigger g JOIN Project_Task t ON t.Task_No = g.Task_No WHERE g.Project_Id = @p AND t.TaskNm = 'Footing F1'", "@p", intProj))
        objBrowser.PostBack(P & "ChkAllDetails", "", P & "ChkAllDetails", "")
        ' Deleting F1 leaves only F2 under the filter and two triggers in the project, counting
        ' F3.
        objBrowser.Post(Row(objBrowser, "gvQcTriggerBrowse", "hdQCT_Id", intF1Trigger.ToString()) & "$chkTask", "on", P & "btnDelete", "Delete")
        Assert.Contains("MsgBox('success', 'Deleted Sucessfully');", objBrowser.Body)
        Assert.Contains("Total Record : 1", objBrowser.Body)
        Assert.DoesNotContain(">Footing F1<", objBrowser.Body)
        Assert.Equal(2L, Convert.ToInt64(Scalar("SELECT COUNT(*) FROM QC_Trigger WHERE Project_Id = @p", "@p", intProj)))

        ' The export follows the current filter: a header line and one row, for F2.
        objBrowser.Post(P & "imgbtnExportToExcel", "Export to Excel")
        Dim arrLines() As String = ExportLines(objBrowser)
        Assert.Equal("Sr No." & vbTab & "Labour/Lib.Task" & vbTab & "Task" & vbTab & "QcList" & vbTab & "SpotList" & vbTab & "Checked By" & vbTab & "Approved By" & vbTab & "Due Days" & vbTab & "Expiry(In Days)", arrLines(0))
        Assert.Equal(2, arrLines.Length)
        Assert.Contains("Footing F2", arrLines(1))
    End Sub

    <Fact>
    Public Sub TriggersAreCopiedToTheTasksOfTheSameLibraryTaskUnderTheTargetNode()
        Dim intLib As Integer = NewLibTask("Footing")
        Dim intQcList As Integer = NewQcList("Footing checks", "Cover")
        Dim intSpotList As Integer = NewSpotList("Footing spots", "Edge")
        Dim intSource As Integer = TriggerSite("Copy source", intLib, intQcList, intSpotList)
        Dim intTarget As Integer = NewProject("Copy target")
        ' "Zone 1" holds Footing T1 on the same library task and Slab T1 on a different one.
        ' Footing T2 sits outside the zone.
        Dim intZone As Integer = NewTask(intTarget, 0, ".1.", "Zone 1", 31)
        Dim intT1 As Integer = NewTask(intTarget, intZone, ".1.2.", "Footing T1", 4, intLibTask:=intLib)
        NewTask(intTarget, intZone, ".1.3.", "Slab T1", 4, NewLibTask("Slab"))
        NewTask(intTarget, 0, ".4.", "Footing T2", 4, intLibTask:=intLib)

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/QCTriggerBrowse.aspx")
        ' The target project goes in through its hidden field. The second pop-up then picks Zone 1
        ' into hdCopyQCTreeId.
        objBrowser.Post(P & "hdCopyTriggerProjectId", intTarget.ToString())
        PickWbsNode(objBrowser, "img_btnWBSFilterForCopyQCTrigger", "WbsTreePopUpQC2", "Zone 1")
        Dim strToTree As String = HiddenValue(objBrowser, P & "hdCopyQCTreeId")
        Assert.Equal(intTarget & ".1.", strToTree)

        ' "{0}" is swapped with Replace rather than String.Format, because the JSON's own braces
        ' would break Format. The source node "<src>.1." is Block B.
        Dim strCopy As String = "{""objQCJson"":{""Project_Id"":" & intSource & ",""TreeId"":""" & intSource & ".1."",""ToProject_Id"":{0},""ToTreeId"":""" & strToTree & """,""LibLabourTask"":0}}"
        ' Target project 0 must be refused with a message.
        Assert.Contains("Please select the project to copy to", PageMethod(objBrowser, "QC/QCTriggerBrowse.aspx", "SaveQCData", strCopy.Replace("{0}", "0")))
        ' Only Footing T1 matches both the library task and the zone, so the copy yields one
        ' trigger carrying the source's QC list.
        Assert.Contains("Success", PageMethod(objBrowser, "QC/QCTriggerBrowse.aspx", "SaveQCData", strCopy.Replace("{0}", intTarget.ToString())))
        Dim dtCopied As DataTable = Query("SELECT Task_No, QCList_Id, Created_By FROM QC_Trigger WHERE Project_Id = @p", "@p", intTarget)
        Assert.Equal(1, dtCopied.Rows.Count)
        Assert.Equal(intT1, CInt(dtCopied.Rows(0)("Task_No")))
        Assert.Equal(intQcList, CInt(dtCopied.Rows(0)("QCList_Id")))
        ' Copying a second time must add nothing, so the count stays at one.
        PageMethod(objBrowser, "QC/QCTriggerBrowse.aspx", "SaveQCData", strCopy.Replace("{0}", intTarget.ToString()))
        Assert.Equal(1L, Convert.ToInt64(Scalar("SELECT COUNT(*) FROM QC_Trigger WHERE Project_Id = @p", "@p", intTarget)))
    End Sub

    <Fact>
    Public Sub FilterListsOfTheTriggerAndCheckPagesAnswer()
        ' The category is tied to the Painting library task through Category_Code, and the labour
        ' category to Painter through LCat1. The lookups below must find them.
        Dim intCategory As Integer = NewId("INSERT INTO Task_Category (Category_Name, Lib_No, Cat_Type_Id, GUID) VALUES (@n, 1, 1, 1)", "@n", Name("Finishes"))
        Dim intLib As Integer = NewLibTask("Painting")
        Query("UPDATE Task_Lib SET Category_Code = @c WHERE Lib_Task_No = @l", "@c", intCategory, "@l", intLib)
        Dim intLabourCat As Integer = NewId("INSERT INTO Labour_Category (Lib_No, Cat_Level, Cat_Name) VALUES (1, 1, @n)", "@n", Name("Skilled"))
        Dim intPainter As Integer = NewLabour("Painter")
        Query("UPDATE Labour_Lib SET LCat1 = @c WHERE Labour_No = @l", "@c", intLabourCat, "@l", intPainter)
        Dim intProj As Integer = NewProject("Filter site")
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Lobby painting", 4, intLibTask:=intLib)
        Dim intQcList As Integer = NewQcList("Paint checks", "Gloss")
        Dim intSpotList As Integer = NewSpotList("Paint spots", "Lobby")
        NewTrigger(intProj, intTask, 1, intLib, intQcList, intSpotList)
        Dim objBrowser As Browser = EnterModule()

        Const Add As String = "QC/addQCTrigger.aspx"
        Assert.Contains(Name("Filter site"), PageMethod(objBrowser, Add, "getProjectListByName", "{}"))
        Assert.Contains("QC Engineer", PageMethod(objBrowser, Add, "GetAllUsers", "{}"))
        Assert.Contains(Name("Finishes"), PageMethod(objBrowser, Add, "GetAllTaskCategory", "{""ProjectLibId"":1}"))
        Assert.Contains(Name("Painting"), PageMethod(objBrowser, Add, "GetAllTaskByCategory", "{""Category"":" & intCategory & ",""ProjectLibId"":1}"))
        Assert.Contains(Name("Skilled"), PageMethod(objBrowser, Add, "GetAllLabourCategory", "{""ProjectId"":" & intProj & "}"))
        Assert.Contains("Lobby painting", PageMethod(objBrowser, Add, "GetAllTask", "{}"))

        Const Browse As String = "QC/QCTriggerBrowse.aspx"
        Assert.Contains("Project Manager", PageMethod(objBrowser, Browse, "GetQCApprover_Checker", "{""ProjectId"":" & intProj & ",""Type"":2}"))
        Assert.DoesNotContain("Project Manager", PageMethod(objBrowser, Browse, "GetQCApprover_Checker", "{""ProjectId"":" & intProj & ",""Type"":1}"))
        ' Asking with TriggerType 2 must return the Skilled labour category.
        Assert.Contains(Name("Skilled"), PageMethod(objBrowser, Browse, "GetQcTaskCategory", "{""ProjectId"":" & intProj & ",""TriggerType"":2,""Type"":0}"))
        Assert.Contains(Name("Painter"), PageMethod(objBrowser, Browse, "GetQcTaskLibByCategory", "{""Category"":" & intLabourCat & ",""Type"":2}"))
        Assert.Contains("Lobby painting", PageMethod(objBrowser, Browse, "GetQcTask", "{""Category"":1,""LabourLibTaskId"":" & intLib & "}"))

        Const Checks As String = "QC/QualityCheckBrowse.aspx"
        Assert.Contains(Name("Paint checks"), PageMethod(objBrowser, Checks, "GetQCBrowse_QcList", "{""ProjectId"":" & intProj & "}"))
        Assert.Contains(Name("Paint spots"), PageMethod(objBrowser, Checks, "GetQCBrowse_SpotList", "{""ProjectId"":" & intProj & "}"))
        Assert.Contains(Name("Finishes"), PageMethod(objBrowser, Checks, "GetQcBrowse_TaskCategory", "{""ProjectId"":" & intProj & ",""TriggerType"":1,""Type"":1}"))
        Assert.Contains(Name("Painting"), PageMethod(objBrowser, Checks, "GetQcBrowse_TaskLibByCategory", "{""Category"":" & intCategory & ",""Type"":1,""ProjectId"":" & intProj & "}"))
    End Sub

    ' ------------------------------------------------------------------ QualityCheckBrowse

    <Fact>
    Public Sub QualityChecksAreBrowsedByStageWithReworkExportedAndPrinted()
        Dim intLib As Integer = NewLibTask("Shuttering")
        Dim intProj As Integer = NewProject("Check site")
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Beam B1", 4, intLibTask:=intLib)
        Dim intQcList As Integer = NewQcList("Shutter checks", "Alignment")
        Dim intSpotList As Integer = NewSpotList("Beam spots", "Span")
        Dim intTrigger As Integer = NewTrigger(intProj, intTask, 1, intLib, intQcList, intSpotList)
        Dim intCheck As Integer = CInt(Scalar("SELECT QC_Lib_Id FROM QC_Lib WHERE QC_Name = @n", "@n", Name("Alignment")))
        Dim intSpot As Integer = CInt(Scalar("SELECT Spot_Id FROM Spot_Item WHERE Spot_Name = @n", "@n", Name("Span")))
        Dim arrQc(2) As Integer
        For i As Integer = 0 To 2
            ' Three checks on one trigger, with stage status 0, 3, 5, check status 0, 2, 1 and
            ' remarks "Remark 0" to "Remark 2".
            arrQc(i) = NewId("INSERT INTO Quality_Check (QCT_Id, QC_Date, QC_Name, Project_Id, QC_Type_No, QC_Type_RefNo, QC_Type_Id, QCItem_Id, SpotItem_Id, QC_Stage_Status, " &
                             "Check_QC_Status_Id, Check_Remark, GUID, Created_By) VALUES (@g, NOW(), 'x', @p, 1, @t, @l, @c, @s, @st, @cs, @r, 1, 'engineer')",
                             "@g", intTrigger, "@p", intProj, "@t", intTask, "@l", intLib, "@c", intCheck, "@s", intSpot, "@st", {0, 3, 5}(i), "@cs", {0, 2, 1}(i), "@r", "Remark " & i)
        Next
        ' A document of type 50 is attached to the first check only.
        Query("INSERT INTO Document (Doc_Type_Id, Doc_Ref_Id, Location, GUID, Created_On) VALUES (50, @q, 'Documents/QCCompletion/x.pdf', 1, NOW())", "@q", arrQc(0))

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("QC/QualityCheckBrowse.aspx")
        ' The page carries document type 50 in hdDocTypeID and renders the attachment control.
        Assert.Equal("50", HiddenValue(objBrowser, P & "hdDocTypeID"))
        Assert.Contains(P & "FileAttachment1$txtDocRemark", objBrowser.Body)
        ' Filtering on status 1 must show one record, the first check. Its link carries the check
        ' id as data-qcid.
        objBrowser.Post(P & "hdProjectId", intProj.ToString(), P & "ddlQcStatus", "1", P & "imgbtnRefresh", "Refresh")
        Assert.Contains("Total Record : 1", objBrowser.Body)
        Assert.Contains(">Remark 0<", objBrowser.Body)
        Assert.Contains("data-qcid='" & arrQc(0) & "'>1</a>", objBrowser.Body)
        Assert.Contains(">" & Name("Alignment") & "<", objBrowser.Body)
        Assert.Contains(">" & Name("Span") & "<", objBrowser.Body)

        ' Ticking Rework with the same status must widen the list to two records, one of them
        ' showing "Not OK".
        objBrowser.Post(P & "ChkRework", "on", P & "imgbtnRefresh", "Refresh")
        Assert.Contains("Total Record : 2", objBrowser.Body)
        Assert.Contains(">Not OK<", objBrowser.Body)
        objBrowser.Post(P & "ChkRework", "on", P & "ddlQcStatus", "2", P & "imgbtnRefresh", "Refresh")
        Assert.Contains("Total Record : 2", objBrowser.Body)
        Assert.Contains(">Remark 2<", objBrowser.Body)

        ' The export follows the same filter: a header plus two rows. The first row runs library
        ' task, check, spot, task and creator.
        objBrowser.Post(P & "ChkRework", "on", P & "ddlQcStatus", "2", P & "imgbtnExportToExcel", "Export to Excel")
        Dim arrLines() As String = ExportLines(objBrowser)
        Assert.StartsWith("Sr No." & vbTab & "Labour/Lib.Task" & vbTab & "Quality Check" & vbTab & "Spot" & vbTab & "Task", arrLines(0))
        Assert.Equal(3, arrLines.Length)
        Assert.Contains(Name("Shuttering") & vbTab & Name("Alignment") & vbTab & Name("Span") & vbTab & "Beam B1" & vbTab & "engineer", arrLines(1))

        ' PrintBill must answer with the report viewer URL built from the filter values. The dates
        ' are posted in day/month/year order.
        Dim strPrint As String = PageMethod(objBrowser, "QC/QualityCheckBrowse.aspx", "PrintBill", "{""ProjectId"":""" & intProj & """,""TaskStatus"":"""",""QCT_Type_No"":""1"",""QCT_Type_Id"":""0"",""QCList_Id"":""0"",""SpotList_Id"":""0"",""FromDate"":""01/01/2026"",""ToDate"":""31/12/2026""}")
        Assert.Contains("../ReportViewer.aspx?ProjectId=" & intProj & "&FileName=QCReport&TaskStatus=&QCT_Type_No=1", strPrint)
    End Sub

End Class
