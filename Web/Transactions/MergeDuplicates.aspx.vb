#Region "Import"
Imports BusinessLogicLayer
Imports HighriseEntityFramework
Imports HighriseTreeView
Imports System.Text
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region
Partial Class Transactions_MergeDuplicates
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Page Load"

    ''' <summary>
    ''' Runs the setup only on the first request. GetMergeType inserts its three items without
    ''' clearing the list, so running it on each postback would add them again. On later requests
    ''' the dropdowns and pop-up visibility come back from the page's own state.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The base page's load runs before any control on this page is touched.
        MyBase.Page_Load(sender, e)
        If Not IsPostBack Then
            ' All six search pop-ups start hidden. lnkbtnsearch_Click later shows only the pair
            ' for the chosen merge type.
            SearchLabourPopUp1.Visible = False
            SearchLabourPopUp2.Visible = False
            SearchMaterialPopUp1.Visible = False
            SearchMaterialPopUp2.Visible = False
            SearchTaskPopUp1.Visible = False
            SearchTaskPopUp2.Visible = False
            ' Fills the library list first and then the merge type list. Both must hold a
            ' selection before the search button can build the trees.
            GetLibrary()
            GetMergeType()
        End If
    End Sub

    ''' <summary>
    ''' Gets the libraries for the current session GUID and binds them as value Lib_No and text
    ''' Lib_Name. The placeholder is inserted at index 0 after DataBind, because binding replaces
    ''' the whole item list. If the first table has no rows, the dropdown stays unbound and gets no
    ''' placeholder.
    ''' </summary>
    Private Sub GetLibrary()
        Dim objprojectBl = New ProjectBL()
        Dim ds = New DataSet()
        ' The empty DataSet created above is replaced by the one returned here. The code expects
        ' that result to contain at least one table.
        ds = objprojectBl.GetLibrary(SessionManager.GUID)
        If ds.Tables(0).Rows.Count > 0 Then
            ddlLibrary.DataSource = ds.Tables(0)
            ' Calling ToString on a DataColumn returns its column name, so these two lines set the
            ' field names, not data values.
            ddlLibrary.DataValueField = ds.Tables(0).Columns("Lib_No").ToString()
            ddlLibrary.DataTextField = ds.Tables(0).Columns("Lib_Name").ToString()
            ddlLibrary.DataBind()
            Dim lst = New System.Web.UI.WebControls.ListItem()
            lst.Text = "-- Select Library --"
            ' The integer 0 becomes the string "0". Choosing the placeholder therefore passes
            ' library number 0 to every handler that reads this dropdown.
            lst.Value = 0
            ddlLibrary.Items.Insert(0, lst)
        End If
    End Sub

    ''' <summary>
    ''' Inserts each item at index 0, so the final order is the reverse of the insert order:
    ''' Material (1), Labour (2), Task (3). These three values are the merge type codes that every
    ''' branch on this page tests.
    ''' </summary>
    Private Sub GetMergeType()

        'For MergeType Dropdown list Dynamic 
        Dim lstMaterial As New ListItem
        Dim lstLabour As New ListItem
        Dim lstTask As New ListItem

        ' Task goes in first and ends up last, because Labour and then Material are each inserted
        ' ahead of it.
        lstTask.Text = "Task"
        lstTask.Value = 3
        ddltype.Items.Insert(0, lstTask)
        lstLabour.Text = "Labour"
        lstLabour.Value = 2
        ddltype.Items.Insert(0, lstLabour)
        lstMaterial.Text = "Material"
        lstMaterial.Value = 1
        ddltype.Items.Insert(0, lstMaterial)

    End Sub

#End Region

#Region "Load Treeview For Selected Library"

    ''' <summary>
    ''' Rebuilds both trees from the top level: no parent node, parent number 0 and search ID "-1".
    ''' It uses the selected library and merge type, then shows only the pop-up pair that matches
    ''' the type. Both trees start with the same content, so the user can pick one item on each
    ''' side.
    ''' </summary>
    Protected Sub lnkbtnsearch_Click(sender As Object, e As EventArgs)
        ' Load Treeview for Selected Library
        PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, ddltype.SelectedItem.Value, Nothing, 0, "-1")
        ' The right tree gets exactly the same arguments as the left, so the two sides list the
        ' same library.
        PopulateTreeview_LibraryWise1(ddlLibrary.SelectedItem.Value, ddltype.SelectedItem.Value, Nothing, 0, "-1")

        ' The dropdown value is a string compared with an integer, and VB converts it to a number
        ' first. These are three separate If blocks, but the values 1, 2 and 3 exclude each other,
        ' so at most one block runs.
        If ddltype.SelectedItem.Value = 1 Then 'Create Search Control on Seleted Type
            ' This search type number goes to both pop-ups in the pair unchanged.
            SearchMaterialPopUp1.SearchType = 2
            SearchMaterialPopUp2.SearchType = 2
            SearchMaterialPopUp1.Visible = True
            SearchMaterialPopUp2.Visible = True
            SearchLabourPopUp1.Visible = False
            SearchLabourPopUp2.Visible = False
            SearchTaskPopUp1.Visible = False
            SearchTaskPopUp2.Visible = False
        End If
        If ddltype.SelectedItem.Value = 2 Then 'Create Search Control on Selected Type
            SearchLabourPopUp1.SearchType = 17
            SearchLabourPopUp2.SearchType = 17
            SearchLabourPopUp1.Visible = True
            SearchLabourPopUp2.Visible = True
            SearchMaterialPopUp1.Visible = False
            SearchMaterialPopUp2.Visible = False
            SearchTaskPopUp1.Visible = False
            SearchTaskPopUp2.Visible = False
        End If
        If ddltype.SelectedItem.Value = 3 Then 'Create Search Control on Selected Type
            SearchTaskPopUp1.SearchType = 25
            SearchTaskPopUp2.SearchType = 25
            SearchTaskPopUp1.Visible = True
            SearchTaskPopUp2.Visible = True
            SearchMaterialPopUp1.Visible = False
            SearchMaterialPopUp2.Visible = False
            SearchLabourPopUp1.Visible = False
            SearchLabourPopUp2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the left tree (tvw) for one merge type: 1 is material, 2 is labour, 3 is task. For
    ''' that type it sets the left pop-up's autocomplete context key, fetches the children of
    ''' intParentNodeNo (0 for the top level) and passes them to the tree control. The control also
    ''' receives a group icon, an item icon, the node to attach under (Nothing means top level) and
    ''' the trimmed search node ID. Any other merge type leaves the tree unchanged.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, ByVal mergetype As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        If mergetype = 1 Then
            Dim objMaterialLibraryBL = New MaterialLibraryBL()
            ' The context key is just the library number, for example library 5 gives "5".
            SearchMaterialPopUp1.AutoExtenderContextKey = CStr(intLibraryNo)
            Dim lstMaterials As List(Of MaterialLibrary) = Nothing
            lstMaterials = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialGroups, lstMaterials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        ElseIf mergetype = 2 Then
            Dim objLabourLibraryBL = New LabourLibraryBL()
            SearchLabourPopUp1.AutoExtenderContextKey = CStr(intLibraryNo)
            Dim lstLabourLibrary As List(Of Labour) = Nothing
            ' Only the labour fetch also takes the session GUID; the material and task fetches
            ' take only the library and parent numbers.
            lstLabourLibrary = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourGroups, lstLabourLibrary, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        ElseIf mergetype = 3 Then
            Dim objtasklibrarybl = New TaskLibraryBL()
            ' For tasks the key adds a fixed suffix, so library 5 gives "5|2".
            SearchTaskPopUp1.AutoExtenderContextKey = CStr(intLibraryNo) + "|" + CStr(2)
            Dim lstTask As List(Of ProjectTask) = Nothing
            lstTask = objtasklibrarybl.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskGroups, lstTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        End If
    End Sub
    ''' <summary>
    ''' Does the same as PopulateTreeview_LibraryWise, but for the right tree (tvw1) and the pop-ups
    ''' numbered 2. The merge compares one node from each tree, so both methods must fetch the same
    ''' lists for the same arguments.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise1(ByVal intLibraryNo As Integer, ByVal mergetype As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        If mergetype = 1 Then
            Dim objMaterialLibraryBL = New MaterialLibraryBL()
            SearchMaterialPopUp2.AutoExtenderContextKey = CStr(intLibraryNo)
            Dim lstMaterials As List(Of MaterialLibrary) = Nothing
            lstMaterials = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
            tvw1.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialGroups, lstMaterials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        ElseIf mergetype = 2 Then
            Dim objLabourLibraryBL = New LabourLibraryBL()
            SearchLabourPopUp2.AutoExtenderContextKey = CStr(intLibraryNo)
            Dim lstLabourLibrary As List(Of Labour) = Nothing
            lstLabourLibrary = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
            tvw1.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourGroups, lstLabourLibrary, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        ElseIf mergetype = 3 Then
            ' In this task branch the key is set before the business object is created. The two
            ' steps do not depend on each other, so their order has no effect.
            SearchTaskPopUp2.AutoExtenderContextKey = CStr(intLibraryNo) + "|" + CStr(2)
            Dim objtasklibrarybl = New TaskLibraryBL()
            Dim lstTask As List(Of ProjectTask) = Nothing
            lstTask = objtasklibrarybl.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)
            tvw1.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskGroups, lstTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        End If
    End Sub

    ''' <summary>
    ''' Handles node expansion in the left tree and loads the children of intParentNodeNo under
    ''' parentNode. When ISTREENODESELECT is False it passes the shared hidden search ID. Otherwise
    ''' it prefers the left pop-up's selection for the current type and falls back to that hidden
    ''' field. Any exception is reported through ExceptionHandler, along with the user name and
    ''' current project from session.
    ''' </summary>
    Protected Sub TreeNodeExpand(ByVal parentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            Dim intLibraryNo As Integer
            ' GetLibrary gives the placeholder the value "0", so this test matches only an item
            ' whose value is literally "Select". Such an item then has its value replaced with 0.
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            ' Implicit conversion from string to Integer. A value that is not numeric throws here,
            ' and the Catch below handles it.
            intLibraryNo = ddlLibrary.SelectedItem.Value
            ' Stores the value path of the expanded node, from its root down, in a hidden field.
            ' TreeNodeExpand1 writes to the same field, so it always holds the path from whichever
            ' tree expanded last.
            hdNodePath.Value = parentNode.ValuePath()
            ' intLibraryNo was already read from this same item, so this branch changes it only if
            ' the string and the integer compare unequal.
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                    intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            If Not ISTREENODESELECT Then
                PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, parentNode, intParentNodeNo,
                                         hdnSearchNodeTreeID.Value.ToString().Trim())
            Else
                ' Adding parentheses to Value reads the same property. The Case labels are
                ' integers, and the string value is converted to a number to compare with them.
                Select Case ddltype.SelectedItem.Value()
                    Case 1
                        ' A current pop-up selection takes priority, so the tree control gets that
                        ' item's trimmed ID while it loads the children. The fallback hidden field
                        ' is shared by both trees: a search on the right side also changes what
                        ' left expansions receive here.
                        If SearchMaterialPopUp1.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     SearchMaterialPopUp1.SelectedItemValue1.ToString().Trim())

                        Else
                            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     hdnSearchNodeTreeID.Value.ToString().Trim())

                        End If
                    Case 2
                        If SearchLabourPopUp1.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value(), parentNode,
                                                     intParentNodeNo,
                                                     SearchLabourPopUp1.SelectedItemValue1.ToString().Trim())

                        Else
                            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     hdnSearchNodeTreeID.Value.ToString().Trim())

                        End If
                    Case 3
                        If SearchTaskPopUp1.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value(), parentNode,
                                                     intParentNodeNo,
                                                    SearchTaskPopUp1.SelectedItemValue1.ToString().Trim())

                        Else
                            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     hdnSearchNodeTreeID.Value.ToString().Trim())

                        End If
                End Select
            End If
        Catch ex As Exception

            ' The context string joins the session's user name and current project, for example
            ' "User=x; CurrentProject=y".
            Dim strBuilder As New StringBuilder()
            strBuilder.Append("User=" & Session("username"))
            strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))


            ExceptionHandler(ex, strBuilder.ToString())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Handles node expansion in the right tree (tvw1). It works like TreeNodeExpand, but uses the
    ''' pop-ups numbered 2 and PopulateTreeview_LibraryWise1.
    ''' </summary>
    Protected Sub TreeNodeExpand1(ByVal parentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw1.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            Dim intLibraryNo As Integer
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            intLibraryNo = ddlLibrary.SelectedItem.Value
            hdNodePath.Value = parentNode.ValuePath()
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                    intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            If Not ISTREENODESELECT Then

                ' Falls back to the same shared hidden search ID that the left tree uses.
                PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode, intParentNodeNo,
                                         hdnSearchNodeTreeID.Value.ToString().Trim())
            Else
                Select Case ddltype.SelectedItem.Value()
                    Case 1
                        If SearchMaterialPopUp2.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     SearchMaterialPopUp2.SelectedItemValue1.ToString().Trim())

                        Else
                            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     hdnSearchNodeTreeID.Value.ToString().Trim())

                        End If
                    Case 2
                        If SearchLabourPopUp2.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     SearchLabourPopUp2.SelectedItemValue1.ToString().Trim())

                        Else
                            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     hdnSearchNodeTreeID.Value.ToString().Trim())

                        End If
                    Case 3
                        If SearchTaskPopUp2.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     SearchTaskPopUp2.SelectedItemValue1.ToString().Trim())
                        Else
                            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, parentNode,
                                                     intParentNodeNo,
                                                     hdnSearchNodeTreeID.Value.ToString().Trim())

                        End If
                End Select
            End If
        Catch ex As Exception

            Dim strBuilder As New StringBuilder()
            strBuilder.Append("User=" & Session("username"))
            strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))


            ExceptionHandler(ex, strBuilder.ToString())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Handles a click on a left-tree node. The node value has the form "type;number;name" split on
    ''' semicolons, so "7;42;Beam" gives node type 7 and node number 42. Type and number are saved
    ''' in hidden fields so they survive the postback and btnlnkmerge_Click can read them. A missing
    ''' part or a non-numeric part throws, and the Catch handles it.
    ''' </summary>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim strArray() As String
            Dim intFileNodeType As HighriseTreeView.enumNodeTypes
            Dim intFileNodeNo As Integer
            Dim strFileName As String = ""
            If objSelectedNode IsNot Nothing Then
                strArray = objSelectedNode.Value.Split(";")
                intFileNodeNo = Convert.ToInt32(strArray(1))
                intFileNodeType = Convert.ToInt32(strArray(0))
                ' The name is read before the hidden fields are written. A value with fewer than
                ' three parts therefore throws first and leaves the previous left selection
                ' stored.
                strFileName = strArray(2).ToString().Trim()
                ' The type is stored as integer text, for example "7". The merge button compares
                ' this against the text of an enum member.
                hdnodetypeno.Value = Convert.ToInt32(strArray(0))
                hdnodeno.Value = Convert.ToInt32(strArray(1))
            End If

        Catch ex As Exception

            Dim strBuilder As New StringBuilder()
            strBuilder.Append("User=" & Session("username"))
            strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))


            ExceptionHandler(ex, strBuilder.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Handles a click on a right-tree node. It stores type and number in hdnodetypeno1 and
    ''' hdnodeno1, which the merge reads as the second side.
    ''' </summary>
    Protected Sub TreeNodeSelected1(ByVal objSelectedNode As TreeNode) Handles tvw1.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim strArray() As String
            Dim intFileNodeType As HighriseTreeView.enumNodeTypes
            Dim intFileNodeNo As Integer
            Dim strFileName As String = ""
            If objSelectedNode IsNot Nothing Then
                strArray = objSelectedNode.Value.Split(";")
                intFileNodeNo = Convert.ToInt32(strArray(1))
                intFileNodeType = Convert.ToInt32(strArray(0))
                ' Here both hidden fields are written before the name is read. A two-part value
                ' still records the right-side selection before the index error is caught.
                hdnodetypeno1.Value = Convert.ToInt32(strArray(0))
                hdnodeno1.Value = Convert.ToInt32(strArray(1))
                strFileName = strArray(2).ToString().Trim()
            End If

        Catch ex As Exception

            Dim strBuilder As New StringBuilder()
            strBuilder.Append("User=" & Session("username"))
            strBuilder.Append("; CurrentProject=" & Session("CurrentProject"))


            ExceptionHandler(ex, strBuilder.ToString())
        End Try
    End Sub
#End Region

#Region "Merge click button"

    ''' <summary>
    ''' Merges only when both stored node types equal the same enum member: Material, Labour or
    ''' Task. CStr of an enum gives its number as text, which matches what the selection handlers
    ''' store. All three kinds go through the same MergeMaterialLabourTask call, with the left node
    ''' number, the right node number and the kind as a word. On success it shows a message and
    ''' rebuilds both trees. On an exception it reports the error and exits without rebuilding. On
    ''' mismatched or missing selections it shows a warning and exits.
    ''' </summary>
    Protected Sub btnlnkmerge_Click(sender As Object, e As EventArgs)

        Dim objMaterialLibraryBL = New MaterialLibraryBL()
        ' And evaluates both comparisons. Either side being empty or of a different type skips all
        ' three merge branches and falls to the warning below.
        If hdnodetypeno1.Value = CStr(enumNodeTypes.Material) And hdnodetypeno.Value = CStr(enumNodeTypes.Material) Then
            ' Merge Material With left Side Material
            Try
                ' The left node number is passed first and the right one second. The kind is
                ' passed as the literal text "Material".
                objMaterialLibraryBL.MergeMaterialLabourTask(hdnodeno.Value, hdnodeno1.Value, "Material")
                ShowMessage("Material Merge Successful..", "success")
            Catch ex As Exception
                ' Unlike the tree handlers, the context here holds only the user name.
                Dim strBuilder As New StringBuilder()
                strBuilder.Append("User=" & Session("username"))

                ExceptionHandler(ex, strBuilder.ToString())
                Exit Sub
            End Try
        ElseIf hdnodetypeno1.Value = CStr(enumNodeTypes.Labour) And hdnodetypeno.Value = CStr(enumNodeTypes.Labour) Then
            ' Merge Labour with left side Labour 
            Try
                ' Same call as the material branch, with "Labour" as the kind.
                objMaterialLibraryBL.MergeMaterialLabourTask(hdnodeno.Value, hdnodeno1.Value, "Labour")
                ShowMessage("Labour Merge Successful..", "success")
            Catch ex As Exception
                Dim strBuilder As New StringBuilder()
                strBuilder.Append("User=" & Session("username"))

                ExceptionHandler(ex, strBuilder.ToString())
                Exit Sub
            End Try
        ElseIf hdnodetypeno1.Value = CStr(enumNodeTypes.Task) And hdnodetypeno.Value = CStr(enumNodeTypes.Task) Then
            ' Merge Task With Left side Task
            Try
                ' Same call again, with "Task" as the kind.
                objMaterialLibraryBL.MergeMaterialLabourTask(hdnodeno.Value, hdnodeno1.Value, "Task")
                ShowMessage("Task Merge Successful..", "success")
            Catch ex As Exception
                Dim strBuilder As New StringBuilder()
                strBuilder.Append("User=" & Session("username"))

                ExceptionHandler(ex, strBuilder.ToString())
                Exit Sub
            End Try

        Else
            ' The warning follows the merge type dropdown, not the stored node types. For example,
            ' a Material node on one side and a group node on the other, with type 1 selected,
            ' gives the Material warning.
            Select Case ddltype.SelectedItem.Value()
                Case 1
                    ShowMessage("Please select Material at Both Side", "error") ' Material condition
                Case 2
                    ShowMessage("Please select Labour at Both Side", "error") ' Labour condition
                Case 3
                    ShowMessage("Please select Task at Both Side", "error") ' Task Condition
            End Select
            Exit Sub
        End If
        ' Runs only after a successful merge, so both trees reload from the top level. The
        ' selection hidden fields are not cleared, so they keep the merged node numbers until
        ' another node is clicked.
        PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, ddltype.SelectedItem.Value, Nothing, 0, "-1")
        PopulateTreeview_LibraryWise1(ddlLibrary.SelectedItem.Value, ddltype.SelectedItem.Value, Nothing, 0, "-1")
    End Sub

