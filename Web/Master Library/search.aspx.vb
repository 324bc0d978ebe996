' A search popup that fills a paged grid from one of several search queries, chosen by the
' PageType query string value, and passes the chosen row's value back to the window that opened
' it. Page_Load copies TaskType and ProjNo into hidden fields on the first request, resets the
' pager and calls Bind. After that, the pager's BindDataContainer event and the search image
' button call Bind again with the same PageType. Bind reads the first table of the returned
' dataset as the page's rows and the first cell of the second table as the total record count.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports BusinessLogicLayer
Imports System.Text

Public Class Master_Library_Search
    Inherits PageBase 'System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents txtSearch As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents imgSearch As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents gvSearch As Global.System.Web.UI.WebControls.GridView

    Protected WithEvents GridViewPager1 As Global.Pager

    Protected WithEvents hdProjNo As Global.System.Web.UI.WebControls.HiddenField

    Protected WithEvents hdTaskType As Global.System.Web.UI.WebControls.HiddenField

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Holds the latest search results; Bind replaces it with a new DataSet on each call so rows
    ''' from an earlier bind never carry over.
    ''' </summary>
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

    Protected WithEvents Body As New Global.System.Web.UI.HtmlControls.HtmlGenericControl()

    Private Sub Bind(ByVal intPageType As Integer)
        Dim objSearchBL As SearchBL = New SearchBL()
        Dim intLibNo As Integer
        Dim strSearch As String = ""

        Dim pageIndex As Integer
        Dim totalNumberOfRecords As Integer

        ' Turns the pager's page number into the data page index, e.g. with a difference of 1,
        ' pager page 3 asks for data page 2.
        pageIndex = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference

        objds = New DataSet()

        ' intLibNo stays 0 when LibNo is absent; only the library searches (cases 2, 4, 6 and 8)
        ' pass it on, and a non-numeric value makes Convert.ToInt32 throw.
        If Request.QueryString("LibNo") <> String.Empty Then
            intLibNo = Convert.ToInt32(Request.QueryString("LibNo").ToString())
        End If

        ' An empty box sends "" to the query as the search term.
        If (Me.txtSearch.Text <> "") Then
            strSearch = CType(txtSearch.Text.Trim(), String)
        End If

        ' Case 5 runs no query and leaves objds as the empty DataSet created above.
        Select Case intPageType
            Case 1  ' Master Material Search (Engineering)
                objds = objSearchBL.GetMaterialMasterSearchPaging(strSearch, pageIndex, GridViewPager1.PagerDataContainerSize)
            Case 2  ' Material Library Search (Engineering)
                objds = objSearchBL.GetMaterialLibrarySearchPaging(strSearch, intLibNo, pageIndex, GridViewPager1.PagerDataContainerSize)
            Case 3  ' Master Labour Search (Engineering)
                objds = objSearchBL.GetLabourMasterSearchPaging(strSearch, pageIndex, GridViewPager1.PagerDataContainerSize)
            Case 4  ' Labour Library Search (Engineering)
                objds = objSearchBL.GetLabourLibrarySearchPaging(strSearch, intLibNo, pageIndex, GridViewPager1.PagerDataContainerSize)
            Case 5  ' Master Equipment Search (Engineering)
            Case 6  ' Equipment Library Search (Engineering)
                objds = objSearchBL.GetEquipmentLibrarySearchPaging(strSearch, intLibNo, pageIndex, GridViewPager1.PagerDataContainerSize)
            Case 7  ' WBS Task List Search (Engineering)
                ' Cases 7 and 8 read the hidden fields filled in Page_Load, so the page must first
                ' be opened with TaskType (and ProjNo for case 7) in the query string, or CType
                ' fails on the empty value.
                objds = objSearchBL.GetWBSTaskList(strSearch, CType(hdTaskType.Value, Integer), CType(hdProjNo.Value, Integer), pageIndex, GridViewPager1.PagerDataContainerSize)
            Case 8  ' Task Library Task List Search (Engineering)
                objds = objSearchBL.GetTaskLibraryTaskList(strSearch, intLibNo, CType(hdTaskType.Value, Integer), pageIndex, GridViewPager1.PagerDataContainerSize)
        End Select


        GridViewPager1.Visible = False ' by default pager control should not be visible

        '#############Set Total Number of records and bind grid############

        totalNumberOfRecords = 0
        ' The count stays 0 when the second table has no rows.
        If (Not objds.Tables(1) Is Nothing) Then
            If (objds.Tables(1).Rows.Count > 0) Then
                totalNumberOfRecords = CInt(objds.Tables(1).Rows(0)(0))
            End If
        End If

        If objds.Tables(0).Rows.Count > 0 Then
            'total record count is to be fetched from the database
            GridViewPager1.PagerRecordCount = totalNumberOfRecords ' display record count on screen
            gvSearch.DataSource = objds
            gvSearch.DataBind()

            'Following dividion is to populate the total number of pages
            Dim total As Double = Decimal.Divide(totalNumberOfRecords, GridViewPager1.PagerDataContainerSize)
            Dim roundUp As Integer = CInt(Math.Ceiling(total))
            GridViewPager1.PagerMaxPageIndex = CInt(Math.Ceiling(total))
            GridViewPager1.Visible = True
        Else
            ' Binding Nothing clears rows left from an earlier search, so the grid shows as empty.
            gvSearch.DataSource = Nothing
            gvSearch.DataBind()
        End If

    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        Try

        Catch ex As Exception
            ' Passes the name of the current method as the extra information for the logged error.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' The base page's load runs first; setup happens only on the first request because postbacks
    ''' rebind through the pager event or the search button.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        MyBase.Page_Load(sender, e)

        If Not Page.IsPostBack Then


            Dim dsRecipient As New DataSet()

            If Request.QueryString("TaskType") <> String.Empty Then
                Me.hdTaskType.Value = Convert.ToInt32(Request.QueryString("TaskType").ToString())
            End If

            If Request.QueryString("ProjNo") <> String.Empty Then
                Me.hdProjNo.Value = Convert.ToInt32(Request.QueryString("ProjNo").ToString())
            End If

            ' The PageType text is converted to Integer implicitly; without PageType in the query
            ' string, ToString fails on Nothing.
            Dim intPageType As Integer = Me.Request.QueryString("PageType").ToString()

            ' Resets the page size and the first page before Bind so the first query asks for the
            ' first data page; PopulatePager runs after Bind so the record count and page count
            ' are already set.
            GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize
            GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
            Bind(intPageType)
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)

        End If
    End Sub

    ''' <summary>
    ''' Raised by the pager to rebind; setting EditIndex to -1 takes any row out of edit mode before
    ''' the new page is bound.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        Me.gvSearch.EditIndex = -1
        Dim intPageType As Integer = Me.Request.QueryString("PageType").ToString()
        Bind(intPageType)
    End Sub

    Protected Sub gvSearch_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles gvSearch.RowCommand

    End Sub

    ''' <summary>
    ''' Not wired with Handles, so it runs only where a grid button names it as its click handler.
    ''' The row value comes from the button's CommandArgument, trimmed; when it is blank nothing is
    ''' written and the window stays open.
    ''' </summary>
    Protected Sub btnGridName_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim btn As Button = CType(sender, Button)
        Dim CommandNameValue As String = btn.CommandName
        Dim CommandArgumentValue As String
        CommandArgumentValue = btn.CommandArgument.ToString().Trim()
        Dim strReturnValue As String

        If CommandArgumentValue <> "" Then
            strReturnValue = Convert.ToString(CommandArgumentValue)
        Else
            strReturnValue = String.Empty
        End If

        If strReturnValue <> "" Then
            Dim sb As New StringBuilder()
            sb.Append("<script type=""text/javascript"">")
            ' JavaScriptStringEncode escapes quotes and control characters so the value cannot end
            ' the single-quoted script literal early.
            sb.Append("window.returnValue='" & System.Web.HttpUtility.JavaScriptStringEncode(strReturnValue) & "';")
            sb.Append(" window.close(); ")
            sb.Append("</script>")
            Response.Write(sb.ToString().Trim())
        End If
    End Sub

    Protected Sub gvSearch_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvSearch.RowCreated


    End Sub

    ''' <summary>
    ''' Builds a user and detail string and shows the message from
    ''' Services.ErrorHandlingServiceForPopup in lblMessage; if that step itself throws, the second
    ''' exception is written straight to the response under a red heading.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)

        Try
            Dim additionalInfo As StringBuilder = New StringBuilder()
            additionalInfo.Append("User=" & Session("username"))

            If strAdditionalInfo.Length > 0 Then
                additionalInfo.Append("; Additional Info=" & strAdditionalInfo)
            End If

            Me.lblMessage.Visible = True
            Me.lblMessage.InnerText = Services.ErrorHandlingServiceForPopup(ex, additionalInfo.ToString())
        Catch ex2 As Exception
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex2.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' A new search goes back to the first page at the initial page size, in the same order as the
    ''' first load: reset, Bind, then PopulatePager.
    ''' </summary>
    Protected Sub imgSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgSearch.Click
        Me.GridViewPager1.PagerDataContainerSize = Me.GridViewPager1.PagerInitialDataContainerSize
        Me.GridViewPager1.PagerCurrentPage = Me.GridViewPager1.FirstPage

        Bind(CInt(Me.Request.QueryString("PageType")))
        Me.GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
    End Sub

End Class
