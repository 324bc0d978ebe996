Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports System.Text
Imports System.Web.UI.Page
Imports System.Collections.Generic
Imports System.Configuration.ConfigurationManager

Public Class Transactions_TaskAttachmentBrowse
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared DataSet and DataTable slots. BindGrid stores its latest page of attachment rows in
    ''' objdt, and objds is not assigned anywhere in this class.
    ''' </summary>
    Private objds As DataSet
    Private objdt As DataTable

    ''' <summary>
    ''' Page-level task business object. PopulateTreeview and GetLibraryNoForProject each create
    ''' their own local TaskBL instead of using this one.
    ''' </summary>
    Private objTaskBL As New BusinessLogicLayer.TaskBL()


#Region "Page Events"
    ''' <summary>
    ''' Builds the initial page state only on the first request. Later postbacks rely on the
    ''' dropdown items and hidden fields round-tripping in the form.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            If Not IsPostBack Then
                'load the dropdown

                FillDropdownList()
                ' Zero in both hidden fields marks that no tree node is selected yet.
                ' imgbtnRefresh_Click tests hdNodeSelected for 0 before choosing which tree id to
                ' search under.
                hdNodeSelected.Value = 0
                hdTreeId.Value = 0

            End If


        Catch ex As Exception
            ' Any failure while loading is shown in the page's message label with the current user
            ' name attached, rather than escaping to the runtime error page.
            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))

            ExceptionHandler(ex, sb.ToString())


        End Try
    End Sub
    ''' <summary>
    ''' Shows the text returned by Services.ErrorHandlingService in lblMessage. If that call or the
    ''' label assignment itself throws, it falls back to writing a red heading and the second
    ''' exception's full text straight into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch handlerEx As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & handlerEx.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Fills ddlProject from the project list for the session GUID and current user. It uses column
    ''' 1 as the display text and column 0 as the value, then inserts a "--Select project--" item
    ''' with value 0 at index 0.
    ''' </summary>
    Private Sub FillDropdownList()
        Dim dtProject As New DataTable
        Dim objProjectBL As New BusinessLogicLayer.ProjectBL()
        ' Session("UserId") must be set before this runs, because .ToString is called on it
        ' directly.
        dtProject = objProjectBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString)
        Dim objlistitemSelect As ListItem
        If (dtProject.Rows.Count > 0) Then
            ddlProject.DataSource = dtProject
            ' The text and value fields are taken from the columns' positions rather than fixed
            ' names, so the first two columns of GetProjectList's result must stay id then name.
            ddlProject.DataTextField = dtProject.Columns(1).ToString().Trim()
            ddlProject.DataValueField = dtProject.Columns(0).ToString().Trim()
            ddlProject.DataBind()

            objlistitemSelect = New ListItem()
            objlistitemSelect.Text = "--Select project--"
            objlistitemSelect.Value = 0
            ' The placeholder is only added when at least one project came back. Other handlers
            ' treat SelectedIndex 0 or value 0 as "no project chosen".
            ddlProject.Items.Insert(0, objlistitemSelect)

        End If

        Dim objEstimateBL As New BusinessLogicLayer.EditEstimateBL()

    End Sub
    ''' <summary>
    ''' Looks up the library number that the material, labour and equipment branches of
    ''' PopulateTreeview pass to their requirement queries.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal intguid As Integer) As Integer
        Dim objTaskBL As New BusinessLogicLayer.TaskBL()
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, intguid)
    End Function
    ''' <summary>
    ''' Loads one level of the tree. With no parent node it loads the top-level tasks for the
    ''' project. With a parent it reads the parent's Value, formatted as "type;refId;treeId", and
    ''' loads children according to the type. strSearchNodeTreeID defaults to "-1" and is passed
    ''' through to the tree control unchanged.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        ' The library number is fetched on every call, including root loads and the task, QC,
        ' work-order and requisition branches that never use it.
        Dim intLibraryNo As Integer = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)

        Dim objTaskBL As New BusinessLogicLayer.TaskBL

        Dim strImageExpand As String = ""
        Dim strImageCollapse As String = ""


        ' Root load: the task list for the project and parent number, shown with the task-group
        ' and tentative-task icons.
        If objParentNode Is Nothing Then

            Dim objlstProjectTask As List(Of HighriseEntityFramework.ProjectTask) = Nothing

            objlstProjectTask = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, _
                                                           intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Task, _
                                                    objlstProjectTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        Else
            ' Parent node values are split on ";". Part 0 is the node type, part 1 the referenced
            ' record id and part 2 the tree id. For example, "4;57;3.1.2" gives type 4, ref id 57
            ' and tree id "3.1.2".
            Dim strSplitChar() As Char = {";"}
            Dim strSplitValueFromNodeValuePath() As String
            Dim enumCurrentNodeType As HighriseTreeView.enumNodeTypes
            Dim intCurrentNodeRefId As Integer
            Dim strTreeId As String = ""
            Dim strNodeValuePath As String = objParentNode.Value
            ' A value with fewer than three ";"-separated parts throws IndexOutOfRangeException
            ' below. That exception reaches tvw_TreeNode_Expand's handler.
            strSplitValueFromNodeValuePath = strNodeValuePath.Split(strSplitChar)
            intCurrentNodeRefId = Convert.ToInt32(strSplitValueFromNodeValuePath(1))
            enumCurrentNodeType = Convert.ToInt32(strSplitValueFromNodeValuePath(0))
            strTreeId = strSplitValueFromNodeValuePath(2).ToString().Trim()
            ' The expanded node's tree id is remembered in a hidden field. BindGrid later passes
            ' it to GetAllTask to scope the attachment listing.
            hdTreeId.Value = strTreeId.ToString()
            Select Case enumCurrentNodeType
                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.TaskGroup
                    Dim objlstProjectTask As List(Of HighriseEntityFramework.ProjectTask) = Nothing

                    objlstProjectTask = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, _
                                                                   intParentNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Task, _
                                                            objlstProjectTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                ' Material, labour and equipment children are all looked up with the parent's ref
                ' id plus the project's library number. Each branch uses its own tree type and
                ' icons.
                Case HighriseTreeView.enumNodeTypes.Material

                    Dim objMatrials As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing

                    objMatrials = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intCurrentNodeRefId, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Material, _
                                                           objMatrials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())


                Case HighriseTreeView.enumNodeTypes.Labour

                    Dim objlabour As List(Of HighriseEntityFramework.Labour) = Nothing

                    objlabour = objTaskBL.GetLabourRequirementForTaskAndLibrary(intCurrentNodeRefId, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Labour, _
                                                          objlabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())


                Case HighriseTreeView.enumNodeTypes.Equipment

                    Dim objEquipments As List(Of HighriseEntityFramework.EquipmentLibrary) = Nothing

                    objEquipments = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intCurrentNodeRefId, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Equipment, _
                                                          objEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                ' Quality checks depend only on the task ref id and take no library number.
                Case HighriseTreeView.enumNodeTypes.QC


                    Dim objQC As List(Of HighriseEntityFramework.QualityCheck) = Nothing

                    objQC = objTaskBL.GetQCRequirementForTask(intCurrentNodeRefId)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.QualityCheck, _
                                                          objQC, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                ' Work-order nodes carry "taskId_x_labourId" in their third part. Only the first
                ' and third "_"-separated pieces are used. For example, "12_L_7" gives task 12 and
                ' labour 7.
                Case HighriseTreeView.enumNodeTypes.WorkOrder
                    Dim strArrTaskAndLabourId As String = strSplitValueFromNodeValuePath(2)
                    Dim strSplitID() As Char = {"_"}
                    Dim strArrSplitTaskAndLabourId() As String
                    strArrSplitTaskAndLabourId = strArrTaskAndLabourId.Split(strSplitID)
                    ' Each string piece is converted to Integer implicitly. A non-numeric piece
                    ' throws InvalidCastException.
                    Dim intTaskId As Integer = strArrSplitTaskAndLabourId(0)
                    Dim intLabourId As Integer = strArrSplitTaskAndLabourId(2)

                    Dim lstWorkOrdersForTaskAndLabour As List(Of WorkOrder) = Nothing
                    lstWorkOrdersForTaskAndLabour = objTaskBL.GetWorkOrdersForTaskAndLabour(intTaskId, intLabourId)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.WorkOrder, _
                                                                lstWorkOrdersForTaskAndLabour, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())

                ' Requisition nodes use the same "taskId_x_materialId" layout as work orders, with
                ' the material id in the third piece.
                Case HighriseTreeView.enumNodeTypes.Requisition

                    Dim strArrTaskAndMaterialId As String = strSplitValueFromNodeValuePath(2)
                    Dim strSplitID() As Char = {"_"}
                    Dim strArrSplitTaskAndMaterialId() As String
                    strArrSplitTaskAndMaterialId = strArrTaskAndMaterialId.Split(strSplitID)
                    Dim intTaskId As Integer = strArrSplitTaskAndMaterialId(0)
                    Dim intMaterialId As Integer = strArrSplitTaskAndMaterialId(2)
                    Dim lstRequisitionForTaskAndMaterial As List(Of Requisition) = Nothing
                    lstRequisitionForTaskAndMaterial = objTaskBL.GetRequisitionsForTaskAndMaterial(intTaskId, intMaterialId)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Requisition, _
                                                                lstRequisitionForTaskAndMaterial, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Raised by the tree control when a node is expanded. It clears any old message, records the
    ''' node's ValuePath, and loads that node's children for the chosen project.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand

        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ("")
            ' The full ValuePath is kept in a hidden field so the expanded position is available
            ' on later postbacks.
            hdnNodeValuePath.Value = objParentNode.ValuePath
            Dim selectedprojectId As Integer = 0
            ' Project id stays 0 when nothing is selected or the placeholder (value "0") is
            ' selected. PopulateTreeview then queries with project 0.
            If ddlProject.SelectedItem IsNot Nothing Then
                If ddlProject.SelectedItem.Value <> 0 Then

                    selectedprojectId = Convert.ToInt32(ddlProject.SelectedItem.Value)

                End If

            End If

            PopulateTreeview(selectedprojectId, objParentNode, intParentNodeNo)
        Catch ex As Exception

            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))

            ExceptionHandler(ex, sb.ToString())


        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the tree from the root for the newly chosen project. It also hides the results pane
    ''' and clears the selected node, so a later refresh searches the whole project.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlProject.SelectedIndexChanged
        Try

            ' The string value converts implicitly to the Integer parameter. The placeholder "0"
            ' reloads the root with project 0.
            PopulateTreeview(ddlProject.SelectedItem.Value)
            divResult.Visible = False
            AccordionPane2.Visible = False
            hdNodeSelected.Value = 0
        Catch ex As Exception
            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sb.ToString())
        End Try

    End Sub



    ''' <summary>
    ''' Raised when a tree node is clicked. It copies the node's type, ref id and tree id from its
    ''' "type;refId;treeId" Value into hidden fields that the add, refresh and upload handlers read
    ''' later.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try

            Dim objUpdLibraryRateBL = New BusinessLogicLayer.UpdateLibraryRateBL()
            Dim strLibraryFilterValues As String = ""


            If objSelectedNode IsNot Nothing Then
                Dim strNodeValuePath As String = objSelectedNode.Value
                Dim strSplitChar() As Char = {";"}
                Dim strSplitValueFromNodeValuePath() As String
                strSplitValueFromNodeValuePath = strNodeValuePath.Split(strSplitChar)
                hdNodeSelected.Value = strSplitValueFromNodeValuePath(1)

                hdnNodeType.Value = strSplitValueFromNodeValuePath(0)

                hdTreeId.Value = strSplitValueFromNodeValuePath(2)
                hdnNodeValuePath.Value = objSelectedNode.ValuePath

                ' A task's engineering documents and measurement book.
                DocumentUpload1.Visible = hdnNodeType.Value = "4"
                ' The document upload and measurement book panels appear only for node type "4",
                ' which this page treats as a task. That matches the "Please Select Task" check in
                ' imgbtnAdd_Click.
                MeasurementBook1.Visible = DocumentUpload1.Visible
                ' Both user controls are pointed at the selected task id with the engineering-task
                ' document type. DocType is the enum member's name, then the grid is filled and
                ' the measurement book is initialised with the same values.
                If DocumentUpload1.Visible Then
                    DocumentUpload1.DocRefID = hdNodeSelected.Value
                    DocumentUpload1.DocTypeID = Constants.DocTypeID.Engineering_Task
                    DocumentUpload1.DocType = System.Enum.GetName(GetType(Constants.DocTypeID), Constants.DocTypeID.Engineering_Task)
                    DocumentUpload1.FillGrid()
                    MeasurementBook1.TaskID = hdNodeSelected.Value
                    MeasurementBook1.TaskName = objSelectedNode.Text
                    MeasurementBook1.DocType = DocumentUpload1.DocType
                    MeasurementBook1.DocTypeId = DocumentUpload1.DocTypeID
                    MeasurementBook1.InitialiseControl()
                End If
            End If
            ' Queues the client-side pageLoadSearch() function to run after this postback, under
            ' the script key "pageLoad".
            ScriptManager.RegisterStartupScript(Me.Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))

            ExceptionHandler(ex, sb.ToString())


        End Try
    End Sub
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Lists attachments for the selected project. It shows a prompt and hides every result and
    ''' upload pane when the placeholder is selected. Otherwise it resets paging to the first page,
    ''' binds the grid and rebuilds the pager.
    ''' </summary>
    Protected Sub imgbtnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnRefresh.Click
        Try
            If ddlProject.SelectedIndex = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please Select Project"
                divResult.Visible = False
                divUpload.Visible = False
                AccordionPane2.Visible = False
                AccordionPane3.Visible = False
            Else
                ' With no node selected, the search scope becomes the project value followed by a
                ' dot. For project 23 that is "23.", which BindGrid passes to GetAllTask as the
                ' tree id.
                If hdNodeSelected.Value = 0 Then
                    hdTreeId.Value = ddlProject.SelectedValue() & "."
                End If

                divUpload.Visible = False
                AccordionPane3.Visible = False
                lblMessage.Visible = False

                ' The first page must be set before BindGrid, because BindGrid derives its row
                ' offset from the pager's current page. PopulatePager then needs the record count
                ' and page total that BindGrid stores.
                GridViewPager1.SetPagerFirstPage()
                BindGrid()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)

            End If
        Catch ex As Exception
            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))

            ExceptionHandler(ex, sb.ToString())

        End Try
    End Sub
    ''' <summary>
    ''' Opens the upload pane only when a project is chosen and the last selected node has type "4".
    ''' Otherwise it shows the matching prompt.
    ''' </summary>
    Protected Sub imgbtnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnAdd.Click

        Try
            If ddlProject.SelectedIndex = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please Select Project"
            ElseIf hdnNodeType.Value <> "4" Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please Select Task"
                divUpload.Visible = False
                AccordionPane3.Visible = False
            Else

                lblMessage.Visible = False
                divUpload.Visible = True
                AccordionPane3.Visible = True
                ' Accordion index 2 is the upload pane. Opening it hides the results pane and
                ' clears the previous remark.
                MyAccordion.SelectedIndex = 2

                divResult.Visible = False
                AccordionPane2.Visible = False
                txtRemark.Text = ""
            End If
        Catch ex As Exception
            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))

            ExceptionHandler(ex, sb.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Fetches one page of attachments and binds it to gvAllTask. The first column of the first row
    ''' is read as the total record count across all pages. That count sets the pager's record count
    ''' and highest page index.
    ''' </summary>
    Private Sub BindGrid()
        'to display paging along with total records
        Dim pagerCurrentRow As Integer = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference
        Dim objAllTaskBL As New BusinessLogicLayer.TaskAttachmentBrowseBL()
        Dim intProjectId As Integer = 23
        Dim intDisciplineID As Integer = 8
        ' The fixed project and discipline numbers are passed to GetAllTask along with the scope
        ' tree id, offset, page size, the chosen identification option and the selected project.
        ' The identification option's value must parse as an unsigned integer.
        objdt = objAllTaskBL.GetAllTask(hdTreeId.Value, pagerCurrentRow, GridViewPager1.PagerDataContainerSize, Convert.ToUInt32(rblIdentificationList.SelectedValue), ddlProject.SelectedValue, intProjectId, intDisciplineID)

        'To populate Gridview we Check is it NULL or dbNULL

        GridViewPager1.Visible = False
        Dim intRecordCount As Integer = 0
        If (Not objdt Is Nothing) Then
            If (objdt.Rows.Count > 0) Then
                ' The total count comes from the data itself, so every row returned is expected to
                ' carry the same total in column 0.
                intRecordCount = objdt.Rows(0).Item(0)
            End If
        End If

        'bind the data to the GridView
        If (objdt.Rows.Count > 0) Then
            GridViewPager1.PagerRecordCount = intRecordCount
            gvAllTask.DataSource = objdt
            gvAllTask.DataBind()
            'To use THead, TfOOT, TBOdy in Grid.  DataBind above is needed other wise Headerrow.TableSectiion give error, it says table or script not added here.           
            gvAllTask.UseAccessibleHeader = True
            gvAllTask.HeaderRow.TableSection = TableRowSection.TableHeader
            gvAllTask.FooterRow.TableSection = TableRowSection.TableFooter
            ' Page count is the total divided by page size, rounded up. For example, 23 records
            ' with page size 10 gives 2.3, so the highest page index is 3.
            Dim pagerValue As Double = Convert.ToDouble(Decimal.Divide(intRecordCount, GridViewPager1.PagerDataContainerSize))
            Dim pagerValueceiled As Integer = CInt(Math.Ceiling(pagerValue))

            GridViewPager1.PagerMaxPageIndex = Math.Ceiling(pagerValue)
            GridViewPager1.Visible = True

        Else
            gvAllTask.DataSource = Nothing
            gvAllTask.DataBind()
            gvAllTask.UseAccessibleHeader = True


        End If
        ' On every bind, including an empty result, the results pane is shown, accordion index 1
        ' is selected and any message is cleared.
        divResult.Visible = True
        MyAccordion.SelectedIndex = 1
        AccordionPane2.Visible = True

        lblMessage.Visible = False
        lblMessage.InnerText = ("")

    End Sub

    ''' <summary>
    ''' Called by the pager when the user moves to another page. It leaves edit mode and rebinds
    ''' using the pager's new current page.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        gvAllTask.EditIndex = -1
        BindGrid()
    End Sub

    ''' <summary>
    ''' Handles the upload button. It gets the storage folder, lets SaveDocument record the file and
    ''' check for duplicates, and then writes the file to disk only if SaveDocument reported no
    ''' duplicate.
    ''' </summary>
    Protected Sub btn_upload_Click(sender As Object, e As EventArgs) Handles btn_upload.Click
        Dim myservice As New DocumentManagementService.DocumentManagementService
        Dim ds As DataSet
        ' The storage folder is read from column 2 of the first row of the first table returned by
        ' GetDocumentPath.
        ds = myservice.GetDocumentPath(8, SessionManager.GUID)
        IsPopUp = 1
        lblMessage.Visible = False
        lblMessage.InnerText = ("")
        Dim strfileName As String
        If FileUpload1.HasFile Then

            strfileName = FileUpload1.PostedFile.FileName.ToString()
            Dim chkExists As Boolean = False
            Dim filePath As String = ds.Tables(0).Rows(0)(2)
            hdFilePaths.Value = filePath
            Dim inti As Integer
            'Upload File from FileUpload1 to path stored in Database
            Dim uploadedFiles As HttpFileCollection = Request.Files
            inti = 0
            Dim userPostedFile As HttpPostedFile = uploadedFiles(0)

            Try

                If userPostedFile.ContentLength > 0 Then

                    ' SaveDocument must run first. It sets DocType to the selected node id and
                    ' sets the hdfFileexist flag that the next line tests.
                    SaveDocument(Me.FileUpload1.FileName, txtRemark.Text.Trim())
                    If (hdfFileexist.Value) = 0 Then
                        ' The saved file name matches the name SaveDocument recorded: DocRefID,
                        ' DocType and the original name joined by "_", with commas replaced by
                        ' spaces, placed under the storage folder.
                        userPostedFile.SaveAs(filePath.Trim & "\" & (DocRefID & "_" & DocType.ToString.Trim() & "_" & Me.FileUpload1.FileName.Trim()).Replace(",", " "))
                        ' The grid is rebound in both outcomes, so the list reflects the new
                        ' record or the unchanged one.
                        BindGrid()
                        lblMessage.Visible = True
                        lblMessage.InnerText = "Document Uploaded Successfully"
                    Else
                        BindGrid()
                        lblMessage.Visible = True
                        lblMessage.InnerText = "File Already Exist"
                    End If


                End If

            Catch Ex As Exception
                Dim sb As New StringBuilder
                sb.Append("User=" & Session("username"))

                ExceptionHandler(Ex, sb.ToString())
            End Try
        Else
            lblMessage.Visible = True
            lblMessage.InnerText = "Browse File To Upload"
        End If
    End Sub

    ''' <summary>
    ''' Records an uploaded document against the selected node unless the same composed name is
    ''' already in the grid. It sets hdfFileexist to 1 for a duplicate and 0 otherwise, and only the
    ''' non-duplicate path calls SavePurchaseDocumentInsertUpdate.
    ''' </summary>
    Private Sub SaveDocument(ByVal strFileName As String, ByVal strRemark As String)
        Try

            lblMessage.Visible = False
            lblMessage.InnerText = ("")
            Dim objDocumentManagement As New DocumentManagementService.DocumentManagementService
            Dim lstString As New List(Of String)
            Dim result As Integer
            lstString = New List(Of String)


            Dim strDocRefID As String


            ' DocType is overwritten with the selected node id, so the composed name is
            ' "DocRefID_nodeId_fileName". For example, DocRefID 5, node 12 and "a,b.pdf" give
            ' "5_12_a b.pdf".
            DocType = hdNodeSelected.Value

            strDocRefID = DocRefID & "_" & DocType.ToString.Trim() & "_" & (strFileName.Trim())
            strDocRefID = strDocRefID.Replace(",", " ")

            'Check file Exist in treeview already------------------------Start

            If CheckFileExist(strDocRefID) = True Then
                ' A duplicate stops here, before anything is written to the document store.
                lblMessage.Visible = True
                lblMessage.InnerText = "File Already Exist"
                hdfFileexist.Value = 1
                Return
            Else
                lblMessage.Visible = False
                lblMessage.InnerText = ("")
                hdfFileexist.Value = 0
            End If
            'Check file Exist in treeview already------------------------End
            lstString.Add(0)
            ' The record is passed as an ordered string array: 0, 8, the node id, the composed
            ' file name and the remark. SavePurchaseDocumentInsertUpdate reads its fields by
            ' position, so this order must be kept.
            lstString.Add(8)
            lstString.Add(hdNodeSelected.Value)
            lstString.Add(strDocRefID)
            lstString.Add(strRemark)
            ' After saving, the upload pane is closed and the upload button stays visible for the
            ' next file.
            result = objDocumentManagement.SavePurchaseDocumentInsertUpdate(lstString.ToArray, SessionManager.GUID)
            divUpload.Visible = False
            AccordionPane3.Visible = False
            btn_upload.Visible = True

        Catch ex As Exception

            Dim sb As New StringBuilder

            sb.Append("User=" & Session("username"))
            sb.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sb.ToString())


        End Try

    End Sub
    ''' <summary>
    ''' Compares the name against the lblFileName text in each row currently bound to gvAllTask.
    ''' Only the page now shown in the grid is searched.
    ''' </summary>
    Private Function CheckFileExist(ByVal strFileName As String) As Boolean
        For Each gv As GridViewRow In gvAllTask.Rows

            Dim lblFileName As Label = gv.FindControl("lblFileName")

            If (lblFileName.Text.Trim() = strFileName.Trim()) Then ' compare treeview file exist and filename
                Return True
            End If
        Next


        Return False
    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' ViewState-backed flag that survives postbacks. Both the getter and setter use the same key,
    ''' and an unset value converts to 0.
    ''' </summary>
    Public Property IsPopUp As Integer
        Get
            Return Me.ViewState("IsPopUp ")
        End Get
        Set(ByVal Value As Integer)
            Me.ViewState("IsPopUp ") = Value
        End Set
    End Property
    ''' <summary>
    ''' Document reference number kept in ViewState and used as the first part of stored file names.
    ''' It reads as 0 when it has never been set.
    ''' </summary>
    Public Property DocRefID As Integer
        Get
            Return Me.ViewState("DocRefID")
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("DocRefID") = value
        End Set
    End Property
    Public Property DocTypeID As Integer
        Get
            Return Me.ViewState("DocTypeID")
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("DocTypeID") = value
        End Set
    End Property
    Public Property DocType As String
        Get
            Return Me.ViewState("DocType")
        End Get
        Set(ByVal value As String)
            Me.ViewState("DocType") = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a hidden field rather than ViewState, so the value travels with the posted form.
    ''' </summary>
    Public Property DocFilePath As String
        Get
            Return hdDocFilePath.Value
        End Get
        Set(ByVal value As String)
            hdDocFilePath.Value = value
        End Set
    End Property
#End Region

#Region "GridPopulate"

    ''' <summary>
    ''' Handles the grid's Download and Remove link buttons. Download streams the row's file to the
    ''' browser. Remove deletes the attachment record, rebinds from the first page, and then deletes
    ''' the physical file.
    ''' </summary>
    Protected Sub gvAllTask_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvAllTask.RowCommand
        lblMessage.Visible = False
        lblMessage.InnerHtml = ""

        Try
            Dim strFileName As String
            Dim strArrFileName() As String
            If e.CommandName = "Download" Then
                Dim imgDownload As LinkButton
                Dim lblFileName As Label
                Dim intIndex As Integer
                ' The clicked LinkButton's naming container is its GridViewRow, which gives the
                ' row index used to find the row's controls.
                Dim gvr As GridViewRow = CType(CType(e.CommandSource, LinkButton).NamingContainer, GridViewRow)
                intIndex = gvr.RowIndex
                Dim row As GridViewRow = gvAllTask.Rows(intIndex)
                imgDownload = CType(gvAllTask.Rows(intIndex).FindControl("imgbtnDownload"), LinkButton)
                lblFileName = CType(gvAllTask.Rows(intIndex).FindControl("lblFileName"), Label)
                strFileName = lblFileName.Text.Trim()

                strArrFileName = strFileName.Split("\")

                Call DownloadFile(strFileName)

            ElseIf e.CommandName = "Remove" Then
                Dim gvr As GridViewRow = CType(CType(e.CommandSource, LinkButton).NamingContainer, GridViewRow)
                Dim strDOCID As String = CType(gvr.FindControl("lblDocId"), Label).Text.Trim()

                Dim objTaskAttachmentBrowseBL As New BusinessLogicLayer.TaskAttachmentBrowseBL
                ' The document id comes from the row's lblDocId label. CInt throws if that text is
                ' not numeric.
                Dim CheckDelete As Integer = objTaskAttachmentBrowseBL.DeleteAttachment(CInt(strDOCID))


                ' Rebinding happens before the file delete, so the grid already omits the record
                ' even if the file delete then fails.
                GridViewPager1.SetPagerFirstPage()
                BindGrid()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                lblMessage.Visible = True
                lblMessage.InnerText = ("Attachment Deleted Successfully")


                'Delete datafile begin from TaskAttachmentBrowse
                strFileName = CType(gvr.FindControl("lblFileName"), Label).Text.Trim()
                Dim myservice As New DocumentManagementService.DocumentManagementService
                Dim ds As DataSet
                ' The file path is the storage folder from GetDocumentPath followed directly by
                ' the row's file name. If no table comes back, the file name alone is used as the
                ' path.
                ds = myservice.GetDocumentPath(8, SessionManager.GUID)
                Dim strfilePath As String
                If ds.Tables.Count > 0 Then
                    strfilePath = ds.Tables(0).Rows(0)(2)
                Else
                    strfilePath = ""
                End If

                strFileName = strfilePath + strFileName

                File.Delete(strFileName)
                'Delete datafile end


            End If

        Catch ex As Exception
            Dim sb As New StringBuilder
            sb.Append("User=" & Session("username"))
            sb.Append("RoleId=" & Session("RoleId"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Sends a stored file as an attachment download. It reads the whole file from the storage
    ''' folder into memory and writes it out in chunks of up to 5000 bytes. A missing file produces
    ''' no output and no message.
    ''' </summary>
    Private Sub DownloadFile(ByVal Filename As String)
        Dim objDs As New DataSet
        If Filename IsNot Nothing Then
            Dim objDocumentManagement As New DocumentManagementService.DocumentManagementService()

            objDs = objDocumentManagement.GetDocumentPath(8, SessionManager.GUID)

            ' The full path is the storage folder text joined directly to the file name shown in
            ' the grid.
            Dim strFreeTextDocStorePath As String = objDs.Tables(0).Rows(0)(2).ToString().Trim() & Filename.Trim()
            Dim objFileInfo As FileInfo = New FileInfo(strFreeTextDocStorePath)

            If File.Exists(strFreeTextDocStorePath) Then
                Dim isFile As FileStream = objFileInfo.Open(FileMode.Open, FileAccess.Read, FileShare.Read)
                ' The byte array is sized to the file length. A zero-length file gives an empty
                ' array, and the send loop below never runs.
                Dim bytes(objFileInfo.Length - 1) As Byte
                isFile.Read(bytes, 0, objFileInfo.Length)
                isFile.Close()

                Using strm As New MemoryStream(bytes)
                    Dim bufferSize As Integer
                    Const maxBufferSize As Integer = 5000
                    Dim lng As Long
                    lng = strm.Length
                    ' The chunk size is the smaller of the file length and 5000. For a 12000-byte
                    ' file the loop writes 5000, 5000 and then 2000 bytes.
                    bufferSize = IIf(lng >= maxBufferSize, maxBufferSize, lng)
                    Dim buffer(lng) As Byte
                    Response.Clear()
                    Response.ClearContent()
                    Response.ClearHeaders()
                    Response.BufferOutput = True
                    Response.AddHeader("Content-Disposition", "attachment; filename=" & objFileInfo.Name)
                    Response.AddHeader("Content-Length", objFileInfo.Length.ToString())
                    Response.ContentType = "application/octet-stream"
                    Dim readCount As Integer
                    ' Sending stops early if the browser disconnects. Response.Close then ends the
                    ' response, so no page markup follows the file bytes.
                    Do While (lng > 0) And Response.IsClientConnected
                        readCount = strm.Read(buffer, 0, bufferSize)

                        Response.OutputStream.Write(buffer, 0, readCount)
                        lng = lng - readCount
                    Loop
                    Response.Flush()
                    Response.Close()
                End Using
            Else
                'If File doesn't Exist, Do Nothing!
            End If
        End If
    End Sub
    ''' <summary>
    ''' Registers a jQuery scroll handler that pins the header cells of any table with class
    ''' gridview_style to 40px from the top once the window scrolls past their first top position.
    ''' Scrolling back above that point releases them.
    ''' </summary>
    Private Sub FreezeHeaderRowUponScroll()
        ' The script stores each header cell's left offset and width in attributes the first time
        ' it pins them. It adjusts those by one pixel for some browsers, then reapplies them after
        ' switching the cells to fixed position.
        Dim strScript As String = "" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "var gridview_header_top_position = 0;" & vbCrLf & "$(document).ready(function() {" & vbCrLf & " $(window).scroll(function() " & vbCrLf & "{" & vbCrLf & "try{" & vbCrLf & " var jHeaderRow = $('table.gridview_style tr th');" & vbCrLf & "if(gridview_header_top_position == 0)" & vbCrLf & " gridview_header_top_position = jHeaderRow.offset().top;" & vbCrLf & vbCrLf & "if ($(window).scrollTop() >= gridview_header_top_position) " & vbCrLf & " {" & vbCrLf & " //Persist the value of the left, the width and save them in the attribute" & vbCrLf & "jHeaderRow.each(function() {" & vbCrLf & " var jHeaderCell = $(this);" & vbCrLf & "if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal." & vbCrLf & "{" & vbCrLf & "var left = jHeaderCell.offset().left;" & vbCrLf & "var browserInfo = navigator.userAgent.toLowerCase();" & vbCrLf & vbCrLf & "//The overlapping border between adjacent cells occurs." & vbCrLf & "//There is no absolute solution for that. Must apply the workaround for each browser." & vbCrLf & "if(browserInfo.indexOf('firefox') > -1) //For FireFox" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox" & vbCrLf & " jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & "}" & vbCrLf & " else" & vbCrLf & "if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left);" & vbCrLf & " //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width" & vbCrLf & " jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);" & vbCrLf & " }" & vbCrLf & "else" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left);" & vbCrLf & "jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & "}" & vbCrLf & "}" & vbCrLf & "});" & vbCrLf & vbCrLf & "jHeaderRow.each(function() {" & vbCrLf & "var jHeaderCell = $(this);" & vbCrLf & "//var left = jHeaderCell.offset().left;" & vbCrLf & vbCrLf & "jHeaderCell.css('position', 'fixed');" & vbCrLf & "jHeaderCell.css('top', '40px');" & vbCrLf & vbCrLf & "//Restore the left and width after changing cell's position" & vbCrLf & "jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');" & vbCrLf & "jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');" & vbCrLf & "});" & vbCrLf & "}" & vbCrLf & "else" & vbCrLf & "{" & vbCrLf & "jHeaderRow.css('position', ''); //Put it back where the orginal position belongs" & vbCrLf & "jHeaderRow.css('top', gridview_header_top_position + 'px');" & vbCrLf & "}" & vbCrLf & "} catch(e) {alert(e);}" & vbCrLf & "});" & vbCrLf & "}); " & vbCrLf & "</script>" & vbCrLf & "    "
        ' The script key "script_scroll" keeps the same script from being registered twice on one
        ' page. The value False means the script text already includes its own script tags.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", strScript, False)
    End Sub
#End Region

    Public Enum enmGroupOrTaskMode

        Group = 0
        Task = 1

    End Enum


End Class