#End Region

#Region "Change event of popup Control"

    ''' <summary>
    ''' Handles a selection in the left material search. It works out the library number the same
    ''' way the expand handlers do. It saves the chosen ID in the shared hidden field and rebuilds
    ''' the left tree from the top level around that ID. It then registers the client call
    ''' pageLoadSearch. If the pop-up has no selected value, nothing changes.
    ''' </summary>
    Protected Sub SearchMaterialPopUp1_SearchText_SearchSelected() Handles SearchMaterialPopUp1.SearchText_SearchSelected
        Dim intLibraryNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchMaterialPopUp1.SelectedItemValue1 IsNot Nothing Then
            ' The SaveRecord flag exists only while the populate call runs. It is cleared right
            ' after, before the page state is saved.
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchMaterialPopUp1.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, Nothing, 0,
                                         SearchMaterialPopUp1.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ' All six search handlers register under the key "pageLoad". ScriptManager emits only
            ' the first script registered with a given type and key in a request.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If

    End Sub
    ''' <summary>
    ''' Handles a selection in the right material search. It is the same as the left handler, but
    ''' rebuilds tvw1 and still writes the shared hidden search ID.
    ''' </summary>
    Protected Sub SearchMaterialPopUp2_SearchText_SearchSelected() Handles SearchMaterialPopUp2.SearchText_SearchSelected
        Dim intLibraryNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchMaterialPopUp2.SelectedItemValue1 IsNot Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchMaterialPopUp2.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, Nothing, 0,
                                         SearchMaterialPopUp2.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If
    End Sub

    ''' <summary>
    ''' Handles a selection in the left labour search, rebuilding tvw around the chosen labour ID.
    ''' </summary>
    Protected Sub SearchLabourPopUp1_SearchText_SearchSelected() Handles SearchLabourPopUp1.SearchText_SearchSelected
        Dim intLibraryNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchLabourPopUp1.SelectedItemValue1 IsNot Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchLabourPopUp1.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, Nothing, 0,
                                         SearchLabourPopUp1.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If

    End Sub
    ''' <summary>
    ''' Handles a selection in the right labour search, rebuilding tvw1 around the chosen labour ID.
    ''' </summary>
    Protected Sub SearchLabourPopUp2_SearchText_SearchSelected() Handles SearchLabourPopUp2.SearchText_SearchSelected
        Dim intLibraryNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchLabourPopUp2.SelectedItemValue1 IsNot Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchLabourPopUp2.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, Nothing, 0,
                                         SearchLabourPopUp2.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If
    End Sub

    ''' <summary>
    ''' Handles a selection in the left task search. The rebuild goes through
    ''' PopulateTreeview_LibraryWise, which also resets the task context key to the "library|2"
    ''' form.
    ''' </summary>
    Protected Sub SearchTaskPopUp1_SearchText_SearchSelected() Handles SearchTaskPopUp1.SearchText_SearchSelected
        Dim intLibraryNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchTaskPopUp1.SelectedItemValue1 IsNot Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchTaskPopUp1.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise(intLibraryNo, ddltype.SelectedItem.Value, Nothing, 0,
                                         SearchTaskPopUp1.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If
    End Sub
    ''' <summary>
    ''' Handles a selection in the right task search, rebuilding tvw1 around the chosen task ID.
    ''' </summary>
    Protected Sub SearchTaskPopUp2_SearchText_SearchSelected() Handles SearchTaskPopUp2.SearchText_SearchSelected
        Dim intLibraryNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchTaskPopUp2.SelectedItemValue1 IsNot Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchTaskPopUp2.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise1(intLibraryNo, ddltype.SelectedItem.Value, Nothing, 0,
                                         SearchTaskPopUp2.SelectedItemValue1.ToString().Trim())
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If
    End Sub
