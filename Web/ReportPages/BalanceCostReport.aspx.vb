Imports System
Imports System.Data
Imports System.Configuration
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports BusinessLogicLayer

''' <summary>
''' Web page that lets a signed-in user pick several projects from a multi-select list and open a
''' balance cost report for them in a new browser window. On first load the list is filled from
''' BalanceCostRepBL.GetProjectist, and the select-projects link then shows the print button. The
''' print button joins the selected project values into a comma list and passes it with the session
''' GUID to SelectedProjectList. It then registers a startup script that opens either an encrypted
''' external reporting URL or the local ReportViewer page, depending on an app setting. Each handler
''' sends its errors to ExceptionHandler, which shows the text in lblMessage.
''' </summary>
Public Class ReportPages_BalanceCostReport
    Inherits System.Web.UI.Page

    Protected WithEvents lblMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ProjectCheckList As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents lnk_btnSelectprojects As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents imgbtnPrint As Global.System.Web.UI.WebControls.Button
    Protected WithEvents pnlAdd As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents uppnlBalCostReport As Global.System.Web.UI.UpdatePanel
    Protected WithEvents UpdateProgressBalCostReport As Global.System.Web.UI.UpdateProgress

#Region "Form Controls Events / Methods"

    Protected Sub BalanceCostReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Logout is called only when all three session values (username, RoleId and RoleName)
            ' are missing or blank, because the groups are joined with And. A session holding any
            ' one of them passes.
            If (((Session("username") Is Nothing) Or ("".Equals(Trim(Session("username"))))) And _
                ((Session("RoleId") Is Nothing) Or ("".Equals(Trim(Session("RoleId"))))) And _
                ((Session("RoleName") Is Nothing) Or ("".Equals(Trim(Session("RoleName")))))) Then
                Logout(False)
            End If
            ' The list is built only on the first request, so selections posted back are kept
            ' rather than wiped by a rebind.
            If Not IsPostBack Then
                ' The multiple attribute turns the HtmlSelect into a multi-select list, so that
                ' PrepareProjectlist can find more than one selected item.
                Call ProjectCheckList.Attributes.Add("multiple", "multiple")
                BindProject()
            End If

        Catch ex As Exception
            Dim sbInfo As New StringBuilder
            sbInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbInfo.ToString())
        End Try
    End Sub

    Private Sub OnCheckBoxClick()
        Dim index As Integer = 0
        Dim foundCount As Integer = 0
        Dim i As Integer

        Try
        Catch ex As Exception
            Dim sbInfo As New Text.StringBuilder
            sbInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Copies the text of each selected project into a one-column DataTable and counts them in
    ''' TotalProj.
    ''' </summary>
    Private Sub AddRowInGridview()
        Dim li As ListItem
        Dim TotalProj As Integer
        Dim tbl As New DataTable()
        TotalProj = 0
        Try
            tbl.Columns.Add("ProjName")
            tbl.AcceptChanges()
            If ProjectCheckList.Items.Count > 0 Then
                For Each li In ProjectCheckList.Items
                    If li.Selected() = True Then
                        tbl.Rows.Add(li.Text.Trim())
                        TotalProj = TotalProj + 1
                    End If
                Next
            End If

            If TotalProj = 1 Then
            End If

        Catch ex As Exception
            Dim sbInfo As New StringBuilder
            sbInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbInfo.ToString())
        End Try
    End Sub
    Protected Sub BindProject()
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = String.Empty
            Dim BalanceCostRep As New BalanceCostRepBL()
            Dim dt As New DataTable
            ' An empty first argument is passed; the second and third scope the list to the
            ' current session GUID and user. Session("UserId") must be set, or ToString throws and
            ' the error goes to ExceptionHandler.
            dt = BalanceCostRep.GetProjectist("", SessionManager.GUID, Session("UserId").ToString().Trim)

            ' When no rows come back, the existing items are left as they are instead of being
            ' cleared.
            If dt.Rows.Count > 0 Then
                If (ProjectCheckList.Items.Count > 0) Then
                    ProjectCheckList.Items.Clear()
                End If
                Dim row As DataRow
                Dim li As ListItem
                For Each row In dt.Rows
                    ' Each item displays ProjNM and carries ProjNo as its value, and that value is
                    ' what PrepareProjectlist sends on.
                    li = New ListItem(row("ProjNM").ToString(), row("ProjNo").ToString())
                    ProjectCheckList.Items.Add(li)
                Next
            End If
        Catch ex As Exception
            Dim sbInfo As New StringBuilder
            sbInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbInfo.ToString())
        End Try
    End Sub

    Protected Sub lnk_btnSelectprojects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnk_btnSelectprojects.Click

        Try
            AddRowInGridview()
            ' The string "True" is converted to Boolean, so the print button becomes visible.
            imgbtnPrint.Visible = "True"
            lblMessage.Visible = False
            lblMessage.InnerText = ""
        Catch ex As Exception
            Dim sbInfo As New StringBuilder
            sbInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbInfo.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Builds the context string, which repeats the user even when the caller already added it, and
    ''' shows the text returned by ErrorHandlingService in lblMessage.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim sbInfo As New Text.StringBuilder
            sbInfo.Append("User=" & Session("username"))
            If (strAdditionalInfo.Length > 0) Then
                sbInfo.Append("; Additional Info=" + strAdditionalInfo)
            End If
            lblMessage.Visible = True
            lblMessage.InnerText = ErrorHandlingService(ex, sbInfo.ToString())
        Catch exp As Exception
            ' If reporting the error fails too, the raw exception is written straight into the
            ' response as a fallback.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exp.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Returns each selected value with a leading comma, or an empty string when nothing is
    ''' selected. For example, selected values 12 and 15 give ",12,15".
    ''' </summary>
    Private Function PrepareProjectlist() As String
        Dim li As ListItem
        Dim Projectlist As String = ""
        If ProjectCheckList.Items.Count > 0 Then
            For Each li In ProjectCheckList.Items
                If li.Selected() = True Then
                    Projectlist = Projectlist + "," + li.Value
                End If
            Next
        End If
        Return Projectlist

    End Function


    Protected Sub imgbtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnPrint.Click
        Try
            Dim strURL As New URLMessage
            Dim strURL1 As String

            Dim strProjectlist As String = ""
            Dim strProjectlistwithcoma As String
            Dim ss As String
            strProjectlist = PrepareProjectlist()

            ' An empty result means no project was selected, so the user is prompted and no report
            ' is opened.
            If strProjectlist = "" Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Select project"
            Else
                lblMessage.Visible = False
                lblMessage.InnerText = ""
                ' Drops the leading comma, turning ",12,15" into "12,15".
                strProjectlistwithcoma = strProjectlist.Remove(0, 1)
                strProjectlist = strProjectlistwithcoma
                Dim ObjReportBL As New ReportBL
                Dim reportname, hostname As String
                reportname = "BalanceCost"
                hostname = Session("CompName").ToString()
                Dim ObjBalanceCostRepBL As New BalanceCostRepBL
                Dim RetValue As Integer
                ' Records the chosen projects under the session GUID. The returned value is not
                ' checked.
                RetValue = ObjBalanceCostRepBL.SelectedProjectList(strProjectlist, SessionManager.GUID)

                ' Convert.ToBoolean returns False for a missing setting, so the local viewer
                ' branch runs unless IsExeceedReportLimit is set to true.
                If Convert.ToBoolean(System.Configuration.ConfigurationManager.AppSettings("IsExeceedReportLimit")) <> False Then


                    ' The query string is built in plain form, then encrypted as a whole, and the
                    ' result is appended directly to ReportingUrl.
                    Dim strParameter As String = "GUID=" & SessionManager.GUID & "&hostname=" & hostname & "&FileName=" & reportname & "&Projectno=" & strProjectlist & "&login_name=" & Session("username")
                    Dim strEncryptedParameter As String = strURL.Encrypt(strParameter)

                    Dim hostUrl As String = System.Configuration.ConfigurationManager.AppSettings("ReportingUrl").ToString()
                    Dim redirectUrl As String = hostUrl + strEncryptedParameter
                    ss = "<script language ='javascript' type ='text/javascript'>window.open('" & redirectUrl & "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
                Else
                    ' The local viewer gets the same values without GUID, URL-encoded one by one
                    ' instead of encrypted.
                    ss = "<script language ='javascript' type ='text/javascript'>window.open('../ReportViewer.aspx?hostname=" & HttpUtility.UrlEncode(hostname) & "&FileName=" & reportname & "&Projectno=" & HttpUtility.UrlEncode(strProjectlist) & "&login_name=" & HttpUtility.UrlEncode(Convert.ToString(Session("username"))) & "  ','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
                End If

                ' Registering under the fixed key "r" means at most one such script is emitted per
                ' page render.
                Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", ss)
            End If
        Catch ex1 As System.Threading.ThreadAbortException

        Catch ex As Exception
            Dim sbInfo As New Text.StringBuilder
            sbInfo.Append("User=" & Session("username"))
            sbInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbInfo.ToString())
        End Try
    End Sub
#End Region

End Class
