#Region "Imports Directives"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports DocumentManagementService
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports HighriseEntityFramework
Imports System.Web.Profile
Imports System.Math
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports Newtonsoft.Json
Imports DataAccessLayer
Imports System.Configuration

#End Region

Partial Class Master_Library_EquipmentLibrary
    Inherits PageBase


    Private Enum IsGroup
        IsTrue = 1
        IsFalse = 0

    End Enum


#Region "Save Image"
    ''' <summary>
    ''' Hands the hidden document type, type id, current equipment id and file path to the shared
    ''' image saver along with the image control. imgbtnSave_Click calls this before AddEquipment,
    ''' so for a new record the equipment id passed here is still 0.
    ''' </summary>
    Private Sub SaveImage()

        CommonFunctions.SaveImage(hDDocType.Value, hdDocTypeID.Value, HdEquipmentID.Value, hdFilePath.Value, imgEqp)
    End Sub
#End Region

#Region "Setup the Tree View"
    ''' <summary>
    ''' Reloads the tree for one library through the tree user control. The last argument is the
    ''' tree id of a node to find after loading; it defaults to "-1", which is also what Page_Load
    ''' stores in the search hidden field on every request. The parent node and parent number decide
    ''' which level of the library is fetched. A Nothing parent with number 0 rebuilds from the top,
    ''' which every save, delete, paste and search handler here uses.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(intLibraryNo As Integer, Optional objParentNode As TreeNode = Nothing, Optional intParentNodeNo As Integer = 0, Optional strSearchNodeTreeID As String = "-1")
        Dim objEquipmentLibraryBL As New BusinessLogicLayer.EquipmentLibraryBL()
        Dim lstEquipments As List(Of EquipmentLibrary) = Nothing
        ' Gives the search popup's autocomplete the library number as its context key, so its
        ' suggestions follow whichever library the tree was last loaded for.
        SearchEquipPopUp.AutoExtenderContextKey = intLibraryNo

        If objParentNode Is Nothing Then
            lstEquipments = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
        Else
            lstEquipments = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
        End If

        ' Uses the group icon and the leaf icon for the two kinds of node, and passes the trimmed
        ' search tree id so the control can locate that node in the new list.
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.EquipmentLibrary, lstEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

    End Sub
#End Region

#Region "Tree Event"
    ''' <summary>
    ''' Runs when a node is expanded and loads that node's children. It also records the expanded
    ''' node as the current parent. Its value path goes into hdNodePath and its number into
    ''' HdEquipmentID and hdSelectedNode, so a save that follows treats it as the parent. The
    ''' library number stays 0 when nothing or the placeholder is selected.
    ''' </summary>
    Protected Sub TreeNodeExpand(parentNode As TreeNode, intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand

        Try

            Dim intLibraryNo As Integer = 0
            hdNodePath.Value = parentNode.ValuePath

            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> 0 Then
                    intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            HdEquipmentID.Value = intParentNodeNo
            hdSelectedNode.Value = intParentNodeNo
            ' The constant picks the search target. When it is False, the hidden search id is
            ' used, which Page_Load has already reset to "-1" unless this request set it. When it
            ' is True, the popup's last chosen item is preferred whenever one exists.
            If Constants.ISTREENODESELECT = False Then 'Tree Node Select mode for improvement of tree search
                PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.Trim())
            Else
                If SearchEquipPopUp.SelectedItemValue1 IsNot Nothing Then
                    PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, SearchEquipPopUp.SelectedItemValue1.ToString().Trim())
                Else
                    PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.Trim())
                End If

            End If

        Catch ex As Exception
            ' Errors are reported with the session user and current project appended. The message
            ' appears in lblErrorMessage, so the tree stays as it was before the failed expand.
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the equipment image for the current equipment id through the shared helper. The
    ''' same image button is passed twice, and the remove button is passed so the helper can set
    ''' both from whether an image exists.
    ''' </summary>
    Protected Sub ShowImage()


        CommonFunctions.ShowImage1(hdDocTypeID.Value.ToString(), HdEquipmentID.Value, hdFilePath.Value, imgbtnImageUpload, imgbtnImageUpload, imgBtnRemoveImage)

    End Sub
    ''' <summary>
    ''' Loads the clicked node into the edit form. A node value holds three parts split on ";": node
    ''' type, record number and tree id. For example "t;42;x" sets hdNodeType to t, HdEquipmentID,
    ''' hdSelectedNode and hdnSelectedNodeNo to 42, and hdnSelectedNodeTreeID to x. The ViewState
    ''' "SaveRecord" flag selects between two branches. The normal branch handles a user click; the
    ''' flagged branch runs while a save or search is rebuilding the tree.
    ''' </summary>
    Protected Sub TreeNodeSelected(objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim ValueText() As String

            Dim intNodeValue As Integer
            Dim strSearchNodeTreeID As String = String.Empty
            ' The previous node's image and image caption are cleared first, so a group or an
            ' equipment without a picture never shows the last one.
            imgEqp.ImageUrl = String.Empty
            lblImage.Text = String.Empty
            If Me.ViewState("SaveRecord") Is Nothing Then
                If objSelectedNode IsNot Nothing Then
                    ' Indexes 0 to 2 must all exist; a value with fewer parts throws and ends up
                    ' in the general catch below.
                    ValueText = objSelectedNode.Value.Split(";")
                    HdEquipmentID.Value = Convert.ToInt32(ValueText(1))
                    hdSelectedNode.Value = Convert.ToInt32(ValueText(1))
                    intNodeValue = Convert.ToInt32(ValueText(1))
                    ' The child count is captured here because imgbtnRemoveGroup_Click later
                    ' refuses to delete when it is not 0. It counts the child nodes present on the
                    ' tree node when it was selected.
                    hdChildCount.Value = objSelectedNode.ChildNodes.Count
                    hdNodeType.Value = Convert.ToInt32(ValueText(0))
                    hdNodePath.Value = objSelectedNode.ValuePath
                    strSearchNodeTreeID = ValueText(2).ToString().Trim()
                    hdnSelectedNodeTreeID.Value = strSearchNodeTreeID

                    ' DisplayData clears every control on the page first, so the header label and
                    ' image are set after it, never before.
                    DisplayData()
                    lblGroupHead.Text = "Edit Group"

                    If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Equipment Then
                        ShowImage()
                        lblEquipHead.Text = "Edit Equipment"
                    End If
                    Dim FdPath As String = hdFilePath.Value
                    Dim dtblDocs As New DataTable
                    Dim objDocumentManagementService As New DocumentManagementService.DocumentManagementService()
                    ' Asks the document service whether this equipment already has a stored
                    ' document of the library document type. When at least one exists, the upload
                    ' control is hidden and the view and remove buttons are shown. Otherwise the
                    ' uploader is primed with the doc type, doc type id and this equipment id as
                    ' its reference, so an upload attaches to the selected record.
                    dtblDocs = objDocumentManagementService.GetDocumentDetails(hdDocTypeID.Value.ToString(), HdEquipmentID.Value, SessionManager.GUID).Tables(0)
                    If dtblDocs.Rows.Count > 0 Then
                        ImgBtnUploadImage.Visible = False
                        imgbtnImageUpload.Visible = True
                        imgupload.Visible = False
                        imgBtnRemoveImage.Visible = True
                    Else
                        imgupload.DocTypeID = hdDocTypeID.Value.ToString().Trim()
                        imgupload.DocType = hDDocType.Value.ToString().Trim()
                        imgupload.DocReferenceID = HdEquipmentID.Value.ToString().Trim()
                        ImgBtnUploadImage.Visible = False
                        imgupload.Visible = True
                        imgBtnRemoveImage.Visible = False
                    End If
                    ' Paste is only offered on a group or the root, because only those can receive
                    ' a moved node; imgbtnPasteTreeNode_Click checks the same two types again.
                    If hdNodeType.Value = HighriseTreeView.enumNodeTypes.EquipmentGroup Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root Then
                        imgbtnPasteTreeNode.Visible = True
                    Else
                        imgbtnPasteTreeNode.Visible = False
                    End If
                    hdnSelectedNodeNo.Value = intNodeValue

                    lblErrorMessage.Visible = False
                    lblSuccessMessage.Visible = False
                    lblErrorMessage.InnerText = String.Empty
                    lblSuccessMessage.InnerText = String.Empty
                End If

            Else
                ' Flagged branch: while a save, add or search rebuilds the tree, any node-selected
                ' event is ignored unless the node's tree id equals hdnSearchNodeTreeID. That way
                ' only the record just saved or searched for is loaded into the form. Document
                ' buttons are not touched here.
                If objSelectedNode IsNot Nothing Then
                    ValueText = objSelectedNode.Value.Split(";")
                    If ValueText(2).ToString().Trim() = hdnSearchNodeTreeID.Value.ToString().Trim() Then
                        HdEquipmentID.Value = Convert.ToInt32(ValueText(1))
                        hdSelectedNode.Value = Convert.ToInt32(ValueText(1))
                        intNodeValue = Convert.ToInt32(ValueText(1))
                        hdChildCount.Value = objSelectedNode.ChildNodes.Count
                        hdNodeType.Value = Convert.ToInt32(ValueText(0))
                        hdNodePath.Value = objSelectedNode.ValuePath
                        strSearchNodeTreeID = ValueText(2).ToString().Trim()
                        hdnSelectedNodeTreeID.Value = strSearchNodeTreeID

                        DisplayData()
                        lblGroupHead.Text = "Edit Group"

                        If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Equipment Then
                            ShowImage()
                            lblEquipHead.Text = "Edit Equipment"
                        End If
                        hdnSelectedNodeNo.Value = intNodeValue
                        lblErrorMessage.Visible = False
                        lblSuccessMessage.Visible = False
                        lblErrorMessage.InnerText = String.Empty
                        lblSuccessMessage.InnerText = String.Empty

                        If hdNodeType.Value = HighriseTreeView.enumNodeTypes.EquipmentGroup Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root Then
                            imgbtnPasteTreeNode.Visible = True
                        Else
                            imgbtnPasteTreeNode.Visible = False
                        End If
                    End If
                End If
            End If

            ' Registered under the key "pageLoad", so however many handlers in one request
            ' register it, the client function pageLoadSearch runs only once.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch ue As UnauthorizedAccessException
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = ue.Message.Trim().ToString()
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region
#Region "Display Detail"
    ''' <summary>
    ''' Fills the edit form for the current node from hdNodeType and HdEquipmentID. The root needs
    ''' no database read, so it only switches the panels with mode 0. Any other node is read from
    ''' the library. A group fills only its name, while an equipment fills name, unit, costs, tax
    ''' and quantity.
    ''' </summary>
    Private Sub DisplayData()

        Dim EquipmentBL As New BusinessLogicLayer.EquipmentLibraryBL()
        Dim objEquipment As DataTable

        ' The whole page is cleared first, so a field whose column is DBNull stays blank instead
        ' of keeping the previous node's value.
        CommonFunctions.ClearControl(Page.Controls)

        If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root Then

            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.EquipmentGroup Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root Then
                CommonFunctions.SetLibraryMode(0, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
            End If
        Else
            ' If the lookup returns no rows, nothing is filled and the form stays cleared with its
            ' panels unchanged.
            objEquipment = EquipmentBL.GetEquipmentDetailsFromLibrary(HdEquipmentID.Value)

            If objEquipment.Rows.Count > 0 Then
                Dim drwEquipment As DataRow = objEquipment.Rows(0)

                If hdNodeType.Value = HighriseTreeView.enumNodeTypes.EquipmentGroup Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root Then
                    CommonFunctions.SetLibraryMode(0, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                    txtGroupName.Text = drwEquipment("Equip_Name").ToString().Trim()
                End If
                If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Equipment Then
                    ' Equipment uses mode 1 with False as the last argument, while groups and the
                    ' root use mode 0 with True. The helper decides which panels and remove
                    ' buttons that shows.
                    CommonFunctions.SetLibraryMode(1, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, False)
                    txtEqpName.Text = drwEquipment("Equip_Name").ToString().Trim()

                    ' Each column is checked for DBNull before use, because assigning DBNull to a
                    ' SelectedValue or rounding it would throw. A unit or tax scheme id missing
                    ' from its drop-down list would also throw when assigned.
                    If Not IsDBNull(drwEquipment("Unit_No")) Then
                        ddlUnit.SelectedValue = drwEquipment("Unit_No")
                    End If
                    If Not IsDBNull(drwEquipment("HiredCost_Basic")) Then
                        ' Money and quantity values are rounded to 2 decimals for display; for
                        ' example 10.456 is shown as 10.46.
                        txtHireRate.Text = Round(drwEquipment("HiredCost_Basic"), 2)
                    End If

                    If Not IsDBNull(drwEquipment("Hired_Cost")) Then
                        ' Tax amount and price including tax are written to both a label and a
                        ' hidden field. The hidden fields are what imgbtnSave_Click reads back,
                        ' since label text is not posted.
                        lblPriceIncludingtax.Text = Round(drwEquipment("Hired_Cost"), 2)
                        hdfPriceIncludingtax.Value = Round(drwEquipment("Hired_Cost"), 2)
                    End If
                    If Not IsDBNull(drwEquipment("Tax_Amt")) Then
                        lblTaxAmount.Text = Round(drwEquipment("Tax_Amt"), 2)
                        hdfTaxAmount.Value = Round(drwEquipment("Tax_Amt"), 2)
                    End If
                    If Not IsDBNull(drwEquipment("Tax_Scheme_Id")) Then
                        ddlTaxScheme.SelectedValue = drwEquipment("Tax_Scheme_Id")
                    End If

                    If Not IsDBNull(drwEquipment("Run_Cost")) Then
                        txtRunCost.Text = Round(drwEquipment("Run_Cost"), 2)
                    End If

                    If Not IsDBNull(drwEquipment("Equip_cost")) Then
                        txtEqpCost.Text = Round(drwEquipment("Equip_cost"), 2)
                    End If

                    If Not IsDBNull(drwEquipment("Minimum_Qty")) Then
                        txtEOQ.Text = Round(drwEquipment("Minimum_Qty"), 2)
                    End If

                    ' An existing equipment never shows the uploader from here; TreeNodeSelected
                    ' re-enables it when no document exists.
                    imgupload.Visible = False


                End If
            End If
        End If

    End Sub
#End Region
#Region "Clear Controls"
    Private Sub ClearAll()

        txtGroupName.Text = String.Empty

        txtEqpName.Text = String.Empty

        txtHireRate.Text = String.Empty
        txtRunCost.Text = String.Empty
        txtEqpCost.Text = String.Empty
        txtEOQ.Text = String.Empty
        ddlUnit.SelectedValue = 0

    End Sub


#End Region
#Region "Bind Function"
    ''' <summary>
    ''' Fills the library drop-down with Lib_No values and Lib_Name texts for the session's GUID.
    ''' When the list comes back empty or Nothing, the drop-down is left as it was. Page_Load then
    ''' inserts the "Select" placeholder at index 0 after this binding.
    ''' </summary>
    Private Sub BindMasters()
        Dim objEquipmentLibraryBL As New BusinessLogicLayer.EquipmentLibraryBL()

        Dim objLibraryManagerBL As New BusinessLogicLayer.LibraryManagerBL()
        Dim dtLibrary As DataTable = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)

        If Not IsNothing(dtLibrary) Then
            If dtLibrary.Rows.Count > 0 Then
                ddlLibrary.Items.Clear()
                ' Items are cleared before binding, so appending data-bound items only keeps the
                ' placeholder that Page_Load inserts afterwards.
                ddlLibrary.AppendDataBoundItems = True
                ddlLibrary.DataSource = dtLibrary
                ddlLibrary.DataValueField = "Lib_No"
                ddlLibrary.DataTextField = "Lib_Name"
                ddlLibrary.DataBind()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds tax schemes by name and id, then puts a "Select" item with value 0 first. The add-new
    ''' handlers later set SelectedValue to 0, which depends on that item existing. With no schemes,
    ''' the list is left untouched and gets no placeholder.
    ''' </summary>
    Public Sub BindTaxSchemeName()
        Try
            Dim objTaxSchemeBL As New TaxSchemeBL()
            Dim lstTaxScheme As List(Of TaxScheme) = objTaxSchemeBL.GetTaxSchemeName(SessionManager.GUID)
            If lstTaxScheme.Count > 0 Then
                ddlTaxScheme.DataSource = lstTaxScheme
                ddlTaxScheme.DataTextField = "Tax_Scheme_Name"
                ddlTaxScheme.DataValueField = "Tax_Scheme_Id"
                ddlTaxScheme.DataBind()
                Dim lstitems As ListItem = New ListItem()
                lstitems.Value = 0
                lstitems.Text = "Select"
                ddlTaxScheme.Items.Insert(0, lstitems)

            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the unit list for the selected library. It always starts with a single "Select"
    ''' item valued 0, so imgbtnSave_Click's unit check finds 0 when no units exist. When the
    ''' library has units, that list is replaced: the units are bound and a blank item valued 0 is
    ''' inserted first. So with units the placeholder text is empty, and without them it reads
    ''' "Select".
    ''' </summary>
    Private Sub BindUnit()
        Dim EquipmentBL As New BusinessLogicLayer.EquipmentLibraryBL()
        Dim objLibraryManagerBL As New BusinessLogicLayer.LibraryManagerBL()
        Dim lsttextvalue As ListItem
        Dim dtUnit As DataTable = Nothing

        ddlUnit.DataSource = Nothing
        ddlUnit.DataBind()
        lsttextvalue = New ListItem()
        lsttextvalue.Text = "Select"
        lsttextvalue.Value = 0
        ddlUnit.Items.Add(lsttextvalue)

        ' The library placeholder's value is rewritten from "Select" to 0, so later numeric
        ' comparisons and conversions on the selected value see a number. The same rewrite appears
        ' in every handler that reads the library.
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If

        ' Units are only fetched for a non-empty library value. For the rewritten placeholder this
        ' passes 0.
        If ddlLibrary.SelectedValue <> "" Then
            dtUnit = EquipmentBL.GetEquipmentUnits(ddlLibrary.SelectedValue)
        Else
        End If

        If Not IsNothing(dtUnit) Then
            If dtUnit.Rows.Count > 0 Then
                ddlUnit.Items.Clear()
                ddlUnit.AppendDataBoundItems = True
                ddlUnit.DataSource = dtUnit
                ddlUnit.DataValueField = "Unit_No"
                ddlUnit.DataTextField = "Unit_Name"
                ddlUnit.DataBind()
                Dim lstunit As ListItem = New ListItem()
                lstunit.Text = ""
                lstunit.Value = 0
                ddlUnit.Items.Insert(0, lstunit)
            End If
        End If
    End Sub
