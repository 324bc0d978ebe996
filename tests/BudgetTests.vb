Imports System.Collections.Generic
Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' Through the running site: budgetentry, BudgetFormTreeControl, BudgetTransactionBrowse,
''' SetBudgetLock, categorybudgetdemo (and HRMaster's module buttons), PurchaseControl, WBS_Budget,
''' each test on a project of its own.
''' </summary>
Public Class BudgetTests
    ''' <summary>
    ''' Prefix of control names inside the master page's content placeholder. Posted names use "$",
    ''' while Text and ClickNode look up client ids written with "_".
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"

    ''' <summary>A project (budget lock intLock) with group Structure and task Footing (volume 10, one material 2 x 40); returns {project, group, task}.</summary>
    Private Shared Function NewBudgetProject(ByVal strName As String, Optional ByVal intLock As Integer = 4) As Integer()
        ' Tree_Id values are built as "<project>.1." and "<project>.1.1.", so the task's path
        ' starts with the group's. The group's Parent 0 makes it the top row that GetAllData
        ' returns for Parent 0. The material line gives 2 × 40 = 80, the estimate the tests assert
        ' as 80.00. Lock 0 is passed where budgetentry or BudgetTransactionBrowse must leave a
        ' project out, and where a page is expected to work without the lock.
        Dim intProj As Integer = NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID, Use_BudgetLock) VALUES (@n, 1, 1, @l)", "@n", strName, "@l", intLock)
        Dim intGroup As Integer = NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, 0, CONCAT(@p, '.1.'), 'Structure', 31)", "@p", intProj)
        Dim intTask As Integer = NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, VolOfWork) VALUES (@p, @g, CONCAT(@p, '.1.1.'), 'Footing', 4, 10)",
                                       "@p", intProj, "@g", intGroup)
        Query("INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (@t, 10, 2, 40)", "@t", intTask)
        Return {intProj, intGroup, intTask}
    End Function

    Private Shared Function NewTrans(ByVal intTask As Integer, ByVal intType As Integer, ByVal decAmount As Decimal, ByVal intStatus As Integer) As Integer
        Return NewId("INSERT INTO WBS_Budget_Trans (Task_No, Trans_Type, Trans_Amt, Status, Ref_Type, User_Name) VALUES (@t, @y, @a, @s, @y, 'engineer')",
                     "@t", intTask, "@y", intType, "@a", decAmount, "@s", intStatus)
    End Function

    ''' <summary>
    ''' Reads an element's text up to its first tag, looked up by client id and HTML-decoded; the
    ''' result is "" when the element is absent or empty.
    ''' </summary>
    Private Shared Function Text(ByVal objBrowser As Browser, ByVal strId As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Finds the anchor whose id is the tree's client id plus "_&lt;digits and underscores&gt;_txt"
    ''' and whose text contains strText, HTML-encoded as the page shows it. The tempered part stops
    ''' at &lt;/a&gt; or the next "_txt", so a match cannot run into a later node. The captured
    ''' digits go back as "action|digits" in a postback on the tree.
    ''' </summary>
    Private Shared Sub ClickNode(ByVal objBrowser As Browser, ByVal strTree As String, ByVal strText As String, Optional ByVal strAction As String = "sel")
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strTree.Replace("$", "_") & "_([\d_]+)_txt""[^>]*>(?:(?!</a>|_txt"").)*?" & Regex.Escape(HttpUtility.HtmlEncode(strText)))
        Assert.True(objMatch.Success, "no tree node " & strText)
        objBrowser.PostBack(F & strTree, strAction & "|" & objMatch.Groups(1).Value)
    End Sub

    ' ------------------------------------------------------------------ budgetentry

    <Fact>
    Public Sub BudgetEntrySavesApprovesAndBalancesABudgetOfATask()
        ' Two projects: one with the default lock 4 that budgetentry must list, and one with lock
        ' 0 that it must not.
        Dim arrIds As Integer() = NewBudgetProject(Unique("Budget"))
        Dim strOther As String = Unique("No budget")
        NewBudgetProject(strOther, 0)
        Const P As String = "Transactions/budgetentry.aspx/"

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/budgetentry.aspx")
        Assert.Contains("value=""" & arrIds(0) & """", objBrowser.Body)
        Assert.DoesNotContain(">" & strOther & "<", objBrowser.Body)
        ' Parent 0 returns the top group. Parent set to the group id returns its task, whose
        ' estimate 80.00 is 2 × 40 from NewBudgetProject.
        Assert.Contains("""Task_Name"":""Structure""", (PageMethod(objBrowser, P & "GetAllData", "{""ProjNo"":" & arrIds(0) & ",""Parent"":0,""identification"":0}")))
        Assert.Contains("""Est_Amount"":""80.00""", (PageMethod(objBrowser, P & "GetAllData", "{""ProjNo"":" & arrIds(0) & ",""Parent"":" & arrIds(1) & ",""identification"":0}")))

        ' {0} is filled with String.Replace rather than String.Format, because the JSON's own
        ' braces would break Format.
        Dim strSave As String = "{""TaskNo"":" & arrIds(2) & ",""BudgAmount"":{0},""ProjectId"":""" & arrIds(0) & """,""Remark"":""first cut"",""Trans_Type"":""1"",""ValidTill_Date"":""N/A"",""Ref_Type"":1}"
        Assert.Equal("Budget amount must be greater than zero", PageMethod(objBrowser, P & "SaveBudgetData", strSave.Replace("{0}", "0")))
        Dim strResult As String = (PageMethod(objBrowser, P & "SaveBudgetData", strSave.Replace("{0}", "500")))
        ' The second dash-separated part is the new transaction's id, read below. The last two
        ' parts are 1-1 for this budget save and 2-1 for the release saves further on.
        Assert.Matches("^Success-\d+-1-1$", strResult)
        Dim intTrans As Integer = CInt(strResult.Split("-"c)(1))
        ' A freshly saved budget is pending until it is approved.
        Assert.Contains("Pending", PageMethod(objBrowser, P & "GetWBSTransaction", "{""TaskNo"":" & arrIds(2) & ",""Trans_Type"":1}"))

        Assert.Equal("true", PageMethod(objBrowser, P & "ApproveWbsTransactionValidate", "{""ProjectId"":""" & arrIds(0) & """}"))
        Assert.Contains("Success", (PageMethod(objBrowser, P & "ApproveWbsTransaction", "{""TransId"":""" & intTrans & """,""ProjectId"":""" & arrIds(0) & """}")))
        ' Approval sets Status 2, records the session's user as approver and keeps the remark
        ' given at save.
        Dim drTrans As DataRow = Query("SELECT Status, Approved_By, Remark FROM WBS_Budget_Trans WHERE WBTrans_Id = @i", "@i", intTrans).Rows(0)
        Assert.Equal(2, CInt(drTrans("Status")))
        Assert.Equal("engineer", drTrans("Approved_By"))
        Assert.Equal("first cut", drTrans("Remark"))
        ' Asked for the group, not the task: the task's 500 counts in the group's figures, and
        ' with nothing released the balance still to release is the whole 500.
        Dim strBalance As String = PageMethod(objBrowser, P & "GetWBSBudgetDetails", "{""WB_Id"":" & arrIds(1) & "}")
        Assert.Contains("""Approved_Budget"":500", strBalance)
        Assert.Contains("""Balance_to_Release_Budget"":500", strBalance)
    End Sub

    <Fact>
    Public Sub BudgetIsNeitherSavedNorApprovedWithoutTheProcessRight()
        Dim arrIds As Integer() = NewBudgetProject(Unique("No right"))
        Const P As String = "Transactions/budgetentry.aspx/"
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/budgetentry.aspx")
        ' The denying rights are inserted after the page has loaded, so the refusals below show
        ' that rights are checked on each page-method call. Ref_Id limits them to this project.
        Query("INSERT INTO Role_Process_Right (Role_Id, Process_Id, Action_Id, Ref_Id, Has_Right) VALUES (@r, 14, 140, @p, 0), (@r, 14, 175, @p, 0)", "@r", RoleId, "@p", arrIds(0))
        ' The role is shared with every other test, so the rows are removed in Finally even when
        ' an assertion fails.
        Try
            Assert.Equal("You Don't have rights to Save Budget,Please Contact Adminiistrator !!", PageMethod(objBrowser, P & "SaveBudgetData",
                "{""TaskNo"":" & arrIds(2) & ",""BudgAmount"":100,""ProjectId"":""" & arrIds(0) & """,""Remark"":""N/A"",""Trans_Type"":""1"",""ValidTill_Date"":""N/A"",""Ref_Type"":1}"))
            ' Both pages' validation methods answer "False", capitalised, here, while a permitted
            ' call answers "true".
            Assert.Equal("False", PageMethod(objBrowser, P & "ApproveWbsTransactionValidate", "{""ProjectId"":""" & arrIds(0) & """}"))
            Assert.Equal("False", PageMethod(objBrowser, "Transactions/BudgetTransactionBrowse.aspx/ApproveWbsTransactionValidate", "{""ProjectId"":""" & arrIds(0) & """}"))
        Finally
            Query("DELETE FROM Role_Process_Right WHERE Role_Id = @r AND Process_Id = 14 AND Ref_Id = @p", "@r", RoleId, "@p", arrIds(0))
        End Try
        ' Checked after cleanup: the refused save must have left no transaction on the task.
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM WBS_Budget_Trans WHERE Task_No = @t", "@t", arrIds(2))))
    End Sub

    <Fact>
    Public Sub ReleasesStayWithinTheApprovedBudgetAndApprovedTransactionsAreNotDeleted()
        ' An approved budget of 500 on the task, against which the releases below are measured.
        Dim arrIds As Integer() = NewBudgetProject(Unique("Release"))
        Dim intBudget As Integer = NewTrans(arrIds(2), 1, 500, 2)
        Const P As String = "Transactions/budgetentry.aspx/"
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/budgetentry.aspx")
        Dim strRelease As String = "{""TaskNo"":" & arrIds(2) & ",""BudgAmount"":{0},""ProjectId"":""" & arrIds(0) & """,""Remark"":""cement"",""Trans_Type"":""2"",""ValidTill_Date"":""31/12/2026"",""Ref_Type"":3}"
        ' 600 is more than the 500 approved and is refused. 200 fits and leaves 300 unreleased, so
        ' 301 is refused by one.
        Assert.StartsWith("Release amount exceeds the approved budget not yet released", PageMethod(objBrowser, P & "SaveBudgetData", strRelease.Replace("{0}", "600")))
        Dim strResult As String = (PageMethod(objBrowser, P & "SaveBudgetData", strRelease.Replace("{0}", "200")))
        Assert.Matches("^Success-\d+-2-1$", strResult)
        Dim intRelease As Integer = CInt(strResult.Split("-"c)(1))
        ' The day-first ValidTill_Date string is stored as that same day.
        Assert.Equal(New DateTime(2026, 12, 31), CDate(Scalar("SELECT ValidTill_Date FROM WBS_Budget_Trans WHERE WBTrans_Id = @i", "@i", intRelease)))
        Assert.StartsWith("Release amount exceeds the approved budget not yet released", PageMethod(objBrowser, P & "SaveBudgetData", strRelease.Replace("{0}", "301")))

        ' Deleting the approved budget is refused with a JSON error. The pending release can be
        ' deleted, which leaves only the type 1 row, so GROUP_CONCAT gives "1".
        Assert.Equal("{""Result"":""Error"",""ErrorDesc"":""An approved budget transaction cannot be deleted""}",
                     PageMethod(objBrowser, P & "DeleteWbsTransaction", "{""TransId"":""" & intBudget & """,""ProjectId"":""" & arrIds(0) & """}"))
        Assert.Contains("Success", (PageMethod(objBrowser, P & "DeleteWbsTransaction", "{""TransId"":""" & intRelease & """,""ProjectId"":""" & arrIds(0) & """}")))
        Assert.Equal("1", Scalar("SELECT GROUP_CONCAT(Trans_Type) FROM WBS_Budget_Trans WHERE Task_No = @t", "@t", arrIds(2)).ToString())
    End Sub

    ' ------------------------------------------------------------------ BudgetFormTreeControl

    <Fact>
    Public Sub BudgetFormTreeControlShowsTheTreeSavesAndApprovesAReleaseAndItsHistory()
        ' Lock 0 here, and this page still lists the project. The approved 1000 on the task shows
        ' as the group's Budget_Approved at Parent 0.
        Dim arrIds As Integer() = NewBudgetProject(Unique("Tree budget"), 0)
        NewTrans(arrIds(2), 1, 1000, 2)
        Const P As String = "Transactions/BudgetFormTreeControl.aspx/"
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/BudgetFormTreeControl.aspx")
        Assert.Contains("value=""" & arrIds(0) & """", objBrowser.Body)
        Assert.Contains("""Budget_Approved"":1000.00", (PageMethod(objBrowser, P & "GetAllData", "{""ProjNo"":" & arrIds(0) & ",""Parent"":0}")))

        Assert.Equal("Budget amount must be greater than zero", PageMethod(objBrowser, P & "SaveBudgetData", "{""TaskNo"":" & arrIds(2) & ",""BudgAmount"":0,""ProjectId"":""" & arrIds(0) &
                                                   """,""Remark"":""N/A"",""Trans_Type"":""1"",""ValidTill_Date"":""N/A"",""Ref_Type"":1}"))
        ' A release with an empty ValidTill_Date is accepted.
        Dim strResult As String = (PageMethod(objBrowser, P & "SaveBudgetData", "{""TaskNo"":" & arrIds(2) & ",""BudgAmount"":250,""ProjectId"":""" & arrIds(0) &
                                                   """,""Remark"":""steel"",""Trans_Type"":""2"",""ValidTill_Date"":"""",""Ref_Type"":3}"))
        Assert.Matches("^Success-\d+-2-1$", strResult)
        ' History is asked for by the group id and still shows the task's release of 250.
        Assert.Contains("""Trans_Amt"":250.00", (PageMethod(objBrowser, P & "LoadAllocateHistory", "{""taskno"":" & arrIds(1) & ",""transtype"":2}")))
        Assert.Contains("Success", (PageMethod(objBrowser, P & "ApproveWbsTransaction", "{""TransId"":""" & strResult.Split("-"c)(1) & """,""ProjectId"":""" & arrIds(0) & """}")))
        ' After approval, the task's close details give 250 as its last release, and its details
        ' give 250 as approved release.
        Dim strClose As String = PageMethod(objBrowser, P & "GetCloseWBSBudgetDetails", "{""WB_Id"":" & arrIds(2) & "}")
        Assert.Contains("""Last_ReleaseBudget"":250", strClose)
        Assert.Contains("""Release_Approved_Budget"":250", PageMethod(objBrowser, P & "GetWBSBudgetDetails", "{""WB_Id"":" & arrIds(2) & "}"))
    End Sub

    ' ------------------------------------------------------------------ BudgetTransactionBrowse

    <Fact>
    Public Sub BudgetTransactionBrowseFiltersAndApprovesSelectedTransactions()
        ' The unlocked project must be missing from getProjectListByName. The task gets an
        ' approved budget of 700 and a pending release of 300.
        Dim arrIds As Integer() = NewBudgetProject(Unique("Browse"))
        Dim intOther As Integer = NewBudgetProject(Unique("Browse unlocked"), 0)(0)
        Dim intApproved As Integer = NewTrans(arrIds(2), 1, 700, 2)
        Dim intPending As Integer = NewTrans(arrIds(2), 2, 300, 1)
        Const P As String = "Transactions/BudgetTransactionBrowse.aspx/"

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/BudgetTransactionBrowse.aspx")
        ' FormFields skips image buttons, so the click is imitated with name.x and name.y; an
        ' empty hdProjectId makes the page ask for a project.
        objBrowser.Post(F & "imgbtnWBSFilter.x", "1", F & "imgbtnWBSFilter.y", "1", F & "hdProjectId", "")
        Assert.Equal("Please select project", Text(objBrowser, "lblErrorMsg"))
        objBrowser.Post(F & "imgbtnWBSFilter.x", "1", F & "imgbtnWBSFilter.y", "1", F & "hdProjectId", arrIds(0).ToString())
        Assert.Contains("Structure", objBrowser.Body)

        Dim strProjects As String = (PageMethod(objBrowser, P & "getProjectListByName", "{}"))
        Assert.Contains("""ProjNo"":" & arrIds(0) & ",", strProjects)
        Assert.DoesNotContain("""ProjNo"":" & intOther & ",", strProjects)
        Assert.Contains("Work order", (PageMethod(objBrowser, P & "GetReftypeMaster", "{""Type"":2}")))
        ' Both dates are today, so the rows inserted by this run are expected to fall in range.
        ' Status is filled in below: "1" for pending only, "0" for all.
        Dim strFilter As String = "{""objTranBrowseData"":{""ProjectNo"":" & arrIds(0) & ",""TreeNo"":""" & arrIds(0) & ".1."",""TransactionType"":""0"",""ConsumptionType"":""0"",""Status"":""{0}"",""FromDate"":""" &
                                  DateTime.Today.ToString("yyyy-MM-dd") & """,""ToDate"":""" & DateTime.Today.ToString("yyyy-MM-dd") & """,""PageIndex"":0,""PageSize"":""10""}}"
        ' The pending filter returns only the release, with TotalRecords 1, while "0" counts both
        ' rows. The comma after each id keeps an id such as 12 from matching 123.
        Dim strPending As String = (PageMethod(objBrowser, P & "GetTranscationBrowseData", strFilter.Replace("{0}", "1")))
        Assert.Contains("""transid"":" & intPending & ",", strPending)
        Assert.DoesNotContain("""transid"":" & intApproved & ",", strPending)
        Assert.Contains("""TotalRecords"":1", strPending)
        Assert.Contains("""TotalRecords"":2", (PageMethod(objBrowser, P & "GetTranscationBrowseData", strFilter.Replace("{0}", "0"))))

        Assert.Equal("true", PageMethod(objBrowser, P & "ApproveWbsTransactionValidate", "{""ProjectId"":""" & arrIds(0) & """}"))
        ' This page's approve method takes a list of transaction ids, and the release's Status
        ' goes from 1 to 2.
        Assert.Contains("Success", (PageMethod(objBrowser, P & "ApproveWbsTransaction", "{""obj"":{""lstBudgetTransaction"":[{""transid"":""" & intPending & """}]}}")))
        Assert.Equal(2, CInt(Scalar("SELECT Status FROM WBS_Budget_Trans WHERE WBTrans_Id = @i", "@i", intPending)))
    End Sub

    ' ------------------------------------------------------------------ SetBudgetLock

    <Fact>
    Public Sub SetBudgetLockListsProjectsPagedAndSwitchesTheLock()
        ' Both project names share the unique prefix, so the name filter finds exactly these two.
        Dim strName As String = Unique("Lock")
        Dim intFirst As Integer = NewBudgetProject(strName & " A", 0)(0)
        Dim intSecond As Integer = NewBudgetProject(strName & " B", 0)(0)
        Const P As String = "Transactions/SetBudgetLock.aspx/"

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/SetBudgetLock.aspx")
        ' The page's hidden GUID is 1, the GUID NewBudgetProject gives every project.
        Assert.Matches("name=""ctl00\$contentMain\$hdnGUID""[^>]*value=""1""", objBrowser.Body)
        ' Page index 1 with page size 1 holds intSecond and not intFirst, while TotalRecords still
        ' counts both matches.
        Dim strPage As String = (PageMethod(objBrowser, P & "GetProjectList", "{""RoleId"":"""",""intCurrentPageIndex"":1,""intPageSize"":1,""ProjNM"":""" & strName & """,""Guid"":1}"))
        Assert.Contains("""ProjNo"":" & intSecond & ",", strPage)
        Assert.DoesNotContain("""ProjNo"":" & intFirst & ",", strPage)
        Assert.Contains("""TotalRecords"":2", strPage)

        ' A GUID matching the project's changes the lock. With GUID 2 the update is refused with
        ' "Not Updated.", and the stored lock stays 4.
        Assert.Contains("Success", (PageMethod(objBrowser, P & "UpdateStatusdest", "{""ProjectId"":""" & intFirst & """,""UseBudgetLock"":""4"",""GUID"":""1""}")))
        Assert.Equal(4, CInt(Scalar("SELECT Use_BudgetLock FROM Project_Master WHERE Projno = @p", "@p", intFirst)))
        Assert.Contains("Not Updated.", (PageMethod(objBrowser, P & "UpdateStatusdest", "{""ProjectId"":""" & intFirst & """,""UseBudgetLock"":""0"",""GUID"":""2""}")))
        Assert.Equal(4, CInt(Scalar("SELECT Use_BudgetLock FROM Project_Master WHERE Projno = @p", "@p", intFirst)))
    End Sub

    ' ------------------------------------------------------------------ categorybudgetdemo and HRMaster

    <Fact>
    Public Sub CategoryBudgetDemoGivesTheTaskBudgetColumnsAndRows()
        ' An approved budget of 900 (type 1) and an approved release of 400 (type 2) give the
        ' expected balance 900 − 400 = 500.
        Dim arrIds As Integer() = NewBudgetProject(Unique("Category budget"))
        NewTrans(arrIds(2), 1, 900, 2)
        NewTrans(arrIds(2), 2, 400, 2)
        Const P As String = "Master%20Library/categorybudgetdemo.aspx/"
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/categorybudgetdemo.aspx")
        Assert.Contains("value=""" & arrIds(0) & """", objBrowser.Body)
        Assert.Contains("imgbtnEngineering", objBrowser.Body)
        ' With task 0, GetAllCol gives the column list, which must include Task_Status_Id.
        Assert.Contains("""Name"":""Task_Status_Id""", PageMethod(objBrowser, P & "GetAllCol", "{""intProject"":" & arrIds(0) & ",""intTaskNo"":0}"))
        ' The rows under the group hold Footing, marked as a Task node.
        Dim strRows As String = PageMethod(objBrowser, P & "GetAllData", "{""intProject"":" & arrIds(0) & ",""intTaskNo"":" & arrIds(1) & "}")
        Assert.Contains("""Task_Name"":""Footing""", strRows)
        Assert.Contains("""Budget_Approved"":""900.00"",""Budget_Allocated"":""400.00"",""Budget_Balance"":""500.00""", strRows)
        Assert.Contains("""NodeType"":""Task""", strRows)
    End Sub

    <Fact>
    Public Sub HRMasterModuleButtonsLeadToTheirSettingsUrls()
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/categorybudgetdemo.aspx")
        objBrowser.Post("ctl00$imgbtnEngineering.x", "1", "ctl00$imgbtnEngineering.y", "1")
        ' The engineering button passes the session's user in the query string.
        Assert.Equal("http://127.0.0.1:8080/highrise/Master%20Library/Home.aspx?UserName=engineer", New Uri(objBrowser.Redirects(0)).AbsoluteUri)
        objBrowser.Open("Master%20Library/categorybudgetdemo.aspx")
        objBrowser.Post("ctl00$imgbtnHR.x", "1", "ctl00$imgbtnHR.y", "1")
        Assert.Equal("http://127.0.0.1:8080/highrise/underconstration.aspx", New Uri(objBrowser.Redirects(0)).AbsoluteUri)
    End Sub

    ' ------------------------------------------------------------------ PurchaseControl

    <Fact>
    Public Sub PurchaseControlSavesProjectRatesOfAMaterialGroupAndALabour()
        ' A library of its own: group Binders with Cement (basic 300, price 354) and Lime (basic
        ' 100, price 105), and labour Mason at 800. The project uses that library.
        Dim intLib As Integer = NewId("INSERT INTO Library_Master (Lib_Name, GUID) VALUES (@n, 1)", "@n", Unique("Purchase lib"))
        Dim intGroup As Integer = NewId("INSERT INTO Material_Library (Lib_No, Material_Name, Lib_childpresent, Tree_Id) VALUES (@l, 'Binders', 1, CONCAT(@l, '.1.'))", "@l", intLib)
        Dim intCement As Integer = NewId("INSERT INTO Material_Library (Lib_No, Material_Name, Parent_No, Tree_Id, Price_Basic, Price) VALUES (@l, 'Cement', @g, CONCAT(@l, '.1.1.'), 300, 354)", "@l", intLib, "@g", intGroup)
        Dim intLime As Integer = NewId("INSERT INTO Material_Library (Lib_No, Material_Name, Parent_No, Tree_Id, Price_Basic, Price) VALUES (@l, 'Lime', @g, CONCAT(@l, '.1.2.'), 100, 105)", "@l", intLib, "@g", intGroup)
        Dim intMason As Integer = NewId("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Tree_Id, LabourRate_Basic, Labour_Rate) VALUES (@l, 'Mason', CONCAT(@l, '.2.'), 800, 800)", "@l", intLib)
        Dim intProj As Integer = NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, @l, 1)", "@n", Unique("Purchase"), "@l", intLib)

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/PurchaseControl.aspx")
        ' The library is chosen through a postback from the drop-down, with its new value posted
        ' alongside.
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", intLib.ToString())
        ' Opening Binders fills the grid with one rate row per material, two here.
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Binders")
        Assert.Contains("value=""" & intProj & """", objBrowser.Body)
        Assert.Contains(">Cement<", objBrowser.Body)
        Assert.Contains(">Lime<", objBrowser.Body)
        ' The captured prefix of each row's txtRate name addresses that row's other fields.
        Dim arrRows As MatchCollection = Regex.Matches(objBrowser.Body, "name=""(ctl00\$contentMain\$gvPurchaseControl\$ctl\d+\$)txtRate""")
        Assert.Equal(2, arrRows.Count)
        ' Cement gets rate 310, tax scheme 4, tax 55.8 and price with tax 310 + 55.8 = 365.8,
        ' while Lime's rate is posted empty.
        objBrowser.Post(F & "imgbtnSave", "Save", arrRows(0).Groups(1).Value & "txtRate", "310", arrRows(0).Groups(1).Value & "ddlTaxScheme", "4",
                        arrRows(0).Groups(1).Value & "hdfTaxAmount", "55.8", arrRows(0).Groups(1).Value & "hdfPriceIncludingtax", "365.8", arrRows(1).Groups(1).Value & "txtRate", "")
        Assert.Equal("Record(s) saved successfully!", Text(objBrowser, "lblMessage"))
        Dim strSql As String = "SELECT CONCAT(Rate, '/', Tax_Scheme_Id, '/', Tax_Amount, '/', Price_Including_Tax) FROM Purchase_Control WHERE Projno = @p AND Material_No = @m"
        Assert.Equal("310.00/4/55.80/365.80", Scalar(strSql, "@p", intProj, "@m", intCement))
        ' Lime's empty rate is stored as 0.00, with scheme 0 and tax 0.00. Its price with tax is
        ' 105.00, the same as its library Price.
        Assert.Equal("0.00/0/0.00/105.00", Scalar(strSql, "@p", intProj, "@m", intLime))

        ' The radio item's postback target is its UniqueID ending in "$1", the index of the item
        ' chosen. This switches the tree to labour, where Mason is found.
        objBrowser.PostBack(F & "rbtnLibrary$1", "", F & "rbtnLibrary", "1")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Mason")
        Dim strRow As String = Regex.Match(objBrowser.Body, "name=""(ctl00\$contentMain\$gvPurchaseControl\$ctl\d+\$)txtRate""").Groups(1).Value
        ' Labour rates are stored in Labour_Control, not Purchase_Control.
        objBrowser.Post(F & "imgbtnSave", "Save", strRow & "txtRate", "850", strRow & "ddlTaxScheme", "1")
        Assert.Equal("850.00/1", Scalar("SELECT CONCAT(Rate, '/', Tax_Scheme_Id) FROM Labour_Control WHERE Projno = @p AND Labour_No = @l", "@p", intProj, "@l", intMason))
    End Sub

    ' ------------------------------------------------------------------ WBS_Budget

    <Fact>
    Public Sub WbsBudgetSavesAReportTemplateAndReportsItsColumns()
        ' An approved budget of 600 on the task, for the report's Approved Budget column.
        Dim arrIds As Integer() = NewBudgetProject(Unique("WBS budget"))
        NewTrans(arrIds(2), 1, 600, 2)
        Dim strTemplate As String = Unique("Budget view")

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/WBS_Budget.aspx")
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", arrIds(0).ToString())
        ' hdLibNo 1 is the Lib_No that NewBudgetProject gives the project.
        Assert.Matches("name=""ctl00\$contentMain\$hdLibNo""[^>]*value=""1""", objBrowser.Body)
        Assert.Contains("Budget for", objBrowser.Body)
        objBrowser.PostBack(F & "drpTemplate", "", F & "drpTemplate", "Add New Template")
        objBrowser.PostBack(F & "lnkUpdateTemplate", "")
        Assert.Contains("Add New Template", Text(objBrowser, "lblHeader"))
        ' Checkbox name of DataList item n, written as "ctl0n"; the format holds for items 0 to 9
        ' only.
        Dim strBox As String = "ctl00$contentMain$dlTemplates$ctl0{0}$chkSelected"
        ' A name of one space is refused just like an empty one.
        objBrowser.PostBack(F & "lnkSaveTemplate", "", F & "txtTemplate", " ")
        Assert.Equal("Please enter Template Name", Text(objBrowser, "lblMsg"))
        ' Items 0 and 2 checked are saved as Field_Id 1 and 3, each item n mapping to field n + 1.
        ' The new template is then selected in the drop-down.
        objBrowser.PostBack(F & "lnkSaveTemplate", "", F & "txtTemplate", strTemplate, String.Format(strBox, 0), "on", String.Format(strBox, 2), "on")
        Dim intReport As Integer = CInt(Scalar("SELECT Report_Id FROM WBS_Report WHERE Report_Title = @t", "@t", strTemplate))
        Assert.Equal("1,3", Scalar("SELECT GROUP_CONCAT(Field_Id ORDER BY Field_Id) FROM WBS_Report_Field WHERE Report_Id = @r", "@r", intReport))
        Assert.Matches("<option selected=""selected"" value=""" & intReport & """", objBrowser.Body)

        ' This GetAllData takes day-first dates, unlike BudgetTransactionBrowse's year-first ones.
        ' With this template the row carries Estimated Amount 80.00 and Approved Budget 600.00,
        ' and no Released Budget, since that field was not chosen.
        Dim strReport As String = (PageMethod(objBrowser, "Transactions/WBS_Budget.aspx/GetAllData", "{""ProjNo"":" & arrIds(0) & ",""Parent"":0,""Type"":0,""Level"":2,""FromDate"":""" &
                                                   DateTime.Today.ToString("dd/MM/yyyy") & """,""ToDate"":""" & DateTime.Today.ToString("dd/MM/yyyy") & """,""UserNm"":""engineer"",""HostNm"":""tests"",""SelectType"":0,""Report_id"":" & intReport & "}"))
        Assert.Contains("""Task_Name"":""Footing"",""Tree_id"":""" & arrIds(0) & ".1.1."",""Task_type"":""4"",""Estimated Amount"":""80.00"",""Approved Budget"":""600.00""", strReport)
        Assert.DoesNotContain("Released Budget", strReport)

        ' Only item 3 is posted, yet fields 1 and 3 stay: boxes 0 and 2 come back rendered
        ' checked, and FormFields sends them again, so the saved set becomes 1, 3, 4.
        objBrowser.PostBack(F & "lnkUpdateTemplate", "")
        Assert.Equal("Modify Template", Text(objBrowser, "lblHeader"))
        objBrowser.PostBack(F & "lnkSaveTemplate", "", String.Format(strBox, 3), "on")
        Assert.Equal("Report template saved successfully", Text(objBrowser, "lblMsg"))
        Assert.Equal("1,3,4", Scalar("SELECT GROUP_CONCAT(Field_Id ORDER BY Field_Id) FROM WBS_Report_Field WHERE Report_Id = @r", "@r", intReport).ToString())
    End Sub
End Class
