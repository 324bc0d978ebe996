Imports System.Text
Imports System.Web.UI
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.SessionState
Imports System.Threading
Imports BusinessLogicLayer

''' <summary>
''' Report-selection page. On the first request it fills the project list and a default date range,
''' which query string values can override. On Print it builds a report URL and registers a startup
''' script that opens that URL in a new browser window.
''' </summary>
Public Class MIS
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents rblCategoryList As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents ddlProjectList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtFromDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents imgStartDate As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents calStartDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents RegularExpressionValidator2 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RegularExpressionValidator3 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents txtToDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents imgFinishDate As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents CalendarExtender2 As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents RegularExpressionValidator5 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RegularExpressionValidator6 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents imgbtnPrint As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the report id (1 or 2) that the print handler sets from the category choice and
    ''' appends to the report URL as ReportId.
    ''' </summary>
    Protected WithEvents hdId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            ' Casts the request's profile to the typed default profile.
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Page Load Method
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub MIS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The logout branch runs only when username, RoleId and RoleName are each missing or
        ' blank; if any one of them has a value, the page carries on.
        If ((Session("username") Is Nothing) Or ("".Equals(Trim(Session("username"))))) And ((Session("RoleId") Is Nothing) Or ("".Equals(Trim(Session("RoleId"))))) And ((Session("RoleName") Is Nothing) Or ("".Equals(Trim(Session("RoleName"))))) Then
            Services.Logout(False)
        Else
            Try
                lblTitle.Text = "Sitewise  Cost Requirement"
                ' Defaults are set only on the first request, so postbacks keep the project and
                ' dates the user chose.
                If Not IsPostBack Then

                    GetProjectList()
                    ' The Date is converted to text with the current culture's format, and Visual
                    ' Basic drops a midnight time part; today minus 30 days gives the start of the
                    ' range.
                    txtFromDate.Text = Now.Date.AddDays(-30)
                    txtToDate.Text = Now.Date
                    ' Query string overrides must come after GetProjectList so the dropdown is
                    ' already bound. A non-numeric Projectno makes Convert.ToInt32 throw, which
                    ' the Catch below handles.
                    If Not Request.QueryString("Projectno") Is Nothing Then
                        Me.ddlProjectList.SelectedValue = Convert.ToInt32(Request.QueryString("Projectno"))
                    End If

                    If Not Request.QueryString("Report_FromDate") Is Nothing Then
                        ' Converting to Date and back to text puts the incoming value into the
                        ' page's date format; text that cannot be read as a date throws into the
                        ' Catch.
                        Me.txtFromDate.Text = CType(Request.QueryString("Report_FromDate"), Date)
                    End If

                    If Not Request.QueryString("Report_ToDate") Is Nothing Then
                        Me.txtToDate.Text = CType(Request.QueryString("Report_ToDate"), Date)
                    End If

                End If

            Catch ex As Exception
                ' Passes the user and current project as context to ExceptionHandler, which shows
                ' the resulting message in lblMessage.
                Dim strBuilder As New StringBuilder

                strBuilder.Append("User=" & Session("username"))
                strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))
                Me.ExceptionHandler(ex, strBuilder.ToString)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Binds the projects that ProjectBL returns for the session GUID and user, using ProjNo as the
    ''' value and ProjNM as the text. It then inserts a value-0 placeholder at the top, which the
    ''' print handler reads as no selection. With no rows, the list stays unbound and has no
    ''' placeholder. Session("UserId") must be set, or ToString throws.
    ''' </summary>
    Private Sub GetProjectList()

        Dim objProjectBL As New ProjectBL
        Dim objProjectsDt As New DataTable
        Dim itemIndex As ListItem

        objProjectsDt = objProjectBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString)

        If objProjectsDt.Rows.Count > 0 Then
            ddlProjectList.DataSource = objProjectsDt
            ddlProjectList.DataValueField = objProjectsDt.Columns("ProjNo").ToString
            ddlProjectList.DataTextField = objProjectsDt.Columns("ProjNM").ToString
            ddlProjectList.DataBind()
            itemIndex = New ListItem
            itemIndex.Text = "--Select project--"
            itemIndex.Value = 0
            ddlProjectList.Items.Insert(0, itemIndex)
        End If

    End Sub


    Protected Sub imgbtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnPrint.Click
        Try

            Dim objUrlMessage As New URLMessage

            lblMessage.Visible = False
            lblMessage.InnerText = ""

            ' The string value is converted for the numeric comparison, so the placeholder "0"
            ' stops the print and shows a prompt instead.
            If Me.ddlProjectList.SelectedItem.Value = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please select the Project"
                Return
            End If

            ' Category value 0 maps to report id 1, and any other value maps to 2.
            If Me.rblCategoryList.SelectedValue = 0 Then
                hdId.Value = 1
            Else
                hdId.Value = 2
            End If
            If hdId.Value = 0 Then
                Return
            End If


            Dim strfile As String = ""
            ' Pattern is the project number followed by a dot; for example, project 42 gives
            ' "42.".
            strfile = Me.ddlProjectList.SelectedItem.Value + "."

            Dim rptControls As String
            rptControls = "MIS"

            ' A missing setting converts to False, so the local ReportViewer page is used unless
            ' the setting is explicitly true.
            If Convert.ToBoolean(ConfigurationManager.AppSettings("IsExeceedReportLimit")) = True Then
                Dim myurl1 As String
                Dim myReportingUrl As String

                ' The whole query, including the session GUID, is encrypted with URLMessage and
                ' appended directly to the configured ReportingUrl base.
                Dim encodeContent As String = objUrlMessage.Encrypt("GUID=" & SessionManager.GUID & "&Projectno=" + Me.ddlProjectList.SelectedItem.Value + "&FileName=" + rptControls + "&Pattern=" + strfile + "&Report_FromDate=" + txtFromDate.Text + "&Report_ToDate=" + txtToDate.Text + "&ReportId=" + hdId.Value)
                myReportingUrl = ConfigurationManager.AppSettings("ReportingUrl").ToString

                myurl1 = myReportingUrl + encodeContent
                strfile = "<script language ='javascript' type ='text/javascript'>window.open('" + myurl1 + "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
            Else
                ' Here the parameters go in plain text, and only the two date fields are passed
                ' through JavaScriptStringEncode.
                strfile = "<script language ='javascript' type ='text/javascript'>window.open('../ReportViewer.aspx?Projectno=" + Me.ddlProjectList.SelectedItem.Value + "&FileName=" + rptControls + "&Pattern=" + strfile + "&Report_FromDate=" + HttpUtility.JavaScriptStringEncode(txtFromDate.Text) + "&Report_ToDate=" + HttpUtility.JavaScriptStringEncode(txtToDate.Text) + "&ReportId=" + hdId.Value + "  ','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
            End If


            ' The script runs in the browser when the postback response loads. A second
            ' registration with the same type and key "r" in one request is ignored.
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", strfile)


        Catch Threadex As ThreadAbortException
        Catch ex As Exception
            Dim strBuilder As New StringBuilder

            strBuilder.Append("User=" & Session("username"))
            strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))
            Me.ExceptionHandler(ex, strBuilder.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Exception Handling
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <param name="strAdditionalInfo"></param>
    ''' <remarks></remarks>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            ' The message shown to the user is the text that ErrorHandlingService returns for the
            ' exception and context.
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch errEx As Exception
            ' Fall back to default error message in event of failure
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + errEx.ToString())
        End Try
    End Sub
End Class
