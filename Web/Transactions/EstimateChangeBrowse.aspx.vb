' Shows a browse page for estimate changes: the user picks a project, walks its task tree, selects
' a node, sets type, reason and date filters, and pages through matching records in a grid. Each
' tree node's Value holds "type;database id;tree id", and handlers parse it to decide what to
' load. The selected node's id and type are kept in hidden fields across postbacks so BindGrid can
' read them later. The first request fills the lists and default dates; a project change loads the
' tree root; expanding a node loads its children on demand; refresh resets the pager and binds the
' grid, and the pager's own event rebinds on later page changes.
Imports BusinessLogicLayer
Imports HighriseEntityFramework
Imports HighriseTreeView
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Math

Partial Class Transactions_EstimateChangeBrowse
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Business object used only by BindGrid to fetch the estimate change rows; a new instance is
    ''' created for each request along with the page.
    ''' </summary>
    Private objEstimateChangeBrowse As New EstimateChangeBrowseBL()

    ''' <summary>
    ''' Typed view of the request's profile, cast from Context.Profile to DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    ''' <summary>
    ''' Typed view of the running application object, cast from Context.ApplicationInstance.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Public Sub LoadHeaderLock()
    End Sub
    ''' <summary>
    ''' Base page handling runs first. Lists and default dates are set only on the first request, so
    ''' on postbacks the user's selections and typed dates survive through view state. The help
    ''' panel is hidden on every request, postbacks included.
    ''' </summary>
    Protected Overrides Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        MyBase.Page_Load(sender, e)

        Try
            If Not IsPostBack Then
                FillDropdownList()
                ' Default window runs from 61 days before the current date up to the current date,
                ' written as day/month/year text; BindGrid later parses these strings back into
                ' dates.
                txtFromRate.Text = Format(Date.Now.AddDays(-61), "dd/MM/yyyy")
                txtToDate.Text = Format(Date.Now, "dd/MM/yyyy")
                GridViewPager1.Visible = False
            End If
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
        divHelp.Visible = False
    End Sub
    ''' <summary>
    ''' Shows the text returned by Services.ErrorHandlingService in lblMessage. If that itself
    ''' throws, it falls back to writing a red heading plus the second exception's text straight
    ''' into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")

        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exx As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exx.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Binds the project, reason and type lists. For projects and reasons, column 0 of the returned
    ''' table is the value and column 1 the display text, and a placeholder with value 0 is inserted
    ''' at the top only when the table has rows. Other handlers treat a value of 0 as "no project
    ''' chosen".
    ''' </summary>
    Private Sub FillDropdownList()

        ''Binding Projects
        Dim dtProject As New DataTable
        Dim objProject As New BusinessLogicLayer.ProjectBL
        ' Project list is filtered by the session GUID and the logged-in user's id; a missing
        ' Session("UserId") makes ToString throw.
        dtProject = objProject.GetProjectList("", SessionManager.GUID, Session("UserId").ToString())
        If dtProject.Rows.Count > 0 Then
            ddlProject.DataSource = dtProject
            ddlProject.DataTextField = dtProject.Columns(1).ToString.Trim
            ddlProject.DataValueField = dtProject.Columns(0).ToString.Trim
            ddlProject.DataBind()
            Dim itm As New ListItem
            itm.Text = "--Select project--"
            itm.Value = 0
            ddlProject.Items.Insert(0, itm)
        End If
        ''End Binding Projects

        ''Binding Reason
        Dim objEditBL As New EditEstimateBL()
        Dim dtReason As New DataTable
        dtReason = objEditBL.GetReason()
        If dtReason.Rows.Count > 0 Then
            ddlReason.DataSource = dtReason
            ddlReason.DataTextField = dtReason.Columns(1).ToString.Trim
            ddlReason.DataValueField = dtReason.Columns(0).ToString.Trim
            ddlReason.DataBind()
            Dim itm As New ListItem
            itm.Value = 0
            itm.Text = "--Select reason--"
            ddlReason.Items.Insert(0, itm)
        End If
        ''End Binding Reason

        ''Binding Types
        Dim dt As New DataTable
        dt.Columns.Add("List", Type.GetType("System.String"))
        dt.Columns.Add("Type", Type.GetType("System.Int32"))
        ' Reads rows 0 through 3 of REESTIMATE_TYPES, taking column 0 as the shown text and column
        ' 1 as the integer value, so the type list always holds four entries.
        For i As Integer = 0 To 3
            dt.Rows.Add()
            dt.Rows(dt.Rows.Count - 1)("List") = REESTIMATE_TYPES(i, 0)
            dt.Rows(dt.Rows.Count - 1)("Type") = REESTIMATE_TYPES(i, 1)
        Next

        If dt.Rows.Count > 0 Then
            ddlType.DataSource = dt
            ddlType.DataTextField = dt.Columns("List").ToString
            ddlType.DataValueField = dt.Columns("Type").ToString
            ddlType.DataBind()
            ' Preselects the type whose value is 1; BindGrid passes the selected value straight to
            ' GetParent.
            ddlType.SelectedValue = 1
        End If
        ''End Binding Types


    End Sub

    ''' <summary>
    ''' Asks TaskBL for the library number tied to a project, passing SessionManager.GUID.
    ''' </summary>
    Private Function GetLibraryNoForProject(intProjectNo As Integer, Guid As Integer) As Integer
        Dim objTask As New TaskBL()
        Return objTask.GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
    End Function

    ''' <summary>
    ''' Fills the tree control. With no parent node it loads the tasks under intParentNodeNo (0 by
    ''' default) as the root level. With a parent, the node's type decides which child list is
    ''' fetched: tasks, materials, labour, equipment, quality checks, work orders or requisitions.
    ''' Node types not listed in the Select Case add nothing. strSearchNodeTreeID is passed on to
    ''' the tree control unchanged.
    ''' </summary>
    Private Sub PopulateTreeview(intProjectNo As Integer, _
                            Optional objParentNode As TreeNode = Nothing, _
                            Optional intParentNodeNo As Integer = 0, _
                            Optional ByVal strSearchNodeTreeID As String = "-1")


        ' Library number is looked up on every call, but only the material, labour and equipment
        ' branches use it.
        Dim intLibraryNo As Integer = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        Dim objTask As New TaskBL()
        Dim strWBSName As String = ""
        Dim strTaskAssignedTo As String = ""
        If objParentNode Is Nothing Then
            Dim objTaskList As List(Of ProjectTask) = Nothing
            objTaskList = objTask.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_Project, _
                                         objTaskList, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", _
                                         objParentNode, strSearchNodeTreeID.ToString.Trim)
        Else
            Dim strTreeID As String = ""
            Dim strTreeText() As String
            Dim enumNodeType As HighriseTreeView.enumNodeTypes
            Dim lngNodeDBID As Integer
            Dim strParentNodeValue = objParentNode.Value
            ' Node values must have at least three ";"-separated parts: type, database id, tree
            ' id. For example "n;42;t" gives id 42 and tree id "t". Fewer parts throw here and are
            ' caught by the calling handler.
            strTreeText = strParentNodeValue.Split(";")
            lngNodeDBID = Convert.ToInt32(strTreeText(1))
            ' Converted to an integer and then implicitly to the enum; a non-numeric first part
            ' throws.
            enumNodeType = Convert.ToInt32(strTreeText(0))

            strTreeID = strTreeText(2).ToString.Trim()
            Select Case enumNodeType
                ' These container-like nodes get their children from the task table by
                ' intParentNodeNo supplied by the tree control, not by the id parsed from the node
                ' value.
                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.WBSElement, HighriseTreeView.enumNodeTypes.TaskGroup
                    Dim objTaskList As List(Of ProjectTask) = Nothing
                    objTaskList = objTask.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_Project, _
                        objTaskList, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", _
                        objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case enumNodeTypes.MaterialsContainerTask
                    Dim objMaterialList As List(Of MaterialLibrary) = Nothing
                    ' Material, labour and equipment children are looked up by the node's database
                    ' id within the project's library.
                    objMaterialList = objTask.GetMaterialRequirementForTaskAndLibrary(lngNodeDBID, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_Material, _
                    objMaterialList, "~\Images\Material-Group.png", "~\Images\Material.png", _
                    objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case enumNodeTypes.LabourContainerTask
                    Dim objLabourList As List(Of Labour) = Nothing
                    objLabourList = objTask.GetLabourRequirementForTaskAndLibrary(lngNodeDBID, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_Labour, _
                    objLabourList, "~\Images\labour-Group.png", "~\Images\Labour.png", _
                    objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case enumNodeTypes.EquipmentsContainerTask
                    Dim objEquipmentList As List(Of EquipmentLibrary) = Nothing
                    objEquipmentList = objTask.GetEquipmentRequirementForTaskAndLibrary(lngNodeDBID, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_Equipment, _
                    objEquipmentList, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", _
                    objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case enumNodeTypes.QualityCheckContainerTask
                    Dim objQualityCheckList As List(Of QualityCheck) = Nothing
                    ' Quality checks depend only on the task id, not on the library.
                    objQualityCheckList = objTask.GetQCRequirementForTask(lngNodeDBID)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_QualityCheck, _
                    objQualityCheckList, "~\Images\quality-check-group.png", "~\Images\quality-check.png", _
                    objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case enumNodeTypes.LabourEstimate
                    ' For estimate nodes the tree id is split on "_": part 0 is the labour id and
                    ' part 2 the estimate id, with part 1 skipped. For example "7_x_15" gives
                    ' labour 7 and estimate 15. Fewer than three parts throw.
                    Dim strIDs() As String = strTreeText(2).Split("_")
                    Dim lngLabourID As Integer = strIDs(0)
                    Dim lngEstID As Integer = strIDs(2)
                    Dim objWorkorderList As List(Of WorkOrder) = Nothing
                    objWorkorderList = objTask.GetWorkOrdersForTaskAndLabour(lngLabourID, lngEstID)
                    ' Work order and requisition leaves are given empty icon paths.
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_WorkOrder, _
                    objWorkorderList, "", "", _
                    objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case enumNodeTypes.MaterialEstimate
                    Dim strIDs() As String = strTreeText(2).Split("_")
                    Dim lngMaterialID As Integer = strIDs(0)
                    Dim lngEstID As Integer = strIDs(2)
                    Dim objRequisitionList As List(Of Requisition) = Nothing
                    objRequisitionList = objTask.GetRequisitionsForTaskAndMaterial(lngMaterialID, lngEstID)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LibraryTree_Requisition, _
                    objRequisitionList, "", "", _
                    objParentNode, strSearchNodeTreeID.ToString.Trim)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Raised by the tree control when a node expands, so children load lazily one level at a time.
    ''' The node's ValuePath is stored so the client side can find the node again after the
    ''' postback.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            hdnNodeValuePath.Value = objParentNode.ValuePath

            ' Project number stays 0 when nothing is selected or the placeholder is chosen. The
            ' check compares the string value with 0 through implicit conversion.
            Dim intCurrentProjectNo As Integer = 0
            If Not ddlProject.SelectedItem Is Nothing Then
                If ddlProject.SelectedItem.Value <> 0 Then
                    intCurrentProjectNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If
            End If

            PopulateTreeview(intCurrentProjectNo, objParentNode, intParentNodeNo)
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the tree root for the newly chosen project. The details panel is shown only for a
    ''' real project (value above 0). The accordion goes back to its first pane, the results pane is
    ''' hidden, and the task label reverts to "All" because no node is selected yet.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlProject.SelectedIndexChanged
        Try
            Dim intCurrentProjectNo As Integer = 0
            If Not ddlProject.SelectedItem Is Nothing Then
                intCurrentProjectNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
            End If
            ' Runs even for the placeholder, in which case the tree is populated for project 0.
            PopulateTreeview(intCurrentProjectNo)

            If intCurrentProjectNo > 0 Then
                divDetails.Visible = True
            Else
                divDetails.Visible = False
            End If
            MyAccordion.SelectedIndex = 0
            AccordionPane2.Visible = False
            lblTaskDetails.Text = "All"
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            strInfoMessage.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
        divHelp.Visible = False
    End Sub

    ''' <summary>
    ''' Stores the selected node's database id (part 1 of its value) and type (part 0) in hidden
    ''' fields. BindGrid later reads the id as its filter. The label gets the node text so the
    ''' results heading can name it.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try

            Dim objBL As New UpdateLibraryRateBL()
            Dim strSplit() As String
            Dim strCheck As String = ""
            lblSearchResult.Text = ""
            MyAccordion.SelectedIndex = 0


            If Not objSelectedNode Is Nothing Then
                strSplit = objSelectedNode.Value.Split(";")
                hdNodeSelected.Value = strSplit(1)
                hdnNodeType.Value = strSplit(0)
                hdnNodeValuePath.Value = objSelectedNode.ValuePath
                lblTaskDetails.Text = objSelectedNode.Text
            End If
            ' Queues the client-side pageLoadSearch call. It uses the same "pageLoad" key as the
            ' refresh handler, so only one is registered per request.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            strInfoMessage.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one page of results. It parses the filter dates, asks GetParent for all matching
    ''' rows, then slices them with Services.FilterDataPageWise. That call returns the page's rows
    ''' in table 0 and the total count in the first cell of table 1. The pager is hidden first and
    ''' shown again only when rows come back. Any parsing or data error is caught and shown through
    ''' ExceptionHandler.
    ''' </summary>
    Private Sub BindGrid()
        Try
        Dim intSelectedNodeId As Integer
        ' With no node selected the id stays 0.
        If hdNodeSelected.Value <> "" Then
            intSelectedNodeId = hdNodeSelected.Value
        End If
        ' Text-to-Date conversion follows the server culture, so the day/month/year defaults only
        ' parse as intended under a matching culture; bad text throws into the catch below.
        Dim dtToDate As Date = txtToDate.Text
        ' Inclusive end of the to-date: one day is added and one second taken away. A to-date of
        ' day D becomes D at 11:59:59 PM. The value is formatted to text and implicitly parsed
        ' back to a Date.
        Dim dtEndOfToDate As Date = Format(DateAdd("s", -1, dtToDate.AddDays(1)), "dd/MMM/yyyy h:mm:ss tt")
        Dim dtParentTask As DataTable = objEstimateChangeBrowse.GetParent(intSelectedNodeId, ddlType.SelectedValue, txtFromRate.Text, dtEndOfToDate, ddlReason.SelectedValue, SessionManager.GUID, 0, 0, 0)
        ' Pager pages are converted to the zero-based index FilterDataPageWise expects by
        ' subtracting the pager's page-number offset.
        Dim intPageIndex As Integer = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference
        Dim dsEstimateChange As New DataSet
        dsEstimateChange = Services.FilterDataPageWise(DirectCast(dtParentTask, DataTable), intPageIndex, GridViewPager1.PagerDataContainerSize)
        GridViewPager1.Visible = False
        Dim iCount As Integer = 0

        If Not dsEstimateChange.Tables(1) Is Nothing Then
            If dsEstimateChange.Tables(1).Rows.Count > 0 Then
                ' Total count of matching rows before paging, defaulting to 0 when table 1 is
                ' empty.
                iCount = dsEstimateChange.Tables(1).Rows(0)(0)
            End If
        End If

        If dsEstimateChange.Tables(0).Rows.Count > 0 Then
            GridViewPager1.PagerRecordCount = iCount
            gvEstimateChangeBrowse.DataSource = dsEstimateChange
            gvEstimateChangeBrowse.DataBind()
            ' Moves the header into a thead section; HeaderRow exists here because rows were just
            ' bound.
            gvEstimateChangeBrowse.HeaderRow.TableSection = TableRowSection.TableHeader
            ' Page count is the total divided by page size, rounded up. For example 45 rows at 20
            ' per page gives 2.25, so 3 pages.
            Dim maxPageIndex As Double = Convert.ToDouble(Decimal.Divide(iCount, GridViewPager1.PagerDataContainerSize))
            Dim intMaxPageIndex = CType(System.Math.Ceiling(maxPageIndex), Integer)
            GridViewPager1.PagerMaxPageIndex = System.Math.Ceiling(maxPageIndex)
            GridViewPager1.Visible = True
        Else
            gvEstimateChangeBrowse.DataSource = Nothing
            gvEstimateChangeBrowse.DataBind()
        End If
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a new search. The pager is reset to the first page before binding so the page index
    ''' starts at zero, and after binding the pager controls are rebuilt around the current page.
    ''' The results pane then opens and the left tree area collapses. BindGrid handles its own
    ''' errors, so this handler has no try block.
    ''' </summary>
    Protected Sub imgbtnRefresh_Click(sender As Object, e As EventArgs) Handles imgbtnRefresh.Click
        GridViewPager1.SetPagerFirstPage()
        BindGrid()
        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
        MyAccordion.SelectedIndex = 1
        AccordionPane2.Visible = True
        lblSearchResult.Text = " - For " + lblTaskDetails.Text
        ' Each Add on the same key replaces the earlier value, so the tree area ends up with the
        ' class lefttreeareahide.
        divInnerLeftsideTree.Attributes.Add("Class", "lefttreearea")
        divInnerLeftsideTree.Attributes.Add("Class", "lefttreeareadisplay")
        divInnerLeftsideTree.Attributes.Add("Class", "lefttreeareahide")
        divSlider.Attributes.Remove("slider")
        divSlider.Attributes.Add("Class", "sliderIn-")
        BtnPinLeftsideTree.Attributes.Add("style", "display: inline-block")
        imgWBS.Attributes.Add("style", "display: inline-block")
        BtnUnPinLeftsideTree.Attributes.Add("style", "display: none")
        Sectionformfull.Attributes.Add("Class", "pinout")
        h2EC.Attributes.Add("style", "color: #00338e;font-size: 18px;margin-bottom: 5px;margin-top: 5px;margin-left: 7px;")
        ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' Raised by the pager when the user moves to another page. It leaves any grid edit mode and
    ''' rebinds with the pager's new current page.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        gvEstimateChangeBrowse.EditIndex = -1
        BindGrid()
    End Sub

    ''' <summary>
    ''' Clears the selected node, restores the default date window, empties the grid and hides the
    ''' pager and results pane. It then rebinds all three lists, which resets them and preselects
    ''' type 1 again. Finally it reruns the project-change handler so the tree and details panel
    ''' match whichever project is now selected.
    ''' </summary>
    Protected Sub imgbtnReset_Click(sender As Object, e As EventArgs) Handles imgbtnReset.Click
        Try
            hdNodeSelected.Value = 0
            txtFromRate.Text = Format(Date.Now.AddDays(-61), "dd/MM/yyyy")
            txtToDate.Text = Format(Date.Now, "dd/MM/yyyy")
            gvEstimateChangeBrowse.DataSource = Nothing
            gvEstimateChangeBrowse.DataBind()
            GridViewPager1.Visible = False
            MyAccordion.SelectedIndex = 0
            AccordionPane2.Visible = False
            lblTaskDetails.Text = ""
            lblSearchResult.Text = ""
            FillDropdownList()
            ddlProject_SelectedIndexChanged(sender, e)
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            strInfoMessage.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For each data row, a date matching the current day is replaced with "Today". The label text
    ''' is parsed, formatted to day/month/year, implicitly parsed back to a Date, and compared with
    ''' today's formatted string. Parsing depends on the server culture, and an unparseable date
    ''' throws into the catch.
    ''' </summary>
    Protected Sub gvEstimateChangeBrowse_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvEstimateChangeBrowse.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim lblDate As Label = DirectCast(e.Row.FindControl("lblDate"), Label)
                If lblDate.Text <> "" Then

                    Dim dtDate As Date = Convert.ToDateTime(lblDate.Text).ToString("dd/MM/yyyy")
                    If dtDate = Format(Date.Now, "dd/MM/yyyy") Then
                        lblDate.Text = "Today"
                    End If

                End If
            End If
        Catch ex As Exception
            Dim strInfoMessage As New StringBuilder
            strInfoMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strInfoMessage.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Builds a jQuery script that pins the grid header while the window scrolls. On the first
    ''' scroll it records the header's original top offset. Once the page scrolls past that point,
    ''' each header cell's left offset and width are saved once in custom attributes, with a
    ''' one-pixel adjustment chosen by browser user agent. The cells are then fixed 40px from the
    ''' top at their saved left and width. Scrolling back above that point clears the header row's
    ''' fixed position.
    ''' </summary>
    Private Sub FreezeHeaderRowUponScroll()
        Dim strFreezeHeader As String
        strFreezeHeader = vbCrLf & _
            "<script type=""text/javascript"">" & vbCrLf & _
            "var gridview_header_top_position = 0;" & vbCrLf & _
            "$(document).ready(function() {" & vbCrLf & _
            " $(window).scroll(function() " & vbCrLf & _
            "{" & vbCrLf & _
            "try{" & vbCrLf & _
            " var jHeaderRow = $('table.gridview_style tr th');" & vbCrLf & _
            "if(gridview_header_top_position == 0)" & vbCrLf & _
            " gridview_header_top_position = jHeaderRow.offset().top;" & vbCrLf & _
            "" & vbCrLf & _
            "if ($(window).scrollTop() >= gridview_header_top_position) " & vbCrLf & _
            " {" & vbCrLf & _
            " //Persist the value of the left, the width and save them in the attribute" & vbCrLf & _
            "jHeaderRow.each(function() {" & vbCrLf & _
            " var jHeaderCell = $(this);" & vbCrLf & _
            "if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal." & vbCrLf & _
            "{" & vbCrLf & _
            "var left = jHeaderCell.offset().left;" & vbCrLf & _
            "var browserInfo = navigator.userAgent.toLowerCase();" & vbCrLf & _
            "" & vbCrLf & _
            "//The overlapping border between adjacent cells occurs." & vbCrLf & _
            "//There is no absolute solution for that. Must apply the workaround for each browser." & vbCrLf & _
            "if(browserInfo.indexOf('firefox') > -1) //For FireFox" & vbCrLf & _
            "{" & vbCrLf & _
            "jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox" & vbCrLf & _
            " jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & _
            "}" & vbCrLf & _
            " else" & vbCrLf & _
            "if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)" & vbCrLf & _
            "{" & vbCrLf & _
            "jHeaderCell.attr('orginal_left', left);" & vbCrLf & _
            " //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width" & vbCrLf & _
            " jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);" & vbCrLf & _
            " }" & vbCrLf & _
            "else" & vbCrLf & _
            "{" & vbCrLf & _
            "jHeaderCell.attr('orginal_left', left);" & vbCrLf & _
            "jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & _
            "}" & vbCrLf & _
            "}" & vbCrLf & _
            "});" & vbCrLf & _
            "" & vbCrLf & _
            "jHeaderRow.each(function() {" & vbCrLf & _
            "var jHeaderCell = $(this);" & vbCrLf & _
            "//var left = jHeaderCell.offset().left;" & vbCrLf & _
            "" & vbCrLf & _
            "jHeaderCell.css('position', 'fixed');" & vbCrLf & _
            "jHeaderCell.css('top', '40px');" & vbCrLf & _
            "" & vbCrLf & _
            "//Restore the left and width after changing cell's position" & vbCrLf & _
            "jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');" & vbCrLf & _
            "jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');" & vbCrLf & _
            "});" & vbCrLf & _
            "}" & vbCrLf & _
            "else" & vbCrLf & _
            "{" & vbCrLf & _
            "jHeaderRow.css('position', ''); //Put it back where the orginal position belongs" & vbCrLf & _
            "jHeaderRow.css('top', gridview_header_top_position + 'px');" & vbCrLf & _
            "}" & vbCrLf & _
            "} catch(e) {alert(e);}" & vbCrLf & _
            "});" & vbCrLf & _
            "}); " & vbCrLf & _
            "</script>" & vbCrLf & _
            "    "
        ' Script tags are already in the string, so automatic tag wrapping is turned off. The
        ' "script_scroll" key keeps the script from being registered twice in one request.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", strFreezeHeader, False)
    End Sub

End Class
