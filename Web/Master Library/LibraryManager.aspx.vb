' Runs a library maintenance page: a paged GridView lists the libraries for the current session
' GUID, and its rows can be added, edited and deleted, while two panels copy an existing library
' or add a new one, all through LibraryManagerBL. Every change ends in BindGrid, which fetches one
' page plus a total count and feeds the pager. After that the handler calls PopulatePager and
' re-marks the header and footer rows. Failures go to ExceptionHandler, and results reach the user
' as client-side swal popups that ShowMessage registers.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web
Imports BusinessLogicLayer
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class Master_Library_LibraryManager_
    Inherits PageBase
    ''' <summary>
    ''' Holds the dataset from the latest BindGrid call; it is replaced on every bind, and a new
    ''' page instance starts without it on each request.
    ''' </summary>
    Private objds As System.Data.DataSet
    ''' <summary>
    ''' One business-layer instance shared by all handlers of this request.
    ''' </summary>
    Private objLibraryManagerBL As New LibraryManagerBL()

#Region "Methods"

    ''' <summary>
    ''' Loads the pager's current page into the grid and sets the pager's record count and page
    ''' count. When the page is empty it binds a single blank row, so header and footer still
    ''' render.
    ''' </summary>
    Private Sub BindGrid()
        ' Converts the pager's page number into the number sent to the query by subtracting the
        ' pager's offset, e.g. current page 3 with a difference of 1 gives 2.
        Dim pagenumber As Integer = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference

        objds = New DataSet()
        ' Table 0 is expected to hold the rows of the requested page, and table 1 the total record
        ' count in its first cell.
        objds = objLibraryManagerBL.GetLibraryManagerWithPaging("", pagenumber, GridViewPager1.PagerDataContainerSize, SessionManager.GUID)
        ' Stays hidden unless rows come back, so an empty list shows no pager.
        GridViewPager1.Visible = False
        Dim totalRecords As Integer = 0

        ' totalRecords stays 0 when the count table has no rows.
        If (Not objds.Tables(1) Is Nothing) Then
            If (objds.Tables(1).Rows.Count > 0) Then
                totalRecords = CType(objds.Tables(1).Rows(0)(0), Integer)
            End If
        End If

        ' The record count and page count are set only when the page has rows.
        If objds.Tables(0).Rows.Count > 0 Then
            GridViewPager1.PagerRecordCount = totalRecords

            gvLibraryManager.DataSource = objds
            gvLibraryManager.DataBind()

            ' Decimal.Divide keeps the fraction that integer division would drop; e.g. 23 records
            ' at 10 per page gives 2.3, which Math.Ceiling turns into 3 pages.
            Dim pageCount = Decimal.Divide(totalRecords, GridViewPager1.PagerDataContainerSize)
            GridViewPager1.PagerMaxPageIndex = Math.Ceiling(Convert.ToDouble(pageCount))
            GridViewPager1.Visible = True
        Else
            ' With no data the GridView would have no header or footer row, yet callers set
            ' HeaderRow and FooterRow right after binding and the footer holds the insert box. The
            ' blank row has an empty lblId, so RowDataBound hides it.
            Dim dr As DataRow = objds.Tables(0).NewRow()
            objds.Tables(0).Rows.Add(dr)
            objds.Tables(0).AcceptChanges()

            gvLibraryManager.DataSource = objds
            gvLibraryManager.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Builds a context string from the session user, company, project and any extra info, hands it
    ''' with the exception to Services.ErrorHandlingService, and shows the text it returns as an
    ''' error popup.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim strBuild As New StringBuilder()
            strBuild.Append(("User=" & Session("username")))
            strBuild.Append(("; CurrentCompany=" & Session("CurrentCompany")))
            strBuild.Append(("; CurrentProject=" & Session("CurrentProject")))
            ' strAdditionalInfo must not be Nothing, because .Length on Nothing throws and drops
            ' into the fallback below.
            If strAdditionalInfo.Length > 0 Then
                strBuild.Append(("; Additional Info=" & strAdditionalInfo))
            End If
            ShowMessage(Services.ErrorHandlingService(ex, strBuild.ToString()), "error")
        Catch ex1 As Exception
            ' Fallback when error handling itself fails: writes a red heading and the second
            ' exception's full text straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex1.ToString())
        End Try
    End Sub