#End Region
#Region "Default Setting"
    ''' <summary>
    ''' Sets the page's starting state. It reads the library document path, stores the document type
    ''' as both its enum name (hDDocType) and its numeric id (hdDocTypeID), and zeroes the selected
    ''' node and equipment id. It then applies mode 2, which ddlLibrary_SelectedIndexChanged and
    ''' imgbtnAddNewGroup_Click also use.
    ''' </summary>
    Private Sub DefaultSetting()
        Dim objDocumentManagementService As New DocumentManagementService.DocumentManagementService()
        Dim ds As DataSet
        ds = objDocumentManagementService.GetDocumentPath(Constants.DocTypeID.Library, SessionManager.GUID)


        If ds.Tables(0).Rows.Count > 0 Then


            ' The file path is the third column of the first row. When no row comes back,
            ' hdFilePath keeps whatever it held.
            hdFilePath.Value = ds.Tables(0).Rows(0)(2).ToString().Trim()

        End If

        hDDocType.Value = System.Enum.GetName(GetType(Constants.DocTypeID), Constants.DocTypeID.Library)
        hdDocTypeID.Value = Constants.DocTypeID.Library
        ' 0 in HdEquipmentID is the marker every save handler uses for "create a new record"
        ' rather than update.
        hdSelectedNode.Value = 0
        HdEquipmentID.Value = 0

        hdpagetypeID.Value = CInt(Constants.PageTypeEnum.EquipmentLibrary)
        CommonFunctions.SetLibraryMode(2, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)

    End Sub
