' Code-behind for a page that lists, adds, edits and deletes unit records in a GridView, ten rows
' per page, with paging driven by a separate GridViewPager control. BindGrid is the single point
' that fetches a page from UnitLibraryBL and stores the total record count and last page number in
' ViewState. The pager handlers and row events then read those values to repopulate the pager.
' Pager window bounds travel between requests in the ViewState keys Pagerprev, PagerNext and
' Pagercount, which the pager also updates through its PrevNextCount and ViewStateCount events.
' Every handler routes exceptions to ExceptionHandler with user context appended.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports System.Text
Imports System.Data.SqlClient
Imports System.Configuration

Partial Public Class Master_Library_UnitLibrary
    Inherits PageBase

    ''' <summary>
    ''' Holds the DataSet from the most recent BindGrid call: table 0 has the page rows and table 1
    ''' has the total count.
    ''' </summary>
    Private objds As DataSet
    ''' <summary>
    ''' One business-layer instance per page request, shared by the fetch, insert, update, delete
    ''' and usage-check calls.
    ''' </summary>
    Dim objUnitLibraryBL As New UnitLibraryBL()

#Region "Pagination"
    ''' <summary>
    ''' Leaves edit mode and clears the status message before rebinding, so no stale edit row or
    ''' message carries over to the new page.
    ''' </summary>
    Protected Sub GridViewPager_GridViewPagerbtnFirst_Click() Handles GridViewPager.GridViewPagerbtnFirst_Click
        Try

            gvUnitLibrary.EditIndex = -1
            lblMessage.Text = ""

            'Bind Grid First Page
            BindGrid(1)

            'Repopulate the Pager control Index and PageSize 
            GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), 1, 10)
        Catch ex As Exception
            ' Error context carries the session user and company name so the logged failure can be
            ' traced to who was paging.
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Comp=" & Session("CompName"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Moves to the final page and rebuilds the pager so that page is the last slot of a ten-button
    ''' window.
    ''' </summary>
    Protected Sub GridViewPager_GridViewPagerbtnLast_Click() Handles GridViewPager.GridViewPagerbtnLast_Click
        Try
            gvUnitLibrary.EditIndex = -1
            lblMessage.Text = ""

            'Bind Grid Last Page
            BindGrid(Convert.ToInt32(ViewState("PagerMaxPageIndex")))

            'Repopulate the Pager control Index and PageSize            
            Dim a As Double
            ' The Integer count divided by 10 gives a Double, so a partial last page is kept: 237
            ' records give 23.7.
            a = Convert.ToDouble(Convert.ToInt32(ViewState("PagerRecordCount")) / 10)
            Dim b As Integer
            ' Ceiling turns 23.7 into 24, the last page number.
            b = Convert.ToInt32(System.Math.Ceiling(a))

            ' The window starts nine pages earlier: with 24 pages the pager shows pages 15 to 24.
            GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), b - 9, 10)
            ViewState("Pagerprev") = b - 9
            ViewState("PagerNext") = b

            'Change Button Color and Enable Disable
            GridViewPager.LastButtonSetting()
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Comp=" & Session("CompName"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Binds the page stored in PagerNext, then shifts the remembered window forward.
    ''' </summary>
    Protected Sub GridViewPager_GridViewPagerbtnNex_Click() Handles GridViewPager.GridViewPagerbtnNex_Click
        Try
            lblMessage.Text = ""
            gvUnitLibrary.EditIndex = -1

            ''Bind Grid Next Page
            BindGrid(Convert.ToInt32(ViewState("PagerNext")))

            'Repopulate the Pager control Index and PageSize
            GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), Convert.ToInt32(ViewState("PagerNext")), 10)
            ' The page just shown becomes the new lower bound, and the upper bound is taken from
            ' Pagercount, which the pager reports through ViewStateCount.
            ViewState("Pagerprev") = Convert.ToInt32(ViewState("PagerNext"))
            ViewState("PagerNext") = ViewState("Pagercount")

            'Change Button Color and Enable Disable
            GridViewPager.NextButtonSetting()
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Comp=" & Session("CompName"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Steps the pager window back ten pages, clamping to page 1 when that would go below the first
    ''' page.
    ''' </summary>
    Protected Sub GridViewPager_GridViewPagerbtnPrev_Click() Handles GridViewPager.GridViewPagerbtnPrev_Click
        Try
            gvUnitLibrary.EditIndex = -1
            lblMessage.Text = ""
            ' For example, Pagerprev 21 binds page 11, while Pagerprev 5 gives -5 and falls back
            ' to page 1.
            If Convert.ToInt32(ViewState("Pagerprev")) - 10 < 1 Then
                'Bind Grid First Page
                BindGrid(1)
                'Repopulate the Pager control Index and PageSize 
                GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), 1, 10)
            Else
                'Bind Grid Previous Page
                BindGrid(Convert.ToInt32(ViewState("Pagerprev")) - 10)
                'Repopulate the Pager control Index and PageSize 
                GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), Convert.ToInt32(ViewState("Pagerprev")) - 10, 10)
            End If
            ViewState("PagerNext") = ViewState("Pagercount")
            ' The pager computes the new lower bound from the old one, so this assignment must
            ' come after the window has been rebuilt.
            ViewState("Pagerprev") = GridViewPager.PreviousButtonSetting(ViewState("Pagerprev"))
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Comp=" & Session("CompName"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Handles a click on a numbered page button; the page number arrives as the repeater command
    ''' argument.
    ''' </summary>
    Protected Sub GridViewPager_GridViewrptPager_ItemCommand_Click(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles GridViewPager.GridViewrptPager_ItemCommand_Click
        Try
            gvUnitLibrary.EditIndex = -1
            lblMessage.Text = ""

            'Bind Grid Selected Page
            BindGrid(e.CommandArgument)
            'Repopulate the Pager control Index and PageSize 
            GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), e.CommandArgument, 10)
            ' Stores the clicked page as the lower bound and that page plus ten as the upper
            ' bound.
            ViewState("Pagerprev") = e.CommandArgument.ToString()
            ViewState("PagerNext") = e.CommandArgument.ToString() + 10
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Comp=" & Session("CompName"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Raised by the pager so its own view of the window bounds is mirrored into this page's
    ''' ViewState.
    ''' </summary>
    Protected Sub GridViewPager_PrevNextCount(ByVal prev As Integer, ByVal nxt As Integer) Handles GridViewPager.PrevNextCount
        ViewState("Pagerprev") = prev
        ViewState("PagerNext") = nxt
    End Sub
    ''' <summary>
    ''' Saves the pager's count, which the next and previous handlers later copy into PagerNext.
    ''' </summary>
    Protected Sub GridViewPager_ViewStateCount(ByVal count As Integer) Handles GridViewPager.ViewStateCount
        ViewState("Pagercount") = count
    End Sub
    ''' <summary>
    ''' Fetches one page of ten units, binds it, and records PagerCurrentPage, PagerRecordCount and
    ''' PagerMaxPageIndex for the pager handlers and row events.
    ''' </summary>
    Private Sub BindGrid(ByVal intPageNo As Integer)
        'Mantatory for Add Pagination
        ViewState("PagerCurrentPage") = intPageNo
        ' The page number is passed on less one, together with the page size of 10 and an empty
        ' first argument.
        Dim StartRowIndex As Integer = intPageNo - 1
        Dim intRecordCount As Integer

        ' Table 1 of the result carries the total record count in its first cell, separate from
        ' the page rows in table 0.
        objds = objUnitLibraryBL.GetUnitMaster("", StartRowIndex, 10, SessionManager.GUID)
        ' Starts at zero so that an empty or missing count table still stores a valid count.
        intRecordCount = 0
        If objds.Tables(1) IsNot Nothing Then
            If objds.Tables(1).Rows.Count > 0 Then
                'Here totalrecords is return in the First Record of Recordset from the database,So get the count and assign
                intRecordCount = CInt(objds.Tables(1).Rows(0)(0))
            End If
        End If

        'Mantatory for Add Pagination
        ViewState("PagerRecordCount") = intRecordCount
        ' The normal path runs only when the current page has at least one data row.
        If objds IsNot Nothing And objds.Tables(0).Rows.Count > 0 Then


            gvUnitLibrary.DataSource = objds
            gvUnitLibrary.DataBind()

            ' Page count is the ceiling of records over ten: 95 records give 9.5 and so 10 pages.
            Dim a As Double
            a = intRecordCount / 10
            Dim b As Integer
            b = CInt(System.Math.Ceiling(a))

            'Mantatory for Add Pagination
            ViewState("PagerMaxPageIndex") = CInt(System.Math.Ceiling(a))

        Else
            ' With no rows, one blank row is added so the grid still renders its footer, where new
            ' names are entered.
            Dim dr As DataRow
            dr = objds.Tables(0).NewRow
            objds.Tables(0).Rows.Add(dr)

            ' Accepting changes marks the blank row as unchanged before binding; RowDataBound
            ' later hides it because its id label is empty.
            objds.Tables(0).AcceptChanges()

            gvUnitLibrary.DataSource = objds
            gvUnitLibrary.DataBind()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Shows the message returned by Services.ErrorHandlingService in lblMessage.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            ' If producing that message fails too, a red heading and the secondary exception's
            ' text are written straight into the response.
            lblMessage.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">" & "Error in Application" & "</h1> <br />" + ex1.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Builds a copy of the configured connection string with the Password and Pwd keys removed,
    ''' for use in error context text.
    ''' </summary>
    Private Shared Function SafeConnectionString() As String
        Try
            Dim csb As New System.Data.Common.DbConnectionStringBuilder()
            csb.ConnectionString = ConfigurationManager.ConnectionStrings("LorvaNorWebConnectionString").ToString
            csb.Remove("Password")
            csb.Remove("Pwd")
            Return csb.ToString()
        Catch ex As Exception
            ' Any failure reading or parsing the setting yields an empty string, so building the
            ' error context cannot throw.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The base page load runs first, before any binding here.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try            
            ' Only the first request binds page 1 and builds the pager; on postbacks the grid and
            ' pager come back from view state until a handler rebinds them.
            If Not Page.IsPostBack Then
                'Pagination
                ViewState("PagerPageIndex") = 1
                BindGrid(1)
                GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), 1, 10)
                'Pagination
            End If
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Leaves edit mode and rebinds the page the user was on, taken from PagerCurrentPage.
    ''' </summary>
    Protected Sub gvUnitLibrary_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvUnitLibrary.RowCancelingEdit
        Try
            gvUnitLibrary.EditIndex = -1
            'For PageIndexChanging
            BindGrid(Convert.ToInt32(ViewState("PagerCurrentPage")))
            GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), Convert.ToInt32(ViewState("PagerCurrentPage")), 10)
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only the Save command is handled: it adds a unit whose name is typed in the grid footer.
    ''' </summary>
    Protected Sub gvUnitLibrary_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles gvUnitLibrary.RowCommand
        Try
            lblMessage.Text = ""
            If (e.CommandName = "Save") Then
                lblMessage.Text = ""
                Dim inOrderNo As Integer = 0
                Dim strName As String = ""

                ' The new name comes from the footer row, so the grid must render its footer even
                ' on an empty page.
                Dim txtNewName As TextBox = CType(gvUnitLibrary.FooterRow.FindControl("txtNewName"), TextBox)

                ' An empty box sets the name to Nothing; no data row matches Nothing, so the loop
                ' below passes and the later check shows the prompt.
                If txtNewName.Text <> "" Then
                    strName = CType(txtNewName.Text, String)
                Else
                    strName = Nothing
                End If
                ' Duplicate check compares the trimmed label text of each row currently bound in
                ' the grid with the new name and stops at the first match.
                For Each row As GridViewRow In gvUnitLibrary.Rows
                    Dim lblName As Label = TryCast(row.FindControl("lblName"), Label)
                    If (lblName.Text.ToString().Trim() = strName) Then
                        lblMessage.Text = "Record Already Exists"
                        Exit Sub
                    End If
                Next

                If txtNewName.Text <> "" Then
                    ' Inserts with order number 0, then returns to page 1 so the refreshed list
                    ' and count are shown.
                    objUnitLibraryBL.UnitMasterInsert(strName, inOrderNo, SessionManager.GUID, Session("username"))
                    BindGrid(1)
                    GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), 1, 10)

                    lblMessage.Text = "Record Saved Successfully"
                Else : lblMessage.Text = "Please Enter Some Data"
                End If



            End If
        Catch ex As Exception

            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For each data row, hides placeholder rows and sets a client-side script on the Delete button
    ''' according to whether the unit is in use.
    ''' </summary>
    Protected Sub gvUnitLibrary_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvUnitLibrary.RowDataBound
        Try
            ' For Delete Confirmation
            If e.Row.RowType = DataControlRowType.DataRow Then
                For Each cell As DataControlFieldCell In e.Row.Cells
                    For Each ctrl As Control In cell.Controls
                        ' The id label is looked up for every control in every cell, so the hide
                        ' and check logic runs once per control.
                        Dim lblId As Label = TryCast(e.Row.FindControl("lblId"), Label)

                        ' An empty id marks the blank placeholder row added by BindGrid, which is
                        ' hidden from view.
                        If lblId.Text = "" Then
                            e.Row.Visible = False
                        End If

                        Dim ibDelete As ImageButton = TryCast(ctrl, ImageButton)
                        If ibDelete IsNot Nothing AndAlso ibDelete.CommandName = "Delete" Then
                            Dim ds As New DataSet
                            ' CheckUnitMaster returns three tables of references to this unit id;
                            ' Val turns non-numeric id text into 0.
                            ds = objUnitLibraryBL.CheckUnitMaster(Val(lblId.Text))
                            ' Only when all three tables are empty can the row be deleted, after a
                            ' browser confirm; otherwise an alert shows and returning false stops
                            ' the postback.
                            If ds.Tables(0).Rows.Count = 0 And ds.Tables(1).Rows.Count = 0 And ds.Tables(2).Rows.Count = 0 Then
                                ibDelete.OnClientClick = "if (!confirm('Are you sure you want to delete this record?')) return false;"
                            Else
                                ibDelete.OnClientClick = "alert('Record is Already in Used,Cannot Delete!');return false;"
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception

            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the unit whose id is in the row's label, then rebinds the current page and pager so
    ''' counts reflect the removal.
    ''' </summary>
    Protected Sub gvUnitLibrary_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvUnitLibrary.RowDeleting
        Try
            lblMessage.Text = ""
            Dim gvRow As GridViewRow = gvUnitLibrary.Rows(e.RowIndex)
            Dim lblId As Label = TryCast(gvRow.FindControl("lblId"), Label)

            ' CInt throws on non-numeric id text, which then goes to the catch block instead of
            ' deleting.
            objUnitLibraryBL.UnitMasterDelete(CInt(lblId.Text))

            'For PageIndexChanging
            BindGrid(Convert.ToInt32(ViewState("PagerCurrentPage")))
            GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), Convert.ToInt32(ViewState("PagerCurrentPage")), 10)
            lblMessage.Text = "Record Deleted Successfully"
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Setting EditIndex before rebinding makes the grid render the edit template for the chosen
    ''' row; the pager is not rebuilt here.
    ''' </summary>
    Protected Sub gvUnitLibrary_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvUnitLibrary.RowEditing
        Try
            lblMessage.Text = ""
            gvUnitLibrary.EditIndex = e.NewEditIndex

            'For PageIndexChanging
            BindGrid(Convert.ToInt32(ViewState("PagerCurrentPage")))

        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves an edited name for the row's id, then leaves edit mode and rebinds the current page.
    ''' </summary>
    Protected Sub gvUnitLibrary_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles gvUnitLibrary.RowUpdating
        Try
            lblMessage.Text = ""

            Dim inOrderNo As Integer = 0
            Dim strName As String = ""

            Dim gvRow As GridViewRow = gvUnitLibrary.Rows(e.RowIndex)
            Dim lblId As Label = TryCast(gvRow.FindControl("lblId"), Label)
            Dim txtName As TextBox = TryCast(gvRow.FindControl("txtName"), TextBox)

            If txtName.Text <> "" Then
                strName = CType(txtName.Text, String)
            Else
                strName = Nothing
            End If


            ' The value named as an order number is the row's id from its label, passed as the key
            ' to UnitMasterUpdate.
            inOrderNo = Val(lblId.Text)

            ' An empty name skips the update and rebind, so the row stays in edit mode with no
            ' message.
            If txtName.Text <> "" Then
                objUnitLibraryBL.UnitMasterUpdate(inOrderNo, strName)

                gvUnitLibrary.EditIndex = -1
                'For PageIndexChanging
                BindGrid(Convert.ToInt32(ViewState("PagerCurrentPage")))
                GridViewPager.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")), Convert.ToInt32(ViewState("PagerCurrentPage")), 10)
                lblMessage.Text = "Record Updated Successfully"
            End If
        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("; " & "Connstr=" & SafeConnectionString())
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
    
End Class