#End Region

#Region "Exception Handler & Message Function"

    ''' <summary>
    ''' Passes the exception and its context text to Services.ErrorHandlingService and shows the
    ''' returned text as an error alert. If that step throws, it writes a red heading and the second
    ''' exception's full text straight into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "") ' Exception Handel Function
        Try
            ShowMessage(Services.ErrorHandlingService(ex, strAdditionalInfo), "error")
        Catch exce As Exception
            Response.Write(
                "<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" +
                exce.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Builds a swal call with an empty title, the message and the type, and registers it as a
    ''' startup script. For example, ("Task Merge Successful..", "success") gives swal({title:'',
    ''' text:'Task Merge Successful..', type:'success'}); because the doubled braces in the format
    ''' string come out as single ones. It registers under the key "ajax", so only the first message
    ''' in a request is shown.
    ''' </summary>
    Protected Sub ShowMessage(ByVal Message As String, ByVal MessageType As String) 'Show Message Function
        Dim strModuleName As String = ConfigurationManager.AppSettings("ModuleName")
        Dim sb As StringBuilder
        Dim strScript As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});",
                                               "", Message, MessageType)
        sb = New StringBuilder()
        sb.Append("<script language='javascript'>")
        sb.Append(strScript)
        sb.Append("</script>")
        ' Passes False for addScriptTags because the builder already wraps the call in script
        ' tags.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", sb.ToString(), False)
    End Sub

#End Region

End Class
