Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Security.Permissions
Imports System.Web.Configuration
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Web.Profile

Partial Class Transactions_SetBudgetLock
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Copies the session role ID and the SessionManager GUID into hidden fields on each load,
        ' so the rendered page carries both values.
        hdnRoleID.Value = Session("RoleId")
        hdnGUID.Value = SessionManager.GUID
    End Sub

    ''' <summary>
    ''' Page-method endpoint that returns one page of projects filtered by ProjNM as
    ''' Json.NET-serialized DataSet text; the user ID is read from the session, not from the caller.
    ''' </summary>
    <WebMethod(), ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function GetProjectList(RoleId As String, intCurrentPageIndex As Integer, intPageSize As Integer, ProjNM As String, Guid As Integer) As String
        Dim ds As DataSet
        Dim obj = New BusinessLogicLayer.ProjectBL
        ds = obj.GetAllProjectsWithPaging("", intCurrentPageIndex, intPageSize, ProjNM, Guid, System.Web.HttpContext.Current.Session("UserId"))
        Return JsonConvert.SerializeObject(ds)
    End Function

    <WebMethod(), ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function UpdateStatusdest(ProjectId As String, UseBudgetLock As String, GUID As String)
        Dim strData As String = String.Empty
        Dim intRetVal As Integer
        Try
            Dim obj = New BusinessLogicLayer.ProjectBL
            ' The username and company name passed to the update also come from the session.
            intRetVal = obj.UpdateChkStatus(ProjectId, UseBudgetLock, GUID, System.Web.HttpContext.Current.Session("username"), System.Web.HttpContext.Current.Session("CompName"))
            strData = JsonConvert.SerializeObject(intRetVal)
            ' A returned count above zero means success; zero or a negative value yields the "Not
            ' Updated." error object.
            If (intRetVal > 0) Then
                Return "{""Result"":""Success""}"
            Else
                Return "{""Result"":""Error"",""ErrorDescription"":""Not Updated.""}"
            End If
        Catch ex As Exception
            ' For a SqlException the first SQL error's message is used; for any other exception
            ' TryCast gives Nothing, so If falls back to ex.Message.
            Return "{""Result"":""Error"",""ErrorDescription"":""" & If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) & """}"
        End Try

    End Function
End Class
