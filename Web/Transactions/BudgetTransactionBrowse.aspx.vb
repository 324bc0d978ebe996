Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports System.Web.Script
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web
Imports Newtonsoft.Json
Imports System.Data
Imports HighriseEntityFramework
Imports System.Text

Partial Class Transactions_BudgetTransactionBrowse
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "WbsFilter"
    ''' <summary>
    ''' Checks the hidden project selection before opening the WBS tree popup. The tree is only
    ''' built when the selection passes both checks, and any exception is reported together with the
    ''' session user name.
    ''' </summary>
    Protected Sub imgbtnWBSFilter_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnWBSFilter.Click

        Try

            ' An empty value or "0" means no project is chosen, so the error label is shown and
            ' the popup is not opened.
            If hdProjectId.Value = String.Empty Or hdProjectId.Value = "0" Then
                lblErrorMsg.InnerHtml = "Please select project"
                lblErrorMsg.Attributes.Add("style", "display:block")
                Exit Sub
            End If

            ' The selection is split on commas. A value such as "12," gives two parts and still
            ' passes the check below, while three or more parts are rejected.
            Dim Projcount As Int32 = hdProjectId.Value.Split(","c).Length

            If Projcount > 2 Then
                lblErrorMsg.Attributes.Add("style", "display:block")
                lblErrorMsg.InnerText = "WBS is available only for single project selection"
            Else
                ' This branch hides the label through Visible, whereas the error branches show it
                ' through an inline display style.
                lblErrorMsg.Visible = False
                lblErrorMsg.InnerText = String.Empty
                ' The tree is built for the selected project value and the current session GUID.
                ' NodeSelected later fires back into the handler below.
                WbsTreePopUpQC.InitiateWBSTree(hdProjectId.Value, SessionManager.GUID)
            End If

        Catch ex As Exception
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
            sb.Append("User=" & Session("username"))

            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the chosen WBS node into the filter label and hidden fields, where client script
    ''' reads the tree id, task number and name.
    ''' </summary>
    Public Sub WBSTreePopUp_NodeSelected() Handles WbsTreePopUpQC.NodeSelected
        Try


            lblWBSFilterInfo.Text = WbsTreePopUpQC.SelectedNodeText

            hdTreeId.Value = WbsTreePopUpQC.SelectedNodeTreeId
            hdtaskno.Value = WbsTreePopUpQC.SelectedNodeValue
            hd_TreeName.Value = WbsTreePopUpQC.SelectedNodeText

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this handler, so its own method name is passed as the
            ' extra error information.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Shows the text returned by Services.ErrorHandlingService in the error label. If that call
    ''' itself throws, the raw second exception is written straight into the response instead.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMsg.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex2 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + ex2.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Page method returning a JSON array of projects whose Use_BudgetLock column equals 4. Table 0
    ''' holds the project rows and table 1 holds a count row.
    ''' </summary>
    <WebMethod(True)>
    Public Shared Function getProjectListByName()

        Dim objQcTriggerBL As New QcTriggerBL
        Dim dt_ProjectList As New DataTable
        Dim objProjBL As New ProjectBL
        Dim ds As New DataSet
        Dim Projectcount As Integer = 0

        ds = objProjBL.GetAllProjects("", 0, 10000, "", SessionManager.GUID, System.Web.HttpContext.Current.Session("RoleId"))
        If ds.Tables(1) IsNot Nothing Then
            If ds.Tables(1).Rows.Count > 0 Then
                Projectcount = ds.Tables(1).Rows(0)(0)
            End If
        End If

        dt_ProjectList = ds.Tables(0)

        If dt_ProjectList IsNot Nothing AndAlso dt_ProjectList.Rows.Count > 0 Then

            Try

                ' CopyToDataTable throws when no rows match the filter. The catch therefore
                ' returns an empty clone with the same columns, which serializes to "[]".
                dt_ProjectList = dt_ProjectList.Select("Use_BudgetLock = 4").CopyToDataTable()

            Catch ex As Exception
                dt_ProjectList = ds.Tables(0).Clone()

            End Try

        End If
        Dim strController As String = JsonConvert.SerializeObject(dt_ProjectList)
        Return strController
    End Function

    ''' <summary>
    ''' Converts the client object to a BudgetTransaction and returns JSON with Result, DataList
    ''' (rows of table 0) and DataCount (table 1), all built by string concatenation.
    ''' </summary>
    <WebMethod(True)>
    Public Shared Function GetTranscationBrowseData(objTranBrowseData As Object)
        Try
            Dim objProjectBL As ProjectBL
            Dim ds As New DataSet
            Dim serializer As System.Web.Script.Serialization.JavaScriptSerializer
            objProjectBL = New ProjectBL()
            serializer = New System.Web.Script.Serialization.JavaScriptSerializer()

            Dim objBrowseData As BudgetTransaction

            objBrowseData = serializer.ConvertToType(Of BudgetTransaction)(objTranBrowseData)

            ds = objProjectBL.GetTranscationBrowseData(objBrowseData)


            Dim strData As String = JsonConvert.SerializeObject(ds.Tables(0))
            Dim strCount As String = JsonConvert.SerializeObject(ds.Tables(1))
            Return "{""Result"":""Success"",""DataList"":" & strData & ",""DataCount"":" & strCount & "}"
        Catch ex As Exception
            ' For SQL errors the first SqlError message is reported, and for any other exception
            ' its Message is reported.
            Return "{""Result"":""Error"",""ErrorDesc"":""" & If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) & """}"
        End Try
    End Function

    ''' <summary>
    ''' Returns the reference-type rows for the given type as a JSON array.
    ''' </summary>
    <WebMethod(True)>
    Public Shared Function GetReftypeMaster(Type As Integer)

        Dim objProjBL As New ProjectBL
        Dim dt_reftype As New DataTable

        dt_reftype = objProjBL.GetReftypeMaster(Type)
        Return JsonConvert.SerializeObject(dt_reftype)
    End Function

    ''' <summary>
    ''' Approves each listed transaction id in order and returns the ids it handled. If one approval
    ''' throws, the error reply is returned, and this method does nothing to undo the approvals
    ''' already made.
    ''' </summary>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    <WebMethod(EnableSession:=True)>
    Public Shared Function ApproveWbsTransaction(obj As Object) As String

        Dim objProjectBL As ProjectBL
        objProjectBL = New ProjectBL()

        Dim listOfTransaction As List(Of String) = New List(Of String)
        ' Session values are read before the Try, so a missing session here is not turned into an
        ' error reply.
        Dim UserId As String = HttpContext.Current.Session("username")
        Dim CompName As String = HttpContext.Current.Session("CompName")

        Try

            Dim serializer = New System.Web.Script.Serialization.JavaScriptSerializer()
            Dim objTranscationBrowseData As BudgetTransaction
            objTranscationBrowseData = serializer.ConvertToType(Of BudgetTransaction)(obj)
            For Each item As BrowseDataDetails In objTranscationBrowseData.lstBudgetTransaction
                objProjectBL.ApproveWbsTransaction(item.transid, UserId, CompName)
                listOfTransaction.Add(item.transid)
            Next
            Dim strController As String = JsonConvert.SerializeObject(listOfTransaction)
            Return "{""Result"":""Success"",""Data"":" & strController & "}"

        Catch ex As Exception
            Return "{""Result"":""Error"",""ErrorDesc"":""" & If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) & """}"

        End Try
    End Function

    ''' <summary>
    ''' Returns the string "true" only when the user's first budget-approve process row has a
    ''' non-zero "right". Otherwise it returns "False" with a capital F, so client comparisons must
    ''' match that exact casing.
    ''' </summary>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    <WebMethod(EnableSession:=True)>
    Public Shared Function ApproveWbsTransactionValidate(ProjectId As String) As String
        Dim dt As New DataTable
        ' Convert.ToInt32 throws on a non-numeric ProjectId, and nothing here catches that
        ' exception.
        dt = Services.GetProcessListByUserId(System.Web.HttpContext.Current.Session("UserId"), ProcessEnum.Budget, Convert.ToInt32(ProjectId), ProcessActionEnum.BudgetApprove)
        If dt.Rows.Count = 0 Then
            Return "False"
        ElseIf dt.Rows(0)("right") = 0 Then
            Return "False"
        End If

        Return "true"

    End Function
End Class