#End Region
#Region "Add Equipment"
    ''' <summary>
    ''' Inserts a new record and, on success, reloads the tree and lands on it. The business layer
    ''' returns a dictionary whose "NewEquipID" and "NewTreeId" entries are both read; a missing key
    ''' would throw. Only an id above 0 counts as success. On failure HdEquipmentID is reset to 0,
    ''' so the next save will try to insert again.
    ''' </summary>
    Private Sub AddEquipment(EquipmentEntity As HighriseEntityFramework.EquipmentLibrary)
        Dim objEquipmentDL As New EquipmentLibraryBL()
        Dim dctReturnValues As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim intEquipmentId As Integer = 0
        Dim strNewTreeId As String

        dctReturnValues = objEquipmentDL.AddEquipmentDetails(EquipmentEntity, Session("UserName"))
        intEquipmentId = dctReturnValues("NewEquipID")
        strNewTreeId = dctReturnValues("NewTreeId")
        If intEquipmentId > 0 Then
            HdEquipmentID.Value = intEquipmentId
            ' The new tree id goes into the search hidden field before the rebuild. It is what
            ' TreeNodeSelected's flagged branch matches against, so only the new node is loaded
            ' into the form.
            hdnSearchNodeTreeID.Value = strNewTreeId
            ' The flag is set just for the duration of the rebuild and cleared straight after.
            ' Leaving it set would make later user clicks pass through the matching branch and be
            ' ignored.
            Me.ViewState("SaveRecord") = "SaveRecord"
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
            Me.ViewState("SaveRecord") = Nothing
            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record added successfully!"

            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Else
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = String.Empty
            HdEquipmentID.Value = 0
        End If
    End Sub