#End Region

#Region "Functions/Procedures"

#Region "Page Events"

    ''' <summary>
    ''' Base Page_Load runs first, then the message label is cleared on every request. Only the
    ''' first request sets up the pager, binds page one, builds the pager links and fills the
    ''' library dropdown; postbacks leave rebinding to the handlers.
    ''' </summary>
    Protected Overrides Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        lblMessage.Visible = False
        lblMessage.InnerText = String.Empty

        Try
            If Not Page.IsPostBack Then
                'Setup the pager.
                GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize

                'Set the selected page to be the first page.
                GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
                BindGrid()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                FillLibraryList()
            End If
            ' Header cells render as th inside thead and the footer inside tfoot. This needs
            ' HeaderRow and FooterRow to exist, which the blank-row case in BindGrid ensures.
            gvLibraryManager.UseAccessibleHeader = True
            gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
            gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Fills the copy-source dropdown with a placeholder of value 0 followed by the session's
    ''' libraries. btnCopy_Click reads value 0 as no selection.
    ''' </summary>
    Private Sub FillLibraryList()
        ' A local instance that shadows the page-level field of the same name.
        Dim objLibraryManagerBL As New LibraryManagerBL()
        Dim dtRef As DataTable
        dtRef = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)
        ddlLibrary.Items.Add(New ListItem("..Select Library..", 0))
        If dtRef.Rows.Count > 0 Then
            ddlLibrary.DataSource = dtRef
            ' Columns(...).ToString() yields the column name, so each item's text comes from
            ' Lib_Name and its value from Lib_No.
            ddlLibrary.DataTextField = dtRef.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = dtRef.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()
        End If
        ' Starts with the placeholder selected.
        ddlLibrary.SelectedValue = 0
    End Sub


    ''' <summary>
    ''' Leaves edit mode by setting EditIndex to -1, then rebinds the same page so every row shows
    ''' its read-only template again.
    ''' </summary>
    Protected Sub gvLibraryManager_RowCancelingEdit(sender As Object, e As GridViewCancelEditEventArgs) Handles gvLibraryManager.RowCancelingEdit
        lblMessage.Visible = False
        lblMessage.InnerText = String.Empty
        Try
            gvLibraryManager.EditIndex = -1
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            gvLibraryManager.UseAccessibleHeader = True
            gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
            gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Handles only the "Save" command, whose name comes from the footer's txtNewName box. It
    ''' checks for a duplicate, inserts the name, and then returns to page one.
    ''' </summary>
    Protected Sub gvLibraryManager_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvLibraryManager.RowCommand
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = String.Empty

            If e.CommandName = "Save" Then
                lblMessage.Visible = True
                lblMessage.InnerText = ""

                Dim cmplno As Integer = 0
                Dim cmplName As String = ""

                Dim txtName As TextBox = DirectCast(gvLibraryManager.FooterRow.FindControl("txtNewName"), TextBox)

                ' Empty input becomes Nothing; the insert below runs only when the box has text.
                If txtName.Text <> "" Then
                    cmplName = txtName.Text
                Else
                    cmplName = Nothing
                End If

                ' Check Duplicate record validation 
                For Each row As GridViewRow In gvLibraryManager.Rows
                    ' Compares the trimmed label text with the untrimmed input, and only checks
                    ' rows bound on the current page, so names on other pages are not seen.
                    Dim gridCommName As Label = TryCast(row.FindControl("lblName"), Label)
                    If Not gridCommName Is Nothing AndAlso ((gridCommName.Text.ToString().Trim() = cmplName)) Then
                        ShowMessage("Record already exists", "error")
                        Return
                    End If
                Next

                ' After inserting, the grid goes back to page one and the pager links are rebuilt,
                ' so the view starts from the first page again.
                If txtName.Text <> "" Then
                    objLibraryManagerBL.LibraryManagerInsert(cmplName, SessionManager.GUID, Session("username"))
                    GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
                    BindGrid()
                    GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                    gvLibraryManager.UseAccessibleHeader = True
                    gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
                    gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter

                    ShowMessage("Record saved successfully", "success")
                Else
                    lblMessage.Visible = True
                    lblMessage.InnerText = "Please enter some data"
                End If
            End If
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Hides data rows whose lblId label is empty, which is how the placeholder row from BindGrid's
    ''' empty case stays out of view.
    ''' </summary>
    Protected Sub gvLibraryManager_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvLibraryManager.RowDataBound
        Try

            If e.Row.RowType = DataControlRowType.DataRow Then
                For Each cell As DataControlFieldCell In e.Row.Cells
                    For Each control As System.Web.UI.Control In cell.Controls
                        ' The same row-level lookup repeats for every control in every cell, so
                        ' the result only depends on the row. A row without lblId would throw here
                        ' and go to ExceptionHandler.
                        Dim id As Label = TryCast(e.Row.FindControl("lblId"), Label)
                        If (id.Text = "") Then
                            e.Row.Visible = False
                        End If

                        Dim button As LinkButton = TryCast(control, LinkButton)
                    Next
                Next
            End If
        Catch ex As Exception
            Dim exstr As New StringBuilder()
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the library whose id sits in the row's lblId label, then rebinds from page one.
    ''' </summary>
    Protected Sub gvLibraryManager_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvLibraryManager.RowDeleting
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            Dim row As GridViewRow = gvLibraryManager.Rows(e.RowIndex)

            Dim lblId As Label = TryCast(row.FindControl("lblId"), Label)
            ' CInt throws on empty or non-numeric text, and the catch below reports it.
            objLibraryManagerBL.LibraryManagerDelete(CInt(lblId.Text))

            GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            gvLibraryManager.UseAccessibleHeader = True
            gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
            gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
            ShowMessage("Record deleted successfully", "success")
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Setting EditIndex before rebinding makes the chosen row render its edit template, including
    ''' the txtName box that RowUpdating reads.
    ''' </summary>
    Protected Sub gvLibraryManager_RowEditing(sender As Object, e As GridViewEditEventArgs) Handles gvLibraryManager.RowEditing
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            gvLibraryManager.EditIndex = e.NewEditIndex
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            gvLibraryManager.UseAccessibleHeader = True
            gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
            gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Saves the edited name of one row. An empty box skips the update but still leaves edit mode
    ''' and shows "Please enter some data".
    ''' </summary>
    Protected Sub gvLibraryManager_RowUpdating(sender As Object, e As GridViewUpdateEventArgs) Handles gvLibraryManager.RowUpdating
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            Dim cmplno As Integer = 0
            Dim cmplName As String = ""

            Dim row As GridViewRow = gvLibraryManager.Rows(e.RowIndex)

            Dim lblId As Label = TryCast(row.FindControl("lblId"), Label)
            Dim txtName As TextBox = TryCast(row.FindControl("txtName"), TextBox)

            ' The trimmed text is what gets saved and compared.
            If txtName.Text <> "" Then
                cmplName = txtName.Text.Trim()
                ' Val parses the leading number and yields 0 for non-numeric text, e.g. "12" gives
                ' 12.
                cmplno = Val(lblId.Text)

                ' Check Duplicate record validation 
                For Each Row1 As GridViewRow In gvLibraryManager.Rows
                    ' Any row whose lblName label matches the new name stops the update.
                    Dim lblName As Label = TryCast(Row1.FindControl("lblName"), Label)
                    If Not lblName Is Nothing Then
                        If ((lblName.Text.ToString().Trim() = CStr(cmplName))) Then
                            lblMessage.Visible = True
                            lblMessage.InnerText = "Record already exists"
                            ' Returns before EditIndex is reset, so the row stays in edit mode
                            ' with the message shown.
                            Return
                        End If
                    End If
                Next

                objLibraryManagerBL.LibraryManagerUpdate(cmplno, cmplName)
            End If


            ' Leaves edit mode, then rebinds the current page rather than going back to page one.
            gvLibraryManager.EditIndex = -1
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            gvLibraryManager.UseAccessibleHeader = True
            gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
            gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
            If txtName.Text <> "" Then
                ShowMessage("Record updated successfully", "success")
            Else
                lblMessage.Visible = True
                lblMessage.InnerText = "Please enter some data"
            End If
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the pager when the user moves to another page. It cancels any open edit and
    ''' rebinds, and unlike the other handlers it does not call PopulatePager.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        gvLibraryManager.EditIndex = -1
        BindGrid()
        gvLibraryManager.UseAccessibleHeader = True
        gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
        gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
    End Sub

    ''' <summary>
    ''' Registers a jQuery scroll handler. Once the window scrolls past the header's first recorded
    ''' top, it pins each header cell with a fixed position 40px from the top. Each cell's left and
    ''' width are saved once as attributes, with left reduced by 1 for Firefox and width increased
    ''' by 1 for IE, Chrome and Opera. Scrolling back above that point clears the fixed position.
    ''' </summary>
    Private Sub FreezeHeaderRowUponScroll()
        Dim script As String = "
<script type=""text/javascript"">
var gridview_header_top_position = 0;
$(document).ready(function() {
 $(window).scroll(function() 
{
try{
 var jHeaderRow = $('table.gridview_style tr th');
if(gridview_header_top_position == 0)
 gridview_header_top_position = jHeaderRow.offset().top;

if ($(window).scrollTop() >= gridview_header_top_position) 
 {
 //Persist the value of the left, the width and save them in the attribute
jHeaderRow.each(function() {
 var jHeaderCell = $(this);
if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal.
{
var left = jHeaderCell.offset().left;
var browserInfo = navigator.userAgent.toLowerCase();

//The overlapping border between adjacent cells occurs.
//There is no absolute solution for that. Must apply the workaround for each browser.
if(browserInfo.indexOf('firefox') > -1) //For FireFox
{
jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox
 jHeaderCell.attr('orginal_width', jHeaderCell.width());
}
 else
if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)
{
jHeaderCell.attr('orginal_left', left);
 //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width
 jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);
 }
else
{
jHeaderCell.attr('orginal_left', left);
jHeaderCell.attr('orginal_width', jHeaderCell.width());
}
}
});

jHeaderRow.each(function() {
var jHeaderCell = $(this);
//var left = jHeaderCell.offset().left;

jHeaderCell.css('position', 'fixed');
jHeaderCell.css('top', '40px');

//Restore the left and width after changing cell's position
jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');
jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');
});
}
else
{
jHeaderRow.css('position', ''); //Put it back where the orginal position belongs
jHeaderRow.css('top', gridview_header_top_position + 'px');
}
} catch(e) {alert(e);}
});
}); 
</script>
    "
        ' The "script_scroll" key registers the script once per request, and False means the
        ' script text carries its own script tags.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", script, False)
        Return
    End Sub

    ''' <summary>
    ''' Copies the library chosen in ddlLibrary under the name typed in txtNewLibrary. The checks
    ''' run in order: a library must be selected, the name must not match a name on the current
    ''' page, and the name must not be empty. Validation messages go to the copy panel's label.
    ''' </summary>
    Protected Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = String.Empty
            lblMessage.Visible = True
            lblMessage.InnerText = ""

            Dim cmplno As Integer = 0
            Dim cmplName As String = ""

            Dim LibNumber As Integer
            Dim NewLibraryName As String

            cmplName = txtNewLibrary.Text.Trim()

            'check Select Library DropDown
            If ddlLibrary.SelectedValue = 0 Then
                lblMessagepnlCopy.InnerText = ""
                lblMessagepnlCopy.Visible = True
                lblMessagepnlCopy.InnerText = "Please select Library to copy"
                Return
            End If

            ' The dropdown's string value is converted implicitly to Integer.
            LibNumber = ddlLibrary.SelectedValue
            NewLibraryName = txtNewLibrary.Text.Trim()

            ' Check Duplicate record validation 
            For Each row As GridViewRow In gvLibraryManager.Rows
                Dim gridCommName As Label = TryCast(row.FindControl("lblName"), Label)
                ' cmplName holds the same trimmed text as NewLibraryName.
                If Not gridCommName Is Nothing AndAlso ((gridCommName.Text.ToString().Trim() = cmplName)) Then
                    ShowMessage("Record already exists", "error")
                    Return
                End If
            Next

            ' After the copy, the grid returns to page one so the pager starts from the first
            ' page.
            If NewLibraryName <> "" Then
                objLibraryManagerBL.LibraryManagerCopy(LibNumber, NewLibraryName, SessionManager.GUID)
                GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
                BindGrid()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                gvLibraryManager.UseAccessibleHeader = True
                gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
                gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
                ShowMessage("Library Copied successfully", "success")
            Else
                lblMessagepnlCopy.Visible = True
                lblMessagepnlCopy.InnerText = "Please enter some data"
            End If
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the name typed in the add panel. The name is not trimmed, and IsNullOrEmpty rejects
    ''' only empty input, so a name of spaces gets through. A duplicate is judged against the
    ''' trimmed names on the current grid page.
    ''' </summary>
    Protected Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = String.Empty
            lblMessage.Visible = True
            lblMessage.InnerText = ""

            Dim cmplno As Integer = 0
            Dim cmplName As String = ""

            Dim NewLibraryName As String
            NewLibraryName = txtAddNewLibrary.Text

            If String.IsNullOrEmpty(NewLibraryName) Then
                lblMessagepnlCopy.Visible = True
                lblMessagepnlCopy.InnerText = "Library Name Can not be Blank !!"
                Return
            End If

            ' Check Duplicate record validation 
            For Each row As GridViewRow In gvLibraryManager.Rows
                Dim gridCommName As Label = TryCast(row.FindControl("lblName"), Label)
                If Not gridCommName Is Nothing AndAlso ((gridCommName.Text.ToString().Trim() = NewLibraryName)) Then
                    lblMessagepnlCopy.Visible = True
                    lblMessagepnlCopy.InnerText = "Library Name Already Exists !!!! !!"
                    Return
                End If
            Next

            If txtAddNewLibrary.Text <> "" Then
                objLibraryManagerBL.LibraryManagerInsert(NewLibraryName, SessionManager.GUID, Session("username"))
                ShowMessage("Record saved successfully", "success")
                ' Besides the swal popup from ShowMessage, a plain browser alert is also
                ' registered under its own key, so the user sees two notices.
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "msgbox", "alert('Record saved successfully');", True)

                GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
                BindGrid()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                gvLibraryManager.UseAccessibleHeader = True
                gvLibraryManager.HeaderRow.TableSection = TableRowSection.TableHeader
                gvLibraryManager.FooterRow.TableSection = TableRowSection.TableFooter
            Else
                lblMessage.Visible = True
                lblMessage.InnerText = "Please enter some data"
            End If
        Catch ex As Exception
            Dim exstr As New StringBuilder
            exstr.Append("User=" & Session("username"))
            exstr.Append("; ConnectionStringName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, exstr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Selected value 0 shows the copy panel and 1 shows the add panel. Any other value leaves both
    ''' panels as they are, and the panel message is hidden in every case.
    ''' </summary>
    Protected Sub RadioButtonList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonList1.SelectedIndexChanged
        lblMessagepnlCopy.Visible = False
        If RadioButtonList1.SelectedValue = 0 Then
            Copypnl.Visible = True
            Addpnl.Visible = False
        ElseIf RadioButtonList1.SelectedValue = 1 Then
            Addpnl.Visible = True
            Copypnl.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Emits swal({title:'', text:..., type:...}), with doubled braces escaping String.Format. For
    ''' example, ("Record saved successfully", "success") gives swal({title:'', text:'Record saved
    ''' successfully', type:'success'}).
    ''' </summary>
    Protected Sub ShowMessage(ByVal Message As String, ByVal MessageType As String)
        ' appName is read from the ModuleName setting but not used below.
        Dim appName As String = System.Configuration.ConfigurationManager.AppSettings("ModuleName")
        Dim cstext3 As String = String.Format("swal({{title:'{0}', " + "text:'{1}', type:'{2}'}});", "", Message, MessageType)
        Dim msg As StringBuilder = New StringBuilder()
        msg.Append("<script language='javascript'>")
        msg.Append(cstext3)
        msg.Append("</script>")
        ' Every call uses the key "ajax". ScriptManager skips a script already registered with the
        ' same type and key, so only the first message of a request is emitted.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", msg.ToString, False)
    End Sub
#End Region

#End Region

End Class
