Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports Newtonsoft.Json
Imports BusinessLogicLayer
Imports HighriseEntityFramework

Partial Public Class Transactions_TaskEstimateApproval
    Inherits PageBase


#Region "Page Load"
    ''' <summary>
    ''' The projects list is built only on the first request; on postbacks the dropdown keeps its
    ''' items and the user's selection through view state.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        If Not IsPostBack Then
            LoadProjects()
        End If
    End Sub
#End Region


#Region "Methods"

    ''' <summary>
    ''' Description: This Method is used to Load Project Drop Down
    ''' Created Date: 11/10/2022
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadProjects()
        Dim dtProject As New DataTable
        Dim objListItem As ListItem
        Dim objProjectBL As ProjectBL
        Dim objTaskBL As New TaskBL
        objProjectBL = New ProjectBL
        ' If the session has no "UserId", Session("UserId") is Nothing and ToString throws before
        ' any query runs.
        dtProject = objProjectBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString())
        ' When the result is Nothing or has no rows, the dropdown is left exactly as it was, with
        ' no placeholder added.
        If Not IsNothing(dtProject) Then
            If dtProject.Rows.Count > 0 Then
                ' Clearing first means that, with AppendDataBoundItems on, rebinding cannot stack
                ' a second copy of the projects onto existing items.
                ddlProject.Items.Clear()
                ddlProject.AppendDataBoundItems = True
                ddlProject.DataSource = dtProject
                ddlProject.DataValueField = "ProjNo"
                ddlProject.DataTextField = "ProjNM"
                ddlProject.DataBind()
                objListItem = New ListItem
                objListItem.Value = CStr(0)
                objListItem.Text = "--Select project--"
                ' The placeholder goes in at index 0 after binding, so value 0 means that no
                ' project is chosen.
                ddlProject.Items.Insert(0, objListItem)
            End If
        End If
    End Sub

#End Region

#Region "Web Methods"

    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    <WebMethod()>
    Public Shared Function GetTaskEstimateApproval(ProjNo As Integer, Treeid As String, PageIndex As Integer, PageSize As Integer) As String
        Dim dtTaskApprover As DataTable
        Dim objTaskApproverBL As New TaskEstimateApprovalBL
        ' A caller without access to the project gets an empty serialized table, not an error, so
        ' the client simply shows no rows.
        If Not UserCanAccessProject(ProjNo) Then
            Return JsonConvert.SerializeObject(New DataTable)
        End If
        ' Project, tree id and paging values are passed through unchanged, and the paging is done
        ' by the business layer.
        dtTaskApprover = objTaskApproverBL.GetTaskEstimateApproval(ProjNo, Treeid, PageIndex, PageSize)
        Dim serializedTaskApprover As String = JsonConvert.SerializeObject(dtTaskApprover)
        Return serializedTaskApprover
    End Function
    <WebMethod()>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function ApproveUnapprove(AllTaskno As String, Projno As Integer, UserId As Integer, FileName As String, Tokenid As String, TransactionId As Integer, EstimateLockStatus As Integer, EstimateAppId As Integer) As String
        Dim ds As String
        Dim ReturnMsg As String
        Try
            Dim objLineEntity As New TaskEstimateApproval
            Dim objTaskBL As New TaskEstimateApprovalBL

            objLineEntity.TaskNos = AllTaskno
            objLineEntity.ProjNo = Projno
            objLineEntity.UserId = UserId
            objLineEntity.FileName = FileName
            ' A non-numeric Tokenid makes CInt throw an InvalidCastException, which the
            ' SqlException handler below does not catch.
            objLineEntity.Tokenid = CInt(Tokenid)
            objLineEntity.TransactionId = TransactionId
            objLineEntity.HostName = CStr(HttpContext.Current.Session("CompName"))
            objLineEntity.EstimateLockStatus = EstimateLockStatus
            objLineEntity.EstimateAppId = EstimateAppId

            ds = objTaskBL.ApproveUnapprove(objLineEntity)
            ' The "Success-" prefix lets the client tell a good result from the bare error text
            ' set below.
            ReturnMsg = "Success-" & ds
        Catch ex As SqlClient.SqlException

            ' Only the first SQL error's message is returned, with no prefix.
            ReturnMsg = ex.Errors(0).Message
        End Try
        Return ReturnMsg
    End Function
#End Region

End Class
