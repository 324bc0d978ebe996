Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' Through the running site: EditEstimate, ReEstimate, EstimateChangeBrowse, EstimateVersionBrowse_,
''' TaskEstimateApproval, TaskLock, TaskStatus, ProjectSchedule, each test on a project of its own in library 1.
''' </summary>
Public Class EstimateTests
    ''' <summary>
    ''' Prefix of field names inside the master page's contentMain placeholder.
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"
    Private Const TaskTree As String = "ctl00$contentMain$tvw$tvHighriseEngineering"

    Private Shared Function NewMaterial(ByVal strName As String, ByVal decPrice As Decimal) As Integer
        ' UUID_SHORT gives each material its own Tree_Id under the "1.t" prefix; Price is the
        ' library rate the re-estimation tests read.
        Return NewId("INSERT INTO Material_Library (Lib_No, Material_Name, Price, Tree_Id) VALUES (1, @n, @r, CONCAT('1.t', UUID_SHORT(), '.'))", "@n", strName, "@r", decPrice)
    End Function

    Private Shared Function Text(ByVal objBrowser As Browser, ByVal strId As String) As String
        ' The ctl00_contentMain_ prefix is added here, so callers pass the control ID alone; the
        ' result is "" when nothing matches.
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Private Shared Function OpenWithProject(ByVal strPage As String, ByVal intProjNo As Integer) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(strPage)
        ' Fails early if the page itself did not load, before the project postback could hide
        ' that.
        Assert.Equal(200, objBrowser.Status)
        ' Selecting the project by postback loads its tree; every test using this helper starts
        ' from that state.
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProjNo.ToString())
        Return objBrowser
    End Function

    ''' <summary>Posts back the tree strTree (e.g. "tvw$tvHighriseEngineering") as a click on the node showing strText: "sel" selects, "ec" opens.</summary>
    Private Shared Sub ClickNode(ByVal objBrowser As Browser, ByVal strTree As String, ByVal strText As String, Optional ByVal strAction As String = "sel")
        ' Finds the link whose id is the tree's client id, an underscore path and "_txt", and
        ' whose text within that same link contains strText HTML-encoded; the tempered part stops
        ' at the link's end or the next node, so no node borrows a later node's text. Matching is
        ' by containment, so the first node in page order containing strText wins.
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strTree.Replace("$", "_") & "_([\d_]+)_txt""[^>]*>(?:(?!</a>|_txt"").)*?" & Regex.Escape(HttpUtility.HtmlEncode(strText)))
        Assert.True(objMatch.Success, "no tree node " & strText)
        ' The tree's postback argument is the action and the node path joined with "|", so "ec|"
        ' plus the path opens the node.
        objBrowser.PostBack(F & strTree, strAction & "|" & objMatch.Groups(1).Value)
    End Sub

    ' ------------------------------------------------------------------ EditEstimate

    <Fact>
    Public Sub EditEstimateAddsChangesAndRemovesAMaterialOfATask()
        Dim intProj As Integer = NewProject(Unique("Edit"))
        ' Structure is top-level; Footing sits under it with VolOfWork 10, which the tree shows as
        ' "Footing - 10".
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Structure", 31)
        Dim intTask As Integer = NewTask(intProj, intGroup, ".1.1.", "Footing", 4, 10)
        Dim strMaterial As String = Unique("Cement")
        Dim intMat As Integer = NewMaterial(strMaterial, 40)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EditEstimate.aspx", intProj)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure", "ec")
        Assert.Contains("Footing - 10", objBrowser.Body)
        ' Selecting the task's Materials node comes first; the material is then picked in the
        ' second tree, tvSelected.
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials")
        ClickNode(objBrowser, "tvSelected$tvHighriseEngineering", strMaterial)

        ' Reason "0" is refused, and the count check confirms nothing was written.
        objBrowser.Post(F & "imgbtnAddTask", "Add", F & "txtEstimateqty", "12.5", F & "ddlReason", "0")
        Assert.Equal("Please Select Reason !!", Text(objBrowser, "lblErrMessage"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
        ' With a reason the quantity is saved and an Estimate_Edit row with action 'I' keeps the
        ' remark.
        objBrowser.Post(F & "imgbtnAddTask", "Add", F & "txtEstimateqty", "12.5", F & "ddlReason", "3", F & "txtRemark", "drawing rev B")
        Assert.Equal(12.5D, CDec(Scalar("SELECT Qty_Required FROM Project_Task_Material WHERE Task_No = @t AND Material_No = @m", "@t", intTask, "@m", intMat)))
        Assert.Equal("drawing rev B", Scalar("SELECT Remark FROM Estimate_Edit WHERE Task_No = @t AND Action = 'I'", "@t", intTask))

        ' Expanding Materials lists the task's own materials; selecting one loads its quantity
        ' into the form, here 12.5.
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", strMaterial)
        Assert.Contains("value=""12.5", objBrowser.Body)
        ' Save updates the quantity to 20 and logs action 'U'.
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEstimateqty", "20", F & "ddlReason", "4", F & "txtRemark", "more")
        Assert.Equal("Record modified successfully!", Text(objBrowser, "lblMessage"))
        Assert.Equal(20D, CDec(Scalar("SELECT Qty_Required FROM Project_Task_Material WHERE Task_No = @t AND Material_No = @m", "@t", intTask, "@m", intMat)))

        ' The path is expanded again from Structure before the material can be selected for
        ' removal.
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", strMaterial)
        objBrowser.Post(F & "imgbtnRemove", "Remove", F & "ddlReason", "2")
        Assert.Equal("Records Deleted Successfully", Text(objBrowser, "lblMessage"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
        ' Ordered by Edit_Id, the log holds insert, update and delete in the order they were made.
        Assert.Equal("I,U,D", Scalar("SELECT GROUP_CONCAT(Action ORDER BY Edit_Id) FROM Estimate_Edit WHERE Task_No = @t", "@t", intTask))
    End Sub

    <Fact>
    Public Sub EditEstimateAddsAQualityCheckOnceAndRemovesIt()
        Dim intProj As Integer = NewProject(Unique("EditQC"))
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Slab", 4, 5)
        Dim strQC As String = Unique("Cube test")
        ' A top-level library quality check (QC_Parent_No 0) with a distinct name so the tree node
        ' is found by text.
        Dim intQC As Integer = NewId("INSERT INTO QC_Lib (GUID, QC_Parent_No, QC_Type_Id, QC_Name) VALUES (1, 0, 0, @n)", "@n", strQC)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EditEstimate.aspx", intProj)
        ' Adds the same check twice; the second add must be refused with a message and no second
        ' row.
        For i As Integer = 1 To 2
            ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Quality Checks")
            ClickNode(objBrowser, "tvSelected$tvHighriseEngineering", strQC)
            objBrowser.Post(F & "imgbtnAddTask", "Add")
        Next
        Assert.Contains("Quality check already exists in the task", objBrowser.Body)
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_QC WHERE Task_No = @t AND QC_Lib_Id = @q", "@t", intTask, "@q", intQC)))
        ' An added check is stored with Mandatory 'Y' and Checked 'N'.
        Assert.Equal("Y,N", Scalar("SELECT CONCAT(Mandatory, ',', Checked) FROM Project_Task_QC WHERE Task_No = @t", "@t", intTask))

        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Quality Checks", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", strQC)
        ' The check selected under the task's Quality Checks node is what this button removes.
        objBrowser.Post(F & "imgbtnQCDelete", "Remove quality check")
        Assert.Equal("Records Deleted Successfully", Text(objBrowser, "lblMessage"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_QC WHERE Task_No = @t", "@t", intTask)))
    End Sub

    <Fact>
    Public Sub EditEstimateShowsTheRequisitionsAndWorkOrdersOfATasksItems()
        Dim intProj As Integer = NewProject(Unique("EditReq"))
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Plinth", 4, 5)
        Dim intMat As Integer = NewMaterial(Unique("Rebar"), 60)
        Dim intLab As Integer = NewId("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Tree_Id) VALUES (1, @n, CONCAT('1.t', UUID_SHORT(), '.'))", "@n", Unique("Fitter"))
        ' The next free PO number; the same number is also used as the work order number below.
        Dim intPO As Integer = CInt(Scalar("SELECT IFNULL(MAX(PO_No), 0) + 1 FROM Purchase_Order"))
        ' One batch links a requisition and a work order line to the task's material and labour;
        ' the tree lists them under those items' nodes.
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, @m, 4, 60); " &
              "INSERT INTO Project_Task_Labour (Task_No, Labour_No, Qty_Required, Rate) VALUES (@t, @l, 2, 300); " &
              "INSERT INTO Purchase_Order (PO_No, Supp_Name, PO_Status) VALUES (@o, 'Steel Traders', 'Open'); " &
              "INSERT INTO Material_Requisition (Requisition_Date, Task_No, Material_No, Qty, PO_No) VALUES ('2026-11-02', @t, @m, 4, @o); " &
              "INSERT INTO Work_Order (WO_No, WO_SrNo, Contractor_Name, Status) VALUES (@o, 7, 'Kumar Contractors', 'Issued'); " &
              "INSERT INTO Work_Order_Detail (WO_No, Task_No, Labour_No, WODetail_Date, Qty) VALUES (@o, @t, @l, '2026-11-03', 2)",
              "@t", intTask, "@m", intMat, "@l", intLab, "@o", intPO)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EditEstimate.aspx", intProj)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Requisitions", "ec")
        ' The requisition line shows the date day first, the quantity to four places, the PO
        ' number, supplier and PO status.
        Assert.Contains("02/11/2026  4.0000  -  PO NO: " & intPO & "  Steel Traders - Open", objBrowser.Body)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Labours", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Work Orders", "ec")
        ' The work order line shows WO_SrNo, contractor, the date day first, quantity and status.
        Assert.Contains("WO NO : 7   -- Kumar Contractors 03/11/2026  2 Issued", objBrowser.Body)
    End Sub

    ' ------------------------------------------------------------------ ReEstimate

    <Fact>
    Public Sub ReEstimateRecomputesQuantitiesAndCostsFromTheTaskLibrary()
        Dim intProj As Integer = NewProject(Unique("ReEst"))
        Dim intMat As Integer = NewMaterial(Unique("Steel"), 40)
        Dim intExtra As Integer = NewMaterial(Unique("Binding wire"), 10)
        ' A library task whose material needs 2 per unit volume; both project tasks are linked to
        ' it through Lib_Task_No.
        Dim intLibTask As Integer = NewId("INSERT INTO Task_Lib (Lib_No, Task_Name, Task_Type) VALUES (1, @n, 4)", "@n", Unique("RCC column"))
        Query("INSERT INTO Task_Lib_Material (Lib_Task_No, Material_No, Lib_No, Qty_For_Unit_Volume) VALUES (@l, @m, 1, 2)", "@l", intLibTask, "@m", intMat)
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Column C1", 4, 10, intLibTask)
        Dim intStarted As Integer = NewTask(intProj, 0, ".2.", "Column C2", 4, 5, intLibTask)
        ' Status 4 keeps Column C2 out of a run without chkAllTasks, as the first run's asserts
        ' show.
        Query("UPDATE Project_Task SET Status = 4 WHERE Task_No = @t", "@t", intStarted)
        ' A material the library task lacks, which chkRemoveExtraMaterial drops.
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, @m, 3, 5)", "@t", intTask, "@m", intExtra)
        ' Renders each task material as "material:qty@rate" in material order; the DOUBLE casts
        ' drop trailing zeros, and a task with no materials gives NULL.
        Dim strSql As String = "SELECT GROUP_CONCAT(CONCAT(Material_No, ':', CAST(Qty_Required AS DOUBLE), '@', CAST(Rate AS DOUBLE)) ORDER BY Material_No) FROM Project_Task_Material WHERE Task_No = @t"

        Dim objBrowser As Browser = OpenWithProject("Transactions/ReEstimate.aspx", intProj)
        objBrowser.Post(F & "imgbtnReEstimateQty", "Re-estimate quantity", F & "chkAddMissingMaterial", "on", F & "chkRemoveExtraMaterial", "on", F & "txtRemark", "new drawings")
        Assert.Equal("Reestimation done successfully !", Text(objBrowser, "lblSuccessMessage"))
        ' C1 gets VolOfWork 10 × 2 = 20 at the library price 40, and the binding wire is gone.
        Assert.Equal(intMat & ":20@40", Scalar(strSql, "@t", intTask))
        Assert.True(IsDBNull(Scalar(strSql, "@t", intStarted)))

        ' A row with Has_Right 0 for this role and project makes the page refuse; it is deleted in
        ' Finally so the rest of the test and later runs are not blocked.
        Query("INSERT INTO Role_Process_Right (Role_Id, Process_Id, Action_Id, Ref_Id, Has_Right) VALUES (@r, 14, 80, @p, 0)", "@r", RoleId, "@p", intProj)
        Try
            ' chkAllTasks would take in C2, but the refusal leaves C2 without materials.
            objBrowser.Post(F & "imgbtnReEstimateQty", "Re-estimate quantity", F & "chkAddMissingMaterial", "on", F & "chkAllTasks", "on")
            Assert.Equal("Sorry ! You do not have right to Reestimate Quantity for task", Text(objBrowser, "lblErrMessage"))
            Assert.True(IsDBNull(Scalar(strSql, "@t", intStarted)))
        Finally
            Query("DELETE FROM Role_Process_Right WHERE Role_Id = @r AND Process_Id = 14 AND Action_Id = 80 AND Ref_Id = @p", "@r", RoleId, "@p", intProj)
        End Try
        ' With the right restored, C2 gets 5 × 2 = 10 at 40.
        objBrowser.Post(F & "imgbtnReEstimateQty", "Re-estimate quantity", F & "chkAddMissingMaterial", "on", F & "chkAllTasks", "on")
        Assert.Equal(intMat & ":10@40", Scalar(strSql, "@t", intStarted))

        Query("UPDATE Material_Library SET Price = 55 WHERE Material_No = @m", "@m", intMat)
        ' Switches the re-estimate type to the item list, so ddlItems chooses which item to
        ' re-cost.
        objBrowser.PostBack(F & "rdolstReEstimateType$1", "", F & "rdolstReEstimateType", "2")
        objBrowser.Post(F & "imgbtnReEstimateCost", "Re-estimate cost", F & "ddlItems", intMat.ToString())
        ' Only the rate follows the new price 55; the quantity stays 20, and C2, outside this run,
        ' keeps 40.
        Assert.Equal(intMat & ":20@55", Scalar(strSql, "@t", intTask))
        Assert.Equal(intMat & ":10@40", Scalar(strSql, "@t", intStarted))
    End Sub

    <Fact>
    Public Sub ReEstimateCostTakesTheProjectsOwnMaterialRate()
        Dim intProj As Integer = NewProject(Unique("ReEstRate"))
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Lintel", 4, 10)
        Dim intMat As Integer = NewMaterial(Unique("Cement"), 40)
        ' Purchase_Control holds a project rate 42 and a price including tax 45 for the material.
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, @m, 3, 30); " &
              "INSERT INTO Purchase_Control (Projno, Material_No, Lib_No, Rate, Price_Including_Tax) VALUES (@p, @m, 1, 42, 45)", "@t", intTask, "@m", intMat, "@p", intProj)

        Dim objBrowser As Browser = OpenWithProject("Transactions/ReEstimate.aspx", intProj)
        objBrowser.PostBack(F & "rdolstReEstimateType$1", "", F & "rdolstReEstimateType", "2")
        objBrowser.Post(F & "imgbtnReEstimateCost", "Re-estimate cost", F & "ddlItems", intMat.ToString())
        Assert.Equal("Reestimation done successfully !", Text(objBrowser, "lblSuccessMessage"))
        ' Without the project-wise box the rate comes from the library price 40.
        Assert.Equal(40D, CDec(Scalar("SELECT Rate FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
        objBrowser.Post(F & "imgbtnReEstimateCost", "Re-estimate cost", F & "ddlItems", intMat.ToString(), F & "chkProjwiseMatRate", "on")
        ' With it ticked the rate becomes 45, the Price_Including_Tax, not the Rate 42.
        Assert.Equal(45D, CDec(Scalar("SELECT Rate FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
        ' All re-costs every item of the task (the project-wise rate stays ticked).
        Query("UPDATE Purchase_Control SET Price_Including_Tax = 48 WHERE Projno = @p", "@p", intProj)
        ' Back to the first re-estimate type; this post sends no ddlItems.
        objBrowser.PostBack(F & "rdolstReEstimateType$0", "", F & "rdolstReEstimateType", "1")
        objBrowser.Post(F & "imgbtnReEstimateCost", "Re-estimate cost")
        Assert.Equal(48D, CDec(Scalar("SELECT Rate FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
    End Sub

    ' ------------------------------------------------------------------ EstimateChangeBrowse

    <Fact>
    Public Sub EstimateChangeBrowseListsATasksChangesByTypeReasonAndDate()
        Dim intProj As Integer = NewProject(Unique("Changes"))
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Structure", 31)
        Dim intTask As Integer = NewTask(intProj, intGroup, ".1.1.", "Footing", 4, 10)
        Dim strMaterial As String = Unique("Sand")
        Dim intMat As Integer = NewMaterial(strMaterial, 40)
        ' Two edits of the material, item type 2, made with reasons 3 and 4 on different days.
        Query("INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Edit_Date) VALUES " &
              "(@t, 2, @m, 'I', 5, 40, 3, 'first cut', 'engineer', '2026-06-06'), (@t, 2, @m, 'U', 7, 40, 4, 'second cut', 'engineer', '2026-06-08')", "@t", intTask, "@m", intMat)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EstimateChangeBrowse.aspx", intProj)
        ' Selecting the group lists the changes of the task below it.
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure")
        ' txtFromRate is the from-date box despite its name; dates are typed day first; ddlReason
        ' "0" applies no reason filter, so both edits show.
        objBrowser.Post(F & "imgbtnRefresh", "Refresh", F & "txtFromRate", "01/06/2026", F & "txtToDate", "30/06/2026", F & "ddlType", "2", F & "ddlReason", "0")
        Assert.Contains(strMaterial, objBrowser.Body)
        Assert.Contains("first cut", objBrowser.Body)
        Assert.Contains("second cut", objBrowser.Body)
        Assert.Contains("06/06/2026", objBrowser.Body)

        ' A range ending before the second edit's day leaves only the first.
        objBrowser.Post(F & "imgbtnRefresh", "Refresh", F & "txtFromRate", "01/06/2026", F & "txtToDate", "07/06/2026", F & "ddlType", "2", F & "ddlReason", "0")
        Assert.Contains("first cut", objBrowser.Body)
        Assert.DoesNotContain("second cut", objBrowser.Body)
        ' Reason 4 keeps only the edit made with that reason.
        objBrowser.Post(F & "imgbtnRefresh", "Refresh", F & "txtFromRate", "01/06/2026", F & "txtToDate", "30/06/2026", F & "ddlType", "2", F & "ddlReason", "4")
        Assert.DoesNotContain("first cut", objBrowser.Body)
        Assert.Contains("second cut", objBrowser.Body)
    End Sub

    ' ------------------------------------------------------------------ TaskEstimateApproval and EstimateVersionBrowse_

    <Fact>
    Public Sub TaskEstimatesAreListedApprovedAndUnapprovedByThePageMethods()
        Dim intProj As Integer = NewProject(Unique("Approve"))
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Footing", 4, 10)
        ' Qty 2 at rate 40 gives an estimated cost of 80.
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, @m, 2, 40)", "@t", intTask, "@m", NewMaterial(Unique("Grit"), 40))

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/TaskEstimateApproval.aspx")
        ' The project appears as an option of the project list.
        Assert.Contains("value=""" & intProj & """", objBrowser.Body)
        Assert.Contains("PageMethods.ApproveUnapprove(", objBrowser.Body)
        ' The list comes from the page method as JSON; the regex accepts 80 with or without
        ' decimals.
        Dim strList As String = PostJson(objBrowser, "Transactions/TaskEstimateApproval.aspx/GetTaskEstimateApproval", "{""ProjNo"":" & intProj & ",""Treeid"":"""",""PageIndex"":0,""PageSize"":10}")
        Assert.Contains("Footing", strList)
        Assert.Matches("Estimated_Cost\W+80(\.0+)?[,}]", strList)

        ' {0} and {1} are filled with String.Replace, since String.Format would take the JSON's
        ' own braces as format items.
        Dim strCall As String = "{""AllTaskno"":""{0}"",""Projno"":" & intProj & ",""UserId"":7,""FileName"":""sign.pdf"",""Tokenid"":""5"",""TransactionId"":9,""EstimateLockStatus"":{1},""EstimateAppId"":3}"
        ' An empty task list is answered with a message, read through PageMethod to unescape it.
        Assert.Equal("Please select at least one task", PageMethod(objBrowser, "Transactions/TaskEstimateApproval.aspx/ApproveUnapprove", strCall.Replace("{0}", "").Replace("{1}", "1")))
        Assert.Contains("Success-1", PostJson(objBrowser, "Transactions/TaskEstimateApproval.aspx/ApproveUnapprove", strCall.Replace("{0}", intTask.ToString()).Replace("{1}", "1")))
        Assert.Equal(1, CInt(Scalar("SELECT Approve_Status FROM Task_Estimate_Approval WHERE Task_No = @t", "@t", intTask)))
        ' The caller's user id, file name, token, transaction and approval id are stored with the
        ' approval.
        Assert.Equal("7,sign.pdf,5,9,3", Scalar("SELECT CONCAT_WS(',', Approved_By, File_Name, Token_Id, Transaction_Id, Estimate_App_Id) FROM Task_Estimate_Approval WHERE Task_No = @t", "@t", intTask))
        ' Approving snapshots the task's cost into version 1: 2 × 40 = 80.
        Assert.Equal(80D, CDec(Scalar("SELECT vt.Estimated_Cost FROM Estimate_Version_Task vt JOIN Estimate_Version v ON v.Version_Id = vt.Version_Id WHERE v.Projno = @p AND v.Version_No = 1", "@p", intProj)))
        ' Lock status 0 unapproves the same task.
        Assert.Contains("Success-1", PostJson(objBrowser, "Transactions/TaskEstimateApproval.aspx/ApproveUnapprove", strCall.Replace("{0}", intTask.ToString()).Replace("{1}", "0")))
        Assert.Equal(0, CInt(Scalar("SELECT Approve_Status FROM Task_Estimate_Approval WHERE Task_No = @t", "@t", intTask)))
    End Sub

    <Fact>
    Public Sub EstimateVersionBrowseShowsEachVersionsCostsInColumns()
        Dim intProj As Integer = NewProject(Unique("Versions"))
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Structure", 31)
        Dim intTask As Integer = NewTask(intProj, intGroup, ".1.1.", "Footing", 4, 10)
        Dim strMaterial As String = Unique("Aggregate")
        Dim intMat As Integer = NewMaterial(strMaterial, 40)
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, @m, 2, 40)", "@t", intTask, "@m", intMat)
        ' Calls the approval procedure directly with the task list as text; quantity 2 is stored
        ' as version 1 at 80, and after the change quantity 3 as version 2 at 120.
        Query("CALL SP_Web_TaskEstimateApproval_ApproveUnapprove(@t, @p, 0, '', 0, 0, 'tester', 1, 0)", "@t", intTask.ToString(), "@p", intProj)
        Query("UPDATE Project_Task_Material SET Qty_Required = 3 WHERE Task_No = @t", "@t", intTask)
        Query("CALL SP_Web_TaskEstimateApproval_ApproveUnapprove(@t, @p, 0, '', 0, 0, 'tester', 1, 0)", "@t", intTask.ToString(), "@p", intProj)
        ' The current quantity 5 (5 × 40 = 200) is in no version, so 200.00 must not appear.
        Query("UPDATE Project_Task_Material SET Qty_Required = 5 WHERE Task_No = @t", "@t", intTask)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EstimateVersionBrowse_.aspx", intProj)
        ' With ddlLevel "3" the material rows appear alongside the group, as the asserts show.
        objBrowser.Post(F & "imgbtnRefresh", "Refresh", F & "ddlLevel", "3")
        Assert.Contains("Version 1 ", objBrowser.Body)
        Assert.Contains("Version 2 ", objBrowser.Body)
        ' The Structure row carries version 1's 80.00, then 0.00, then version 2's 120.00 a column
        ' further on.
        Assert.Matches("Structure</td><td[^>]*>[^<]*</td><td[^>]*>80\.00</td><td[^>]*>0\.00</td><td[^>]*>[^<]*</td><td[^>]*>120\.00</td>", objBrowser.Body)
        Assert.Matches(Regex.Escape("(M)" & strMaterial) & "[^<]*</td><td[^>]*>[^<]*</td><td[^>]*>120\.00</td>", objBrowser.Body)
        Assert.DoesNotContain(">200.00<", objBrowser.Body)

        ' The WBS page method takes parent 0 for the top level and returns Structure.
        Dim strWbs As String = PostJson(objBrowser, "Transactions/EstimateVersionBrowse_.aspx/GetProjectWBS", "{""ProjNo"":" & intProj & ",""Parent"":0}")
        Assert.Contains("Structure", strWbs)
    End Sub

    ' ------------------------------------------------------------------ TaskLock

    <Fact>
    Public Sub TaskLocksAreShownSavedLockedAllAndReset()
        Dim intProj As Integer = NewProject(Unique("Locks"))
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Structure", 31)
        Dim intTask As Integer = NewTask(intProj, intGroup, ".1.1.", "Footing", 4, 10)
        ' Joins the seven lock flags L0 to L6 into one string, e.g. boxes 1 and 3 give "0101000".
        Dim strLocks As String = "SELECT CONCAT(L0, L1, L2, L3, L4, L5, L6) FROM Task_Lock WHERE Task_No = @t"

        Dim objBrowser As Browser = OpenWithProject("Tools/TaskLock.aspx", intProj)
        ' Posting project 0 makes the button answer "Select project".
        objBrowser.Post(F & "imgbtnLockAll", "Lock all", F & "ddlProject", "0")
        Assert.Equal("Select project", Text(objBrowser, "lblMessage"))
        ' The project is chosen again after that refusal.
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProj.ToString())
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure")
        ' Saving on the group with boxes 1 and 3 sets L1 and L3 on the group and on its task.
        objBrowser.Post(F & "imgbtnSave", "Save", F & "chkTaskLock$1", "1", F & "chkTaskLock$3", "3")
        Assert.Equal("Records saved successfully", Text(objBrowser, "lblMessage"))
        Assert.Equal("0101000", Scalar(strLocks, "@t", intTask))
        Assert.Equal("0101000", Scalar(strLocks, "@t", intGroup))
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure")
        ' The saved lock is rendered checked when the group is reselected; the pattern accepts
        ' either attribute order.
        Assert.Matches("checked=""checked""[^>]*name=""ctl00\$contentMain\$chkTaskLock\$1""|name=""ctl00\$contentMain\$chkTaskLock\$1""[^>]*checked=""checked""", objBrowser.Body)

        ' Lock all sets every flag; Reset all then clears them.
        objBrowser.Post(F & "imgbtnLockAll", "Lock all")
        Assert.Equal("1111111", Scalar(strLocks, "@t", intTask))
        objBrowser.Post(F & "imgbtnResetLockAll", "Reset all")
        Assert.Equal("Reset Lock successfully", Text(objBrowser, "lblMessage"))
        Assert.Equal("0000000", Scalar(strLocks, "@t", intTask))
    End Sub

    ' ------------------------------------------------------------------ TaskStatus

    <Fact>
    Public Sub TaskStatusIsSetForCheckedTasksInTheTreeAndTheDateList()
        Dim intProj As Integer = NewProject(Unique("Status"))
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Earthwork", 31)
        Dim intFirst As Integer = NewTask(intProj, intGroup, ".1.1.", "Excavation", 4, 10)
        Dim intSecond As Integer = NewTask(intProj, 0, ".2.", "Backfill", 4, 10)

        Dim objBrowser As Browser = OpenWithProject("Transactions/TaskStatus.aspx", intProj)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Earthwork", "ec")
        ' With no task box ticked the save is refused.
        objBrowser.Post(F & "imgbtnSave", "Save", F & "rdolstTaskStatus", "4", F & "txtDate", "20/11/2026")
        Assert.Equal("Please select at least one task.", Text(objBrowser, "lblErrMessage"))
        ' Task checkboxes in the tree are named with "_cs_" and a path, and carry the task name as
        ' title.
        Dim strBox As String = Regex.Match(objBrowser.Body, "name=""([^""]*tvHighriseEngineering_cs_[\d_]+)"" type=""checkbox"" title=""Excavation").Groups(1).Value
        Assert.NotEqual("", strBox)
        objBrowser.Post(F & "imgbtnSave", "Save", F & "rdolstTaskStatus", "4", F & "txtDate", "20/11/2026", strBox, "on")
        Dim drTask As DataRow = Query("SELECT Status, ActualStart_Date FROM Project_Task WHERE Task_No = @t", "@t", intFirst).Rows(0)
        Assert.Equal(4, CInt(drTask("Status")))
        ' txtDate is read day first; status 4 fills ActualStart_Date.
        Assert.Equal(New DateTime(2026, 11, 20), CDate(drTask("ActualStart_Date")))
        ' The unticked Backfill keeps status 1.
        Assert.Equal(1, CInt(Scalar("SELECT Status FROM Project_Task WHERE Task_No = @t", "@t", intSecond)))

        ' Switches to the list view, where each row has a chkSelectTask box.
        objBrowser.PostBack(F & "rdolstViewBy$1", "", F & "rdolstViewBy", "1")
        ' Takes the name of the box in the row whose cell reads Backfill's task number; the
        ' tempered part keeps the match within one row's box.
        Dim strRow As String = Regex.Match(objBrowser.Body, "name=""([^""]*chkSelectTask)""(?:(?!chkSelectTask).)*?>" & intSecond & "<", RegexOptions.Singleline).Groups(1).Value
        Assert.NotEqual("", strRow)
        objBrowser.Post(F & "imgbtnSave", "Save", F & "rdolstTaskStatus", "5", F & "txtDate", "25/11/2026", strRow, "on")
        drTask = Query("SELECT Status, Completion_Date FROM Project_Task WHERE Task_No = @t", "@t", intSecond).Rows(0)
        Assert.Equal(5, CInt(drTask("Status")))
        ' Status 5 fills Completion_Date.
        Assert.Equal(New DateTime(2026, 11, 25), CDate(drTask("Completion_Date")))
    End Sub

    ' ------------------------------------------------------------------ ProjectSchedule

    <Fact>
    Public Sub ProjectScheduleShowsEachTasksDependencies()
        Dim intProj As Integer = NewProject(Unique("Schedule"))
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Substructure", 31)
        Dim intFirst As Integer = NewTask(intProj, intGroup, ".1.1.", "Excavation", 4, 10)
        Dim intSecond As Integer = NewTask(intProj, intGroup, ".1.2.", "PCC", 4, 10)
        ' PCC is made to depend on Excavation.
        Query("INSERT INTO Task_Dependency (Task_No, Dependancy) VALUES (@s, @f)", "@s", intSecond, "@f", intFirst)

        Dim objBrowser As Browser = OpenWithProject("Transactions/ProjectSchedule.aspx", intProj)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Substructure", "ec")
        ' The node text carries the volume, hence "PCC - 10"; opening it lists its dependencies.
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "PCC - 10", "ec")
        Assert.Contains(">Excavation<", objBrowser.Body)
    End Sub
End Class