#End Region
#Region "Modify Equipment"
    ''' <summary>
    ''' Saves changes to an existing record and re-finds it in a fresh tree. A return above 0 means
    ''' success; anything else clears the success message and zeroes HdEquipmentID, making the next
    ''' save an insert.
    ''' </summary>
    Private Sub UpdateEquipmentLibrary(EquipmentEntity As HighriseEntityFramework.EquipmentLibrary)
        Dim objEquipmentDL As New EquipmentLibraryBL()
        Dim intEquipmentlibID As Integer = 0
        intEquipmentlibID = objEquipmentDL.UpdateEquipmentLibrary(EquipmentEntity, Session("UserName"))

        If intEquipmentlibID > 0 Then
            HdEquipmentID.Value = EquipmentEntity.EquipNo
            ' The tree id of the node that was selected for editing becomes the search target, so
            ' the rebuilt tree reselects the same record. Its tree id does not change on update.
            hdnSearchNodeTreeID.Value = hdnSelectedNodeTreeID.Value.ToString().Trim()
            Me.ViewState("SaveRecord") = "SaveRecord"
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, Nothing, 0, hdnSelectedNodeTreeID.Value.ToString().Trim())

            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record modified successfully!"

            Me.ViewState("SaveRecord") = Nothing

            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Else
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = String.Empty
            HdEquipmentID.Value = 0
        End If
    End Sub
#End Region
#Region "Remove Equipment"
    ''' <summary>
    ''' Deletes the record whose id is held in HdEquipmentID. A count above 0 means success, after
    ''' which the id is zeroed so a following save creates a new record instead of updating a
    ''' deleted one.
    ''' </summary>
    Private Sub RemoveEquipment(intEquipmentNo As Integer)
        Dim EquipmentBL As New BusinessLogicLayer.EquipmentLibraryBL()
        Dim intDeleted As Integer = 0

        intDeleted = EquipmentBL.DeleteEquipmentDetails(HdEquipmentID.Value, Session("UserName"))

        If intDeleted > 0 Then

            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record deleted successfully!"
            HdEquipmentID.Value = 0
        Else
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = String.Empty
        End If
    End Sub
#End Region
#Region "Check equipment"
    Private Function CheckEquipment(intEquipmentNo As Integer) As Boolean
        Dim ISSERVICEExists As Boolean = False
        Return ISSERVICEExists
    End Function
