Imports System.Text
Imports System.Web.UI.WebControls
Imports HighriseEntityFramework
Imports BusinessLogicLayer


Partial Public Class ReportPages_BuiltUpReports
    Inherits System.Web.UI.Page
    Dim objTaskBL As New TaskBL


    Protected Sub ReportPages_BuiltUpReports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Controls are filled only on the first request. Postbacks keep their values from view
            ' state.
            If Not (IsPostBack) Then


                'Landing page for the report should be the report itself

                SetDefaultValuesForPagecontrols()

                If Not Request.QueryString("Projectno") Is Nothing Then

                    ' This must run after SetDefaultValuesForPagecontrols has bound the list. A
                    ' value that is not in the list, or is not numeric, throws, and the general
                    ' catch below reports it.
                    ddlProjectList.SelectedValue = Convert.ToInt32(Request.QueryString("Projectno"))

                    ' Zero is the "--Select project--" placeholder, so only a real project builds
                    ' the tree.
                    If ddlProjectList.SelectedValue > 0 Then
                        PopulateTreeview(CInt(ddlProjectList.SelectedItem.Value))
                    End If

                End If

                If Not Request.QueryString("SelectedReport") Is Nothing Then

                    ' Runs after the default of 1 was set, so a report given in the query string
                    ' replaces it.
                    rdolstReportList.SelectedValue = Request.QueryString("SelectedReport")

                End If

            End If
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Dim sbdAdditionalInfo As New StringBuilder
            sbdAdditionalInfo.Append("User=" & Session("username"))
            sbdAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbdAdditionalInfo.ToString())
        End Try
    End Sub


    Private Sub SetDefaultValuesForPagecontrols()
        'Set default BuiltUpReports to display to Starrt

        Dim objPrBl As New ProjectBL()

        Dim projectDt As New DataTable

        ' Only projects for the current session GUID and user are listed.
        projectDt = objPrBl.GetProjectList("", SessionManager.GUID, Session("UserId"))

        If (projectDt.Rows.Count > 0) Then

            ddlProjectList.DataSource = projectDt
            ' The ProjNo and ProjNM columns must exist in the returned table.
            ddlProjectList.DataValueField = projectDt.Columns("ProjNo").ToString
            ddlProjectList.DataTextField = projectDt.Columns("ProjNM").ToString
            ddlProjectList.DataBind()

            Dim objItem As New ListItem
            objItem.Text = "--Select project--"
            objItem.Value = 0
            ' The placeholder has value 0 at index 0. The other handlers treat 0 as no project
            ' selected. It is only added when at least one project was returned.
            ddlProjectList.Items.Insert(0, objItem)

        End If

        'Populate the reports list

        Dim len As Integer ' length of rows - array count 
        ' BUILTUP_REPORTS is read as a two-column array, and Length counts every element, so
        ' halving it gives the row count: 5 rows of 2 columns are 10 elements, so len is 5.
        len = Constants.BUILTUP_REPORTS.Length / 2

        Dim reportDT As New DataTable
        reportDT.Columns.Add("ReportName", Type.GetType("System.String"))
        reportDT.Columns.Add("ReportID", Type.GetType("System.String"))

        Dim i As Integer
        For i = 0 To len - 1
            Dim reportDR As DataRow
            reportDR = reportDT.NewRow
            ' Next, populate index from the first column. 
            reportDR("ReportName") = Constants.BUILTUP_REPORTS(i, 0)
            'Next populate index from 2nd column 
            reportDR("ReportID") = Constants.BUILTUP_REPORTS(i, 1)
            reportDT.Rows.Add(reportDR)
        Next

        rdolstReportList.DataSource = reportDT
        rdolstReportList.DataValueField = "ReportID"
        rdolstReportList.DataTextField = "ReportName"
        rdolstReportList.DataBind()
        ' The default must match a ReportID from BUILTUP_REPORTS, otherwise setting it after
        ' DataBind throws.
        rdolstReportList.SelectedValue = 1

        'Default area
        txtBuiltUpArea.Text = 0
    End Sub

    ''' <summary>
    ''' Opens the viewer for the chosen built-up report as EngineeringReports does: with no tree node
    ''' chosen, the whole project ("<ProjNo>.") is reported.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(sender As Object, e As EventArgs) Handles imgbtnPrint.Click
        Try
            Dim strTreeId As String = hdTreeId.Value
            If CDbl(hdTaskNo.Value) = 0 Then
                strTreeId = ddlProjectList.SelectedItem.Value & "."
            End If
            Dim strBuiltUpArea As String = IIf(txtBuiltUpArea.Text.Trim = "", "0", txtBuiltUpArea.Text.Trim)
            Dim strReportUrl As String = "../ReportViewer.aspx?TreeID=" & HttpUtility.UrlEncode(strTreeId) & "&FileName=BuiltUpReports&ProjectNo=" & ddlProjectList.SelectedItem.Value & _
                                         "&ReportId=" & rdolstReportList.SelectedValue & "&BuiltUpArea=" & HttpUtility.UrlEncode(strBuiltUpArea) & "&TaskName=" & HttpUtility.UrlEncode(hdTaskName.Value.Trim)
            Page.ClientScript.RegisterStartupScript(Me.GetType, "r", "<script type='text/javascript'>window.open('" & HttpUtility.JavaScriptStringEncode(strReportUrl) & _
                                                    "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>")
        Catch ex As Exception
            Dim sbdAdditionalInfo As New StringBuilder
            sbdAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbdAdditionalInfo.ToString())
        End Try
    End Sub

    Protected Sub ddlProjectList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlProjectList.SelectedIndexChanged
        Try
            ' The tree is rebuilt even for the placeholder value 0, and the details panel is then
            ' hidden for it.
            PopulateTreeview(CInt(ddlProjectList.SelectedItem.Value))

            If ddlProjectList.SelectedValue > 0 Then
                divDetails.Visible = True
            Else
                divDetails.Visible = False
            End If

            ' A new project has no selected node yet, so the caption falls back to "All".
            lblTaskDetails.Text = "All"
        Catch ex As Exception
            Dim sbdAdditionalInfo As New StringBuilder
            sbdAdditionalInfo.Append("User=" & Session("username"))
            sbdAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbdAdditionalInfo.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' A Nothing parent node builds the top level of task groups. Otherwise only the children of
    ''' the expanded node are loaded.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, _
                                 Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")


        'Get the LibraryNo for the project and bind to the Treeview
        Dim iLibrayNo As Integer
        iLibrayNo = objTaskBL.GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        ' The library number is kept in a hidden field so it is available to the client after this
        ' request.
        hdLibno.Value = iLibrayNo

        Dim sTaskName As String = ""
        Dim strTaskDetails As String = ""

        'Don't check in the Session, instead query it from the entity and bind the entity to treeview 
        If objParentNode Is Nothing Then
            'All the task groups for projectno are bound 
            Dim projectTasks As List(Of ProjectTask) = Nothing
            projectTasks = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.BuiltUp, projectTasks, _
                                                            "~\Images\Task-group.png", "~\Images\Task-Tentative.png", _
                                                            objParentNode, strSearchNodeTreeID.ToString.Trim)

        Else


            'objParentNode.Value   = "NodeType" & ";" & "intNodeId" & ";" & "TreeID" & ";" & "NodeName"


            ' Now break down the parent node value so that we can give appropriate information for children nodes 

            'First element of string is NodeType
            'Second element is StringID
            'Third  element is TreeID

            Dim arrNodevalue() As String = objParentNode.Value.Split(";")

            ' The node value is split on ";" as NodeType;NodeId;TreeID;NodeName, and only indexes
            ' 0 to 2 are read here, so any text after the third separator does not affect them.
            Dim iNodeId As Integer = Convert.ToInt32(arrNodevalue(1))
            Dim intNodeType As HighriseTreeView.enumNodeTypes = Convert.ToInt32(arrNodevalue(0))
            Dim strTreeID As String = ""
            strTreeID = arrNodevalue(2).ToString.Trim

            ' The numeric cases pick the requirement group by the lookup they call: 1001 material,
            ' 1002 equipment, 1003 labour, 1004 QC, 1005 requisitions and 1006 work orders.
            Select Case intNodeType

                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.TaskGroup

                    Dim projectTasks As List(Of ProjectTask) = Nothing
                    ' Child tasks are fetched with intParentNodeNo from the expand event, not with
                    ' iNodeId parsed from the node value.
                    projectTasks = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.BuiltUp, projectTasks, _
                                                            "~\Images\Task-group.png", "~\Images\Task-Tentative.png", _
                                                            objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case 1001
                    Dim arrMaterialReq As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
                    arrMaterialReq = objTaskBL.GetMaterialRequirementForTaskAndLibrary(iNodeId, iLibrayNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialReq, arrMaterialReq, _
                                                            "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, _
                                                            strSearchNodeTreeID.ToString.Trim)


                Case 1003
                    'Use labour Fetching routing  - 
                    Dim labourRequirement As List(Of HighriseEntityFramework.Labour) = Nothing
                    labourRequirement = objTaskBL.GetLabourRequirementForTaskAndLibrary(iNodeId, iLibrayNo)


                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourReq, labourRequirement, _
                                                            "~\Images\labour-Group.png", _
                                                            "~\Images\Labour.png", objParentNode, _
                                                            strSearchNodeTreeID.ToString.Trim)


                Case 1002

                    Dim equpmentReqmnt As List(Of HighriseEntityFramework.EquipmentLibrary) = Nothing
                    equpmentReqmnt = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(iNodeId, iLibrayNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.EquipmentReq, _
                                                                  equpmentReqmnt, _
                                                                  "~\Images\Equipments-Group.png", _
                                                                  "~\Images\Equipments.png", objParentNode, _
                                                                  strSearchNodeTreeID.ToString.Trim)

                Case 1004
                    'Use QC requirement routine do add 
                    Dim qcReq As List(Of HighriseEntityFramework.QualityCheck) = Nothing
                    ' QC lookup takes only the node id, unlike material, labour and equipment,
                    ' which also need the project's library number.
                    qcReq = objTaskBL.GetQCRequirementForTask(iNodeId)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QC, qcReq, _
                                                            "~\Images\quality-check-group.png", _
                                                            "~\Images\quality-check.png", objParentNode, _
                                                            strSearchNodeTreeID.ToString.Trim)


                    'For QC, don't show the QC detail info in the treeview


                Case 1006
                    'Work orders for Labour

                    'Node value has three parameters 
                    'TaskNo-_-nonFixedOrFixed(1 or 0)-_-labNo


                    Dim strWorkOrderNodeParameters As String = arrNodevalue(2)
                    ' The TreeID of a work order group node is split on "_" and only parts 0 and 2
                    ' are used: "12_1_7" gives task 12 and labour 7, and the middle part is
                    ' ignored. A non-numeric part makes the Integer conversion throw.
                    Dim arrWorkOrderParameters() As String = strWorkOrderNodeParameters.Split("_")
                    Dim iTaskNo As Integer = arrWorkOrderParameters(0)
                    Dim iLabNo As Integer = arrWorkOrderParameters(2)

                    Dim alWorkOrders As List(Of WorkOrder) = Nothing
                    alWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(iTaskNo, iLabNo)

                    ' Work order and requisition nodes are given no group or item image.
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrder, _
                                                              alWorkOrders, "", "", objParentNode, _
                                                              strSearchNodeTreeID.ToString.Trim)

                Case 1005
                    'Requisitions for Equipments 

                    Dim strRequisitionNodeParameters As String = arrNodevalue(2)
                    ' Same layout as the work order node: part 0 is the task number, part 2 is the
                    ' material number passed to the requisition lookup, and part 1 is ignored.
                    Dim arrRequisitionParameters() As String = strRequisitionNodeParameters.Split("_")
                    Dim iTaskNo As Integer = arrRequisitionParameters(0)
                    Dim iMaterialNo As Integer = arrRequisitionParameters(2)

                    Dim alRequisitions As List(Of Requisition) = Nothing
                    alRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(iTaskNo, iMaterialNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Requisition, _
                                                             alRequisitions, "", "", objParentNode, _
                                                             strSearchNodeTreeID.ToString.Trim)

            End Select

        End If   'objParentNode is nothing 

    End Sub ' # End of Populate tree view 


    ''' <summary>
    ''' Event handler to handle the UCHighriseEngineeringTreeview_TreeNode_Expand Event
    ''' </summary>
    ''' <param name="objParentNode"></param>
    ''' <param name="intParentNodeNo"></param>
    ''' <remarks></remarks>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            'When node is expanded, you don't want to search the tree node in the treeview, after the populate treeview, but you want to know the
            'exact path to focus on it.

            'Hold the node's value in a hidden field variable first 
            hdnNodeValuePath.Value = objParentNode.ValuePath


            'ddlProjectList.SelectedItem.text - is the name of the project from Projectlist and its 
            'ddlProjectList.selected.valu gives you the corresponding Project number to that project name 

            Dim intProject As Integer = 0

            ' SelectedItem is Nothing when the list was never bound, and the placeholder leaves
            ' intProject at 0.
            If (Not ddlProjectList.SelectedItem Is Nothing) Then
                If (ddlProjectList.SelectedItem.Value <> 0) Then
                    intProject = Convert.ToInt32(ddlProjectList.SelectedItem.Value)
                End If
            End If


            ' 1. call the populate tree view routine 
            ' 2. Pass the selected project number. 
            ' 3. Check the session variable for treeview load (In this case flat search etc.)

            PopulateTreeview(intProject, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)

        Catch ex As Exception
            Dim sbdAdditionalInfo As New StringBuilder
            sbdAdditionalInfo.Append("User=" & Session("username"))
            sbdAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbdAdditionalInfo.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Event handler to handle UCHighriseEngineeringTreeview.NodeSelected event 
    ''' </summary>
    ''' <param name="objSelectedNode">The select node. This event will be raised when the node is clicked on. Once the node is clicked for the first time, the selected node is set and focus on to the node </param> 
    ''' <remarks>The level of task selection is always the child of taskgroup 
    ''' 1. When this event is raised, the taskdetails table is populated with all the budget items from the corresponding selected taskgroup 
    ''' 2. When you click on the second level tasks for the same taskgroup, the details table will show values from the second level tasks </remarks>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected

        Try

            Dim arrNodeInfo() As String
            Dim objBl As New CategoryBudgetBL
            Dim dt As New DataTable
            Dim taskInfo As String = ""

            If Not (objSelectedNode Is Nothing) Then
                arrNodeInfo = objSelectedNode.Value.Split(";")

                ' The node id goes into the hidden field as a number. A non-numeric id throws and
                ' is reported through ExceptionHandler.
                hdTaskNo.Value = Convert.ToInt32(arrNodeInfo(1))
                hdTreeId.Value = arrNodeInfo(2).ToString
                hdTaskName.Value = objSelectedNode.Text.Trim
                lblTaskDetails.Text = objSelectedNode.Text
            End If

        Catch ex As Exception
            Dim sbdAdditionalInfo As New StringBuilder
            sbdAdditionalInfo.Append("User=" & Session("username"))
            sbdAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbdAdditionalInfo.ToString())
        End Try
    End Sub

    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrMessage.Visible = True
            ' The user sees the message returned by the error service, not the raw exception.
            lblErrMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)

        Catch exc As Exception
            ' Runs only if showing the first error itself fails. The second exception's text is
            ' written straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString)
        End Try
    End Sub
End Class
