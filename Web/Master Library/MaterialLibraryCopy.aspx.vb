Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Master_Library_MaterialLibraryCopy
    Inherits PageBase
    ''' <summary>
    ''' Declares two numeric modes, Master (0) and Library (1), next to the other page enums.
    ''' </summary>
    Enum enmLibraryOrMasterMode
        Master = 0
        Library = 1
    End Enum
    ''' <summary>
    ''' Stored as its numeric value in hdnAddNewOrUpdateMode. The add buttons set AddNew (0) and a
    ''' tree node selection sets Update (1). imgbtnSaveGroup_Click reads it to choose between insert
    ''' and update, while imgbtnSaveMaterial_Click decides from hdMaterialNo instead.
    ''' </summary>
    Enum enmAddNewOrUpdateMode
        AddNew = 0
        Update = 1
    End Enum
    ''' <summary>
    ''' Stored as its numeric value in hdnNodeTypeToBeAddedOrUpdated: Group (0) by the add-group
    ''' button and Leaf (1) by the add-material button.
    ''' </summary>
    Enum enmNodeTypeToBeAddedOrUpdated
        Group = 0
        Leaf = 1
    End Enum
#Region "Event Procedures"
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Try

        Catch ex As Exception
            ' The name of the method in the current stack frame, Page_Init, is passed as the extra
            ' log text instead of the user and project details used elsewhere.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Calls the base page's Page_Load first, then runs on every request; only the block guarded by
    ''' IsPostBack does first-time setup of the tree, hidden fields and drop-down lists.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
            ' The search page type is written on every request, postbacks included, and again by
            ' DefaultSetting on first load.
            hdSearchPageType.Value = CInt(enmSearchPageType.MaterialLibrary)


            If Not hdnSearchNodeTreeID.Value = "-1" Then
                Dim intLibraryNo As Integer = 0
                If Not ddlLibrary.SelectedItem Is Nothing Then
                    If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                        intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                    End If
                End If
            End If
            ' Resetting hdnSearchNodeTreeID to "-1" on each load stops a tree id stored by one
            ' postback from carrying into the next. The save, search and image handlers write it
            ' again just before they rebuild the tree.
            hdnSearchNodeTreeID.Value = "-1"
            If Not IsPostBack Then
                ' The popup is set to search materials before the tree is built for the first
                ' time.
                SearchMaterialPopUp.SearchType = enumSearchType.Material
                ' On first load no library has been chosen yet, so the tree is built for library
                ' 0, with no parent node and no node to locate ("-1").
                PopulateTreeview_LibraryWise(0, Nothing, 0, "-1")
                ' The page starts in add-new mode; TreeNodeSelected switches it to Update when a
                ' node is picked.
                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                Session("SelectedLibrary") = 1
                ' DefaultSetting must run before any image handling because it stores the document
                ' folder in hdFilePath, which TreeNodeSelected, SaveImage and ShowImage read.
                DefaultSetting()
                Session("XMLdt") = Nothing
                ' At this point ddlLibrary has no items, so GetMaterialMasterData finds
                ' SelectedItem to be Nothing and loads the category, unit and tax lists for
                ' library 0. The library list is filled only afterwards.
                GetMaterialMasterData()
                FillLibraryList()
                ' Items.Insert with a string creates an item whose Text and Value are both
                ' "Select". The handlers test SelectedItem.Value for "Select" to detect that no
                ' library has been chosen, and index 0 makes it the default.
                ddlLibrary.Items.Insert(0, "Select")
                ddlLibrary.SelectedIndex = 0
            End If
        Catch ex As System.Threading.ThreadAbortException
            'do nothing
        Catch ex As Exception
            ' ThreadAbortException, which Response.Redirect and Response.End raise to end a
            ' request, is swallowed above. Any other failure is logged through ExceptionHandler
            ' with the session's user name and current project appended.
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Looks up the storage folder configured for the material document type. It then primes the
    ''' hidden fields that the image and document calls read later: document type text "Material",
    ''' its numeric id, and zeroed node and material numbers.
    ''' </summary>
    Private Sub DefaultSetting()
        Dim objdt As DataSet
        Dim objservice As New DocumentManagementService.DocumentManagementService
        objdt = objservice.GetDocumentPath(Constants.DocTypeID.Material, SessionManager.GUID)
        ' The folder comes from the third column of the first returned row. When the lookup
        ' returns no rows, hdFilePath keeps whatever value it already held.
        If objdt.Tables(0).Rows.Count > 0 Then
            hdFilePath.Value = objdt.Tables(0).Rows(0)(2).ToString.Trim
        End If
        hDDocType.Value = "Material"
        hdDocTypeID.Value = Constants.DocTypeID.Material
        hdSelectedNode.Value = 0
        hdMaterialNo.Value = 0
        hdMaterialNo.Value = 0
        hdSearchPageType.Value = CInt(enmSearchPageType.MaterialLibrary)

    End Sub

    Protected Sub imgbtnAddNewGroup_Click(sender As Object, e As EventArgs) Handles imgbtnAddNewGroup.Click
        ' The session entry is cleared before the Try block, so it is emptied even when the
        ' library check below fails.
        Session("XMLdt") = Nothing
        Try
            ' The "Select" test has to come before the numeric test. Comparing the string "Select"
            ' with 0 makes Visual Basic convert it to a number, which throws InvalidCastException.
            ' Once the item's Value is rewritten to "0", the single numeric comparison covers both
            ' an unchosen library and a library value of 0.
            If ddlLibrary.SelectedItem.Value = "Select" Then

                ddlLibrary.SelectedItem.Value = 0
            End If
            If ddlLibrary.SelectedItem.Value = 0 Then

                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please Select Library"
            Else
                lblErrMessage.Visible = False
                lblErrMessage.InnerText = ""
                lblMessage.Visible = False
                lblMessage.InnerText = ""

                ' These steps run only when a library is chosen. The group heading, node type and
                ' AddNew mode are set, and hdnAddNewOrUpdateMode then makes the next group save
                ' insert instead of update.
                lblGroupHead.Text = "Add Group"

                hdnNodeTypeToBeAddedOrUpdated.Value = enmNodeTypeToBeAddedOrUpdated.Group

                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew

                ' ClearControl runs before SetLibraryMode, so the mode switch starts from emptied
                ' inputs. The final True is passed through unchanged.
                CommonFunctions.ClearControl(Me.Page.Controls)
                CommonFunctions.SetLibraryMode(Constants.RecordState.AddNew, _
                                          divDetailSection, divAddGroup, _
                                          divButtonGroup, imgbtnDeleteGroup, imgbtnDeleteMaterial, True)
            End If

            ' This runs whether or not a library was chosen, so the client function
            ' pageLoadSearch() runs after every response from this button. All handlers use the
            ' key "pageLoad", and ScriptManager emits only the first registration with a given
            ' type and key in a request.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the page for the newly chosen library. The "Select" item is mapped to library 0 and
    ''' only the tree is reloaded. A real library reloads the tree, clears the form, resets
    ''' hdMaterialNo and rebinds the category, unit and tax lists. imgbtnPasteTreeNode_Click calls
    ''' this with Nothing arguments, which works because sender and e are never read.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Session("XMLdt") = Nothing
        Try
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
                PopulateTreeview_LibraryWise(0, Nothing, 0, "-1")
            Else
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, Nothing, 0, "-1")
                ' divAddGroup is hidden here and again after SetLibraryMode and ClearControl, so
                ' both sections end up hidden whatever those calls leave.
                divAddGroup.Visible = False
                CommonFunctions.SetLibraryMode(Constants.RecordState.AddNew, _
                                         divDetailSection, divAddGroup, _
                                         divButtonGroup, imgbtnDeleteGroup, imgbtnDeleteMaterial, True)
                CommonFunctions.ClearControl(Me.Page.Controls)
                hdMaterialNo.Value = 0
                ' The master lists depend on the library, because GetMaterialMasterData reads
                ' ddlLibrary's selected value, so they are rebound on every library change.
                GetMaterialMasterData()
                divDetailSection.Visible = False
                divAddGroup.Visible = False

            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the material form in add mode for the current library. The same "Select"-to-0 rewrite
    ''' as the add-group button guards against an unchosen library.
    ''' </summary>
    Protected Sub imgbtnAddNew_Click(sender As Object, e As EventArgs) Handles imgbtnAddNew.Click

        Session("XMLdt") = Nothing
        Try
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            If ddlLibrary.SelectedItem.Value = 0 Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please Select Library"
            Else
                lblErrMessage.Visible = False
                lblErrMessage.InnerText = ""
                ' Records Leaf and AddNew, but imgbtnSaveMaterial_Click chooses insert or update
                ' from hdMaterialNo, not from these fields.
                hdnNodeTypeToBeAddedOrUpdated.Value = enmNodeTypeToBeAddedOrUpdated.Leaf

                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew

                CommonFunctions.ClearControl(Me.Page.Controls)
                CommonFunctions.SetLibraryMode(Constants.RecordState.Edit, _
                                          divDetailSection, divAddGroup, _
                                          divButtonGroup, imgbtnDeleteGroup, imgbtnDeleteMaterial, True)
                ' The upload image button is shown and then hidden again, so its final state is
                ' hidden. The remove-image button is hidden too.
                imgbtnImageUpload.Visible = True
                imgBtnRemoveImage.Visible = False
                lblMaterialHead.Text = "Add Material"
                imgbtnImageUpload.Visible = False
            End If
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Loads one level of tree nodes from the master-wise list. With no parent node the top level
    ''' is fetched by library number; otherwise the children of intParentNodeNo are fetched. The
    ''' list then goes to the tree control with the group and material icons and the tree id of the
    ''' node to locate.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, _
                                 Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objMaterialLibrary As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing

        If objParentNode Is Nothing Then
            objMaterialLibrary = objMaterialLibraryBL.GetMaterialListMasterWise(intLibraryNo, SessionManager.GUID)
        Else
            objMaterialLibrary = objMaterialLibraryBL.GetMaterialListMasterWise(intParentNodeNo, SessionManager.GUID)
        End If
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialLibrary, _
                                                objMaterialLibrary, "~\Images\Material-Group.png", "~\Images\Material.png", _
                                                objParentNode, strSearchNodeTreeID.ToString().Trim())
    End Sub
    ''' <summary>
    ''' Loads one level of the tree for a library. Callers pass intParentNodeNo 0 and no parent node
    ''' for the top level, or a parent's number and node when a node is expanded.
    ''' strSearchNodeTreeID carries the tree id of the node to locate, or "-1" for none.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, _
                              Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objMaterialLibrary As List(Of HighriseEntityFramework.MaterialLibrary)
        ' The search popup's context key is set to the same library number as the tree being
        ' shown.
        SearchMaterialPopUp.AutoExtenderContextKey = intLibraryNo
        objMaterialLibrary = Nothing
        ' The list is fetched by library and parent number whatever objParentNode is;
        ' objParentNode is passed only to the tree control.
        objMaterialLibrary = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)

        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialLibrary, _
                                             objMaterialLibrary, "~\Images\Material-Group.png", "~\Images\Material.png", _
                                                objParentNode, strSearchNodeTreeID.ToString().Trim())

    End Sub
    Protected Sub tvw_Load(sender As Object, e As EventArgs) Handles tvw.Load

    End Sub
    ''' <summary>
    ''' Handles expansion in the tree control. It fetches the groups and materials under the
    ''' expanded node for the current library and records the node's ValuePath in hdNodePath. The
    ''' delete handlers later cut that path back to the parent.
    ''' </summary>
    Protected Sub TreeNodeExpand(ByVal parentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            'load materialgroup list under expanded node, as well as materials present inside it...
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            Dim intLibraryNo As Integer = ddlLibrary.SelectedItem.Value
            hdNodePath.Value = parentNode.ValuePath
            If (Not ddlLibrary.SelectedItem Is Nothing) Then
                If (Not ddlLibrary.SelectedItem.Value = intLibraryNo) Then
                    intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            ' When Constants.ISTREENODESELECT is False, the node to locate comes from
            ' hdnSearchNodeTreeID. When it is True, the search popup's selected value is preferred
            ' and the hidden field is used only when the popup has none.
            If Constants.ISTREENODESELECT = False Then
                PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())
            Else
                If Not SearchMaterialPopUp.SelectedItemValue1 Is Nothing Then
                    PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, SearchMaterialPopUp.SelectedItemValue1.ToString().Trim())
                Else
                    PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())
                End If

            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Loads the clicked node into the form. The node's Value holds three parts separated by ";":
    ''' node type, node number and tree id. For example, "1;57;abc" gives type 1, number 57 and tree
    ''' id "abc". The parsed values go into hidden fields that the save, delete, image, cut and
    ''' paste handlers read on later postbacks.
    ''' </summary>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""

            Dim arrSelectedNodeInfo As String()
            Dim objSelectedNodeType As HighriseTreeView.enumNodeTypes
            Dim intSelectedNodeNo As Integer
            Dim strTreeNodeID As String = ""
            ' ViewState("SaveRecord") is set only around PopulateTreeview_LibraryWise calls in the
            ' save, search and image handlers and is cleared right after them. It is therefore
            ' present only when this event is raised during such a rebuild. In that case only the
            ' node whose tree id matches hdnSearchNodeTreeID is loaded; on an ordinary click every
            ' selected node is loaded.
            If Me.ViewState("SaveRecord") Is Nothing Then
                If Not objSelectedNode Is Nothing Then
                    arrSelectedNodeInfo = objSelectedNode.Value.Split(";"c)
                    intSelectedNodeNo = Convert.ToInt32(arrSelectedNodeInfo(1))
                    objSelectedNodeType = Convert.ToInt32(arrSelectedNodeInfo(0))
                    strTreeNodeID = arrSelectedNodeInfo(2).ToString.Trim
                    ' hdMaterialNo is zeroed first so that a group or root node does not keep the
                    ' number of a previously selected material. The material branch below sets it
                    ' again.
                    hdMaterialNo.Value = 0
                    hdSelectedNode.Value = Convert.ToInt32(arrSelectedNodeInfo(1))
                    ' hdChildCount is the number of child nodes the tree holds under this node
                    ' right now. imgbtnDeleteGroup_Click refuses to delete unless it is 0.
                    hdChildCount.Value = objSelectedNode.ChildNodes.Count
                    hdNodeType.Value = Convert.ToInt32(arrSelectedNodeInfo(0))

                    ' A material node sets hdMaterialNo and hides the group buttons and paste. Any
                    ' other type, group or root, sets hdGroupMaterialNo and shows them. Both save
                    ' handlers later send hdGroupMaterialNo as TypeNo.
                    If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then
                        hdMaterialNo.Value = Convert.ToInt32(arrSelectedNodeInfo(1))
                        divButtonGroup.Visible = False
                        lblMaterialHead.Text = "Edit Material"
                        imgbtnPasteTreeNode.Visible = False
                    Else

                        lblGroupHead.Text = "Edit Group"
                        divButtonGroup.Visible = True
                        imgbtnPasteTreeNode.Visible = True
                        hdGroupMaterialNo.Value = Convert.ToInt32(arrSelectedNodeInfo(1))
                    End If

                    hdnSelectedNodeNo.Value = intSelectedNodeNo

                    hdNodePath.Value = objSelectedNode.ValuePath
                    ' Selecting a node puts the page in update mode, so the next group save
                    ' updates rather than inserts until an add button resets the mode.
                    hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                    ' hdnTreeviewId keeps the selected tree id. The update, image, print and
                    ' export handlers use it to find the node again after a rebuild or to scope
                    ' the report.
                    hdnTreeviewId.Value = arrSelectedNodeInfo(2)

                    ' DisplayMaterialLibraryData reads hdNodeType, hdMaterialNo and
                    ' hdGroupMaterialNo, so it must run after they are set above.
                    DisplayMaterialLibraryData()
                    hdnSelectedNodeTreeID.Value = strTreeNodeID
                    ' ShowImage works from hdMaterialNo, so it is called only for material nodes.
                    If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then
                        ShowImage()
                    End If
                    Dim strFilePath As String = hdFilePath.Value
                    Dim objDTImage As New DataTable
                    Dim ObjServiceDocument As New DocumentManagementService.DocumentManagementService
                    ' Documents are looked up by the numeric document type id and hdMaterialNo,
                    ' which is 0 for group and root nodes. Any returned row counts as an existing
                    ' image: the image button is shown and the upload controls are hidden. No rows
                    ' shows the upload controls instead.
                    objDTImage = ObjServiceDocument.GetDocumentDetails(hdDocTypeID.Value.ToString(), (hdMaterialNo.Value), SessionManager.GUID).Tables(0)

                    If objDTImage.Rows.Count > 0 Then
                        imgbtnImageUpload.Visible = True
                        FileUpload1.Visible = False
                        btn_upload.Visible = False
                        btn_cancel.Visible = False

                    Else
                        imgbtnImageUpload.Visible = False
                        FileUpload1.Visible = True
                        btn_upload.Visible = True
                        btn_cancel.Visible = True
                    End If

                    If objDTImage.Rows.Count > 0 Then

                        If Not IsDBNull(objDTImage.Rows(0).Item("Location").ToString.Trim) Then
                            ' When the stored location names an existing file under the document
                            ' folder, each file name in that folder containing the selected node
                            ' number is added as a list item pointing under ~/Temp/.
                            If File.Exists(strFilePath.Trim + objDTImage.Rows(0).Item("Location").ToString.Trim) Then
                                Dim LstBoxFiles As List(Of ListItem)
                                Dim dirs As String() = Directory.GetFiles(strFilePath.Trim)
                                Dim dir As String
                                LstBoxFiles = New List(Of ListItem)
                                For Each dir In dirs
                                    Dim dirInfo = Path.GetFileName(dir)
                                    If dirInfo.Contains(hdnSelectedNodeNo.Value) Then
                                        LstBoxFiles.Add(New ListItem(dirInfo, "~/Temp/" + dirInfo))
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Else
                If Not objSelectedNode Is Nothing Then
                    arrSelectedNodeInfo = objSelectedNode.Value.Split(";"c)
                    intSelectedNodeNo = Convert.ToInt32(arrSelectedNodeInfo(1))
                    objSelectedNodeType = Convert.ToInt32(arrSelectedNodeInfo(0))
                    strTreeNodeID = arrSelectedNodeInfo(2).ToString.Trim
                    ' During a rebuild only the node whose tree id matches the id just saved or
                    ' searched passes this test; any other node leaves the form unchanged.
                    If arrSelectedNodeInfo(2).ToString.Trim = hdnSearchNodeTreeID.Value.ToString().Trim Then

                        hdMaterialNo.Value = 0
                        hdSelectedNode.Value = Convert.ToInt32(arrSelectedNodeInfo(1))

                        hdChildCount.Value = objSelectedNode.ChildNodes.Count
                        hdNodeType.Value = Convert.ToInt32(arrSelectedNodeInfo(0))

                        If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then
                            hdMaterialNo.Value = Convert.ToInt32(arrSelectedNodeInfo(1))
                            divButtonGroup.Visible = False
                            lblMaterialHead.Text = "Edit Material"
                            imgbtnPasteTreeNode.Visible = False
                        Else

                            lblGroupHead.Text = "Edit Group"
                            divButtonGroup.Visible = True
                            imgbtnPasteTreeNode.Visible = True
                            hdGroupMaterialNo.Value = Convert.ToInt32(arrSelectedNodeInfo(1))
                        End If

                        hdnSelectedNodeNo.Value = intSelectedNodeNo

                        hdNodePath.Value = objSelectedNode.ValuePath
                        hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                        hdnTreeviewId.Value = arrSelectedNodeInfo(2)

                        DisplayMaterialLibraryData()
                        hdnSelectedNodeTreeID.Value = strTreeNodeID
                        ' Unlike the click branch, this branch first shows the image button with a
                        ' "not found" alternate text. The document lookup below then decides its
                        ' final visibility.
                        imgbtnImageUpload.Visible = True
                        imgbtnImageUpload.AlternateText = "Image not found, Click Here to Upload Image"
                        Dim strFilePath As String = hdFilePath.Value
                        Dim objDTImage As New DataTable
                        Dim ObjServiceDocument As New DocumentManagementService.DocumentManagementService
                        objDTImage = ObjServiceDocument.GetDocumentDetails(hdDocTypeID.Value.ToString(), (hdMaterialNo.Value), SessionManager.GUID).Tables(0)

                        If objDTImage.Rows.Count > 0 Then
                            imgbtnImageUpload.Visible = True
                            FileUpload1.Visible = False
                            btn_upload.Visible = False
                            btn_cancel.Visible = False

                        Else
                            imgbtnImageUpload.Visible = False

                            FileUpload1.Visible = True
                            btn_upload.Visible = True
                            btn_cancel.Visible = True
                        End If
                        If objDTImage.Rows.Count > 0 Then

                            If Not IsDBNull(objDTImage.Rows(0).Item("Location").ToString.Trim) Then
                                If File.Exists(strFilePath.Trim + objDTImage.Rows(0).Item("Location").ToString.Trim) Then
                                    Dim LstBoxFiles As List(Of ListItem)
                                    Dim dirs As String() = Directory.GetFiles(strFilePath.Trim)
                                    Dim dir As String
                                    LstBoxFiles = New List(Of ListItem)
                                    For Each dir In dirs
                                        Dim dirInfo = Path.GetFileName(dir)
                                        If dirInfo.Contains(hdnSelectedNodeNo.Value) Then
                                            LstBoxFiles.Add(New ListItem(dirInfo, "~/Temp/" + dirInfo))
                                        End If
                                    Next
                                End If
                            End If
                        End If

                    End If
                End If

            End If
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        Catch ex As System.UnauthorizedAccessException
            lblMessage.Visible = True
            lblMessage.InnerText = ex.Message.Trim().ToString
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the form from GetMaterialDetails for hdMaterialNo. Unlike DisplayMaterialLibraryData,
    ''' the yes/no columns are compared with "Y" here. The basic price goes through Convert.ToInt32,
    ''' which rounds halves to even, so 12.5 shows as 12 and 13.5 as 14.
    ''' </summary>
    Private Sub DisplayMaterialMasterData()
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objDataTable As DataTable
        ClearControls()
        objDataTable = objMaterialLibraryBL.GetMaterialDetails(hdMaterialNo.Value)
        If objDataTable.Rows.Count > 0 Then

            Dim objRow As DataRow = objDataTable.Rows(0)

            ' A group row fills only the group name. A material row fills the material fields, and
            ' a null unit is replaced by 0 in the row before the unit list is set.
            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.MaterialGroup Then

                txtGroupName.Text = objRow.Item("Material_Name")
            End If

            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then
                txtMaterialName.Text = objRow.Item("Material_Name")
                If IsDBNull(objRow.Item("Unit_Technical")) Then
                    objRow.Item("Unit_Technical") = 0
                End If

                ddlUnit.SelectedValue = objRow.Item("Unit_Technical")

                txtPricePerUnit.Text = Convert.ToInt32(objRow.Item("Price_Basic"))
                ddlMaterialCategory1.SelectedValue = objRow.Item("MCat1_Id")
                ddlMaterialCategory2.SelectedValue = objRow.Item("MCat2_Id")
                ddlMaterialCategory3.SelectedValue = objRow.Item("MCat3_Id")
                ddlMaterialCategory4.SelectedValue = objRow.Item("MCat4_Id")
                ddlMaterialCategory5.SelectedValue = objRow.Item("MCat5_Id")
                txtMaterialLife.Text = objRow.Item("Material_life")
                If objRow.Item("Lot_control") = "Y" Then
                    chkLotControl.Checked = True
                Else
                    chkLotControl.Checked = False
                End If
                txtComptitiveBids.Text = objRow.Item("Competitive_bids")
                txtReconciliationFrequcncy.Text = objRow.Item("Reconciliation_freq")
                If objRow.Item("QA_cert_required") = "Y" Then
                    chkQACerti0.Checked = True
                Else
                    chkQACerti0.Checked = False
                End If
                If objRow.Item("Inspection_required") = "Y" Then
                    chkInsReq.Checked = True
                Else
                    chkInsReq.Checked = False
                End If
                txtQAProcedures.Text = objRow.Item("QA_procedures")
                If objRow.Item("Is_hazardous") = "Y" Then
                    chkIsHz.Checked = True
                Else
                    chkIsHz.Checked = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empties all page controls, then sets the category, unit and tax lists to value 0 and zeroes
    ''' the tax figures. Setting SelectedValue to 0 relies on each list holding the blank value-0
    ''' item that GetMaterialMasterData inserts.
    ''' </summary>
    Private Sub ClearControls()
        CommonFunctions.ClearControl(Me.Page.Controls)
        ddlMaterialCategory1.SelectedValue = 0
        ddlMaterialCategory2.SelectedValue = 0
        ddlMaterialCategory3.SelectedValue = 0
        ddlMaterialCategory4.SelectedValue = 0
        ddlMaterialCategory5.SelectedValue = 0
        ddlUnit.SelectedValue = 0
        lblMessage.Visible = False
        lblGroupMessage.Visible = False
        lblMessage.InnerText = ""
        lblGroupMessage.InnerText = ""
        ' Blanking ImageUrl removes the previous material's image before another node is loaded.
        imgbtnImageUpload.ImageUrl = String.Empty
        ddlTaxScheme.SelectedValue = 0
        lblTaxAmount.Text = 0
        lblPriceIncludingtax.Text = 0
        hdfTaxAmount.Value = 0
        hdfPriceIncludingtax.Value = 0
    End Sub

    ''' <summary>
    ''' Loads the selected node into the form according to hdNodeType. A root node disables the
    ''' sections and blanks the group name. A group loads its name through GetMaterialLibraryDetails
    ''' for hdGroupMaterialNo, and a material loads every material field for hdMaterialNo.
    ''' ClearControls runs first, so any field not set from the row keeps its cleared value.
    ''' </summary>
    Private Sub DisplayMaterialLibraryData()
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objDataTable As DataTable
        ClearControls()
        If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root Then
            CommonFunctions.SetLibraryMode(Constants.RecordState.Disable, _
                                      divDetailSection, divAddGroup, _
                                      divButtonGroup, imgbtnDeleteGroup, imgbtnDeleteMaterial, True)
            txtGroupName.Text = ""
        Else
            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.MaterialGroup Then
                objDataTable = objMaterialLibraryBL.GetMaterialLibraryDetails(hdGroupMaterialNo.Value)
                ' When no row comes back for the group, neither the section mode nor the group
                ' name changes, and the form stays cleared.
                If objDataTable.Rows.Count > 0 Then
                    Dim objRow As DataRow = objDataTable.Rows(0)

                    CommonFunctions.SetLibraryMode(Constants.RecordState.Disable, _
                                                  divDetailSection, divAddGroup, _
                                                  divButtonGroup, imgbtnDeleteGroup, imgbtnDeleteMaterial, True)

                    txtGroupName.Text = objRow.Item("Material_Name").ToString.Trim


                End If
            End If

            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then
                objDataTable = objMaterialLibraryBL.GetMaterialLibraryDetails(hdMaterialNo.Value)
                If objDataTable.Rows.Count > 0 Then
                    Dim objRow As DataRow = objDataTable.Rows(0)
                    ' Material nodes pass the mode as the string "1" with False as the last
                    ' argument, unlike the group and root calls.
                    CommonFunctions.SetLibraryMode("1", _
                                                   divDetailSection, divAddGroup, _
                                                   divButtonGroup, imgbtnDeleteGroup, imgbtnDeleteMaterial, False)

                    ' A null unit is written back into the row as 0 before the lookup, so
                    ' FindByValue always receives a value. A unit missing from the list falls back
                    ' to value 0.
                    If IsDBNull(objRow.Item("Unit_Technical")) Then
                        objRow.Item("Unit_Technical") = 0
                    End If

                    txtMaterialName.Text = objRow.Item("Material_Name").ToString.Trim

                    'Check that unit exists or not...
                    Dim objTempUnit As ListItem = ddlUnit.Items.FindByValue(objRow.Item("Unit_Technical"))

                    ' FindByValue guards the assignment, because setting SelectedValue to a value
                    ' the list lacks throws ArgumentOutOfRangeException. The same check guards the
                    ' category and tax lists below.
                    If objTempUnit IsNot Nothing Then
                        ddlUnit.SelectedValue = objRow.Item("Unit_Technical")
                    Else
                        ddlUnit.SelectedValue = 0
                    End If
                    ' The format "#0.00" gives two decimals and at least one integer digit: 5
                    ' shows as "5.00", 0.5 as "0.50" and 1234.5 as "1234.50".
                    txtPricePerUnit.Text = Format(objRow.Item("Price_Basic"), "#0.00")
                    txtTransportPerUnit.Text = Format(objRow.Item("Transport_Charges"), "#0.00")
                    txtStandardCredit.Text = objRow.Item("pay_period")
                    ' A null category selects the blank item. A category value missing from the
                    ' list leaves the value ClearControls set, which is also 0.
                    If Not IsDBNull(objRow.Item("MCat1_Id")) Then

                        If ddlMaterialCategory1.Items.FindByValue(objRow.Item("MCat1_Id")) IsNot Nothing Then
                            ddlMaterialCategory1.SelectedValue = objRow.Item("MCat1_Id")
                        End If

                    Else
                        ddlMaterialCategory1.SelectedValue = 0
                    End If

                    If Not IsDBNull(objRow.Item("MCat2_Id")) Then

                        If ddlMaterialCategory2.Items.FindByValue(objRow.Item("MCat2_Id")) IsNot Nothing Then
                            ddlMaterialCategory2.SelectedValue = objRow.Item("MCat2_Id")
                        End If

                    Else
                        ddlMaterialCategory2.SelectedValue = 0
                    End If

                    If Not IsDBNull(objRow.Item("MCat3_Id")) Then

                        If ddlMaterialCategory3.Items.FindByValue(objRow.Item("MCat3_Id")) IsNot Nothing Then
                            ddlMaterialCategory3.SelectedValue = objRow.Item("MCat3_Id")
                        End If

                    Else
                        ddlMaterialCategory3.SelectedValue = 0
                    End If

                    If Not IsDBNull(objRow.Item("MCat4_Id")) Then

                        If ddlMaterialCategory4.Items.FindByValue(objRow.Item("MCat4_Id")) IsNot Nothing Then
                            ddlMaterialCategory4.SelectedValue = objRow.Item("MCat4_Id")
                        End If

                    Else
                        ddlMaterialCategory4.SelectedValue = 0
                    End If

                    If Not IsDBNull(objRow.Item("MCat5_Id")) Then

                        If ddlMaterialCategory5.Items.FindByValue(objRow.Item("MCat5_Id")) IsNot Nothing Then
                            ddlMaterialCategory5.SelectedValue = objRow.Item("MCat5_Id")
                        End If

                    Else
                        ddlMaterialCategory5.SelectedValue = 0
                    End If


                    If Not IsDBNull(objRow.Item("Material_life")) Then
                        txtMaterialLife.Text = objRow.Item("Material_life")
                    End If
                    If Not IsDBNull(objRow.Item("small_Ord_Qty")) Then
                        txtEOQ.Text = Format(objRow.Item("small_Ord_Qty"), "#0.00")
                    End If

                    If Not IsDBNull(objRow.Item("Lot_control").ToString.Trim) Then

                        ' Flags are stored as "1" for yes; any other text, and null, leaves the
                        ' box unchecked. The save handler writes 1 or 0, which matches this test.
                        If objRow.Item("Lot_control").ToString.Trim = "1" Then

                            chkLotControl.Checked = True
                        Else
                            chkLotControl.Checked = False
                        End If
                    Else
                        chkLotControl.Checked = False
                    End If

                    If Not IsDBNull(objRow.Item("Competitive_bids")) Then
                        txtComptitiveBids.Text = objRow.Item("Competitive_bids")
                    End If

                    If Not IsDBNull(objRow.Item("Reconciliation_freq")) Then
                        txtReconciliationFrequcncy.Text = objRow.Item("Reconciliation_freq")
                    End If


                    If Not IsDBNull(objRow.Item("QA_cert_required")) Then

                        If objRow.Item("QA_cert_required").ToString.Trim = "1" Then

                            chkQACerti0.Checked = True
                        Else
                            chkQACerti0.Checked = False
                        End If
                    Else
                        chkQACerti0.Checked = False
                    End If

                    If Not IsDBNull(objRow.Item("Inspection_required")) Then

                        If objRow.Item("Inspection_required").ToString.Trim = "1" Then
                            chkInsReq.Checked = True
                        Else
                            chkInsReq.Checked = False
                        End If
                    Else
                        chkInsReq.Checked = False
                    End If

                    If Not IsDBNull(objRow.Item("QA_procedures")) Then

                        txtQAProcedures.Text = objRow.Item("QA_procedures")
                    End If

                    If Not IsDBNull(objRow.Item("Is_hazardous")) Then

                        If objRow.Item("Is_hazardous").ToString.Trim = "1" Then

                            chkIsHz.Checked = True
                        Else
                            chkIsHz.Checked = False
                        End If
                    Else
                        chkIsHz.Checked = False
                    End If

                    If Not IsDBNull(objRow.Item("Tax_Scheme_Id")) Then

                        If ddlTaxScheme.Items.FindByValue(objRow.Item("Tax_Scheme_Id")) IsNot Nothing Then
                            ddlTaxScheme.SelectedValue = objRow.Item("Tax_Scheme_Id")
                        End If
                    Else
                        ddlTaxScheme.SelectedValue = 0
                    End If

                    ' The tax amount and tax-inclusive price go into both the labels and the
                    ' hidden fields. imgbtnSaveMaterial_Click saves from the hidden fields and
                    ' copies them back into the labels when validation fails.
                    lblTaxAmount.Text = Format(objRow.Item("Tax_Amt"), "#0.00")
                    lblPriceIncludingtax.Text = Format(objRow.Item("price"), "#0.00")

                    hdfTaxAmount.Value = Format(objRow.Item("Tax_Amt"), "#0.00")
                    hdfPriceIncludingtax.Value = Format(objRow.Item("price"), "#0.00")

                    If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then

                        ShowImage()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the text returned by Services.ErrorHandlingService in lblMessage. If that call or the
    ''' assignment throws, the fallback writes a red heading and the second exception's text
    ''' straight into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, _
                           Optional ByVal strAdditionalInfo As String = "")
        'Global Exception Handler is failing...so adding try catch block so that user should not get white screen

        Try
            lblMessage.Visible = True
            'explicitly call ErrorHandlingService method for logging errors
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exp As Exception
            Response.Write("<h1 style=" & """font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; " & "color: #FF0000""" & ">Error in Application</h1> <br />" + exp.ToString())

        End Try
    End Sub

    ''' <summary>
    ''' Binds the master lists for the selected library, or for library 0 while ddlLibrary is still
    ''' empty. The dataset is read by position. Tables 0 to 4 feed the five category lists
    ''' (Mcat_Name text, MCat_Id value), table 5 the units (Unit_Name, Unit_No) and table 6 the tax
    ''' schemes (Tax_Scheme_Name, Tax_Scheme_Id). The business layer must therefore return at least
    ''' seven tables in that order.
    ''' </summary>
    Private Sub GetMaterialMasterData()
        Dim objBusinessLogicLayer As New BusinessLogicLayer.MaterialLibraryBL
        Dim objDS As DataSet
        objDS = New DataSet
        Dim objInsertListItem As ListItem
        If ddlLibrary.SelectedItem Is Nothing Then
            objDS = objBusinessLogicLayer.GetMaterialMasterData(0, SessionManager.GUID)

        Else
            objDS = objBusinessLogicLayer.GetMaterialMasterData(ddlLibrary.SelectedValue, SessionManager.GUID)
        End If
        If objDS.Tables.Count > 0 Then
            '############ MATERIAL CATEGORY 1 #############
            If objDS.Tables(0).Rows.Count > 0 Then
                ddlMaterialCategory1.DataSource = objDS.Tables(0)
                ddlMaterialCategory1.DataTextField = objDS.Tables(0).Columns("Mcat_Name").ToString()
                ddlMaterialCategory1.DataValueField = objDS.Tables(0).Columns("MCat_Id").ToString()
                ddlMaterialCategory1.DataBind()
            End If
            ' Every category list gets a blank item with value 0 at the top, even when its table
            ' is empty. ClearControls, the save checks and the display code all treat 0 as nothing
            ' chosen.
            objInsertListItem = New ListItem
            objInsertListItem.Text = ""

            objInsertListItem.Value = 0
            ddlMaterialCategory1.Items.Insert(0, objInsertListItem)
            '############ MATERIAL CATEGORY 2 #############

            If objDS.Tables(1).Rows.Count > 0 Then
                ddlMaterialCategory2.DataSource = objDS.Tables(1)
                ddlMaterialCategory2.DataTextField = objDS.Tables(1).Columns("Mcat_Name").ToString()
                ddlMaterialCategory2.DataValueField = objDS.Tables(1).Columns("MCat_Id").ToString()
                ddlMaterialCategory2.DataBind()
            End If
            objInsertListItem = New ListItem
            objInsertListItem.Text = ""
            objInsertListItem.Value = 0
            ddlMaterialCategory2.Items.Insert(0, objInsertListItem)
            '############ MATERIAL CATEGORY 3 #############

            If objDS.Tables(2).Rows.Count > 0 Then
                ddlMaterialCategory3.DataSource = objDS.Tables(2)
                ddlMaterialCategory3.DataTextField = objDS.Tables(2).Columns("Mcat_Name").ToString()
                ddlMaterialCategory3.DataValueField = objDS.Tables(2).Columns("MCat_Id").ToString()
                ddlMaterialCategory3.DataBind()
            End If
            objInsertListItem = New ListItem
            objInsertListItem.Text = ""
            objInsertListItem.Value = 0
            ddlMaterialCategory3.Items.Insert(0, objInsertListItem)
            '############ MATERIAL CATEGORY 4 #############

            If objDS.Tables(3).Rows.Count > 0 Then
                ddlMaterialCategory4.DataSource = objDS.Tables(3)
                ddlMaterialCategory4.DataTextField = objDS.Tables(3).Columns("Mcat_Name").ToString()
                ddlMaterialCategory4.DataValueField = objDS.Tables(3).Columns("MCat_Id").ToString()
                ddlMaterialCategory4.DataBind()
            End If
            objInsertListItem = New ListItem
            objInsertListItem.Text = ""
            objInsertListItem.Value = 0
            ddlMaterialCategory4.Items.Insert(0, objInsertListItem)
            '############ MATERIAL CATEGORY 5 #############

            If objDS.Tables(4).Rows.Count > 0 Then
                ddlMaterialCategory5.DataSource = objDS.Tables(4)
                ddlMaterialCategory5.DataTextField = objDS.Tables(4).Columns("Mcat_Name").ToString()
                ddlMaterialCategory5.DataValueField = objDS.Tables(4).Columns("MCat_Id").ToString()
                ddlMaterialCategory5.DataBind()
            End If
            objInsertListItem = New ListItem
            objInsertListItem.Text = ""
            objInsertListItem.Value = 0
            ddlMaterialCategory5.Items.Insert(0, objInsertListItem)
            '############ UNIT #############

            If objDS.Tables(5).Rows.Count > 0 Then
                ' Unlike the category lists, the unit and tax lists get their blank value-0 item
                ' only when their table has rows.
                ddlUnit.DataSource = objDS.Tables(5)
                ddlUnit.DataTextField = objDS.Tables(5).Columns("Unit_Name").ToString()
                ddlUnit.DataValueField = objDS.Tables(5).Columns("Unit_No").ToString()
                ddlUnit.DataBind()
                'Inserting Blank Item at Zero position

                objInsertListItem = New ListItem
                objInsertListItem.Text = ""
                objInsertListItem.Value = 0
                ddlUnit.Items.Insert(0, objInsertListItem)
            End If

            '############ Tax Scheme #############

            If objDS.Tables(6).Rows.Count > 0 Then
                ddlTaxScheme.DataSource = objDS.Tables(6)
                ddlTaxScheme.DataTextField = objDS.Tables(6).Columns("Tax_Scheme_Name").ToString()
                ddlTaxScheme.DataValueField = objDS.Tables(6).Columns("Tax_Scheme_Id").ToString()
                ddlTaxScheme.DataBind()
                'Inserting Blank Item at Zero position

                objInsertListItem = New ListItem
                objInsertListItem.Text = ""
                objInsertListItem.Value = 0
                ddlTaxScheme.Items.Insert(0, objInsertListItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the libraries with Lib_Name as text and Lib_No as value; with no rows the list is left
    ''' as it was. Page_Load inserts the "Select" item after this call.
    ''' </summary>
    Private Sub FillLibraryList()
        Dim objDt As DataTable
        Dim objLibraryManagerBL As New BusinessLogicLayer.LibraryManagerBL
        objDt = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)
        If objDt.Rows.Count > 0 Then
            ddlLibrary.DataSource = objDt
            ddlLibrary.DataTextField = objDt.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = objDt.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Saves the group form as a material library record. An empty name stops with a message. The
    ''' record carries the library, the name, hdGroupMaterialNo as TypeNo, Librarychildpresent 1 and
    ''' zero or empty material fields. hdnAddNewOrUpdateMode picks insert or update, and both paths
    ''' first check the name against the library and stop on a match.
    ''' </summary>
    Protected Sub imgbtnSaveGroup_Click(sender As Object, e As EventArgs) Handles imgbtnSaveGroup.Click
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objMaterial_Library As New HighriseEntityFramework.MaterialLibrary
        Dim objDt As New DataTable
        Dim intUnitNo As Integer
        Dim objRec As List(Of String) = New List(Of String)

        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblGroupMessage.Visible = False
            lblGroupMessage.InnerText = ""
            If txtGroupName.Text.Trim = "" Then

                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Please enter material group name"
                Exit Sub
            End If

            ' hdGroupMaterialNo comes from the last selected group or root node. An empty field
            ' gives TypeNo 0, while "42" gives TypeNo 42.
            If hdGroupMaterialNo.Value <> "" Then

                intUnitNo = CInt(hdGroupMaterialNo.Value)
            Else
                intUnitNo = 0
            End If

            Dim intLibraryNo As Integer
            ' SelectedValue is "" only when ddlLibrary has no items, which gives library 0.
            If ddlLibrary.SelectedValue = "" Then
                intLibraryNo = 0
            Else
                intLibraryNo = CType(ddlLibrary.SelectedValue, Integer)
            End If

            objMaterial_Library.LibraryNo = intLibraryNo
            objMaterial_Library.MaterialName = txtGroupName.Text
            objMaterial_Library.TypeNo = intUnitNo
            objMaterial_Library.Librarychildpresent = 1
            objMaterial_Library.UnitTechnical = 0
            objMaterial_Library.Price = 0
            objMaterial_Library.TransportCharges = 0
            objMaterial_Library.SmallOrdQty = 0
            objMaterial_Library.PayPeriod = 0
            objMaterial_Library.MCat1Id = 0
            objMaterial_Library.MCat2Id = 0
            objMaterial_Library.MasterNo = 0
            objMaterial_Library.Mode = 1
            objMaterial_Library.Mcat3Id = 0
            objMaterial_Library.Mcat4Id = 0
            objMaterial_Library.Mcat5Id = 0
            objMaterial_Library.MaterialLife = 0
            objMaterial_Library.LotControl = ""
            objMaterial_Library.CompetitiveBids = 0
            objMaterial_Library.ReconciliationFreq = 0
            objMaterial_Library.QACertRequired = ""
            objMaterial_Library.InspectionRequired = ""
            objMaterial_Library.QAProcedures = 0
            objMaterial_Library.IsHazardous = ""

            If hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew Then

                objMaterial_Library.MaterialNo = 0
                objMaterial_Library.TreeId = ""
                ' The duplicate check for a new group passes 0 where the update branch passes the
                ' group's own number.
                objDt = objMaterialLibraryBL.CheckMaterialAlreadyExists(txtGroupName.Text.Trim, 0, SessionManager.GUID, intLibraryNo)
                If objDt.Rows.Count > 0 Then
                    lblGroupMessage.Visible = True
                    lblGroupMessage.InnerText = "Name already exists."
                    Exit Sub
                End If
                ' MaterialLibraryInsert returns a list whose second item is the new node's tree
                ' id. It is stored in hdnSearchNodeTreeID so the rebuild can locate the new group.
                objRec = objMaterialLibraryBL.MaterialLibraryInsert(objMaterial_Library, Session("UserName"))

                Dim str1 As String = objRec.Item(1).ToString().Trim()
                hdnSearchNodeTreeID.Value = str1
                ' Setting SaveRecord around the rebuild makes TreeNodeSelected load only the node
                ' whose tree id matches hdnSearchNodeTreeID. Clearing it right after returns later
                ' node clicks to normal handling.
                Me.ViewState("SaveRecord") = "SaveRecord"
                PopulateTreeview_LibraryWise(intLibraryNo, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                Me.ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                ShowMessage("Record saved successfully!", "success")

            Else
                objDt = objMaterialLibraryBL.CheckMaterialAlreadyExists(txtGroupName.Text.Trim, CInt(hdGroupMaterialNo.Value), SessionManager.GUID, intLibraryNo)
                If objDt.Rows.Count > 0 Then
                    lblGroupMessage.Visible = True
                    lblGroupMessage.InnerText = "Name already exists."
                    Exit Sub
                End If
                objMaterial_Library.MaterialNo = CType(hdGroupMaterialNo.Value, Integer)
                'Update Record
                objMaterialLibraryBL.MaterialLibraryUpdate(objMaterial_Library, Session("UserName"))
                ' An update reuses hdnTreeviewId, the tree id recorded when the node was selected,
                ' to find the edited group after the rebuild.
                hdnSearchNodeTreeID.Value = hdnTreeviewId.Value
                Me.ViewState("SaveRecord") = "SaveRecord"
                PopulateTreeview_LibraryWise(intLibraryNo, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                Me.ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                ShowMessage("Record modified successfully!", "success")

            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected group only when its name is filled, hdGroupMaterialNo holds a non-zero
    ''' number and hdChildCount, taken at selection, is 0. Otherwise it shows a message and stops.
    ''' </summary>
    Protected Sub imgbtnDeleteGroup_Click(sender As Object, e As EventArgs) Handles imgbtnDeleteGroup.Click
        Try

            Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
            Dim objMaterial_Library As New HighriseEntityFramework.MaterialLibrary
            Dim intGroupNo As Integer
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            lblGroupMessage.Visible = False
            lblGroupMessage.InnerText = ""
            If txtGroupName.Text.Trim = "" Then

                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Please enter material group name"
                Exit Sub
            End If
            If hdGroupMaterialNo.Value <> "" Then
                intGroupNo = CType(hdGroupMaterialNo.Value, Integer)
            End If
            If intGroupNo = 0 Then

                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "Please Select Node "
                Exit Sub

            End If
            If hdChildCount.Value = 0 Then

                objMaterialLibraryBL.MaterialLibraryDelete(intGroupNo)
                Dim intLibraryNo As Integer
                If ddlLibrary.SelectedValue = "" Then
                    intLibraryNo = 0
                Else
                    intLibraryNo = CType(ddlLibrary.SelectedValue, Integer)
                End If
                ' After the delete the tree is rebuilt with no node to locate and then expanded
                ' back to the deleted node's parent.
                PopulateTreeview_LibraryWise(intLibraryNo, Nothing, 0, "-1")
                ShowMessage("Record deleted successfully!", "success")
                txtGroupName.Text = ""
                'To expand tree when record is deleted
                Dim strNodeToExpandPath As String = ""
                ' The parent path is hdNodePath with its last segment removed, so "10/20/30"
                ' becomes "10/20". A path with no "/" after its first character, such as "10",
                ' leaves an empty path to expand.
                If Not hdNodePath.Value Is Nothing Then
                    Dim strNodePath As String = hdNodePath.Value
                    If strNodePath.IndexOf("/") > 0 Then
                        strNodeToExpandPath = strNodePath.Substring(0, strNodePath.LastIndexOf("/"c))
                    End If
                    Me.Page.MaintainScrollPositionOnPostBack = True
                    tvw.ExpandTreeviewUptoValuePath(strNodeToExpandPath)
                End If
            Else
                lblGroupMessage.Visible = True
                lblGroupMessage.InnerText = "There are materials or groups defined below this group. Cannot delete."
                Exit Sub
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates and saves the material form, then stores the image for the material's number. The
    ''' name, unit and first category are required, checked in that order, and each failure restores
    ''' the tax labels from the hidden fields before returning. hdMaterialNo decides the action: 0
    ''' or empty inserts, anything else updates that material.
    ''' </summary>
    Protected Sub imgbtnSaveMaterial_Click(sender As Object, e As EventArgs) Handles imgbtnSaveMaterial.Click
        Dim objDt As DataTable
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objMaterial_Library As New HighriseEntityFramework.MaterialLibrary
        Dim objRec As List(Of String) = New List(Of String)
        Dim intMaterialNo As Integer
        objDt = New DataTable
        lblMessage.Visible = False
        lblMessage.InnerText = ""

        Try
            If txtMaterialName.Text.Trim = "" Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please enter material name"
                txtMaterialName.Focus()
                lblTaxAmount.Text = hdfTaxAmount.Value
                lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
            End If
            ' SelectedValue is compared with 0 as a number, which the blank value-0 item matches
            ' when no unit is chosen.
            If ddlUnit.SelectedValue = 0 Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select unit"
                ddlUnit.Focus()
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                lblTaxAmount.Text = hdfTaxAmount.Value
                lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
            End If

            If ddlMaterialCategory1.SelectedValue = 0 Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Select material category"
                ddlMaterialCategory1.Focus()
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                lblTaxAmount.Text = hdfTaxAmount.Value
                lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
            End If
            If hdMaterialNo.Value <> "" Then
                intMaterialNo = CType(hdMaterialNo.Value, Integer)
            Else
                intMaterialNo = 0
            End If
            ' Numeric text fields go through Val, which reads the leading number and ignores the
            ' rest. "12.5kg" becomes 12.5 and an empty box becomes 0, so blank optional fields
            ' save as 0.
            objMaterial_Library.LibraryNo = ddlLibrary.SelectedItem.Value
            objMaterial_Library.MaterialName = txtMaterialName.Text.Trim
            'Check for group selected
            objMaterial_Library.TypeNo = Val(hdGroupMaterialNo.Value)
            objMaterial_Library.Librarychildpresent = 0
            objMaterial_Library.UnitTechnical = ddlUnit.SelectedItem.Value
            ' Price takes the tax-inclusive figure from hdfPriceIncludingtax, while Price_Basic
            ' below takes the typed price per unit. The tax amount also comes from its hidden
            ' field.
            objMaterial_Library.Price = Val(hdfPriceIncludingtax.Value)
            objMaterial_Library.TransportCharges = Val(txtTransportPerUnit.Text)
            objMaterial_Library.SmallOrdQty = Val(txtEOQ.Text)
            objMaterial_Library.PayPeriod = Val(txtStandardCredit.Text)
            ' SelectedIndex is -1 only when a list has no items. Otherwise the selected value is
            ' sent, and it may be the blank 0.
            If ddlMaterialCategory1.SelectedIndex = -1 Then
                objMaterial_Library.MCat1Id = 0
            Else
                objMaterial_Library.MCat1Id = ddlMaterialCategory1.SelectedItem.Value
            End If
            If ddlMaterialCategory2.SelectedIndex = -1 Then
                objMaterial_Library.MCat2Id = 0
            Else
                objMaterial_Library.MCat2Id = ddlMaterialCategory2.SelectedItem.Value
            End If
            objMaterial_Library.MasterNo = 0
            objMaterial_Library.Mode = 1
            If ddlMaterialCategory3.SelectedIndex = -1 Then
                objMaterial_Library.Mcat3Id = 0
            Else
                objMaterial_Library.Mcat3Id = ddlMaterialCategory3.SelectedItem.Value
            End If
            If ddlMaterialCategory4.SelectedIndex = -1 Then
                objMaterial_Library.Mcat4Id = 0
            Else
                objMaterial_Library.Mcat4Id = ddlMaterialCategory4.SelectedItem.Value
            End If
            If ddlMaterialCategory5.SelectedIndex = -1 Then
                objMaterial_Library.Mcat5Id = 0
            Else
                objMaterial_Library.Mcat5Id = ddlMaterialCategory5.SelectedItem.Value
            End If
            objMaterial_Library.MaterialLife = Val(txtMaterialLife.Text)
            ' Checkbox flags are saved as 1 or 0, the same "1" that DisplayMaterialLibraryData
            ' tests when loading.
            If chkLotControl.Checked = True Then
                objMaterial_Library.LotControl = 1
            Else
                objMaterial_Library.LotControl = 0
            End If
            objMaterial_Library.CompetitiveBids = Val(txtComptitiveBids.Text)
            objMaterial_Library.ReconciliationFreq = Val(txtReconciliationFrequcncy.Text)
            If chkQACerti0.Checked = True Then
                objMaterial_Library.QACertRequired = 1
            Else
                objMaterial_Library.QACertRequired = 0
            End If
            If chkInsReq.Checked = True Then
                objMaterial_Library.InspectionRequired = 1
            Else
                objMaterial_Library.InspectionRequired = 0
            End If
            objMaterial_Library.QAProcedures = Val(txtQAProcedures.Text)
            If chkIsHz.Checked = True Then
                objMaterial_Library.IsHazardous = 1
            Else
                objMaterial_Library.IsHazardous = 0
            End If

            objMaterial_Library.Price_Basic = Val(txtPricePerUnit.Text.Trim)
            objMaterial_Library.Tax_Scheme_Id = ddlTaxScheme.SelectedItem.Value
            objMaterial_Library.Tax_Amt = Val(hdfTaxAmount.Value)

            If intMaterialNo = 0 Then

                objMaterial_Library.MaterialNo = 0
                objMaterial_Library.TreeId = ""
                ' A new material's name is first checked for a duplicate in the library. On a
                ' match the message goes to lblErrMessage and nothing is saved.
                objDt = objMaterialLibraryBL.CheckMaterialAlreadyExists(txtMaterialName.Text.Trim, 0, SessionManager.GUID, ddlLibrary.SelectedItem.Value)
                If objDt.Rows.Count > 0 Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Name already exists."
                    Exit Sub
                End If

                ' For a new material, the first item of the returned list is the new material
                ' number and the second is the tree id. The number replaces hdMaterialNo and
                ' intMaterialNo, so SaveImage below uses the new record.
                objRec = objMaterialLibraryBL.MaterialLibraryInsert(objMaterial_Library, Session("UserName"))
                hdMaterialNo.Value = objRec.Item(0).ToString().Trim()
                intMaterialNo = CType(hdMaterialNo.Value, Integer)

                Dim str1 As String = objRec.Item(1).ToString().Trim()
                hdnSearchNodeTreeID.Value = str1
                Me.ViewState("SaveRecord") = "SaveRecord"
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                Me.ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                ShowMessage("Record saved successfully!", "success")
            Else
                'Update Record
                objMaterial_Library.MaterialNo = intMaterialNo
                objMaterialLibraryBL.MaterialLibraryUpdate(objMaterial_Library, Session("UserName"))
                hdnSearchNodeTreeID.Value = hdnTreeviewId.Value
                Me.ViewState("SaveRecord") = "SaveRecord"
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                Me.ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                ShowMessage("Record modified successfully!", "success")

            End If
            ' SaveImage runs after the insert or update, so a new material already has its number
            ' when the image is stored. ShowImage then refreshes the image button when the current
            ' node type is Material.
            SaveImage(intMaterialNo)
            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Material Then
                ShowImage()
            End If

        Catch ex As UnauthorizedAccessException
            lblMessage.Visible = True
            lblMessage.InnerText = ex.Message.Trim().ToString
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Hands the document type text, its numeric id, the material number, the document folder and
    ''' the image button to CommonFunctions.SaveImage1.
    ''' </summary>
    Private Sub SaveImage(ByVal intMaterialNo As Integer)
        CommonFunctions.SaveImage1(hDDocType.Value, hdDocTypeID.Value, intMaterialNo, hdFilePath.Value, imgbtnImageUpload)

    End Sub

    ''' <summary>
    ''' Deletes the selected material when hdMaterialNo is non-zero and the name box is filled. It
    ''' then rebuilds the tree and expands it to the parent path, which is cut from hdNodePath the
    ''' same way as in the group delete.
    ''' </summary>
    Protected Sub imgbtnDeleteMaterial_Click(sender As Object, e As EventArgs) Handles imgbtnDeleteMaterial.Click
        Try
            Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
            Dim objMaterial_Library As New HighriseEntityFramework.MaterialLibrary
            Dim intMaterialNo As Integer
            If hdMaterialNo.Value <> "" Then
                intMaterialNo = CType(hdMaterialNo.Value, Integer)
            End If
            If txtMaterialName.Text.Trim = "" Then

                lblMessage.Visible = True
                lblMessage.InnerText = "Please enter material name"
                txtMaterialName.Focus()
                Exit Sub
            End If
            If intMaterialNo = 0 Then

                lblMessage.Visible = True
                lblMessage.InnerText = "Please Select Node "
                Exit Sub

            End If
            objMaterialLibraryBL.MaterialLibraryDelete(intMaterialNo)
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, Nothing, 0, "-1")
            Dim strNodeToExpandPath As String = ""
            If Not hdNodePath.Value Is Nothing Then
                Dim strNodePath As String = hdNodePath.Value
                If strNodePath.IndexOf("/") > 0 Then
                    strNodeToExpandPath = strNodePath.Substring(0, strNodePath.LastIndexOf("/"c))
                End If
                Me.Page.MaintainScrollPositionOnPostBack = True
                tvw.ExpandTreeviewUptoValuePath(strNodeToExpandPath)
            End If
            ShowMessage("Record deleted successfully!", "success")
            txtGroupName.Text = ""
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the image and remove buttons for the material in hdMaterialNo, so hdMaterialNo,
    ''' hdDocTypeID and hdFilePath must already be set.
    ''' </summary>
    Protected Sub ShowImage()
        CommonFunctions.ShowImage1(hdDocTypeID.Value.ToString, hdMaterialNo.Value, hdFilePath.Value, imgbtnImageUpload, imgbtnImageUpload, imgBtnRemoveImage)
    End Sub
    ''' <summary>
    ''' Swaps the image button for the upload controls (file box, upload and cancel) and hides the
    ''' remove button.
    ''' </summary>
    Protected Sub imgbtnImageUpload_Click(sender As Object, e As EventArgs) Handles imgbtnImageUpload.Click
        Dim objDt As DataTable = New DataTable
        Try
            btn_upload.Visible = True
            FileUpload1.Visible = True
            btn_cancel.Visible = True
            imgbtnImageUpload.Visible = False
            imgBtnRemoveImage.Visible = False

            Dim objservice As New DocumentManagementService.DocumentManagementService
            objDt = objservice.GetDocumentDetails(hdDocTypeID.Value.ToString.Trim(), hdMaterialNo.Value, SessionManager.GUID).Tables(0)

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Parses the XML that MakeXML keeps in Session("ImageXMLTable") into a DataSet; with no
    ''' session entry it does nothing.
    ''' </summary>
    Private Sub bindGrid()

        Dim objDTImage As DataSet = New DataSet
        Dim Objdt As DataTable = New DataTable
        If Not Session("ImageXMLTable") Is Nothing Then

            Dim xmlSR As New System.IO.StringReader(Session("ImageXMLTable"))
            objDTImage.ReadXml(xmlSR)
        End If
    End Sub
    ''' <summary>
    ''' Prepares the session document table for an upload. It fetches the current material's
    ''' documents by the type text in hDDocType and writes them to session XML through MakeXML. An
    ''' empty hdMaterialNo is treated as material 0.
    ''' </summary>
    Private Sub FillGrid()

        Dim intMaterialNo As Integer
        Dim objDTImage As DataSet = New DataSet
        If hdMaterialNo.Value = "" Then
            intMaterialNo = 0
        Else
            intMaterialNo = Convert.ToInt32(hdMaterialNo.Value)
        End If
        Dim strDocType As String = hDDocType.Value.ToString().Trim()
        Dim Objdt As DataTable = New DataTable
        hdIsFirstRecord.Value = 0
        If Not strDocType Is Nothing Then
            Dim ObjServiceDocument As New DocumentManagementService.DocumentManagementService
            Objdt = ObjServiceDocument.GetDocumentDetails(strDocType, intMaterialNo, SessionManager.GUID).Tables(0)

            ' With no existing document, a blank row with Doc_Id -1 is added and hdIsFirstRecord
            ' is set to 1. The XML then holds a row, and CreateTable knows to remove it before
            ' adding the uploaded file.
            If Objdt.Rows.Count = 0 Then

                'Set hidden field value to 1 so that in create table method
                'Record will be replaced with submitted record
                hdIsFirstRecord.Value = 1
                Dim objNewRow As DataRow = Objdt.NewRow()
                objNewRow.Item("Doc_Id") = -1
                objNewRow.Item("Doc_Type") = ""
                objNewRow.Item("Location") = ""
                objNewRow.Item("Remark") = ""
                Objdt.Rows.Add(objNewRow)

            End If
            MakeXML(Objdt)

        End If

    End Sub
    ''' <summary>
    ''' Opens the material library report for the chosen library in a new window. The library checks
    ''' mirror the add buttons, and a library value of 0 exits without a message.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(sender As Object, e As EventArgs) Handles imgbtnPrint.Click

        If ddlLibrary.SelectedItem.Value = "Select" Then

            ddlLibrary.SelectedItem.Value = 0
        End If
        If ddlLibrary.SelectedItem.Value = 0 Then

            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please Select Library"
            Exit Sub
        End If


        Dim obj As New URLMessage
        Dim sendtext, ReportName As String
        Dim intLibNo As Integer
        Dim values As New Dictionary(Of String, Object)


        If ddlLibrary.SelectedValue = "" Then
            intLibNo = 0
        Else
            intLibNo = CType(ddlLibrary.SelectedValue, Integer)
        End If
        If intLibNo = 0 Then

            Exit Sub
        End If

        Dim TreeviewId As String

        ' When hdnTreeviewId is "0", the tree id becomes the library number followed by a dot, so
        ' library 7 gives "7.". Any other value, including an empty one, is passed through as the
        ' tree id.
        If hdnTreeviewId.Value = "0" Then


            TreeviewId = ddlLibrary.SelectedItem.Value + "."
        Else
            TreeviewId = hdnTreeviewId.Value
        End If


        ReportName = "MaterialLibrary"

        ' Convert.ToBoolean returns False for a missing setting, so the local ViewReport.aspx page
        ' is used unless IsExeceedReportLimit is true. When it is true, the parameters are
        ' encrypted by URLMessage and appended to the ReportingUrl setting.
        If Convert.ToBoolean(System.Configuration.ConfigurationManager.AppSettings("IsExeceedReportLimit")) Then
            Dim queryStringParam As String = obj.Encrypt("GUID=" & SessionManager.GUID & "&" & "Lib_No=" & ddlLibrary.SelectedItem.Value & "&" & "FileName=" & ReportName & "&" & "Tree_Id=" & TreeviewId)
            Dim reportingServerUrl As String = System.Configuration.ConfigurationManager.AppSettings("ReportingUrl").ToString()
            Dim newURL As String = reportingServerUrl & queryStringParam
            sendtext = "<script language ='javascript' type ='text/javascript'>window.open('" & newURL & "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
        Else
            sendtext = "<script language ='javascript' type ='text/javascript'>window.open('../ReportPages/ViewReport.aspx?Lib_No=" + ddlLibrary.SelectedItem.Value + "&" + "FileName=" + ReportName + "&" + "Tree_Id=" + TreeviewId + "','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
        End If
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", sendtext)
    End Sub

    ''' <summary>
    ''' Handles a pick from the search popup. The popup's selected value is the tree id to locate;
    ''' it is stored in hdnSearchNodeTreeID and the tree for the current library is rebuilt with
    ''' SaveRecord set, so TreeNodeSelected loads that node. Nothing happens when the popup has no
    ''' selected value.
    ''' </summary>
    Protected Sub SearchMaterialPopUp_SearchText_SearchSelected() Handles SearchMaterialPopUp.SearchText_SearchSelected
        If ddlLibrary.SelectedItem.Value = "Select" Then

            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibraryNo As Integer = ddlLibrary.SelectedItem.Value
        If (Not ddlLibrary.SelectedItem Is Nothing) Then
            If (Not ddlLibrary.SelectedItem.Value = intLibraryNo) Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If

        If Not SearchMaterialPopUp.SelectedItemValue1 Is Nothing Then
            Me.ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchMaterialPopUp.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise(intLibraryNo, Nothing, 0, SearchMaterialPopUp.SelectedItemValue1.ToString().Trim())
            Me.ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        End If

    End Sub
    ''' <summary>
    ''' Uploads an image for the material being edited and then saves the whole material. The
    ''' document folder is fetched before the Try block. The same name, unit and category checks as
    ''' the save button run first. A file must then be present and have an image file name; with no
    ''' file, nothing further happens.
    ''' </summary>
    Protected Sub btn_upload_Click(sender As Object, e As EventArgs) Handles btn_upload.Click

        Dim objdt As DataSet
        Dim objservice As New DocumentManagementService.DocumentManagementService
        objdt = objservice.GetDocumentPath(Constants.DocTypeID.Material, SessionManager.GUID)
        Try
            If txtMaterialName.Text.Trim = "" Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please enter material name"
                txtMaterialName.Focus()
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
            End If
            If ddlUnit.SelectedValue = 0 Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select unit"
                ddlUnit.Focus()
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
            End If

            If ddlMaterialCategory1.SelectedValue = 0 Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Select material category"
                ddlMaterialCategory1.Focus()
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
            End If


            Dim filePath As String

            If FileUpload1.HasFile Then

                If Not CommonFunctions.IsImageFileName(FileUpload1.FileName) Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select an image file"
                    Exit Sub
                End If
                ' The material's existing image is removed before the new file is written.
                CommonFunctions.RemoveImage(hDDocType.Value.ToString.Trim, hdMaterialNo.Value, hdDocTypeID.Value, imgbtnImageUpload)

                filePath = FileUpload1.PostedFile.FileName.ToString()
                Dim flatFolder As Boolean = False
                ' The new file goes into the folder from the third column of the first row
                ' returned by GetDocumentPath. Path.GetFileName keeps only the name, so a client
                ' path such as "C:\pics\bolt.png" is saved as "bolt.png".
                Dim FilePathtoSaveTemp As String = objdt.Tables(0).Rows(0)(2)


                Dim uploadedFiles As HttpFileCollection = Request.Files
                Dim i As Integer

                i = 0

                ' Only the first file in the request is saved, and only when it has content and an
                ' image file name.
                Dim userPostedFile As HttpPostedFile = uploadedFiles(0)
                If userPostedFile.ContentLength > 0 AndAlso CommonFunctions.IsImageFileName(userPostedFile.FileName) Then


                    userPostedFile.SaveAs(FilePathtoSaveTemp.Trim + "\" + System.IO.Path.GetFileName(userPostedFile.FileName))

                    If Not hDDocType.Value.ToString().Trim() Is Nothing Then
                        ' The session entry is cleared and FillGrid rebuilds the document table
                        ' for this material before CreateTable adds the uploaded file's row.
                        Session("ImageXMLTable") = Nothing

                        FillGrid()
                        bindGrid()
                    End If
                    CreateTable(hDDocType.Value.ToString.Trim, FileUpload1.FileName, "Image Uploaded", hdMaterialNo.Value.ToString.Trim)

                End If

                Dim objRec_Docs As List(Of String) = New List(Of String)
                objRec_Docs = New List(Of String)
                objRec_Docs.Add(0)
                objRec_Docs.Add(20)
                objRec_Docs.Add(hdMaterialNo.Value.ToString.Trim)
                objRec_Docs.Add(FileUpload1.FileName)
                objRec_Docs.Add("Material Lib image upload")

                Dim intAttchNo As Integer
                Try

                Catch ex As Exception

                End Try
                ' Assigning Nothing removes the value from the ViewState-backed DocType property.
                DocType = Nothing
                btn_upload.Visible = False
                FileUpload1.Visible = False
                btn_cancel.Visible = False

                imgbtnImageUpload.Visible = True

                imgbtnImageUpload.AlternateText = " "

                ' imgbtnSaveMaterial_Click runs with the same sender and arguments, so the
                ' material is validated and saved and its SaveImage call runs as well. The tree is
                ' then rebuilt to locate hdnTreeviewId.
                imgbtnSaveMaterial_Click(sender, e)
                hdnSearchNodeTreeID.Value = hdnTreeviewId.Value
                Me.ViewState("SaveRecord") = "SaveRecord"
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                Me.ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Adds the uploaded file to the session document table, reading the XML written by FillGrid,
    ''' so FillGrid must run first. A blank row flagged by hdIsFirstRecord is removed, and a row
    ''' with Doc_Id 0, type, file name and remark is added only if the table is then empty. If
    ''' FillGrid found no documents the new row is the only one; if a document already existed,
    ''' nothing is added.
    ''' </summary>
    Private Sub CreateTable(ByVal strDocType As String, ByVal strFileName As String, ByVal strRemark As String, ByVal intDocRef As Integer)

        Dim objOHSUploadTable As DataTable = New DataTable
        Dim objdt As DataSet = New DataSet
        Dim xmlSR As New System.IO.StringReader(Session("ImageXMLTable"))
        objdt.ReadXml(xmlSR)
        objOHSUploadTable = objdt.Tables(0)
        If hdIsFirstRecord.Value = 1 Then
            objOHSUploadTable.Rows.RemoveAt(0)
            hdIsFirstRecord.Value = 0
            objOHSUploadTable.AcceptChanges()
        End If
        If objOHSUploadTable.Rows.Count < 1 Then
            Dim objNewRow As DataRow
            objNewRow = objOHSUploadTable.NewRow()
            objNewRow("Doc_Id") = 0
            objNewRow("Doc_Type") = strDocType
            objNewRow("Location") = strFileName
            objNewRow("Remark") = strRemark
            objOHSUploadTable.Rows.Add(objNewRow)
        End If


        MakeXML(objOHSUploadTable)
    End Sub

    ''' <summary>
    ''' Integer value kept in ViewState; a missing entry converts to 0 when returned.
    ''' </summary>
    Property DocReferenceID() As Integer
        Get
            Return ViewState("DocReferenceID")
        End Get
        Set(ByVal value As Integer)
            ViewState("DocReferenceID") = value
        End Set
    End Property

    ''' <summary>
    ''' String value kept in ViewState, Nothing until set; btn_upload_Click clears it after an
    ''' upload.
    ''' </summary>
    Property DocType() As String
        Get
            Return ViewState("DocType")
        End Get
        Set(ByVal value As String)
            ViewState("DocType") = value
        End Set
    End Property
    ''' <summary>
    ''' Integer value kept in ViewState; a missing entry converts to 0 when returned.
    ''' </summary>
    Property DocTypeID() As Integer
        Get
            Return ViewState("DocTypeID")
        End Get
        Set(ByVal value As Integer)
            ViewState("DocTypeID") = value
        End Set
    End Property

    ''' <summary>
    ''' Serialises the table to XML in Session("ImageXMLTable") without a schema. DataSet.ReadXml in
    ''' bindGrid and CreateTable therefore infers the columns from the data and reads the values
    ''' back as strings.
    ''' </summary>
    Private Sub MakeXML(ByVal dt As DataTable)
        Dim strw As New StringWriter
        dt.WriteXml(strw, True)
        Session("ImageXMLTable") = strw.ToString


    End Sub

    ''' <summary>
    ''' Hides the upload controls and restores the image button without saving anything.
    ''' </summary>
    Protected Sub btn_cancel_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        btn_upload.Visible = False
        FileUpload1.Visible = False
        btn_cancel.Visible = False

        imgbtnImageUpload.Visible = True

    End Sub

    ''' <summary>
    ''' Removes the current material's image and refreshes the buttons through ShowImage. It then
    ''' rebuilds the tree with SaveRecord set, so the node in hdnTreeviewId is loaded again.
    ''' </summary>
    Protected Sub imgBtnRemoveImage_Click(sender As Object, e As EventArgs) Handles imgBtnRemoveImage.Click

        Try


            CommonFunctions.RemoveImage(hDDocType.Value.ToString.Trim, hdMaterialNo.Value, hdDocTypeID.Value, imgbtnImageUpload)

            ShowImage()

            hdnSearchNodeTreeID.Value = hdnTreeviewId.Value
            Me.ViewState("SaveRecord") = "SaveRecord"
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
            Me.ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)


        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Marks the selected node for a later paste by storing its tree id and the current library. An
    ''' empty or "0" tree id means no node has been selected.
    ''' </summary>
    Protected Sub imgbtnCutTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnCutTreeNode.Click
        Try
            If hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node to 'Cut'."
                Exit Sub
            End If

            hdnCutNodeTreeID.Value = hdnSelectedNodeTreeID.Value
            hdnLibraryNoForCutNode.Value = ddlLibrary.SelectedValue


        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the cut node under the selected node. The checks run in order: a node was cut, it was
    ''' cut in the library now shown, a target is selected, the target's type (when recorded) is
    ''' group or root, and the target differs from the cut node. CutPasteTreeNode gets the target's
    ''' node number, the cut tree id and the library; a result above 0 counts as success.
    ''' </summary>
    Protected Sub imgbtnPasteTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnPasteTreeNode.Click
        Try
            Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
            Dim ReplyMsg As Integer
            If hdnCutNodeTreeID.Value = "" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node to 'Cut'."
                Exit Sub

            End If

            If hdnLibraryNoForCutNode.Value.ToString().Trim() = "" Or Not ddlLibrary.SelectedValue = hdnLibraryNoForCutNode.Value Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Cut-paste operation is not supported across libraries."
                Exit Sub

            End If

            If hdnSelectedNodeTreeID.Value = "" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node to 'Paste' into."
                Exit Sub
            End If
            If Not hdnSelectedNodeType.Value.ToString().Trim() = "" Then
                ' Visual Basic's And evaluates both comparisons, so the target is rejected only
                ' when it is neither MaterialGroup nor Root. An empty hdnSelectedNodeType skips
                ' this check.
                If Not HighriseTreeView.enumNodeTypes.MaterialGroup = Convert.ToInt32(hdnSelectedNodeType.Value) And Not HighriseTreeView.enumNodeTypes.Root = Convert.ToInt32(hdnSelectedNodeType.Value) Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Please select a Material group to 'paste' into."
                    Exit Sub
                End If
            End If
            If hdnSelectedNodeTreeID.Value.Trim() = hdnCutNodeTreeID.Value.Trim() Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a different node to 'paste' into."
                Exit Sub
            End If

            ReplyMsg = CInt(objMaterialLibraryBL.CutPasteTreeNode(Convert.ToInt32(hdnSelectedNodeNo.Value), hdnCutNodeTreeID.Value.ToString().Trim(), Convert.ToInt32(ddlLibrary.SelectedItem.Value)))
            ' Re-running the library change handler rebuilds the tree and the master lists, so the
            ' moved node appears in its new place.
            ddlLibrary_SelectedIndexChanged(Nothing, Nothing)

            ' The cut tree id is cleared whether or not the move succeeded, so another paste needs
            ' a fresh cut.
            hdnCutNodeTreeID.Value = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            If ReplyMsg > 0 Then
                ShowMessage("Data Moved Successfully .", "success")
            Else
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Error While Copying Node,Please Try Again !!!"
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a client popup by registering a swal call. The doubled braces in the format string
    ''' produce literal braces, so ShowMessage("Saved", "success") emits swal({title:'',
    ''' text:'Saved', type:'success'}); inside its own script tags. That is why addScriptTags is
    ''' False.
    ''' </summary>
    Protected Sub ShowMessage(ByVal Message As String, ByVal MessageType As String)
        Dim ModuleName As String = System.Configuration.ConfigurationManager.AppSettings("ModuleName")
        Dim msg As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});", "", Message, MessageType)
        Dim strScript As New System.Text.StringBuilder
        strScript.Append("<script language='javascript'>")
        strScript.Append(msg)
        strScript.Append("</script>")
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", strScript.ToString, False)
    End Sub

    ''' <summary>
    ''' Exports the library report to Excel files and passes the outcome to the client function
    ''' ExportExcel as JSON. As in the print handler, the library checks run outside the Try and the
    ''' tree id follows the same "0" rule.
    ''' </summary>
    Protected Sub btnexcel_Click(sender As Object, e As EventArgs)
        If ddlLibrary.SelectedItem.Value = "Select" Then

            ddlLibrary.SelectedItem.Value = 0
        End If
        If ddlLibrary.SelectedItem.Value = 0 Then

            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please Select Library"
            Exit Sub
        End If
        Dim objResponse As HighriseEntityFramework.ExportExcelResponse
        Dim obj As New URLMessage
        Dim ReportName As String
        Dim intLibNo As Integer
        Dim values As New Dictionary(Of String, Object)
        If ddlLibrary.SelectedValue = "" Then
            intLibNo = 0
        Else
            intLibNo = CType(ddlLibrary.SelectedValue, Integer)
        End If
        If intLibNo = 0 Then

            Exit Sub
        End If

        Dim TreeviewId As String

        If hdnTreeviewId.Value = "0" Then
            TreeviewId = ddlLibrary.SelectedItem.Value + "."
        Else
            TreeviewId = hdnTreeviewId.Value
        End If
        ReportName = "MaterialLibrary"

        objResponse = New HighriseEntityFramework.ExportExcelResponse
        Try

            Dim objTaskDL As New DataAccessLayer.TaskDL

            Dim objList As New List(Of HighriseEntityFramework.ExportExcelFileList)

            Dim strMsg As String = ""
            Dim blnIsReportCreated As Boolean = False
            Dim intPageNumber As Integer = 1
            Dim objTemp As DataSet = New DataSet
            'Call SP and Fill objReplyMsg...
            objTemp = objTaskDL.SP_ExportEngineeringLibrary_Reports(intLibNo, TreeviewId, intPageNumber, "HighriseReports..SP_ENGG_ExpRpt_MatLib")

            ' The first page's result drives the export: table 2 must have rows for anything to be
            ' written, and row 0 of table 0 supplies Total_Pages, ReportFileName and LogoFilePath.
            If Not objTemp.Tables(2) Is Nothing AndAlso objTemp.Tables(2).Rows.Count > 0 Then
                Dim totalPages As Integer = objTemp.Tables(0).Rows(0)("Total_Pages").ToString()
                Dim objExportFile As New HighriseEntityFramework.ExportExcelFileList
                Dim objRes As New ArrayList
                ' A single page is written straight from the data already fetched. With more
                ' pages, each page is fetched again and written separately with its page number in
                ' front of the file name, so Total_Pages 3 yields names starting "1", "2" and "3".
                If totalPages = 1 Then

                    objRes = CustomSpreadsheetService.CreateExcelDocument(objTemp, intPageNumber.ToString() & objTemp.Tables(0).Rows(0)("ReportFileName").ToString(), objTemp.Tables(0).Rows(0)("LogoFilePath").ToString())
                    ' CreateExcelDocument returns a list whose first item is the success flag, the
                    ' second the file name (placed under "Temp/") and the third the error text.
                    If objRes(0) = True Then
                        blnIsReportCreated = True
                        objExportFile.FileNmae = "Temp/" & objRes(1)
                        objList.Add(objExportFile)
                    Else
                        blnIsReportCreated = False
                        strMsg = objRes(2)

                    End If
                Else
                    For intPageNumber = 0 To totalPages - 1
                        objExportFile = New HighriseEntityFramework.ExportExcelFileList
                        objTemp = objTaskDL.SP_ExportEngineeringLibrary_Reports(intLibNo, TreeviewId, intPageNumber + 1, "HighriseReports..SP_ENGG_ExpRpt_MatLib")
                        objRes = CustomSpreadsheetService.CreateExcelDocument(objTemp, (intPageNumber + 1).ToString() & objTemp.Tables(0).Rows(0)("ReportFileName").ToString(), objTemp.Tables(0).Rows(0)("LogoFilePath").ToString())

                        If objRes(0) = True Then
                            blnIsReportCreated = True
                            objExportFile.FileNmae = "Temp/" & objRes(1)
                            objList.Add(objExportFile)
                        Else
                            blnIsReportCreated = False
                            strMsg = objRes(2)
                            ' The loop stops at the first failed page. blnIsReportCreated is then
                            ' False, so IsSuccess is False even when earlier pages were written.
                            Exit For
                        End If
                    Next
                End If


                If blnIsReportCreated = True Then
                    objResponse.IsSuccess = True
                    objResponse.ExportExcelFileList = objList
                Else
                    objResponse.IsSuccess = False
                End If
            Else
                objResponse.ClientMessage = "No Record"
                objResponse.IsSuccess = False
            End If

        Catch ex As Exception
            ' Any exception becomes an unsuccessful response carrying the exception message, so
            ' the client call below is registered in every case that passed the library checks.
            objResponse.IsSuccess = False
            objResponse.ClientMessage = ex.Message.ToString()
        End Try
        ScriptManager.RegisterStartupScript(DirectCast(Me, Page), Me.GetType(), "ajax", "ExportExcel(" & Newtonsoft.Json.JsonConvert.SerializeObject(objResponse) & ");", True)

    End Sub


#End Region
End Class