#End Region
#Region "Error Handling"
    ''' <summary>
    ''' Shows the text returned by the error service in the error label. If the service itself
    ''' throws, the second exception's full text is written straight into the response under a red
    ''' heading.
    ''' </summary>
    Private Sub ExceptionHandler(ex As Exception, Optional strAdditionalInfo As String = "")
        Try
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString())
        End Try
    End Sub
#End Region
#Region "Page Init"
    Protected Sub Master_Library_EquipmentLibrary_Init(sender As Object, e As System.EventArgs) Handles Me.Init

    End Sub
#End Region
#Region "Page Load"
    ''' <summary>
    ''' Runs the base page load first and then the page's own setup.
    ''' </summary>
    Protected Overrides Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        Try

            If hdnSearchNodeTreeID.Value <> "-1" Then
                Dim strLibtype As String
                strLibtype = ddlLibrary.SelectedItem.Value
                If ddlLibrary.SelectedItem IsNot Nothing Then
                    strLibtype = ddlLibrary.SelectedItem.Value
                End If
            End If
            ' The search target is reset to "-1" on every request. Load runs after posted hidden
            ' values are restored and before control events, so event handlers see "-1" unless
            ' they set it themselves.
            hdnSearchNodeTreeID.Value = "-1"
            If Not IsPostBack Then

                ' First visit only: libraries are bound, the "Select" placeholder is placed first
                ' and selected, then defaults are applied. The order matters for BindUnit, which
                ' reads ddlLibrary's selected item and needs the placeholder to be selected there,
                ' so it gets only its own placeholder. Both detail panels start hidden.
                BindMasters()
                'added for multiple tree on one page for different library
                ddlLibrary.Items.Insert(0, "Select")
                ddlLibrary.SelectedIndex = 0
                DefaultSetting()

                SearchEquipPopUp.SearchType = CInt(Constants.SearchForEnum.Equipment)
                Session("ImageXMLTable") = Nothing

                lblImage.Text = String.Empty
                BindUnit()
                BindTaxSchemeName()
                divDetailSection.Visible = False
                divAddGroup.Visible = False
            End If
            ' The image caption is set on every request, postbacks included.
            CommonFunctions.SetImageName(lblImage)
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub
#End Region
#Region "Save Equipment"
    ''' <summary>
    ''' Validates and saves an equipment record. It requires a name and a unit other than 0, then
    ''' builds the entity from the form. It inserts when HdEquipmentID is 0 and updates otherwise.
    ''' Nothing is saved while the placeholder library (value 0) is selected, yet the image refresh
    ''' and client script still run.
    ''' </summary>
    Protected Sub imgbtnSave_Click(sender As Object, e As EventArgs) Handles imgbtnSave.Click
        Try
            Dim EquipmentLibraryEntity As New EquipmentLibrary()
            Dim dtt As New DataTable
            Dim EquipmentBL As New BusinessLogicLayer.EquipmentLibraryBL()
            lblImage.Text = ""
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""
            If txtEqpName.Text.Trim = String.Empty Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Enter equipment name"
                ' On a validation failure the tax and price labels are refilled from their hidden
                ' fields before returning, so the form keeps showing the values that will be
                ' posted on the next attempt.
                lblTaxAmount.Text = hdfTaxAmount.Value
                lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = String.Empty
            End If


            If ddlUnit.SelectedValue = 0 Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select unit"
                ddlUnit.Focus()
                lblTaxAmount.Text = hdfTaxAmount.Value
                lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                Exit Sub
            End If

            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If

            Dim intLibId As Integer = ddlLibrary.SelectedItem.Value
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibId Then
                    intLibId = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If

            ' EquipNo 0 means a new record. EquipTypeNo takes the selected or expanded node's
            ' number, which places the equipment under that node.
            EquipmentLibraryEntity.EquipNo = HdEquipmentID.Value

            EquipmentLibraryEntity.EquipName = txtEqpName.Text
            EquipmentLibraryEntity.EquipTypeNo = hdSelectedNode.Value
            ' Equipment is saved with LibChildNo 0, while imgbtnAddGroup_Click saves groups with
            ' 1; this is the only field that tells the two kinds apart.
            EquipmentLibraryEntity.LibChildNo = 0
            ' Val reads the leading number and gives 0 for empty or non-numeric text; for example
            ' "12.5kg" becomes 12.5. Hired_Cost, by contrast, uses CDbl on the hidden field, which
            ' throws on empty or non-numeric text.
            EquipmentLibraryEntity.MinimumQty = Val(txtEOQ.Text)
            EquipmentLibraryEntity.LibNo = intLibId
            EquipmentLibraryEntity.EquipCost = Val(txtEqpCost.Text)
            EquipmentLibraryEntity.RunCost = Val(txtRunCost.Text)
            EquipmentLibraryEntity.Hired_Cost = CDbl(hdfPriceIncludingtax.Value)
            EquipmentLibraryEntity.Unit_No = Convert.ToInt32(ddlUnit.SelectedValue)
            EquipmentLibraryEntity.HiredCost_Basic = Val(txtHireRate.Text)
            EquipmentLibraryEntity.Tax_Scheme_Id = ddlTaxScheme.SelectedItem.Value
            EquipmentLibraryEntity.Tax_Amt = hdfTaxAmount.Value
            If ddlLibrary.SelectedValue <> 0 Then

                ' The duplicate name check runs only for new records and is scoped by the session
                ' GUID. A match shows "Name already exists." in the success label and stops before
                ' anything is saved.
                If HdEquipmentID.Value = 0 Then
                    dtt = EquipmentBL.CheckEquipmentAlreadyExists(txtEqpName.Text.Trim(), SessionManager.GUID)

                    If dtt.Rows.Count > 0 Then
                        lblSuccessMessage.Visible = True
                        lblSuccessMessage.InnerText = "Name already exists."
                        Exit Sub
                    Else
                        ' The image is saved before the record in both the insert and the update
                        ' path.
                        SaveImage()
                        AddEquipment(EquipmentLibraryEntity)
                    End If
                Else
                    SaveImage()
                    UpdateEquipmentLibrary(EquipmentLibraryEntity)


                End If

            End If

            ' The image is refreshed only when the current node is an equipment, matching
            ' TreeNodeSelected.
            If hdNodeType.Value = HighriseTreeView.enumNodeTypes.Equipment Then
                ShowImage()
            End If


            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region
#Region "Remove Equipment"
    ''' <summary>
    ''' Deletes the selected equipment, rebuilds the tree from the top and expands the deleted
    ''' node's parent. Nothing happens while HdEquipmentID is 0.
    ''' </summary>
    Protected Sub imgbtnRemove_Click(sender As Object, e As EventArgs) Handles imgbtnRemove.Click

        Try

            Session("ImageXMLTable") = Nothing
            Dim intLibId As Integer

            If HdEquipmentID.Value <> 0 Then

                If ddlLibrary.SelectedItem.Value = "Select" Then
                    ddlLibrary.SelectedItem.Value = 0
                End If

                intLibId = ddlLibrary.SelectedItem.Value

                If ddlLibrary.SelectedItem IsNot Nothing Then
                    If ddlLibrary.SelectedItem.Value <> intLibId Then
                        intLibId = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                    End If
                End If
                RemoveEquipment(HdEquipmentID.Value)
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = String.Empty
                ' The tree id is "-1" because the deleted node no longer exists to be found.
                PopulateTreeview_LibraryWise(intLibId, Nothing, 0, "-1")
                ' The parent path is the node's value path up to its last "/", so "a/b/c" expands
                ' "a/b". A path with no "/" after its first character leaves the parent path
                ' empty, and that empty path is still passed to the expand call.
                Dim ParentValuePath As String = ""
                If hdNodePath.Value IsNot Nothing Then
                    Dim NodePath As String = hdNodePath.Value.ToString().Trim()
                    If NodePath.IndexOf("/") > 0 Then
                        ParentValuePath = NodePath.Substring(0, NodePath.LastIndexOf("/"c))

                    End If
                    'Expand the parent node
                    tvw.ExpandTreeviewUptoValuePath(ParentValuePath)
                End If
            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub
#End Region
#Region "Add Group"
    ''' <summary>
    ''' Creates or renames a group using the group name box. It is an insert when HdEquipmentID is 0
    ''' and an update otherwise. Costs, quantity and unit are fixed at 0 because groups carry none
    ''' of them.
    ''' </summary>
    Protected Sub imgbtnAddGroup_Click(sender As Object, e As EventArgs) Handles imgbtnAddGroup.Click
        Try
            Dim dtt As New DataTable
            Session("ImageXMLTable") = Nothing

            lblGroupHead.Text = "Add Group"
            Dim EquipmentLibraryEntity As New EquipmentLibrary()
            Dim EquipmentBL As New BusinessLogicLayer.EquipmentLibraryBL()
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If

            Dim intLibId As Integer = ddlLibrary.SelectedItem.Value
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibId Then
                    intLibId = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""

            If txtGroupName.Text.Trim() = "" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please enter equipment group name"
                Exit Sub
            End If
            ' When a new group is added under a node, EquipTypeNo is that node's number, taken
            ' from hdSelectedNode, and the group becomes its child.
            EquipmentLibraryEntity.EquipNo = HdEquipmentID.Value

            EquipmentLibraryEntity.EquipName = txtGroupName.Text
            EquipmentLibraryEntity.EquipTypeNo = hdSelectedNode.Value
            ' LibChildNo 1 is what separates a group from an equipment, which imgbtnSave_Click
            ' saves with 0.
            EquipmentLibraryEntity.LibChildNo = 1
            EquipmentLibraryEntity.MinimumQty = 0
            EquipmentLibraryEntity.LibNo = intLibId
            EquipmentLibraryEntity.EquipCost = 0.0
            EquipmentLibraryEntity.RunCost = 0.0
            EquipmentLibraryEntity.Hired_Cost = 0.0
            EquipmentLibraryEntity.Unit_No = 0

            If HdEquipmentID.Value = 0 Then
                dtt = EquipmentBL.CheckEquipmentAlreadyExists(txtGroupName.Text.Trim(), SessionManager.GUID)

                If dtt.Rows.Count > 0 Then
                    lblSuccessMessage.Visible = True
                    lblSuccessMessage.InnerText = "Name already exists."
                    Exit Sub
                Else
                    AddEquipment(EquipmentLibraryEntity)
                End If
            Else
                UpdateEquipmentLibrary(EquipmentLibraryEntity)
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub


#End Region
#Region "Remove Group"
    ''' <summary>
    ''' Deletes the selected group only when it has no child nodes. This relies on the hdChildCount
    ''' captured in TreeNodeSelected. A non-zero count shows an error and deletes nothing. An
    ''' unsaved group (id 0) or an empty name box returns without any action.
    ''' </summary>
    Protected Sub imgbtnRemoveGroup_Click(sender As Object, e As EventArgs) Handles imgbtnRemoveGroup.Click
        Session("ImageXMLTable") = Nothing
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibId As Integer = ddlLibrary.SelectedItem.Value
        Try
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""

            If txtGroupName.Text.Trim() = "" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please enter equipment group name"
                Exit Sub
            End If

            If HdEquipmentID.Value = 0 Then
                Exit Sub
            End If


            If hdChildCount.Value = 0 Then
                RemoveEquipment(HdEquipmentID.Value)
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = String.Empty
                txtGroupName.Text = ""
                If ddlLibrary.SelectedItem.Value <> intLibId Then
                    intLibId = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
                ' After the delete the tree is rebuilt from the top and the parent path is
                ' expanded, exactly as in imgbtnRemove_Click.
                PopulateTreeview_LibraryWise(intLibId, Nothing, 0, "-1")
                Dim ParentValuePath As String = ""
                If hdNodePath.Value IsNot Nothing Then
                    Dim NodePath As String = hdNodePath.Value.ToString().Trim()
                    If NodePath.IndexOf("/") > 0 Then
                        ParentValuePath = NodePath.Substring(0, NodePath.LastIndexOf("/"c))

                    End If
                    'Expand the parent node
                    tvw.ExpandTreeviewUptoValuePath(ParentValuePath)
                End If
            Else
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "There are groups or equipments defined below this group.Cannot delete group"

            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub
#End Region

