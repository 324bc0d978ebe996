Imports System.Web
Imports System.Web.Services
Imports System.Data
Imports System.Collections.Generic
Imports System.Web.Script.Services

Imports System.Web.Script.Serialization
Imports BusinessLogicLayer.ProjectBL
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' An ASP.NET page that fills a project drop-down on its first load and exposes static JSON page
''' methods, which client script calls to read, save, approve and delete budget transactions for WBS
''' tasks through ProjectBL. Each page method creates its own ProjectBL and holds no page state, so
''' whatever calls share goes through session: user name, CompName and the ProjectId that the save,
''' approve and delete methods write back. Read methods either serialize a DataTable with Json.NET
''' or map its rows into detail objects, while write methods return a JSON-shaped result string or,
''' for saving, plain text.
''' </summary>
Public Class Transactions_BudgetFormTreeControl
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents ddlProject As Global.System.Web.UI.WebControls.DropDownList

    ''' <summary>
    ''' The base load runs first; binding only when not a postback keeps the project the user picked
    ''' across postbacks instead of rebuilding the list.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        If Not IsPostBack Then
            BindMasters()
        End If
    End Sub

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    ''' <summary>
    ''' TransId is converted outside the Try, so a non-numeric value throws out of the method
    ''' instead of returning the error JSON. The session ProjectId is updated before the delete, so
    ''' it changes even when the delete fails.
    ''' </summary>
    <WebMethod()> _
 <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function DeleteWbsTransaction(ByVal TransId As String, ProjectId As String) As String
        Dim obj As New BusinessLogicLayer.ProjectBL()

        Dim tId As Integer = Convert.ToInt32(TransId)
        Dim userId As String = HttpContext.Current.Session("username")
        Dim IP As String = HttpContext.Current.Session("CompName")
        Dim ProjId As String
        ProjId = ProjectId
        System.Web.HttpContext.Current.Session("ProjectId") = ProjId

        Try

            obj.DeleteWbsTransaction(tId)
            Return "{""Result"":""Success""}"

        Catch ex As Exception

            ' For a SqlException the first database error message is used; for any other exception
            ' the null-conditional yields Nothing and If falls back to ex.Message.
            Return "{""Result"":""Error"",""ErrorDesc"":""" + If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) + """}"
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the delete method, but the session user name and CompName are passed to the
    ''' approval.
    ''' </summary>
    <WebMethod()> _
 <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function ApproveWbsTransaction(ByVal TransId As String, ProjectId As String) As String
        Dim obj As New BusinessLogicLayer.ProjectBL()

        Dim tId As Integer = Convert.ToInt32(TransId)
        Dim userId As String = HttpContext.Current.Session("username")
        Dim IP As String = HttpContext.Current.Session("CompName")
        Dim ProjId As String
        ProjId = ProjectId
        System.Web.HttpContext.Current.Session("ProjectId") = ProjId

        Try

            obj.ApproveWbsTransaction(tId, userId, IP)
            Return "{""Result"":""Success""}"

        Catch ex As Exception

            Return "{""Result"":""Error"",""ErrorDesc"":""" + If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) + """}"
        End Try
    End Function

    ''' <summary>
    ''' Json.NET writes a DataTable as an array of row objects, e.g. two rows with columns A and B
    ''' become [{"A":..,"B":..},{"A":..,"B":..}]. Because the method returns a String, the client
    ''' receives JSON text inside the script response and must parse it again.
    ''' </summary>
    <WebMethod()> _
<ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function LoadAllocateHistory(taskno As Integer, transtype As Integer) As String

        Dim obj As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()
        Dim listProjects As New DataTable

        listProjects = obj.LoadAllocateHistory(taskno, transtype)

        Return JsonConvert.SerializeObject(listProjects)

    End Function
    ''' <summary>
    ''' Same serialization as LoadAllocateHistory, over the rows returned for ProjNo and Parent.
    ''' </summary>
    <WebMethod()> _
 <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function GetAllData(ByVal ProjNo As Integer, ByVal Parent As Integer) As String

        Dim obj As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()
        Dim listProjects As New DataTable

        listProjects = obj.GetBudgetProcessDetails_Test(ProjNo, Parent)

        Return JsonConvert.SerializeObject(listProjects)
    End Function
    ''' <summary>
    ''' Returns typed objects, so the script framework serializes them directly and no second parse
    ''' is needed on the client. There is one object per row, and an empty table gives an empty
    ''' array.
    ''' </summary>
    <WebMethod()> _
<ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
Public Shared Function GetWBSBudgetDetails(WB_Id As Integer) As WBSBalanceDetails()

        Dim dt As New DataTable()

        Dim obj As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()

        dt = obj.GetWBSBudgetDetails(WB_Id)
        Dim details As New List(Of WBSBalanceDetails)()
        For Each dr As DataRow In dt.Rows
            Dim det As New WBSBalanceDetails()
            ' Going through ToString means a DBNull becomes an empty string, and Convert.ToDecimal
            ' then throws a FormatException, which is not caught here.
            det.Approved_Budget = Convert.ToDecimal(dr("Approved_Budget").ToString())
            det.Release_Approved_Budget = Convert.ToDecimal(dr("Release_Approved_Budget").ToString())
            det.Balance_to_Release_Budget = Convert.ToDecimal(dr("Balance_to_Release_Budget").ToString())
            ' The value is parsed as a decimal and turned back into text with the current culture,
            ' so a non-numeric column fails here rather than reaching the client.
            det.Consumed_Budget = CStr(Convert.ToDecimal(dr("Consumed_Budget").ToString()))

            details.Add(det)
        Next


        Return details.ToArray()
    End Function
    ''' <summary>
    ''' Same row mapping as GetWBSBudgetDetails, except the LastRelease, Consumption and Balance
    ''' columns land in differently named properties.
    ''' </summary>
    <WebMethod()> _
<ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function GetCloseWBSBudgetDetails(WB_Id As Integer) As WBSCloseBalanceDetails()

        Dim dt As New DataTable()

        Dim obj As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()

        dt = obj.GetCloseWBSBudgetDetails(WB_Id)
        Dim details As New List(Of WBSCloseBalanceDetails)()
        For Each dr As DataRow In dt.Rows
            Dim det As New WBSCloseBalanceDetails()
            det.Last_ReleaseBudget = Convert.ToDecimal(dr("LastRelease").ToString())
            det.Consume_LastReleaseBudget = Convert.ToDecimal(dr("Consumption").ToString())
            det.Balance_Budget = Convert.ToDecimal(dr("Balance").ToString())

            details.Add(det)
        Next


        Return details.ToArray()
    End Function
    <WebMethod()>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function SaveBudgetData(ByVal TaskNo As Integer, ByVal BudgAmount As Double, ByVal ProjectId As String, ByVal Remark As String, ByVal Trans_Type As String, ByVal ValidTill_Date As String, Ref_Type As Integer) As String
        Try


            Dim errMsg As String = ""
            Dim dt As New DataTable
            ' Rights lookup for the session user, the budget process, this project and the save
            ' action. A non-numeric ProjectId throws a FormatException, and only SqlException is
            ' caught below, so it reaches the caller as a server error.
            dt = Services.GetProcessListByUserId(CStr(HttpContext.Current.Session("UserId")), ProcessEnum.Budget, Convert.ToInt32(ProjectId), ProcessActionEnum.BudgetSave)  'Budget and Forcast menu  and Save Budget 
            If (dt.Rows.Count = 0) Then


                errMsg = "You Don't have rights to Save Budget,Please Contact Adminiistrator !!"

            Else

                ' Only the first returned row decides the right; no rows and a right of 0 give the
                ' same message.
                If (dt.Rows(0).Item("right") = 0) Then
                    errMsg = "You Don't have rights to Save Budget,Please Contact Adminiistrator !!"

                End If
            End If
            ' Nothing is written when rights are missing, and the caller gets the plain message
            ' instead of a "Success-" string.
            If (Not String.IsNullOrEmpty(errMsg)) Then
                Return errMsg
            End If

            System.Web.HttpContext.Current.Session("ProjectId") = ProjectId
            Dim objBudgDF As New HighriseEntityFramework.WBSBudget
            Dim objBudg As New BusinessLogicLayer.ProjectBL
            ' WBTran_Id 0, Budget_Type 4 and Ref_Id "0" are fixed for every save from this page.
            objBudgDF.WBTran_Id = 0
            objBudgDF.TaskNo = TaskNo
            objBudgDF.Budget_Type = 4
            objBudgDF.BudgAmount = Convert.ToDecimal(BudgAmount)
            ' The client sends "N/A" for an absent remark, and it is stored as an empty string, as
            ' the valid-till date is below.
            If (Remark = "N/A") Then
                Remark = ""
            End If
            objBudgDF.Remark = Remark
            objBudgDF.UserName = HttpContext.Current.Session("username")
            objBudgDF.CompName = HttpContext.Current.Session("CompName")
            objBudgDF.Ref_Type = Ref_Type.ToString()
            objBudgDF.Ref_Id = Convert.ToString(0)

            ' Any value other than "1" is stored as "2", but the return echoes the raw input, e.g.
            ' "3" is stored as "2" and returned as "...-3-1".
            If Trans_Type = "1" Then
                objBudgDF.Trans_Type = "1"
            Else
                objBudgDF.Trans_Type = "2"
            End If
            If (ValidTill_Date = "N/A") Then
                ValidTill_Date = ""
            End If
            objBudgDF.ValidTill_Date = ValidTill_Date

            Dim strResult As String = objBudg.WBSBudgetTrans_InsertUpdate(objBudgDF)

            System.Web.HttpContext.Current.Session("ProjectId") = ProjectId

            ' Dash-joined reply, e.g. strResult "12" and Trans_Type "1" give "Success-12-1-1".
            Return "Success" & "-" & strResult & "-" & Trans_Type & "-" & "1"

        Catch ex As SqlException
            Return ex.Errors(0).Message
        End Try
    End Function
    ''' <summary>
    ''' Loads the projects for the session GUID and user id. A null or empty table leaves the
    ''' drop-down untouched.
    ''' </summary>
    Private Sub BindMasters()

        Dim obj As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()
        Dim listProjects As New DataTable

        listProjects = obj.GetProjectList("", SessionManager.GUID, Me.Session("UserId").ToString())
        If Not IsNothing(listProjects) Then
            If listProjects.Rows.Count > 0 Then

                ddlProject.Items.Clear()

                ddlProject.Items.Add(New ListItem("Select", CStr(0)))
                ' Because "Select" (value 0) is added first, AppendDataBoundItems keeps it ahead
                ' of the bound ProjNo/ProjNM rows when DataBind runs.
                ddlProject.AppendDataBoundItems = True
                ddlProject.DataSource = listProjects
                ddlProject.DataValueField = "ProjNo"
                ddlProject.DataTextField = "ProjNM"
                ddlProject.DataBind()

            End If
        End If

    End Sub

End Class
