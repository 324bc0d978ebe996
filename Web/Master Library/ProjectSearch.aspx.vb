' Lists the projects that match a search keyword for the session user, one page at a time, and
' hands the chosen project back to the window that opened this page. A first load and each search
' click reset the pager to its first page and initial size, call Bind, then build the pager links.
' Page changes arrive through the pager's BindDataContainer event, which calls Bind again. Bind
' reads two tables from the business layer: the rows for the current page, and a single cell
' holding the total match count. Clicking a project button writes a script that returns a
' pipe-delimited value and closes the window.
Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer


Public Class Master_Library_ProjectSearch
    Inherits PageBase

    Protected WithEvents lblHeader As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtSearch As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents imgSearch As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents GridViewPager1 As Pager
    Protected WithEvents gvSearch As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents hdProjNo As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdTaskType As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' A new business object is created with each page instance, so it holds nothing between
    ''' requests.
    ''' </summary>
    Dim objProjectSearchBL As New BusinessLogicLayer.ProjectSearchBL
    Dim objds As New DataSet()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected WithEvents Body As New Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Bind reads the keyword and paging values from the controls, so the pager must already hold
    ''' its page and size when this runs.
    ''' </summary>
    Private Sub Bind(ByVal intSearchType As Integer)


        Dim intLibraryNo, intTotalRecordCount As Integer
        Dim dsproject As DataSet
        Dim Keyword As String
        Keyword = ""
        Dim strUserName As String = Session("username")


        If Me.Request.QueryString("Lib_No") <> String.Empty Then
            intLibraryNo = Convert.ToInt32(Me.Request.QueryString("Lib_No").ToString())
        End If

        If Me.txtSearch.Text <> "" Then
            Keyword = Me.txtSearch.Text.Trim
        End If
        ' For example, a current page of 3 and a difference of 1 sends index 2 to the data layer.
        Dim PageIndex As Integer = Me.GridViewPager1.PagerCurrentPage - Me.GridViewPager1.DataContainerPageIndexPageNumberDifference

        dsproject = New DataSet()
        dsproject = objProjectSearchBL.GetProjectist(Keyword, strUserName, PageIndex, Me.GridViewPager1.PagerDataContainerSize)
        GridViewPager1.Visible = False
        ' The total stays 0 when the second table has no rows.
        intTotalRecordCount = 0
        If Not dsproject.Tables(1) Is Nothing Then
            If dsproject.Tables(1).Rows.Count > 0 Then
                intTotalRecordCount = CType(dsproject.Tables(1).Rows(0).Item(0), Integer)
            End If
        End If

        If dsproject.Tables(0).Rows.Count > 0 Then
            Me.GridViewPager1.PagerRecordCount = intTotalRecordCount
            gvSearch.DataSource = dsproject
            gvSearch.DataBind()
            ' Decimal.Divide keeps the fraction, so 45 records at 20 per page gives 2.25, which
            ' Math.Ceiling raises to 3 pages.
            Dim dblPageCount As Double = Decimal.Divide(intTotalRecordCount, Me.GridViewPager1.PagerDataContainerSize)
            Me.GridViewPager1.PagerMaxPageIndex = Math.Ceiling(dblPageCount)
            GridViewPager1.Visible = True

        Else
            ' Binding Nothing clears rows left from an earlier search, and the pager stays hidden.
            gvSearch.DataSource = Nothing
            gvSearch.DataBind()
        End If


    End Sub


    ''' <summary>
    ''' The base page loads first. Only the first request binds here, and postbacks are handled by
    ''' the search and pager events.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        MyBase.Page_Load(sender, e)
        Dim intSearchType As Integer
        If Not Page.IsPostBack Then
            Dim dsStage As New DataSet


            If Not Me.Request.QueryString("SearchTypeId") = String.Empty Then
                intSearchType = Convert.ToInt32(Me.Request.QueryString("SearchTypeId").ToString())
            End If

            ' Size and page are set before Bind reads them. PopulatePager runs after Bind because
            ' it needs the record count and page count that Bind sets.
            GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize
            GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage

            Bind(intSearchType)

            Me.GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)

        End If

    End Sub

    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        ' Setting EditIndex to -1 leaves any row edit mode before the grid is rebound for the new
        ' page.
        Me.gvSearch.EditIndex = -1
        Bind(Convert.ToInt32(Request.QueryString("SearchTypeId")))
    End Sub

    Protected Sub btnGridName_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim intProjNo As Integer
        Dim intLibNo As Integer = 0

        Dim objProjectSearch As BusinessLogicLayer.TaskBL = New TaskBL()

        Dim lnkButton As Button
        Dim strProjNo As String
        Dim strProjName As String

        ' The project name comes from CommandName and the number from CommandArgument. A blank
        ' argument is treated as project 0.
        lnkButton = CType(sender, Button)
        strProjName = lnkButton.CommandName
        strProjNo = lnkButton.CommandArgument.ToString().Trim()

        If strProjNo <> "" Then
            intProjNo = Convert.ToString(strProjNo)
        Else
            intProjNo = 0
        End If

        ' The library lookup uses the session GUID and runs before the zero check below.
        intLibNo = objProjectSearch.GetLibraryNoForProject(intProjNo, SessionManager.GUID)

        ' A script is written only for a nonzero project number.
        If Not intProjNo = Nothing Then

            ' Both text values are escaped so quotes in them cannot end the single-quoted script
            ' literals. The two numbers are integers and are written as they are.
            Dim strSearchTypeId As String = HttpUtility.JavaScriptStringEncode(Me.Request.QueryString("SearchTypeId"))
            Dim strProjText As String = HttpUtility.JavaScriptStringEncode(lnkButton.Text)

            Dim strb As New StringBuilder
            strb.Append("<script type=""text/javascript"" language=""javascript"">")
            ' The value is "SearchTypeId|ProjNo|ProjText|LibNo", for example "2|15|Alpha|4", and
            ' it is set on the opener when one exists.
            strb.Append("if (window.opener){ window.opener.returnValue = '" & strSearchTypeId & "|" & intProjNo & "|" & strProjText & "|" & intLibNo & "';}")
            strb.Append("window.returnValue='" & strSearchTypeId & "|" & intProjNo & "|" & strProjText & "|" & intLibNo & "';")
            strb.Append("window.close(); ")
            strb.Append("</script>")


            Me.Response.Write(strb.ToString().Trim())

        End If
    End Sub

    ''' <summary>
    ''' The message lists the user and, when given, the extra info, and the error service's result
    ''' is shown in lblMessage. strAdditionalInfo must not be Nothing, because its Length is read.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)


        Try
            Dim sbMessage As New StringBuilder
            sbMessage.Append("User=" & Session("username"))
            If strAdditionalInfo.Length > 0 Then
                sbMessage.Append("; Additional Info=" & strAdditionalInfo)
            End If
            lblMessage.Text = Services.ErrorHandlingServiceForPopup(ex, sbMessage.ToString)

        Catch ex2 As Exception
            ' If the error service itself fails, the second exception is written straight into the
            ' response under a red heading.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex2.ToString())
        End Try
    End Sub

    Protected Sub imgSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgSearch.Click
        ' A new search goes back to the first page, so an old page number cannot point past the
        ' new results.
        GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize
        GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage

        Bind(Me.Request.QueryString("SearchTypeId"))

        Me.GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
    End Sub
End Class