#Region "Add New Group"
    ''' <summary>
    ''' Prepares an empty form for a new group. The page is cleared and HdEquipmentID is set to 0 so
    ''' the next group save inserts. The unit, tax scheme and tax fields are set to 0, which needs a
    ''' 0 item in each drop-down. hdSelectedNode is left unchanged, so the new group will sit under
    ''' the last selected or expanded node.
    ''' </summary>
    Protected Sub imgbtnAddNewGroup_Click(sender As Object, e As EventArgs) Handles imgbtnAddNewGroup.Click
        Session("ImageXMLTable") = Nothing
        Try
            If ddlLibrary.SelectedItem.Value = 0 Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please Select Library"
            Else
                CommonFunctions.ClearControl(Page.Controls)
                HdEquipmentID.Value = 0
                ddlUnit.SelectedValue = 0
                ddlTaxScheme.SelectedValue = 0
                lblTaxAmount.Text = 0
                lblPriceIncludingtax.Text = 0
                hdfTaxAmount.Value = 0
                hdfPriceIncludingtax.Value = 0
                ' Mode 2 is the same state DefaultSetting and a library change use.
                CommonFunctions.SetLibraryMode(2, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                lblGroupHead.Text = "Add Group"
            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub
#End Region

#Region "Add New Equipment"
    ''' <summary>
    ''' Prepares an empty form for a new equipment under the current node, like
    ''' imgbtnAddNewGroup_Click but with mode 3 and the equipment header. The uploader stays hidden
    ''' because there is no record to attach an image to yet.
    ''' </summary>
    Protected Sub imgbtnAddNew_Click(sender As Object, e As EventArgs) Handles imgbtnAddNew.Click
        Session("ImageXMLTable") = Nothing
        Try
            If ddlLibrary.SelectedItem.Value = 0 Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please Select Library"
            Else


                lblEquipHead.Text = "Add Equipment"
                CommonFunctions.ClearControl(Page.Controls)
                HdEquipmentID.Value = 0
                ddlUnit.SelectedValue = 0
                ddlTaxScheme.SelectedValue = 0
                lblTaxAmount.Text = 0
                lblPriceIncludingtax.Text = 0
                hdfTaxAmount.Value = 0
                hdfPriceIncludingtax.Value = 0
                CommonFunctions.SetLibraryMode(3, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)

                imgupload.Visible = False
            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region

#Region "EquipmentIndexChanged"
    ''' <summary>
    ''' Switches libraries. The tree is rebuilt only for a real library; choosing the placeholder
    ''' just rewrites its value to 0. In both cases the form is cleared, HdEquipmentID returns to 0,
    ''' messages are hidden, units are rebound for the new library and both detail panels are
    ''' hidden.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Session("ImageXMLTable") = Nothing
        Try

            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            Else
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, Nothing, 0, "-1")

            End If
            divAddGroup.Visible = False
            CommonFunctions.SetLibraryMode(2, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
            CommonFunctions.ClearControl(Page.Controls)
            HdEquipmentID.Value = 0
            lblErrorMessage.Visible = False
            lblSuccessMessage.Visible = False
            lblErrorMessage.InnerText = String.Empty
            lblSuccessMessage.InnerText = String.Empty
            ' Units are rebound after the form is cleared, so ddlUnit holds only the new library's
            ' units.
            BindUnit()

            divDetailSection.Visible = False
            divAddGroup.Visible = False


        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region

#Region " Image Upload "

    ''' <summary>
    ''' Shows the uploader for the current equipment, but only when it has no stored document yet.
    ''' The uploader's inner "divimageUpload" panel must exist, because FindControl returning
    ''' Nothing would throw.
    ''' </summary>
    Protected Sub ImgBtnUploadImage_Click(sender As Object, e As EventArgs) Handles ImgBtnUploadImage.Click
        Session("ImageXMLTable") = Nothing
        Dim dtblDocs As New DataTable

        Try
            Dim objDocumentManagementService As New DocumentManagementService.DocumentManagementService()
            dtblDocs = objDocumentManagementService.GetDocumentDetails(hdDocTypeID.Value.ToString().Trim(), CInt(HdEquipmentID.Value), SessionManager.GUID).Tables(0)
            If dtblDocs.Rows.Count = 0 Then
                imgupload.DocTypeID = hdDocTypeID.Value.ToString().Trim()
                imgupload.DocType = hDDocType.Value.ToString().Trim()
                imgupload.DocReferenceID = HdEquipmentID.Value.ToString().Trim()

                imgupload.FindControl("divimageUpload").Visible = True

                imgupload.Visible = True
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Removes the stored image through the shared helper, then calls ShowImage so the image and
    ''' buttons reflect the removal.
    ''' </summary>
    Protected Sub imgBtnRemoveImage_Click(sender As Object, e As EventArgs) Handles imgBtnRemoveImage.Click

        Try

            CommonFunctions.RemoveImage(hDDocType.Value.ToString().Trim(), (HdEquipmentID.Value), hdDocTypeID.Value, imgEqp)
            ShowImage()
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try


    End Sub

#End Region
#Region "Print Button"

    ''' <summary>
    ''' Opens the equipment library report in a new browser window for the selected library and
    ''' node. Without a library it only shows an error.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(sender As Object, e As EventArgs) Handles imgbtnPrint.Click
        If ddlLibrary.SelectedItem.Value = 0 Then

            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Please Select Library"
        Else
            Dim objmsg As New URLMessage
            Dim rptManager As String
            Dim dict As New Dictionary(Of String, Object)
            Dim strScript As String
            Dim strTreeId As String = ""
            If ddlLibrary.SelectedItem.Value = 0 Then
                Exit Sub
            End If
            ' With no node selected (empty or "0"), the report covers the whole library: the tree
            ' id becomes the library number followed by a dot, so library 7 gives "7.". Otherwise
            ' the selected node's tree id is used.
            If hdSelectedNode.Value.ToString().Trim() = "" Or hdSelectedNode.Value.ToString().Trim() = "0" Then
                strTreeId = ddlLibrary.SelectedItem.Value & "."
            Else
                strTreeId = hdnSelectedNodeTreeID.Value.ToString().Trim()
            End If

            rptManager = "EquipmentLibrary"
            ' The app setting chooses between two report targets. When true, an encrypted query
            ' with GUID, library, file name and tree id is appended to the configured reporting
            ' URL. When false or missing, a relative report page is used with URL-encoded
            ' parameters. Convert.ToBoolean returns False for a missing setting, but throws for
            ' text that is not a boolean.
            If Convert.ToBoolean(ConfigurationManager.AppSettings("IsExeceedReportLimit")) Then
                Dim reportPath As String = objmsg.Encrypt("GUID=" & SessionManager.GUID & "&Lib_No=" & ddlLibrary.SelectedItem.Value & "&FileName=" & rptManager & "&Tree_Id=" & strTreeId)
                Dim reportingURL As String = ConfigurationManager.AppSettings("ReportingUrl").ToString()
                Dim RepoertServerPath = reportingURL & "" & reportPath
                strScript = "<script language ='javascript' type ='text/javascript'>window.open('" + HttpUtility.JavaScriptStringEncode(CStr(RepoertServerPath)) + "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
            Else

                Dim reportUrl As String = "../ReportPages/ViewReport.aspx?Lib_No=" & HttpUtility.UrlEncode(ddlLibrary.SelectedItem.Value) & "&FileName=" & rptManager & "&Tree_Id=" & HttpUtility.UrlEncode(strTreeId)
                strScript = "<script language ='javascript' type ='text/javascript'>window.open('" & HttpUtility.JavaScriptStringEncode(reportUrl) & "','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"

            End If

            ' The window.open script is registered under the key "r", so it runs once after the
            ' postback renders.
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", strScript)
        End If

    End Sub


#End Region

#Region "Search Event Handling"

    ''' <summary>
    ''' Rebuilds the tree so it opens at the item chosen in the search popup. The flag is set so
    ''' only the node whose tree id matches the chosen value gets loaded into the form during the
    ''' rebuild. Nothing happens when the popup has no selection.
    ''' </summary>
    Protected Sub SearchEquipPopUp_SearchText_SearchSelected() Handles SearchEquipPopUp.SearchText_SearchSelected
        Dim strLibtype As String
        strLibtype = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            strLibtype = ddlLibrary.SelectedItem.Value
        End If
        If SearchEquipPopUp.SelectedItemValue1 IsNot Nothing Then
            Me.ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchEquipPopUp.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise(strLibtype, Nothing, 0, SearchEquipPopUp.SelectedItemValue1.ToString().Trim())
            Me.ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        End If


    End Sub

#End Region
#Region " Equipment Treeview Node Cut Function "
    ''' <summary>
    ''' Marks the selected node for a later paste. Its tree id and the current library are kept in
    ''' hidden fields, so the mark survives postbacks until a paste clears it. An empty or "0" tree
    ''' id means no node is selected.
    ''' </summary>
    Protected Sub imgbtnCutTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnCutTreeNode.Click
        Try
            If hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select a node to 'Cut'."
                Exit Sub
            End If

            hdnCutNodeTreeID.Value = hdnSelectedNodeTreeID.Value

            hdnLibraryNoForCutNode.Value = ddlLibrary.SelectedValue
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region

#Region " Equipment Treeview Node Paste Function "
    ''' <summary>
    ''' Moves the cut node under the selected group or root. The checks run in order: a cut must be
    ''' marked, the cut and the current library must match, a target must be selected, the target
    ''' must be a group or root, and the target must differ from the cut node. Any failed check
    ''' shows its error and stops.
    ''' </summary>
    Protected Sub imgbtnPasteTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnPasteTreeNode.Click
        Try
            If hdnCutNodeTreeID.Value = "" Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select a node to 'Cut'."
                Exit Sub

            End If

            ' A library change between cut and paste is refused, because the cut tree id belongs
            ' to the library stored with it.
            If hdnLibraryNoForCutNode.Value.ToString().Trim() = "" Or Not (ddlLibrary.SelectedValue = hdnLibraryNoForCutNode.Value) Then

                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Cut-paste operation is not supported across libraries."
                Exit Sub

            End If

            If hdnSelectedNodeTreeID.Value = "" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select a node to 'Paste' into."

                Exit Sub
            End If

            ' The type check only applies when the node type hidden field holds a value; an empty
            ' field skips it.
            If hdnSelectedNodeType.Value.ToString().Trim() <> "" Then
                If (HighriseTreeView.enumNodeTypes.EquipmentGroup <> Convert.ToInt32(hdnSelectedNodeType.Value)) And (HighriseTreeView.enumNodeTypes.Root <> Convert.ToInt32(hdnSelectedNodeType.Value)) Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a equipment group to 'paste' into."

                    Exit Sub
                End If
            End If
            If (hdnSelectedNodeTreeID.Value.Trim() = hdnCutNodeTreeID.Value.Trim()) Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select a different node to 'paste' into."
                Exit Sub

            End If
            Dim objEquipmentLib As New EquipmentLibraryBL()
            ' The target is passed by record number and the cut node by tree id, together with the
            ' library and the session user. The tree is then rebuilt around the target's tree id.
            objEquipmentLib.CutPasteTreeNode(Convert.ToInt32(hdnSelectedNodeNo.Value), hdnCutNodeTreeID.Value.ToString().Trim(), Convert.ToInt32(ddlLibrary.SelectedItem.Value), Session("username"))

            PopulateTreeview_LibraryWise(Convert.ToInt32(ddlLibrary.SelectedValue), Nothing, 0, hdnSelectedNodeTreeID.Value.ToString().Trim())

            ' The cut mark is cleared after a successful move, so each cut allows one paste.
            hdnCutNodeTreeID.Value = ""
            lblSuccessMessage.Visible = True
            lblErrorMessage.Visible = False
            lblSuccessMessage.InnerText = "Data Moved Successfully"
            lblErrorMessage.InnerText = ""
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try

    End Sub

#End Region

    Protected Sub btn_upload(sender As Object, e As EventArgs) Handles imgbtnImageUpload.Click

    End Sub


    ''' <summary>
    ''' Exports the library report to spreadsheet files and hands the result to the client function
    ''' ExportExcel as JSON. Tree id selection follows imgbtnPrint_Click: a whole-library "7." style
    ''' id, or the selected node's tree id. Page 1 is fetched first. Table 0 gives total pages, file
    ''' name and logo path, and table 2 must have rows or the reply is "No Record".
    ''' </summary>
    Protected Sub btnexcel_Click(sender As Object, e As EventArgs)
        If ddlLibrary.SelectedItem.Value = 0 Then
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Please Select Library"
            Exit Sub
        End If
        Dim objmsg As New URLMessage
        Dim rptManager As String
        Dim dict As New Dictionary(Of String, Object)
        Dim strTreeId As String = ""
        If ddlLibrary.SelectedItem.Value = 0 Then
            Exit Sub
        End If
        If hdSelectedNode.Value.ToString().Trim() = "" Or hdSelectedNode.Value.ToString().Trim() = "0" Then
            strTreeId = ddlLibrary.SelectedItem.Value & "."
        Else
            strTreeId = hdnSelectedNodeTreeID.Value.ToString().Trim()
        End If


        rptManager = "EquipmentLibrary"
        Dim objExportExcelResponse As New ExportExcelResponse
        Try
            Dim objTaskDL As New TaskDL
            Dim ExportExcelFileList As New List(Of HighriseEntityFramework.ExportExcelFileList)
            Dim strErrorMsg As String = ""
            Dim IsFileCreated As Boolean = False
            Dim PageIndex As Integer = 1
            Dim ds As DataSet = New DataSet()
            ds = objTaskDL.SP_ExportEngineeringLibrary_Reports(CInt(ddlLibrary.SelectedItem.Value), strTreeId, PageIndex, "HighriseReports..SP_ENGG_ExpRpt_EqpLib")
            If ds.Tables(2) IsNot Nothing AndAlso ds.Tables(2).Rows.Count > 0 Then
                Dim totalpages As Integer = CInt(ds.Tables(0).Rows(0)("Total_Pages").ToString())
                Dim exportExcel As New HighriseEntityFramework.ExportExcelFileList()
                Dim arrndat As New ArrayList()
                ' One tick stamp is shared by every page, so all files from a single export carry
                ' the same stamp and differ only by page number.
                Dim NowString As String = DateTime.Now.Ticks.ToString()
                ' A single page is written from the data already fetched. The page suffix is
                ' padded to five digits, so page 1 becomes "_00001".
                If totalpages = 1 Then
                    arrndat = CustomSpreadsheetService.CreateExcelDocument(ds, ds.Tables(0).Rows(0)("ReportFileName").ToString() & NowString & "_" & PageIndex.ToString("D5"), ds.Tables(0).Rows(0)("LogoFilePath").ToString())

                    If arrndat(0) = True Then
                        IsFileCreated = True
                        exportExcel.FileNmae = "Temp/" & arrndat(1)
                        ExportExcelFileList.Add(exportExcel)
                    Else
                        IsFileCreated = False
                        strErrorMsg = arrndat(2)
                    End If


                Else


                    ' With several pages each page is fetched again, page 1 included, and written
                    ' as its own file. For 3 pages the suffixes are _00001, _00002 and _00003.
                    For PageIndex = 0 To totalpages - 1
                        exportExcel = New HighriseEntityFramework.ExportExcelFileList()
                        ds = objTaskDL.SP_ExportEngineeringLibrary_Reports(CInt(ddlLibrary.SelectedItem.Value), strTreeId, PageIndex + 1, "HighriseReports..SP_ENGG_ExpRpt_EqpLib")
                        arrndat = CustomSpreadsheetService.CreateExcelDocument(ds, ds.Tables(0).Rows(0)("ReportFileName").ToString() & NowString & "_" & (PageIndex + 1).ToString("D5"), ds.Tables(0).Rows(0)("LogoFilePath").ToString())

                        ' The spreadsheet service returns a list holding a success flag, the file
                        ' name and an error text. Each file name is stored with a "Temp/" prefix
                        ' for the client.
                        If arrndat(0) = True Then
                            IsFileCreated = True
                            exportExcel.FileNmae = "Temp/" & arrndat(1)
                            ExportExcelFileList.Add(exportExcel)
                        Else
                            IsFileCreated = False
                            strErrorMsg = arrndat(2)
                            ' The first failed page stops the loop and leaves IsFileCreated False.
                            ' The reply then reports failure even though earlier pages were
                            ' already written.
                            Exit For
                        End If
                    Next
                End If

                If IsFileCreated Then
                    objExportExcelResponse.IsSuccess = True
                    objExportExcelResponse.ExportExcelFileList = ExportExcelFileList
                Else
                    objExportExcelResponse.IsSuccess = False
                End If
            Else
                ' No rows in table 2 gives a failed reply with the message "No Record"; an
                ' exception gives a failed reply carrying the exception message.
                objExportExcelResponse.ClientMessage = "No Record"
                objExportExcelResponse.IsSuccess = False
            End If

        Catch ex As Exception
            objExportExcelResponse.IsSuccess = False
            objExportExcelResponse.ClientMessage = ex.Message.ToString()
        End Try
        ' The response object is serialized with Newtonsoft JSON and passed to the client's
        ' ExportExcel function, which receives it on success, no data and error alike.
        ScriptManager.RegisterStartupScript(Me, Me.[GetType](), "ajax", "ExportExcel(" & JsonConvert.SerializeObject(objExportExcelResponse) & ");", True)
    End Sub
End Class
