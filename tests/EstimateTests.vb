Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' Issue 13 through the running site: 004 EditEstimate, 014 ReEstimate, 007 EstimateChangeBrowse, 037 EstimateVersionBrowse_,
''' 029 TaskEstimateApproval, 072 TaskLock, 073 TaskStatus, 013 ProjectSchedule, each test on a project of its own in library 1.
''' </summary>
Public Class EstimateTests
    Private Const F As String = "ctl00$contentMain$"
    Private Const TaskTree As String = "ctl00$contentMain$tvw$tvHighriseEngineering"

    Private Shared Function Unique(ByVal strName As String) As String
        Return strName & " " & (DateTime.Now.Ticks Mod 100000000).ToString()
    End Function

    Private Shared Function NewId(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As Integer
        Return CInt(Query(strSql & "; SELECT LAST_INSERT_ID()", arrParameters).Rows(0)(0))
    End Function

    Private Shared Function NewProject(ByVal strName As String) As Integer
        Return NewId("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1)", "@n", strName)
    End Function

    Private Shared Function NewTask(ByVal intProjNo As Integer, ByVal intParent As Integer, ByVal strTree As String, ByVal strName As String, ByVal intType As Integer,
                                    Optional ByVal decVol As Decimal = 0, Optional ByVal intLibTask As Integer = 0) As Integer
        Return NewId("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type, VolOfWork, Lib_Task_No) VALUES (@p, @g, CONCAT(@p, @t), @n, @y, @v, @l)",
                     "@p", intProjNo, "@g", intParent, "@t", strTree, "@n", strName, "@y", intType, "@v", decVol, "@l", intLibTask)
    End Function

    Private Shared Function NewMaterial(ByVal strName As String, ByVal decPrice As Decimal) As Integer
        Return NewId("INSERT INTO Material_Library (Lib_No, Material_Name, Price, Tree_Id) VALUES (1, @n, @r, CONCAT('1.t', UUID_SHORT(), '.'))", "@n", strName, "@r", decPrice)
    End Function

    Private Shared Function Scalar(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As Object
        Dim dt As DataTable = Query(strSql, arrParameters)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function

    Private Shared Function Text(ByVal objBrowser As Browser, ByVal strId As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Private Shared Function OpenWithProject(ByVal strPage As String, ByVal intProjNo As Integer) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(strPage)
        Assert.Equal(200, objBrowser.Status)
        objBrowser.PostBack(F & "ddlProject", "", F & "ddlProject", intProjNo.ToString())
        Return objBrowser
    End Function

    ''' <summary>Posts back the tree strTree (e.g. "tvw$tvHighriseEngineering") as a click on the node showing strText: "sel" selects, "ec" opens.</summary>
    Private Shared Sub ClickNode(ByVal objBrowser As Browser, ByVal strTree As String, ByVal strText As String, Optional ByVal strAction As String = "sel")
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strTree.Replace("$", "_") & "_([\d_]+)_txt""[^>]*>(?:(?!</a>|_txt"").)*?" & Regex.Escape(HttpUtility.HtmlEncode(strText)))
        Assert.True(objMatch.Success, "no tree node " & strText)
        objBrowser.PostBack(F & strTree, strAction & "|" & objMatch.Groups(1).Value)
    End Sub

    Private Shared Function PostJson(ByVal objBrowser As Browser, ByVal strUrl As String, ByVal strJson As String) As String
        Dim objClient As New WebClient()
        objClient.Headers(HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
        objClient.Headers(HttpRequestHeader.Cookie) = objBrowser.Cookies.GetCookieHeader(New Uri(Browser.Site))
        Return objClient.UploadString(Browser.Site & strUrl, strJson)
    End Function

    ' ------------------------------------------------------------------ 004 EditEstimate

    <Fact>
    Public Sub EditEstimateAddsChangesAndRemovesAMaterialOfATask()
        Dim intProj As Integer = NewProject(Unique("Edit"))
        Dim intGroup As Integer = NewTask(intProj, 0, ".1.", "Structure", 31)
        Dim intTask As Integer = NewTask(intProj, intGroup, ".1.1.", "Footing", 4, 10)
        Dim strMaterial As String = Unique("Cement")
        Dim intMat As Integer = NewMaterial(strMaterial, 40)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EditEstimate.aspx", intProj)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure", "ec")
        Assert.Contains("Footing - 10", objBrowser.Body)
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials")
        ClickNode(objBrowser, "tvSelected$tvHighriseEngineering", strMaterial)

        objBrowser.Post(F & "imgbtnAddTask", "Add", F & "txtEstimateqty", "12.5", F & "ddlReason", "0")
        Assert.Equal("Please Select Reason !!", Text(objBrowser, "lblErrMessage"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
        objBrowser.Post(F & "imgbtnAddTask", "Add", F & "txtEstimateqty", "12.5", F & "ddlReason", "3", F & "txtRemark", "drawing rev B")
        Assert.Equal(12.5D, CDec(Scalar("SELECT Qty_Required FROM Project_Task_Material WHERE Task_No = @t AND Material_No = @m", "@t", intTask, "@m", intMat)))
        Assert.Equal("drawing rev B", Scalar("SELECT Remark FROM Estimate_Edit WHERE Task_No = @t AND Action = 'I'", "@t", intTask))

        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", strMaterial)
        Assert.Contains("value=""12.5", objBrowser.Body)
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEstimateqty", "20", F & "ddlReason", "4", F & "txtRemark", "more")
        Assert.Equal("Record modified successfully!", Text(objBrowser, "lblMessage"))
        Assert.Equal(20D, CDec(Scalar("SELECT Qty_Required FROM Project_Task_Material WHERE Task_No = @t AND Material_No = @m", "@t", intTask, "@m", intMat)))

        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Structure", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Materials", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", strMaterial)
        objBrowser.Post(F & "imgbtnRemove", "Remove", F & "ddlReason", "2")
        Assert.Equal("Records Deleted Successfully", Text(objBrowser, "lblMessage"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_Material WHERE Task_No = @t", "@t", intTask)))
        Assert.Equal("I,U,D", Scalar("SELECT GROUP_CONCAT(Action ORDER BY Edit_Id) FROM Estimate_Edit WHERE Task_No = @t", "@t", intTask))
    End Sub

    <Fact>
    Public Sub EditEstimateAddsAQualityCheckOnceAndRemovesIt()
        Dim intProj As Integer = NewProject(Unique("EditQC"))
        Dim intTask As Integer = NewTask(intProj, 0, ".1.", "Slab", 4, 5)
        Dim strQC As String = Unique("Cube test")
        Dim intQC As Integer = NewId("INSERT INTO QC_Lib (GUID, QC_Parent_No, QC_Type_Id, QC_Name) VALUES (1, 0, 0, @n)", "@n", strQC)

        Dim objBrowser As Browser = OpenWithProject("Transactions/EditEstimate.aspx", intProj)
        For i As Integer = 1 To 2
            ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Quality Checks")
            ClickNode(objBrowser, "tvSelected$tvHighriseEngineering", strQC)
            objBrowser.Post(F & "imgbtnAddTask", "Add")
        Next
        Assert.Contains("Quality check already exists in the task", objBrowser.Body)
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_QC WHERE Task_No = @t AND QC_Lib_Id = @q", "@t", intTask, "@q", intQC)))

        ClickNode(objBrowser, "tvw$tvHighriseEngineering", "Quality Checks", "ec")
        ClickNode(objBrowser, "tvw$tvHighriseEngineering", strQC)
        objBrowser.Post(F & "imgbtnQCDelete", "Remove quality check")
        Assert.Equal("Records Deleted Successfully", Text(objBrowser, "lblMessage"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Project_Task_QC WHERE Task_No = @t", "@t", intTask)))
    End Sub
End Class
