' An ASP.NET page for browsing a material library tree and keeping the quality-check tests of one
' material: test name, description, good and moderate min/max values, and unit. Choosing a library
' fills the unit list and the tree. Selecting a material node stores its numbers in hidden fields,
' and every later handler reads those fields back. BindGrid loads the tests for that library and
' material, either normal or deleted rows depending on chkDeleted, and pages them through
' GridViewPager1. Add, update and delete all send a parameter dictionary to the same
' MaterialLibChkDelete call, and only Test_Id and Status differ between them. Hidden fields and
' ViewState carry the selection between postbacks.
Imports System.Data
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Master_Library_MaterialQualityCheck
    Inherits PageBase

    Dim objds As DataSet
    ''' <summary>
    ''' This objMaterialQualityCheckBL is used to create object of MaterialQualityCheckBL class
    ''' </summary>
    ''' <remarks></remarks>
    Dim objMaterialQualityCheckBL As New BusinessLogicLayer.MaterialQualityCheckBL

    ''' <summary>
    ''' The save handler compares hdnAddNewOrUpdateMode against these values. AddNew (0) sends a new
    ''' record with Test_Id 0, and Update (1) resends the test held in hdTestId. Node selection and
    ''' the grid's Edit command set Update, and only btnAdd_Click sets AddNew.
    ''' </summary>
    Public Enum enmAddNewOrUpdateMode
        AddNew = 0
        Update = 1
    End Enum

    ''' <summary>
    ''' Gets the Session Profile
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    ''' <summary>
    ''' Gets the Application Instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property
    ''' <summary>
    ''' This method is used to Page Load Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overloads Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The shared PageBase load logic runs first, then this page's own steps, on every request
        ' including postbacks.
        MyBase.Page_Load(sender, e)
        Try
            ' Search page type 2 is set on every load, not only the first one, and DefaultSetting
            ' sets the same value again.
            hdSearchPageType.Value = 2
            Dim intlibno As Integer
            ' A tree id other than "-1" in hdnSearchNodeTreeID comes from a search (see
            ' SearchMaterialPopUp_SearchText_SearchSelected). It causes the tree to be rebuilt
            ' from the root with that id as the search target. Because the field is reset to "-1"
            ' right after, the rebuild happens once per search.
            If hdnSearchNodeTreeID.Value <> "-1" Then

                If ddlLibrary.SelectedItem IsNot Nothing Then
                    ' intlibno starts at 0, so it is replaced only when the selected value is not
                    ' 0. A library value of "5" gives 5, and "0" leaves it at 0 either way.
                    If ddlLibrary.SelectedItem.Value <> intlibno Then
                        intlibno = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                    End If
                End If

                hdLibId.Value = intlibno
                ' The omitted optional arguments mean no parent node and parent number 0, so the
                ' tree is rebuilt at root level.
                PopulateTreeview_LibraryWise(intlibno, , , hdnSearchNodeTreeID.Value.ToString().Trim())
            End If

            ' This reset must come after the rebuild above, or the search id would be lost before
            ' it is used.
            hdnSearchNodeTreeID.Value = "-1"

            ' First request only. Unless "PagerRecordCount" was put in ViewState earlier,
            ' Convert.ToInt32 of Nothing gives 0, so the pager starts empty.
            If Not IsPostBack Then
                ViewState("PagerPageIndex") = 1
                GridViewPager1.PopulatePager(Convert.ToInt32(ViewState("PagerRecordCount")))
                SearchMaterialPopUp.SearchType = 2
                ' The tree is first built for library 0, before the library list is filled.
                PopulateTreeview_LibraryWise(0)
                Session.Item("SelectedLibrary") = 1
                DefaultSetting()
                Session.Item("XMLdt") = Nothing
                ' The library list is bound before "Select" is inserted at index 0, so the
                ' placeholder stays first and selected. Its value is also the text "Select", which
                ' is why the handlers below rewrite that value to 0 before converting it to an
                ' Integer.
                FillLibraryList()
                ddlLibrary.Items.Insert(0, "Select")
                ddlLibrary.SelectedIndex = 0
                chkDeleted.Checked = False


            End If
        Catch Threadex As Threading.ThreadAbortException
            'Do Nothing - Certain server side tasks such as Response.Redirect(), Server.Transfer() or Response.End() cause asp.net to throw ThreadAbortException
        Catch ex As Exception
            ' The user name and current project go to ExceptionHandler as context, and the handler
            ' shows the resulting message in lblMessage.
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' This method is used to bind mateirak Quality check grid
    ''' </summary>
    ''' <param name="intPageNo"></param>
    ''' <param name="intLibNo"></param>
    ''' <param name="MaterialNo"></param>
    ''' <remarks></remarks>

    Private Sub BindGrid(ByVal intPageNo As Integer, ByVal intLibNo As Integer, ByVal MaterialNo As Integer)

        ' This local instance hides the page-level field of the same name, so each bind uses a
        ' fresh business object.
        Dim objMaterialQualityCheckBL As New BusinessLogicLayer.MaterialQualityCheckBL
        ' Converts the pager's page number to the index FilterDataPageWise expects. For example,
        ' if the difference is 1, page 3 becomes index 2.
        Dim intPageIndex As Integer = intPageNo - GridViewPager1.DataContainerPageIndexPageNumberDifference
        Dim dt As New DataTable

        ' The checkbox picks the source. Unchecked loads active tests, and checked loads tests
        ' whose status marks them as deleted.
        If chkDeleted.Checked = False Then
            dt = objMaterialQualityCheckBL.GetMaterialQualityCheck(intLibNo, MaterialNo)
        Else
            dt = objMaterialQualityCheckBL.GetMaterialQualityCheck_Deleted(intLibNo, MaterialNo)
        End If

        GridViewPager1.Visible = False
        Dim intRecordCount As Integer = 0
        If (Not dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                ' The first column of the first row is read as the total record count, not the row
                ' count. The data layer must put the total there for paging to work.
                intRecordCount = CType(dt.Rows(0)(0), Integer)
            End If
        End If

        If dt.Rows.Count > 0 Then
            GridViewPager1.PagerRecordCount = intRecordCount
            ' Only the rows for the requested page are bound, using PagerDataContainerSize rows
            ' per page.
            gvMaterialQuality.DataSource = Services.FilterDataPageWise(dt, intPageIndex, GridViewPager1.PagerDataContainerSize)
            gvMaterialQuality.DataBind()

            ' The page count is the ceiling of total records over page size. For example, 23
            ' records at 10 per page gives 2.3, which rounds up to 3 pages.
            Dim dblPageCount As Double = CDec(intRecordCount) / CDec(GridViewPager1.PagerDataContainerSize)
            Dim intPageCount As Integer = CType(Math.Ceiling(dblPageCount), Integer)
            GridViewPager1.PagerMaxPageIndex = Math.Ceiling(dblPageCount)
            GridViewPager1.Visible = True
            ' The pager is redrawn around the requested page only after its record count and max
            ' index are set above.
            GridViewPager1.PopulatePager(intPageNo)
        Else
            ' With no rows, the grid is bound to Nothing so it shows empty, and the pager stays
            ' hidden from the earlier step.
            gvMaterialQuality.DataSource = Nothing
            gvMaterialQuality.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' This method is used to fill Unit dropdown 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillUnit()

        ' This local DataSet hides the page-level objds. When library 0 is selected it stays empty
        ' with no tables, so the unit list keeps whatever items it already had.
        Dim objds As New DataSet
        Dim blMasterData As New BusinessLogicLayer.MaterialLibraryBL
        ' Callers rewrite the "Select" placeholder to 0 before this runs, so this comparison sees
        ' a number.
        If ddlLibrary.SelectedItem.Value = 0 Then
            gvMaterialQuality.DataSource = Nothing
            gvMaterialQuality.DataBind()
        Else
            objds = blMasterData.GetMaterialMasterData(ddlLibrary.SelectedValue, SessionManager.GUID)
        End If
        If objds.Tables.Count > 0 Then
            ' Table index 5 of the master data set is taken as the unit list, bound with Unit_Name
            ' as text and Unit_No as value. GetProjectDetails later selects a unit from this list.
            If objds.Tables(5).Rows.Count > 0 Then
                ddlUnit.DataSource = objds.Tables(5)
                ddlUnit.DataTextField = objds.Tables(5).Columns("Unit_Name").ToString()
                ddlUnit.DataValueField = objds.Tables(5).Columns("Unit_No").ToString()
                ddlUnit.DataBind()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This method is used to fill Library dropdown
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillLibraryList()

        ' Libraries come from the business layer for the current session GUID. If none are
        ' returned, the dropdown is left unbound and only gets the "Select" placeholder.
        Dim objLibraryManagerBL As New BusinessLogicLayer.LibraryManagerBL
        Dim dtLibraryList As DataTable = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)

        If dtLibraryList.Rows.Count > 0 Then
            ddlLibrary.DataSource = dtLibraryList
            ddlLibrary.DataTextField = dtLibraryList.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = dtLibraryList.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' This method is used to Default setting Path
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DefaultSetting()
        Dim ProcessedDs As DataSet = Nothing

        Dim objDocumentManagementService As New DocumentManagementService.DocumentManagementService

        ' Looks up the storage path configured for the Material document type.
        ProcessedDs = objDocumentManagementService.GetDocumentPath(Constants.DocTypeID.Material, SessionManager.GUID)

        If ProcessedDs.Tables(0).Rows.Count > 0 Then
            ' The path is read from the third column of the first row and kept in hdFilePath for
            ' the client side.
            hdFilePath.Value = ProcessedDs.Tables(0).Rows(0)(2).ToString().Trim()
        End If
        hDDocType.Value = "Material"
        hdDocTypeID.Value = Constants.DocTypeID.Material
        ' Resets every selection field to 0 so no node, material, test or library is selected on
        ' first load.
        hdSelectedNode.Value = 0
        hdMaterialNo.Value = 0
        hdMaterialNo.Value = 0
        hdTestId.Value = 0
        hdLibId.Value = 0
        hdSearchPageType.Value = 2
    End Sub

    ''' <summary>
    ''' This method is used to Populate treeview Library wise
    ''' </summary>
    ''' <param name="intLibraryNo"></param>
    ''' <param name="objParentNode"></param>
    ''' <param name="intParentNodeNo"></param>
    ''' <param name="strSearchNodeTreeID"></param>
    ''' <remarks></remarks>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        ' Loads one level of the tree. It returns the children of intParentNodeNo (0 for the root)
        ' and adds them under objParentNode, or at root level when that is Nothing.
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        ' The library number becomes the search popup's autocomplete context key, so each tree
        ' rebuild also resets what the search works against.
        SearchMaterialPopUp.AutoExtenderContextKey = intLibraryNo
        Dim lstTreeMaterialNode As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
        lstTreeMaterialNode = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
        ' Passes group and leaf icons plus the search tree id. Callers pass "-1" when no search
        ' target is in effect.
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialLibrary, lstTreeMaterialNode, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

    End Sub

    ''' <summary>
    ''' This method is used to Click action on Back button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub backBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles backBtn.Click
        ' Leaves the add/edit form and restores the grid, the add buttons and the deleted-filter
        ' checkbox.
        divGrid.Visible = True
        divAddGroup.Visible = False
        icobtnAdd.Visible = True
        btnAdd.Visible = True
        chkDeleted.Visible = True
    End Sub

    ''' <summary>
    ''' This method is used to perform operation on expansion of treeview node
    ''' </summary>
    ''' <param name="parentNode"></param>
    ''' <param name="intParentNodeNo"></param>
    ''' <remarks></remarks>
    Protected Sub TreeNodeExpand(ByVal parentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            ' Rewrites the placeholder's own value to 0, so the Integer conversion on the next
            ' line does not fail.
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If

            Dim intLibno As Integer = ddlLibrary.SelectedItem.Value
            ' The expanded node's value path is kept for the client side.
            hdNodePath.Value = parentNode.ValuePath

            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibno Then
                    intLibno = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If


            hdLibId.Value = intLibno

            ' Constants.ISTREENODESELECT decides where the search target comes from. When it is
            ' off, the hidden field is used. When it is on, the popup's current selection is used
            ' if there is one, otherwise the hidden field.
            If Not Constants.ISTREENODESELECT Then
                ' The children of the expanded node are loaded under it, so the tree grows one
                ' level per expand.
                PopulateTreeview_LibraryWise(intLibno, parentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())
            Else
                If SearchMaterialPopUp.SelectedItemValue1 IsNot Nothing Then
                    PopulateTreeview_LibraryWise(intLibno, parentNode, intParentNodeNo, SearchMaterialPopUp.SelectedItemValue1.ToString().Trim())
                Else
                    PopulateTreeview_LibraryWise(intLibno, parentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())
                End If
            End If

        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sb.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' This method is used to perform operation on selection of treeview node
    ''' </summary>
    ''' <param name="objSelectedNode"></param>
    ''' <remarks></remarks>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected

        Try
            ' Any node selection returns the page to grid mode and clears earlier messages.
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            divAddGroup.Visible = False
            divGrid.Visible = True
            btnAdd.Visible = True
            icobtnAdd.Visible = True
            chkDeleted.Visible = True
            lblGroupMessage.Visible = False

            Dim strSelectedVal As String = ""
            Dim arValues() As String
            ' ViewState "SaveRecord" is set just around the tree rebuild in
            ' SearchMaterialPopUp_SearchText_SearchSelected. A selection handled while it is set
            ' takes the else branch, which only accepts the node whose tree id equals the searched
            ' id.
            If ViewState("SaveRecord") Is Nothing Then
                If Not objSelectedNode Is Nothing Then
                    ' Node values have the form "type;number;treeId". For example, "50;123;7"
                    ' gives node type 50, material 123 and tree id 7.
                    arValues = objSelectedNode.Value.Split(";"c)
                    ' hdMaterialNo is cleared first, so a group selection leaves it at 0 and
                    ' btnAdd_Click then refuses to open the add form.
                    hdMaterialNo.Value = 0
                    hdSelectedNode.Value = Convert.ToInt32(arValues(1)) 'Selected Material No
                    hdChildCount.Value = objSelectedNode.ChildNodes.Count
                    hdNodeType.Value = Convert.ToInt32(arValues(0)) 'Selected Material NodeType
                    ' Type 50 is treated as a material record and stored in hdMaterialNo. Any
                    ' other type is stored as a group in hdGroupMaterialNo.
                    If hdNodeType.Value = 50 Then
                        hdMaterialNo.Value = Convert.ToInt32(arValues(1)) 'Selected Material No for blank record
                    Else
                        hdGroupMaterialNo.Value = Convert.ToInt32(arValues(1)) ' selected Material no for group
                    End If
                    hdNodePath.Value = objSelectedNode.ValuePath
                    hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                    hdnTreeviewId.Value = arValues(2)
                    If ddlLibrary.SelectedItem.Value = "Select" Then
                        ddlLibrary.SelectedItem.Value = 0
                    End If

                    Dim intLibNo As Integer = ddlLibrary.SelectedItem.Value
                    If ddlLibrary.SelectedItem IsNot Nothing Then
                        If ddlLibrary.SelectedItem.Value <> intLibNo Then
                            intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                        End If
                    End If
                    hdLibId.Value = intLibNo

                    ' The grid reloads at page 1 for the chosen material. For a group node this
                    ' passes material 0.
                    Bindgrid(1, intLibNo, hdMaterialNo.Value)

                End If

            Else
                If Not objSelectedNode Is Nothing Then
                    arValues = objSelectedNode.Value.Split(";"c)
                    ' Only the node matching the search target updates the selection, so other
                    ' nodes touched during the rebuild are ignored.
                    If arValues(2).ToString().Trim() = hdnSearchNodeTreeID.Value.ToString().Trim() Then

                        hdMaterialNo.Value = 0
                        hdSelectedNode.Value = Convert.ToInt32(arValues(1)) 'Selected Material No
                        hdChildCount.Value = objSelectedNode.ChildNodes.Count
                        hdNodeType.Value = Convert.ToInt32(arValues(0)) 'Selected Material NodeType
                        If hdNodeType.Value = 50 Then
                            hdMaterialNo.Value = Convert.ToInt32(arValues(1)) 'Selected Material No for blank record
                        Else
                            hdGroupMaterialNo.Value = Convert.ToInt32(arValues(1)) ' selected Material no for group
                        End If
                        hdNodePath.Value = objSelectedNode.ValuePath
                        hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                        hdnTreeviewId.Value = arValues(2)
                        If ddlLibrary.SelectedItem.Value = "Select" Then
                            ddlLibrary.SelectedItem.Value = 0
                        End If

                        Dim intLibNo As Integer = ddlLibrary.SelectedItem.Value
                        If ddlLibrary.SelectedItem IsNot Nothing Then
                            If ddlLibrary.SelectedItem.Value <> intLibNo Then
                                intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                            End If
                        End If
                        hdLibId.Value = intLibNo

                        Bindgrid(1, intLibNo, hdMaterialNo.Value)
                    End If

                End If
            End If


            ' Re-runs the client tree-search setup after the postback. The "pageLoad" key means
            ' only one such registration is made per request.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearchLibraryTree();", True)

        Catch ex As UnauthorizedAccessException
            lblMessage.Visible = True
            lblMessage.InnerText = ex.Message.Trim().ToString()
        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' This method is used to handle exception
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <param name="strAdditionalInfo"></param>
    ''' <remarks></remarks>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            ' Services.ErrorHandlingService turns the exception and context into the text shown in
            ' lblMessage.
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exHandler As Exception
            ' If producing that message fails too, a red "Error in Application" heading and the
            ' handler's exception text are written straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exHandler.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' This method is used to perform action related to serach popup
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SearchMaterialPopUp_SearchText_SearchSelected() Handles SearchMaterialPopUp.SearchText_SearchSelected

        ' Rewrites the placeholder value to 0 before the Integer conversion. The same check
        ' repeats just below.
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If

        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibno As Integer = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibno Then
                intLibno = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        hdLibId.Value = intLibno
        ' Nothing happens unless the popup holds a selected item.
        If SearchMaterialPopUp.SelectedItemValue1 IsNot Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            ' The search id is kept in hdnSearchNodeTreeID, so the next Page_Load rebuilds the
            ' tree around it once more and then resets it to "-1".
            hdnSearchNodeTreeID.Value = SearchMaterialPopUp.SelectedItemValue1.ToString().Trim()
            ' Rebuilds from the root with the searched id while "SaveRecord" is set, so
            ' TreeNodeSelected only accepts the matching node.
            PopulateTreeview_LibraryWise(intLibno, , , SearchMaterialPopUp.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearchLibraryTree();", True)
        End If
    End Sub

    ''' <summary>
    ''' This method is used to perform action on selectedindexchanged event of dropdown
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub ddlLibrary_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLibrary.SelectedIndexChanged
        ' Session "XMLdt" is cleared before anything else, so it is dropped even if the rest
        ' fails.
        Session.Item("XMLdt") = Nothing
        Try


            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            ' The unit list is filled first so later edits can select a unit from the new library.
            FillUnit()
            ' The tree is rebuilt from the root for the new library with no search target.
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, , , "-1")
            ' After the page's controls are cleared, hdMaterialNo is set to 0, so no material
            ' counts as selected until a node is picked again.
            CommonFunctions.ClearControl(Page.Controls)
            hdMaterialNo.Value = 0

        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))

            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' This method is used to perform action on select and delete
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvMaterialQuality_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvMaterialQuality.RowCommand
        ' Rewrites the placeholder value to 0 so the Integer conversion below succeeds for both
        ' commands.
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If

        Dim intLibno As Integer = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibno Then
                intLibno = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        hdLibId.Value = intLibno

        ' Edit reads the test id from the row's lblTestId label, loads that test into the form and
        ' switches to form mode. Reset is hidden while editing.
        If e.CommandName = "Edit" Then
            hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
            Dim row As GridViewRow = CType(CType(e.CommandSource, LinkButton).NamingContainer, GridViewRow)
            Dim strTestId As String = CType(row.FindControl("lblTestId"), Label).Text.Trim()

            hdTestId.Value = Convert.ToInt32(strTestId)
            lblGroupMessage.Visible = False
            lblGroupMessage.InnerText = ""

            ' The lookup uses the material currently held in hdMaterialNo, not a value from the
            ' row.
            GetProjectDetails(intLibno, hdMaterialNo.Value, hdTestId.Value)
            divGrid.Visible = False
            btnAdd.Visible = False
            chkDeleted.Visible = False
            icobtnAdd.Visible = False
            divAddGroup.Visible = True
            imgbtnReset.Visible = False

        ElseIf e.CommandName = "Delete" Then

            ' Delete rebuilds the whole record from the row's labels and resends it with Status 0.
            ' This marks the test as deleted rather than removing it, so it then appears when
            ' chkDeleted is checked.
            Dim row As GridViewRow = CType(CType(e.CommandSource, LinkButton).NamingContainer, GridViewRow)
            Dim strTestId As String = CType(row.FindControl("lblTestId"), Label).Text.Trim()
            Dim strTestname As String = CType(row.FindControl("lblTestName"), Label).Text.Trim()
            Dim strTestDesc As String = CType(row.FindControl("lblTestDescription"), Label).Text.Trim()
            ' The unit label text is converted to an Integer before the Try block. A non-numeric
            ' value therefore fails outside this method's own catch.
            Dim intUnit As String = CType(row.FindControl("lblUnitNo"), Label).Text.Trim()
            Dim strUnit As Integer = Convert.ToInt32(intUnit)
            hdTestId.Value = Convert.ToInt32(strTestId)
            Dim strTestGoodmax As String = CType(row.FindControl("lblGoodMax"), Label).Text.Trim()
            Dim strTestGoodmin As String = CType(row.FindControl("lblGoodMin"), Label).Text.Trim()
            Dim strModMax As String = CType(row.FindControl("lblModMax"), Label).Text.Trim()
            Dim strModMin As String = CType(row.FindControl("lblModMin"), Label).Text.Trim()

            Try

                Dim objMaterialQualityCheckBL As New BusinessLogicLayer.MaterialQualityCheckBL
                Dim dtDeleterecord As New DataTable
                lblGroupMessage.Visible = False
                lblGroupMessage.InnerText = ""

                Dim htParam As New Dictionary(Of String, Object)

                htParam.Add("@Test_Id", hdTestId.Value)
                htParam.Add("@Test_Name", strTestname)
                htParam.Add("@Test_Desc", strTestDesc)
                htParam.Add("@Good_Min", strTestGoodmin)
                htParam.Add("@Good_Max", strTestGoodmax)
                htParam.Add("@Moderate_Min", strModMin)
                htParam.Add("@Moderate_Max", strModMax)
                htParam.Add("@Lib_No", intLibno)
                htParam.Add("@Material_No", hdMaterialNo.Value)
                htParam.Add("@Unit_No", strUnit)
                htParam.Add("@Status", 0)
                htParam.Add("@User_Name", Session("UserName"))
                htParam.Add("@Comp_Name", Session("CompName"))

                objMaterialQualityCheckBL.MaterialLibChkDelete(htParam)

                ' The grid reloads at page 1, and the form fields are cleared after the delete.
                Bindgrid(1, intLibno, hdMaterialNo.Value)
                Clear()
                txtTestName.Focus()
                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Record deleted successfully!"


            Catch ex As Exception
                Dim sb As StringBuilder = New StringBuilder()
                sb.Append("User=" & Session("username"))
                sb.Append("RoleId=" & Session("RoleId"))
                ExceptionHandler(ex, sb.ToString())
            End Try
        End If

    End Sub
    ''' <summary>
    ''' This method is used to perform action on RowDataBound event of gvMaterialQuality
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvMaterialQuality_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvMaterialQuality.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The same lblStatus label is translated once per cell. After the first pass its
                ' text is already "Normal" or "Deleted", so the later passes change nothing.
                For Each cell As DataControlFieldCell In e.Row.Cells
                    Dim lblStatus As Label = TryCast(e.Row.FindControl("lblStatus"), Label)
                    ' Status code "1" shows as "Normal" and "0" as "Deleted". Any other value is
                    ' left as it is.
                    If lblStatus.Text = "1" Then

                        lblStatus.Text = "Normal"
                    ElseIf lblStatus.Text = "0" Then
                        lblStatus.Text = "Deleted"
                    End If


                Next

            End If

        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' This method is used to get quality check detail by filtering on lib no, material no & test Id
    ''' </summary>
    ''' <param name="intLibNo"></param>
    ''' <param name="MaterialNo"></param>
    ''' <param name="TestId"></param>
    ''' <remarks></remarks>
    Private Sub GetProjectDetails(ByVal intLibNo As Integer, ByVal MaterialNo As Integer, ByVal TestId As Integer)

        Dim dtCostSel As DataTable
        Dim objMaterialQualityCheckBL As New BusinessLogicLayer.MaterialQualityCheckBL
        ' Loads one test by library, material and test id. Only the first returned row fills the
        ' form.
        dtCostSel = objMaterialQualityCheckBL.GetMaterialQualSelected(intLibNo, MaterialNo, TestId)
        If dtCostSel.Rows.Count > 0 Then
            Dim dr As DataRow = dtCostSel.Rows(0)
            If dtCostSel.Rows.Count > 0 Then

                txtTestName.Text = dr("Test_Name").ToString().Trim()
                txtTestDes.Text = dr("test_DESC").ToString().Trim()

                txtGoodMax.Text = dr("Good_max").ToString().Trim()
                txtGoodMin.Text = dr("Good_min").ToString().Trim()
                txtModerateMax.Text = dr("Moderate_Max").ToString().Trim()
                txtModerateMin.Text = dr("Moderate_Min").ToString().Trim()
                ' Only status 1 writes "Normal". Any other status leaves txtstatus unchanged.
                If dr("Status").ToString().Trim() = 1 Then
                    txtstatus.Text = "Normal"
                End If

                ' The unit is selected only if its number is in the list FillUnit bound. Otherwise
                ' the current selection stays.
                If Not ddlUnit.Items.FindByValue(dr("Unit_No")) Is Nothing Then
                    ddlUnit.SelectedValue = dr("Unit_No")
                Else

                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' This method is used to save material quality check
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub imgbtnSaveMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgbtnSaveMaterial.Click
        Dim objQualityCheckBL As New BusinessLogicLayer.MaterialQualityCheckBL
        Dim dtDeleterecord As New DataTable
        Dim htParam As Dictionary(Of String, Object)
        Dim lsttest As New List(Of String)
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblGroupMessage.Visible = False
            lblGroupMessage.InnerText = ""

            ' Name is checked before description, so only one message shows at a time. The min/max
            ' fields are not checked here.
            If txtTestName.Text.Trim() = "" Then
                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Please enter Test name"
                Exit Sub
            ElseIf txtTestDes.Text.Trim() = "" Then
                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Please enter Test Description"
                Exit Sub
            End If
            ' The form is hidden before the name check, so a "Name already exists." message
            ' appears with the grid showing.
            btnAdd.Visible = True
            icobtnAdd.Visible = True
            divGrid.Visible = True
            divAddGroup.Visible = False

            Dim objMaterialQualityCheckBL As New BusinessLogicLayer.MaterialQualityCheckBL
            Dim dtupdateRecord As New DataTable
            Dim dtAvailable As New DataTable

            ' The hidden field holds "0" or "1", and that string is compared to the enum's numeric
            ' value.
            If hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew Then
                ' For a new test the name check passes test id 0. Any row returned means the name
                ' is taken and nothing is saved.
                dtAvailable = objMaterialQualityCheckBL.CheckMaterialTestNameAvailable(txtTestName.Text.Trim(), 0, SessionManager.GUID)

                If dtAvailable.Rows.Count > 0 Then
                    lblGroupMessage.Visible = True
                    lblGroupMessage.InnerText = "Name already exists."
                    Exit Sub
                Else
                    htParam = New Dictionary(Of String, Object)
                    ' A new record is sent with Test_Id 0 and Status 1 through the same call used
                    ' for update and delete.
                    htParam.Add("@Test_Id", 0)
                    htParam.Add("@Test_Name", txtTestName.Text)
                    htParam.Add("@Test_Desc", txtTestDes.Text)
                    htParam.Add("@Good_Min", txtGoodMin.Text)
                    htParam.Add("@Good_Max", txtGoodMax.Text)
                    htParam.Add("@Moderate_Min", txtModerateMin.Text)
                    htParam.Add("@Moderate_Max", txtModerateMax.Text)
                    htParam.Add("@Lib_No", hdLibId.Value)
                    htParam.Add("@Material_No", hdMaterialNo.Value)
                    ' The unit is whatever is selected in ddlUnit, which FillUnit fills for the
                    ' current library.
                    htParam.Add("@Unit_No", ddlUnit.SelectedValue)
                    htParam.Add("@Status", 1)
                    htParam.Add("@User_Name", Session("UserName"))
                    htParam.Add("@Comp_Name", Session("CompName"))

                    objMaterialQualityCheckBL.MaterialLibChkDelete(htParam)

                End If

                ' The add path reloads the grid but does not clear the form, unlike the update
                ' path.
                Bindgrid(1, hdLibId.Value, hdMaterialNo.Value)

                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Record saved successfully!"

            Else

                ' For an update the check passes the edited test's id along with the name.
                dtAvailable = objMaterialQualityCheckBL.CheckMaterialTestNameAvailable(txtTestName.Text.Trim(), hdTestId.Value, SessionManager.GUID)

                If dtAvailable.Rows.Count > 0 Then
                    lblGroupMessage.Visible = True
                    lblGroupMessage.InnerText = "Name already exists."
                Else
                    lblGroupMessage.Visible = False
                    lblGroupMessage.InnerText = ""

                    htParam = New Dictionary(Of String, Object)
                    ' The update sends the edited test's id with Status 1, so an update also sets
                    ' the record back to normal status.
                    htParam.Add("@Test_Id", hdTestId.Value)
                    htParam.Add("@Test_Name", txtTestName.Text)
                    htParam.Add("@Test_Desc", txtTestDes.Text)
                    htParam.Add("@Good_Min", txtGoodMin.Text)
                    htParam.Add("@Good_Max", txtGoodMax.Text)
                    htParam.Add("@Moderate_Min", txtModerateMin.Text)
                    htParam.Add("@Moderate_Max", txtModerateMax.Text)
                    htParam.Add("@Lib_No", hdLibId.Value)
                    htParam.Add("@Material_No", hdMaterialNo.Value)
                    htParam.Add("@Unit_No", ddlUnit.SelectedValue)
                    htParam.Add("@Status", 1)
                    htParam.Add("@User_Name", Session("UserName"))
                    htParam.Add("@Comp_Name", Session("CompName"))

                    objMaterialQualityCheckBL.MaterialLibChkDelete(htParam)
                    ' The form is cleared and the grid reloaded at page 1 after a successful
                    ' update.
                    Clear()
                    txtTestName.Focus()
                    Bindgrid(1, hdLibId.Value, hdMaterialNo.Value)

                    lblGroupMessage.Visible = True
                    lblGroupMessage.InnerText = "Record modified successfully!"

                End If
            End If

        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' This method is used to click operation on add new button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ' The deleted-filter checkbox is hidden even when no material is selected and the form
        ' stays closed.
        chkDeleted.Visible = False
        Try
            ' A material must be selected first. hdMaterialNo is non-zero only after a type-50
            ' node is selected, so groups and the initial state give "Please Select Material".
            If hdMaterialNo.Value <> 0 Then

                lblGroupMessage.Visible = False
                lblGroupMessage.InnerText = ""
                ' The string values "True"/"false" are converted to Boolean when assigned to
                ' Visible.
                divAddGroup.Visible = "True"
                btnAdd.Visible = "false"
                icobtnAdd.Visible = False
                divGrid.Visible = "False"
                ' Marks the form as a new record and empties its fields.
                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                Clear()
            Else
                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Please Select Material"
                Exit Sub
            End If

        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' This method is used to perform action on reset button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub imgbtnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnReset.Click
        Clear()
    End Sub
    ''' <summary>
    ''' This method is used to clear values from respective components
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Clear()
        ' Empties every text box on the add/edit form. Hidden fields and the unit selection are
        ' left unchanged.
        txtTestName.Text = ""
        txtTestDes.Text = ""
        txtGoodMax.Text = ""
        txtGoodMin.Text = ""
        txtModerateMax.Text = ""
        txtModerateMin.Text = ""
        txtBad.Text = ""
        txtstatus.Text = ""
    End Sub
    ''' <summary>
    ''' This method is used to handle action on cancelling edit
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvMaterialQuality_RowCancelingEdit(ByVal sender As Object, ByVal e As GridViewCancelEditEventArgs) Handles gvMaterialQuality.RowCancelingEdit

    End Sub
    ''' <summary>
    ''' This method is used to perfom action on Row Editing event of grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvMaterialQuality_RowEditing(ByVal sender As Object, ByVal e As GridViewEditEventArgs) Handles gvMaterialQuality.RowEditing

    End Sub

    ''' <summary>
    ''' This method is used to perfom action on Row Deleting event of grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub gvMaterialQuality_RowDeleting(ByVal sender As Object, ByVal e As GridViewDeleteEventArgs) Handles gvMaterialQuality.RowDeleting

    End Sub

    ''' <summary>
    ''' This method is used to set freeze technique for tree view
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FreezeHeaderRowUponScroll()
        ' Builds a jQuery script for the table with class gridview_style. Once the window scrolls
        ' past the header row's top, each header cell is fixed at 40px from the top, keeping its
        ' saved left offset and width. That offset and width are adjusted per browser so
        ' neighbouring borders line up. Scrolling back clears the fixed position.
        Dim jsScrollingHeader As String = _
            vbCrLf & _
            "<script type=""text/javascript"">" & vbCrLf & _
            "var gridview_header_top_position = 0;" & vbCrLf & _
            "$(document).ready(function() {" & vbCrLf & _
            " $(window).scroll(function() " & vbCrLf & _
            "{" & vbCrLf & _
            "try{" & vbCrLf & _
            " var jHeaderRow = $('table.gridview_style tr th');" & vbCrLf & _
            "if(gridview_header_top_position == 0)" & vbCrLf & _
            " gridview_header_top_position = jHeaderRow.offset().top;" & vbCrLf & _
            vbCrLf & _
            "if ($(window).scrollTop() >= gridview_header_top_position) " & vbCrLf & _
            " {" & vbCrLf & _
            " //Persist the value of the left, the width and save them in the attribute" & vbCrLf & _
            "jHeaderRow.each(function() {" & vbCrLf & _
            " var jHeaderCell = $(this);" & vbCrLf & _
            "if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal." & vbCrLf & _
            "{" & vbCrLf & _
            "var left = jHeaderCell.offset().left;" & vbCrLf & _
            "var browserInfo = navigator.userAgent.toLowerCase();" & vbCrLf & _
            vbCrLf & _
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
            vbCrLf & _
            "jHeaderRow.each(function() {" & vbCrLf & _
            "var jHeaderCell = $(this);" & vbCrLf & _
            "//var left = jHeaderCell.offset().left;" & vbCrLf & _
            vbCrLf & _
            "jHeaderCell.css('position', 'fixed');" & vbCrLf & _
            "jHeaderCell.css('top', '40px');" & vbCrLf & _
            vbCrLf & _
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

        ' The string carries its own script tags, so it is registered with automatic tag wrapping
        ' turned off.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", jsScrollingHeader, False)
    End Sub

    ''' <summary>
    ''' This method is used to perform action on check changed event of deleted checkbox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub chkDeleted_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDeleted.CheckedChanged
        Dim intLibno As Integer
        ' The placeholder maps to library 0. Any other value is converted from the selected item.
        If ddlLibrary.SelectedItem.Value = "Select" Then
            intLibno = 0
        Else
            intLibno = ddlLibrary.SelectedItem.Value
        End If
        ' Switching between normal and deleted tests always restarts at page 1 for the current
        ' material.
        Bindgrid(1, intLibno, hdMaterialNo.Value)


    End Sub

    ''' <summary>
    ''' The pager's page change rebinds from hdLibId and hdMaterialNo, so those fields must already
    ''' hold the current selection.
    ''' </summary>
    Protected Sub GridViewPager1_BindDataContainer() Handles GridViewPager1.BindDataContainer
        BindGrid(GridViewPager1.PagerCurrentPage, hdLibId.Value, hdMaterialNo.Value)
    End Sub


End Class
