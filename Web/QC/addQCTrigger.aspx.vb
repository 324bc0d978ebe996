' Lets a user pick a project, a QC trigger type (Task, Labour or Manual) and QC settings, lists
' the matching rows in one of three paged grids, and saves the checked rows through QcTriggerBL.
' Task and Labour rows become QC trigger records, and Manual rows become manual quality check
' records. Most selections reach the server through hidden fields, with hdQcType choosing which
' grid, data call and save routine are used. Validation and success messages are gathered as
' JavaScript in strRegisterClientScript and sent to the browser once, at PreRenderComplete. The
' shared web methods return lookup tables as JSON strings.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.Configuration
Imports System.Data.Sql
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports System.Linq
Imports System.Math
Imports System.Reflection
Imports System.Text
Imports BusinessLogicLayer
Imports Newtonsoft
Imports System.Web.Script.Serialization

Public Class QC_addQCTrigger
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblSuccessMsg As HtmlGenericControl
    Protected WithEvents lblErrorMsg As HtmlGenericControl
    Protected WithEvents ddlProject As DropDownList
    Protected WithEvents RequiredFieldValidator1 As RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator2 As RequiredFieldValidator
    Protected WithEvents ddlQcTriggerType As DropDownList
    Protected WithEvents ddlAlltask As DropDownList
    Protected WithEvents ddlManualTaskCategory As DropDownList
    Protected WithEvents ddlManualLabourTask As DropDownList
    Protected WithEvents ddlQcList As DropDownList
    Protected WithEvents RequiredFieldValidator4 As RequiredFieldValidator
    Protected WithEvents ddlSpotList As DropDownList
    Protected WithEvents RequiredFieldValidator6 As RequiredFieldValidator
    Protected WithEvents txtQCDate As TextBox
    Protected WithEvents RegularExpressionValidator4 As RegularExpressionValidator
    Protected WithEvents ddlcheckedby As DropDownList
    Protected WithEvents RequiredFieldValidator7 As RequiredFieldValidator
    Protected WithEvents ddlApprovedby As DropDownList
    Protected WithEvents RequiredFieldValidator8 As RequiredFieldValidator
    Protected WithEvents lblWBSFilterInfo As Label
    Protected WithEvents imgbtnWBSFilter As ImageButton
    Protected WithEvents WbsTreePopUpQC1 As UserControls_WbsTreePopUpQC
    Protected WithEvents upWBS As UpdatePanel
    Protected WithEvents ddlTaskCategory As DropDownList
    Protected WithEvents ddlTask As DropDownList
    Protected WithEvents ddlLabourCategory As DropDownList
    Protected WithEvents RequiredFieldValidator11 As RequiredFieldValidator
    Protected WithEvents LabourList As HtmlSelect
    Protected WithEvents txtDueDays As TextBox
    Protected WithEvents txttreeid As TextBox
    Protected WithEvents RequiredFieldValidator9 As RequiredFieldValidator
    Protected WithEvents CompareValidator1 As CompareValidator
    Protected WithEvents txtExpiryDays As TextBox
    Protected WithEvents RequiredFieldValidator10 As RequiredFieldValidator
    Protected WithEvents CompareValidator2 As CompareValidator
    Protected WithEvents txtRemark As TextBox
    Protected WithEvents imgbtnAdd As Button
    Protected WithEvents btnSaveTask As Button
    Protected WithEvents GridViewPager As Pager
    Protected WithEvents gvQcTaskData As GridView
    Protected WithEvents ForTask As HtmlGenericControl
    Protected WithEvents gvQcLabourData As GridView
    Protected WithEvents ForLabour As HtmlGenericControl
    Protected WithEvents gvManualLabourData As GridView
    Protected WithEvents ForManual As HtmlGenericControl
    Protected WithEvents divGrid As HtmlGenericControl
    Protected WithEvents upQCSection As UpdatePanel
    Protected WithEvents hdQcType As HiddenField
    Protected WithEvents hdProjectId As HiddenField
    Protected WithEvents hdnWBSFilterInfo As HiddenField
    Protected WithEvents hdTreeId As HiddenField
    Protected WithEvents hd_TreeName As HiddenField
    Protected WithEvents hdLibNo As HiddenField
    Protected WithEvents hdnSearchList As HiddenField
    Protected WithEvents hdQcTriggerType As HiddenField
    Protected WithEvents hdQcList As HiddenField
    Protected WithEvents hdSpotList As HiddenField
    Protected WithEvents hdCheckedBy As HiddenField
    Protected WithEvents hdApprovedBy As HiddenField
    Protected WithEvents hdTask As HiddenField
    Protected WithEvents hdTaCategory As HiddenField
    Protected WithEvents hdLabourCategory As HiddenField
    Protected WithEvents hd_Labour As HiddenField
    Protected WithEvents hd_QcListName As HiddenField
    Protected WithEvents hd_SpotListName As HiddenField
    Protected WithEvents hd_CheckedByName As HiddenField
    Protected WithEvents hd_ApprovedByName As HiddenField

    ''' <summary>
    ''' Collects the client-side MsgBox calls queued during this request. Page_PreRenderComplete
    ''' sends it to the browser as one startup script. Because a new page instance serves each
    ''' request, it starts empty every time.
    ''' </summary>
    Dim strRegisterClientScript As String = ""

    ''' <summary>
    ''' Gives typed access to the request's profile by casting the context's profile to
    ''' DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Gives typed access to the application object by casting it to the site's global_asax class.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Handles the pager's request for data. It first takes the grid for the current QC type out of
    ''' edit mode, so that a row being edited on one page does not stay in edit state on the next
    ''' page, and then reloads the rows for the pager's current page.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager.BindDataContainer
        'Resetting edit mode
        If hdQcType.Value = "Task" Then
            gvQcTaskData.EditIndex = -1
        ElseIf hdQcType.Value = "Labour" Then
            gvQcLabourData.EditIndex = -1
        ElseIf hdQcType.Value = "Manual" Then
            gvManualLabourData.EditIndex = -1
        End If
        BindGridview()
    End Sub

    ''' <summary>
    ''' Reloads the grid and rebuilds the pager links while keeping the current page, unlike
    ''' InitialGridBind, which returns to the first page.
    ''' </summary>
    Private Sub GridRowEventGridBinding()
        BindGridview()
        GridViewPager.PopulatePager(GridViewPager.PagerCurrentPage)
    End Sub

    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The base page's load logic runs before this page's own setup.
        MyBase.Page_Load(sender, e)
        Try
            ' The grid sections stay hidden and the lookup lists are filled only on the first
            ' request. After that, view state keeps the dropdown items and the current selections,
            ' so rebinding on each postback would discard what the user chose.
            If Me.IsPostBack = False Then
                divGrid.Visible = False
                ForLabour.Visible = False
                ForTask.Visible = False
                ForManual.Visible = False
                GridViewPager.PopulatePager(GridViewPager.PagerHide)
                ' Assigning the Date to the Text property converts it to a string in the current
                ' culture's date format.
                txtQCDate.Text = Now.Date
                Dim ctxQcTrigger As New QcTriggerBL
                Dim dtQCList As New DataTable
                dtQCList = ctxQcTrigger.GetAllQcList(SessionManager.GUID)

                ddlQcList.DataSource = dtQCList
                ddlQcList.DataTextField = "QCL_Name"
                ddlQcList.DataValueField = "QCList_Id"
                ddlQcList.DataBind()
                ' The "Select" entry is added after binding so that it sits at the top as the
                ' default. Its value is also "Select", not an id, which is what the required
                ' validators can test against.
                ddlQcList.Items.Insert(0, "Select")
                ddlQcList.SelectedIndex = 0

                Dim dtSpotList As New DataTable
                dtSpotList = ctxQcTrigger.GetAllSpotList(SessionManager.GUID)
                ddlSpotList.DataSource = dtSpotList
                ddlSpotList.DataTextField = "Spot_Name"
                ddlSpotList.DataValueField = "SpotList_Id"
                ddlSpotList.DataBind()
                ddlSpotList.Items.Insert(0, "Select")
                ddlSpotList.SelectedIndex = 0
            End If
            ' A value of "-1" means no WBS node has been chosen. Otherwise the value holds fields
            ' separated by "|", and the label shows the second one: for example, "12|Block A"
            ' displays "Block A". A value without a "|" makes strList(1) throw, and the catch
            ' below reports that.
            If hdnWBSFilterInfo.Value <> "-1" Then
                Dim strList() As String = hdnWBSFilterInfo.Value.Split("|")
                Me.lblWBSFilterInfo.Text = strList(1).ToString().Trim
            End If
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    Protected Sub imgbtnWBSFilter_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles imgbtnWBSFilter.Click
        Dim intCount As Integer
        Try
            ' hdProjectId holds the selected project ids as text. An empty value or "0" counts as
            ' no project, so the WBS tree is not opened.
            If Me.hdProjectId.Value = String.Empty Or Me.hdProjectId.Value = "0" Then
                lblErrorMsg.InnerHtml = "Please select project"
                lblErrorMsg.Attributes.Add("style", "display:block")
                Exit Sub
            Else
                ' Counts the comma-separated entries in the project id text. For example, "5"
                ' gives 1 and "5,9,14" gives 3. Only counts above 2 show the single-project
                ' message; any lower count opens the tree.
                intCount = hdProjectId.Value.Split(",").Length
                If intCount > 2 Then
                    lblErrorMsg.Attributes.Add("style", "display:block")
                    lblErrorMsg.InnerText = "WBS is available only for single project selection"
                Else
                    lblErrorMsg.Visible = False
                    lblErrorMsg.InnerText = String.Empty
                    ' Loads the WBS tree popup for the selected project and session, and the popup
                    ' raises NodeSelected when the user picks a node.
                    WbsTreePopUpQC1.InitiateWBSTree(Me.hdProjectId.Value, SessionManager.GUID)
                End If
            End If
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    Protected Sub WBSTreePopUp_NodeSelected() Handles WbsTreePopUpQC1.NodeSelected
        Try
            ' Copies the chosen node into four places. The label and hd_TreeName hold its text for
            ' display, and hdTreeId and txttreeid hold its tree id. BindGridview reads
            ' txttreeid.Text as the WBS filter for the Task and Labour queries.
            Me.lblWBSFilterInfo.Text = WbsTreePopUpQC1.SelectedNodeText
            Me.hdTreeId.Value = WbsTreePopUpQC1.SelectedNodeTreeId
            Me.txttreeid.Text = WbsTreePopUpQC1.SelectedNodeTreeId
            Me.hd_TreeName.Value = WbsTreePopUpQC1.SelectedNodeText
        Catch ex As Exception
            ' Passes the name of the current method, taken from the stack trace, as the extra
            ' information for logging.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the exception to the shared error service and shows the message it returns in the
    ''' error label. If the error service itself fails, the handler falls back to writing a red
    ''' heading and the raw exception text straight into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMsg.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + ex1.ToString())
        End Try
    End Sub

    Protected Sub imgbtnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnAdd.Click
        Try
            ' A new search always restarts paging, so results from earlier filters and page
            ' positions are not mixed in.
            InitialGridBind()
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Sets the pager back to its initial page size and first page, loads that page of data, and
    ''' then builds the pager links around it.
    ''' </summary>
    Private Sub InitialGridBind()
        'Resetting the current page
        GridViewPager.PagerDataContainerSize = GridViewPager.PagerInitialDataContainerSize
        GridViewPager.PagerCurrentPage = GridViewPager.FirstPage
        BindGridview()
        GridViewPager.PopulatePager(GridViewPager.PagerCurrentPage)
    End Sub

    Private Sub BindGridview()
        Try
            Dim PageIndex As Integer = 0
            ' Converts the pager's page number into the page index passed to the data layer, using
            ' the pager's own offset between the two numbering schemes.
            PageIndex = GridViewPager.PagerCurrentPage - GridViewPager.DataContainerPageIndexPageNumberDifference

            Dim dsQcTaskData As New DataSet
            Dim ctxQcTrigger As New QcTriggerBL
            Dim itotalRecords As Integer = 0
            Dim dtQcTaskData As New DataTable
            ' Each QC type calls its own query with the filters it needs. Task and Labour filter
            ' by task category, task and WBS tree id, and Labour adds the labour selection. Manual
            ' instead filters by trigger type, labour, task, QC list and spot list. If hdQcType
            ' matches none of the three, dsQcTaskData stays an empty DataSet with no tables, so
            ' Tables(1) below throws and the catch reports it.
            If hdQcType.Value = "Task" Then
                dsQcTaskData = ctxQcTrigger.GetTaskForQCTrigger(hdProjectId.Value, hdTaCategory.Value, hdTask.Value, txttreeid.Text, PageIndex, GridViewPager.PagerDataContainerSize)
            ElseIf hdQcType.Value = "Labour" Then
                dsQcTaskData = ctxQcTrigger.GetLabourForQCTrigger(hdProjectId.Value, hdTaCategory.Value, hdTask.Value, txttreeid.Text, hd_Labour.Value, PageIndex, GridViewPager.PagerDataContainerSize)
            ElseIf hdQcType.Value = "Manual" Then
                dsQcTaskData = ctxQcTrigger.GetManualForQCTrigger(hdProjectId.Value, hdQcTriggerType.Value, hd_Labour.Value, hdTask.Value, hdQcList.Value, hdSpotList.Value, PageIndex, GridViewPager.PagerDataContainerSize)
            End If
            ' The pager is hidden until a page with rows has been bound.
            GridViewPager.Visible = False

            ' The query's second table carries the total number of matching records in its first
            ' cell. The pager needs that total, not just the rows on this page, to work out how
            ' many pages exist.
            If dsQcTaskData.Tables(1) IsNot Nothing AndAlso dsQcTaskData.Tables(1).Rows.Count > 0 Then
                GridViewPager.PagerRecordCount = CInt(dsQcTaskData.Tables(1).Rows(0).Item(0))
            End If
            If dsQcTaskData IsNot Nothing Then
                If dsQcTaskData.Tables(0).Rows.Count > 0 Then
                    ' Task and Labour rows come back without the QC settings, so the values chosen
                    ' on the form are written into every row before binding. These are the list,
                    ' spot list and checker and approver names from the hidden fields, the due and
                    ' expiry days, and the trigger type. This lets the grid show what each row
                    ' will be saved with.
                    If hdQcType.Value = "Task" Or hdQcType.Value = "Labour" Then

                        dtQcTaskData = dsQcTaskData.Tables(0)
                        For Each drSch As DataRow In dtQcTaskData.Rows
                            drSch("QcListName") = hd_QcListName.Value
                            drSch("SpotListname") = hd_SpotListName.Value
                            drSch("CheckedBy") = hd_CheckedByName.Value
                            drSch("ApprovedBy") = hd_ApprovedByName.Value
                            drSch("DueDays") = txtDueDays.Text
                            drSch("ExpiryDays") = txtExpiryDays.Text
                            drSch("QcTypeNo") = hdQcTriggerType.Value
                        Next
                        ' Marks the overwritten values as unchanged, so the table holds no pending
                        ' edits once it is bound.
                        dtQcTaskData.AcceptChanges()
                    End If
                    ' Only the section for the current type is shown and bound, and the other two
                    ' are hidden, so at most one grid is visible at a time.
                    If hdQcType.Value = "Task" Then
                        divGrid.Visible = True
                        ForTask.Visible = True
                        ForLabour.Visible = False
                        ForManual.Visible = False
                        gvQcTaskData.DataSource = dtQcTaskData
                        gvQcTaskData.DataBind()
                        ' Renders the header row inside a thead element rather than as an ordinary
                        ' body row.
                        gvQcTaskData.HeaderRow.TableSection = TableRowSection.TableHeader
                    ElseIf hdQcType.Value = "Labour" Then
                        divGrid.Visible = True
                        ForLabour.Visible = True
                        ForTask.Visible = False
                        ForManual.Visible = False
                        gvQcLabourData.DataSource = dtQcTaskData
                        gvQcLabourData.DataBind()
                        gvQcLabourData.HeaderRow.TableSection = TableRowSection.TableHeader
                    ElseIf hdQcType.Value = "Manual" Then
                        divGrid.Visible = True
                        ForLabour.Visible = False
                        ForTask.Visible = False
                        ForManual.Visible = True
                        ' Manual rows are bound straight from the query result, because each row
                        ' already carries its own stored settings. SaveManualData later reads
                        ' those settings back from the row's controls.
                        gvManualLabourData.DataSource = dsQcTaskData.Tables(0)
                        gvManualLabourData.DataBind()
                        gvManualLabourData.HeaderRow.TableSection = TableRowSection.TableHeader
                    End If

                    ' The page count is the total record count divided by the page size, rounded
                    ' up. For example, 45 records at 20 per page gives 2.25, which becomes 3
                    ' pages. A page size of 0 makes Decimal.Divide throw, and the catch reports
                    ' it.
                    Dim pagerrecord As Double = Decimal.Divide(GridViewPager.PagerRecordCount, GridViewPager.PagerDataContainerSize)
                    Dim pagerrecordint As Integer = CInt(Math.Ceiling(pagerrecord))
                    GridViewPager.PagerMaxPageIndex = CInt(Math.Ceiling(pagerrecord))
                    'Pager visibility
                    GridViewPager.Visible = True
                Else
                    ' When no rows match, the grid is bound to Nothing so that the previous
                    ' results are cleared. The section's visibility is left as it was, and the
                    ' pager stays hidden.
                    If hdQcType.Value = "Task" Then
                        gvQcTaskData.DataSource = Nothing
                        gvQcTaskData.DataBind()
                    ElseIf hdQcType.Value = "Labour" Then
                        gvQcLabourData.DataSource = Nothing
                        gvQcLabourData.DataBind()
                    ElseIf hdQcType.Value = "Manual" Then
                        gvManualLabourData.DataSource = Nothing
                        gvManualLabourData.DataBind()
                    End If
                End If
            End If
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    Protected Sub btnSaveTask_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveTask.Click
        Try
            ' Chooses the save routine for the QC type currently shown. Any other value saves
            ' nothing.
            If hdQcType.Value = "Task" Then
                SaveTaskData()
            ElseIf hdQcType.Value = "Labour" Then
                SaveLabourData()
            ElseIf hdQcType.Value = "Manual" Then
                SaveManualData()
            End If
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    Private Sub SaveTaskData()
        Try
            ' chkrow becomes 1 after the first successful insert, and it decides whether the
            ' success message is shown and the save button disabled.
            Dim chkrow As Integer = 0
            Dim chktask As CheckBox
            Dim dtChk As DataTable = New DataTable
            ' Rows are saved one at a time in grid order. An early exit on a later row leaves the
            ' inserts already made for earlier checked rows in place, and no success message is
            ' queued.
            For Each grrow As GridViewRow In gvQcTaskData.Rows
                chktask = DirectCast(grrow.FindControl("chkTask"), CheckBox)
                Dim ctxQcTrigger As New QcTriggerBL
                If chktask.Checked Then
                    Dim hdTaskno As HiddenField = DirectCast(grrow.FindControl("hdtaskno"), HiddenField)
                    Dim lbltasknm As Label = DirectCast(grrow.FindControl("lbltasknm"), Label)
                    Dim hd_TaskLibNo As HiddenField = DirectCast(grrow.FindControl("hdLibTaskNo"), HiddenField)
                    ' Looks for an existing trigger with the same project, trigger type, task and
                    ' QC list. If any row comes back, the user gets an error naming the task, and
                    ' saving stops at this row. The task name is JavaScript-encoded because it is
                    ' placed inside a quoted string in the startup script.
                    dtChk = ctxQcTrigger.CheckDuplicateForTrigger(hdProjectId.Value, hdQcTriggerType.Value, hdTaskno.Value, ddlQcList.SelectedValue)
                    If dtChk.Rows.Count > 0 Then
                        strRegisterClientScript = strRegisterClientScript & "MsgBox('error', 'QC List Already exist in Trigger For this Task" & HttpUtility.JavaScriptStringEncode(lbltasknm.Text) & "');"
                        Exit Sub
                    Else
                        ' The task number is compared with 0 after an implicit conversion from the
                        ' hidden field's text. A value of 0 or less stops the save with a message,
                        ' and a non-numeric value throws, which the catch reports.
                        If hdTaskno.Value > 0 Then
                            Dim QcTriggerEntity As New HighriseEntityFramework.QcTriggerEntity

                            ' A QCT_Id of 0 and a Status of 0 are sent for every new trigger. For
                            ' Task triggers the QC list and spot list come from the dropdowns,
                            ' while the due days, expiry days, checker, approver and remark come
                            ' from the shared form fields.
                            QcTriggerEntity.QCT_Id = 0
                            QcTriggerEntity.Project_Id = hdProjectId.Value
                            QcTriggerEntity.Task_No = hdTaskno.Value
                            QcTriggerEntity.QCList_Id = ddlQcList.SelectedValue
                            QcTriggerEntity.SpotList_Id = ddlSpotList.SelectedValue
                            QcTriggerEntity.QCT_Type_No = hdQcTriggerType.Value
                            ' QCT_Type_Id takes the row's library task number, while Task_No takes
                            ' the row's task number.
                            QcTriggerEntity.QCT_Type_Id = hd_TaskLibNo.Value
                            QcTriggerEntity.Due_Days = txtDueDays.Text
                            QcTriggerEntity.Expiry_in_Days = txtExpiryDays.Text
                            QcTriggerEntity.AssignTo_UCatId_Check = hdCheckedBy.Value
                            QcTriggerEntity.AssignTo_UCatId_App = hdApprovedBy.Value
                            QcTriggerEntity.Remarks = txtRemark.Text
                            ' The entry date is set as today's short date string, formatted in the
                            ' current culture.
                            QcTriggerEntity.Entry_Date = Date.Now.ToShortDateString()
                            QcTriggerEntity.Status = 0
                            ctxQcTrigger.QcTriggerInsert(QcTriggerEntity, SessionManager.GUID, Session("Username").ToString(), Session("CompName").ToString())
                            chkrow = 1
                        Else
                            strRegisterClientScript = strRegisterClientScript & "MsgBox('error', 'Please select task');"
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' Disabling the save button after a successful save stops the same rows from being
            ' posted a second time.
            If chkrow > 0 Then
                strRegisterClientScript = strRegisterClientScript & "MsgBox('success', 'Save Sucessfully');"
                btnSaveTask.Enabled = False
            End If
            ' Applied again on this postback so that the task grid's header keeps rendering inside
            ' a thead element.
            gvQcTaskData.HeaderRow.TableSection = TableRowSection.TableHeader
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Works like SaveTaskData but runs no duplicate-trigger check. It takes the QC list and spot
    ''' list from the hidden fields instead of the dropdowns, and it sets the entry date to the
    ''' current date and time.
    ''' </summary>
    Private Sub SaveLabourData()
        Try
            Dim chkrow As Integer = 0
            Dim chktask As CheckBox
            ' As with Task saves, earlier checked rows stay saved if a later row stops the loop.
            For Each grrow As GridViewRow In gvQcLabourData.Rows
                chktask = DirectCast(grrow.FindControl("chkTask"), CheckBox)
                If chktask.Checked Then
                    Dim hdTaskno As HiddenField = DirectCast(grrow.FindControl("hdtaskno"), HiddenField)
                    Dim hd_TaskLibNo As HiddenField = DirectCast(grrow.FindControl("hdLibTaskNo"), HiddenField)
                    ' A task number of 0 or less stops the loop with a message, and a non-numeric
                    ' value throws, which the catch reports.
                    If hdTaskno.Value > 0 Then
                        Dim QcTriggerEntity As New HighriseEntityFramework.QcTriggerEntity
                        Dim ctxQcTrigger As New QcTriggerBL

                        QcTriggerEntity.QCT_Id = 0
                        QcTriggerEntity.Project_Id = hdProjectId.Value
                        QcTriggerEntity.Task_No = hdTaskno.Value
                        QcTriggerEntity.QCList_Id = hdQcList.Value
                        QcTriggerEntity.SpotList_Id = hdSpotList.Value
                        QcTriggerEntity.QCT_Type_No = hdQcTriggerType.Value
                        QcTriggerEntity.QCT_Type_Id = hd_TaskLibNo.Value
                        QcTriggerEntity.Due_Days = txtDueDays.Text
                        QcTriggerEntity.Expiry_in_Days = txtExpiryDays.Text
                        QcTriggerEntity.AssignTo_UCatId_Check = hdCheckedBy.Value
                        QcTriggerEntity.AssignTo_UCatId_App = hdApprovedBy.Value
                        QcTriggerEntity.Remarks = txtRemark.Text
                        QcTriggerEntity.Entry_Date = Date.Now
                        QcTriggerEntity.Status = 0
                        ctxQcTrigger.QcTriggerInsert(QcTriggerEntity, SessionManager.GUID, Session("Username").ToString(), Session("CompName").ToString())
                        chkrow = 1
                    Else
                        strRegisterClientScript = strRegisterClientScript & "MsgBox('error', 'Please select task');"
                        Exit Sub
                    End If
                End If
            Next
            If chkrow > 0 Then
                strRegisterClientScript = strRegisterClientScript & "MsgBox('success', 'Save Sucessfully');"
                btnSaveTask.Enabled = False
            End If
            gvQcLabourData.HeaderRow.TableSection = TableRowSection.TableHeader
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Turns each checked Manual row into a quality check record. Unlike the other two save
    ''' routines, most values come from the row's own controls rather than the form.
    ''' </summary>
    Private Sub SaveManualData()
        Try
            Dim chkrow As Integer = 0
            Dim chktask As CheckBox
            For Each grrow As GridViewRow In gvManualLabourData.Rows
                chktask = DirectCast(grrow.FindControl("chkTask"), CheckBox)
                If chktask.Checked Then
                    ' These locals are read from the current row, and three of them share names
                    ' with page-level hidden fields. Inside this loop, hdCheckedBy, hdApprovedBy
                    ' and hdQcTriggerType therefore refer to the row's values, not the page's.
                    Dim hdQCT_Id As HiddenField = DirectCast(grrow.FindControl("hdQCT_Id"), HiddenField)
                    Dim hdTaskno As HiddenField = DirectCast(grrow.FindControl("hdtaskno"), HiddenField)
                    Dim lbltasknm As Label = DirectCast(grrow.FindControl("lbltasknm"), Label)
                    Dim lblSpotListName As Label = DirectCast(grrow.FindControl("lblSpotListName"), Label)
                    Dim hdRowQcType As HiddenField = DirectCast(grrow.FindControl("hdQctype"), HiddenField)
                    Dim hdQCT_Type_Id As HiddenField = DirectCast(grrow.FindControl("hdQCT_Type_Id"), HiddenField)
                    Dim hdManualQCItemId As HiddenField = DirectCast(grrow.FindControl("hdQCItem_Id"), HiddenField)
                    Dim hdManualSpotItemId As HiddenField = DirectCast(grrow.FindControl("hdSpotItem_Id"), HiddenField)
                    Dim hdCheckedBy As HiddenField = DirectCast(grrow.FindControl("hdCheckedBy"), HiddenField)
                    Dim hdApprovedBy As HiddenField = DirectCast(grrow.FindControl("hdApprovedBy"), HiddenField)
                    Dim lblDueDays As Label = DirectCast(grrow.FindControl("lblDueDays"), Label)
                    Dim lblExpiryDays As Label = DirectCast(grrow.FindControl("lblExpiryDays"), Label)
                    Dim hdQcTriggerType As HiddenField = DirectCast(grrow.FindControl("hdQCT_Type_No"), HiddenField)
                    ' Only rows whose task number converts to a value above 0 are saved. A value
                    ' of 0 or less stops the loop with a message.
                    If hdTaskno.Value > 0 Then
                        Dim objManualQualityCheck As New HighriseEntityFramework.ManualQualityCheck
                        Dim ctxQcTrigger As New QcTriggerBL
                        objManualQualityCheck.QC_Id = 0
                        ' Links the quality check to the trigger shown in this row, while QC_Id 0
                        ' marks the check itself as new.
                        objManualQualityCheck.QCT_Id = hdQCT_Id.Value
                        ' The check date is stored as text in "yyyy/MM/dd HH:mm" form, for example
                        ' "2024/03/05 14:30".
                        objManualQualityCheck.QC_Date = Convert.ToDateTime(Date.Now).ToString("yyyy/MM/dd HH:mm")
                        ' The name joins the row's task name and spot list name with an
                        ' underscore: for example, "Plastering_Spot A" for task "Plastering" and
                        ' spot list "Spot A".
                        objManualQualityCheck.QC_Name = lbltasknm.Text & "_" & lblSpotListName.Text
                        ' The single remark box fills the description, observation and check
                        ' remark fields as well, while the approve remark starts empty.
                        objManualQualityCheck.QC_Desc = txtRemark.Text
                        objManualQualityCheck.Trigger_Type = 2 'Auto-2   Manual-1
                        objManualQualityCheck.Project_Id = hdProjectId.Value
                        objManualQualityCheck.QC_Type_No = hdQcTriggerType.Value
                        objManualQualityCheck.QC_Type_RefNo = hdTaskno.Value
                        objManualQualityCheck.QC_Type_Id = hdQCT_Type_Id.Value
                        objManualQualityCheck.Ref_Type = 0
                        ' Ref_Id repeats the row's type id, and Ref_Type is fixed at 0.
                        objManualQualityCheck.Ref_Id = hdQCT_Type_Id.Value
                        objManualQualityCheck.QCItem_Id = hdManualQCItemId.Value
                        objManualQualityCheck.SpotItem_Id = hdManualSpotItemId.Value
                        objManualQualityCheck.Description = txtRemark.Text
                        objManualQualityCheck.Observation = txtRemark.Text
                        objManualQualityCheck.AssignTo_CheckUCatId = hdCheckedBy.Value
                        objManualQualityCheck.Check_Remark = txtRemark.Text
                        objManualQualityCheck.Check_QC_Status_Id = 0
                        ' The check and approve user and host fields both come from the current
                        ' session, and both statuses start at 0.
                        objManualQualityCheck.Check_User_Name = Session("Username").ToString()
                        objManualQualityCheck.Check_Host_Name = Session("CompName").ToString()

                        objManualQualityCheck.AssignTo_AppUCatId = hdApprovedBy.Value
                        objManualQualityCheck.Approve_Remark = String.Empty
                        objManualQualityCheck.Approve_QC_Status_Id = 0
                        objManualQualityCheck.Approve_User_Name = Session("Username").ToString()
                        objManualQualityCheck.Approve_Host_Name = Session("CompName").ToString()

                        objManualQualityCheck.Party_Id = 0
                        objManualQualityCheck.PO_WO_No = 0
                        objManualQualityCheck.Debit_Amount = 0
                        ' The due and expiry values are the row's day counts converted with CInt,
                        ' so a blank or non-numeric label throws and the catch reports it.
                        objManualQualityCheck.Due_Date = CInt(lblDueDays.Text)
                        objManualQualityCheck.Expiry_Date = CInt(lblExpiryDays.Text)
                        objManualQualityCheck.Status = 0

                        ctxQcTrigger.QualityCheckInsert(objManualQualityCheck, SessionManager.GUID, Session("Username").ToString(), Session("CompName").ToString())
                        chkrow = 1
                    Else
                        strRegisterClientScript = strRegisterClientScript & "MsgBox('error', 'Please select task');"
                        Exit Sub
                    End If
                End If
            Next
            If chkrow > 0 Then
                strRegisterClientScript = strRegisterClientScript & "MsgBox('success', 'Save Sucessfully');"
            End If
            ' Here the save button is disabled after the loop even when no row was saved, unlike
            ' in the Task and Labour routines.
            btnSaveTask.Enabled = False
            gvManualLabourData.HeaderRow.TableSection = TableRowSection.TableHeader
        Catch ex As Exception
            Dim sbError As New StringBuilder()
            sbError.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbError.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Runs after every event handler, so all messages queued during this request are included. The
    ''' script is registered under the key "ajax" with script tags added, which lets it also run
    ''' after partial postbacks inside the update panels.
    ''' </summary>
    Protected Sub Page_PreRenderComplete(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRenderComplete
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", strRegisterClientScript, True)
    End Sub

#Region "WebMethod"

    ''' <summary>
    ''' WebMethod(True) turns on session state, which GetProjectList needs to read the current user
    ''' name. Each web method below builds its lookup table through QcTriggerBL and returns it as a
    ''' JSON string produced by Json.NET, which writes a DataTable as an array of objects with one
    ''' property per column. Assigning to the function name sets the return value.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function getProjectListByName()
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtProjects As New DataTable
        dtProjects = ctxQcTrigger.GetProjectList(HttpContext.Current.Session("UserName"), SessionManager.GUID)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtProjects)
        getProjectListByName = json
    End Function

    <WebMethod(True)> _
    Public Shared Function GetAllQcList()
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtQCList As New DataTable
        dtQCList = ctxQcTrigger.GetAllQcList(SessionManager.GUID)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtQCList)
        GetAllQcList = json
    End Function

    <WebMethod(True)> _
    Public Shared Function GetAllSpotList()
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtSpotList As New DataTable
        dtSpotList = ctxQcTrigger.GetAllSpotList(SessionManager.GUID)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtSpotList)
        GetAllSpotList = json
    End Function

    <WebMethod(True)> _
    Public Shared Function GetAllUsers()
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtUsers As New DataTable
        dtUsers = ctxQcTrigger.GetAllUsers()
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtUsers)
        GetAllUsers = json
    End Function

    ''' <summary>
    ''' Returns the task categories for the given project library id.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetAllTaskCategory(ByVal ProjectLibId As Integer)
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtTACat As New DataTable
        dtTACat = ctxQcTrigger.GetAllTaskCategory(ProjectLibId)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtTACat)
        GetAllTaskCategory = json
    End Function

    ''' <summary>
    ''' Returns the tasks in one category, limited to the given project library id.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetAllTaskByCategory(ByVal Category As Integer, ByVal ProjectLibId As Integer)
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtTACat As New DataTable
        dtTACat = ctxQcTrigger.GetAllTaskByCategory(Category, ProjectLibId)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtTACat)
        GetAllTaskByCategory = json
    End Function

    ''' <summary>
    ''' Returns the labour categories for a project. Unlike the task lookups, it uses a project id
    ''' rather than a project library id.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetAllLabourCategory(ByVal ProjectId As Integer)
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtTACat As New DataTable
        dtTACat = ctxQcTrigger.GetAllLabourCategory(ProjectId)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtTACat)
        GetAllLabourCategory = json
    End Function

    ''' <summary>
    ''' Returns the labour entries in one labour category for the given project.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetAllLabourByLabourCategory(ByVal Category As Integer, ByVal ProjectId As Integer)
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtTACat As New DataTable
        dtTACat = ctxQcTrigger.GetAllLabourByLabourCategory(Category, ProjectId)
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtTACat)
        GetAllLabourByLabourCategory = json
    End Function

    ''' <summary>
    ''' Returns the full task table, without any project or category filter.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetAllTask()
        Dim ctxQcTrigger As New QcTriggerBL
        Dim dtTACat As New DataTable
        dtTACat = ctxQcTrigger.GetAllTask()
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(dtTACat)
        GetAllTask = json
    End Function

#End Region

End Class
