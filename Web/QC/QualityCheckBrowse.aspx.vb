#Region "imports"
Imports System.Threading
Imports System.Configuration.ConfigurationManager
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports Newtonsoft

#End Region

#Region "classdecleration"
Partial Class QC_QualityCheckBrowse
    Inherits PageBase

    Private strRegisterClientScript As String = ""

    ''' <summary>
    ''' Runs when the pager asks for a new page of data. Setting EditIndex to -1 takes any row out
    ''' of edit mode before the rebind, so the new page never opens with a row in edit mode left
    ''' over from the old page. It then rebinds using whatever page the pager already holds.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager.BindDataContainer
        gvQcBrowse.EditIndex = -1

        BindGridview()
    End Sub


    ''' <summary>
    ''' Rebinds the grid and then redraws the pager on its current page. Unlike InitialGridBind, it
    ''' keeps the current page and page size instead of resetting them.
    ''' </summary>
    Private Sub GridRowEventGridBinding()
        BindGridview()
        GridViewPager.PopulatePager(GridViewPager.PagerCurrentPage)
    End Sub
#End Region


    ''' <summary>
    ''' ScriptManager.GetCurrent returns the page's own script manager. Registering the export
    ''' button with it as a postback control makes that button do a full postback rather than a
    ''' partial one. The Excel file written into the response needs a full postback to reach the
    ''' browser.
    ''' </summary>
    Protected Overloads Overrides Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        Dim manager As ScriptManager = New ScriptManager()
        manager = ScriptManager.GetCurrent(Me.Page)
        manager.RegisterPostBackControl(imgbtnExportToExcel)
        MyBase.Page_Load(sender, e)
        Try
            If Not IsPostBack Then
                ' On first load, the date range defaults to the last 31 days up to today. The
                ' dates are kept as dd/MM/yyyy text, and BindGridview and ExportToExcel read them
                ' back with Convert.ToDateTime under the current culture, so that culture must
                ' accept this day-first format.
                txtFromDate.Text = Format(DateTime.Now.AddDays(-31), "dd/MM/yyyy")
                txtToDate.Text = Format(DateTime.Now, "dd/MM/yyyy")

                ' Both the grid area and the pager stay hidden until the user first presses
                ' refresh.
                divGrid.Visible = False
                GridViewPager.PopulatePager(GridViewPager.PagerHide)
            End If
            ' These hidden fields are reset on every request, postbacks included, so they always
            ' carry the completion document type and the session GUID.
            hdDocTypeID.Value = CStr(Constants.DocTypeID.QCCompletion)
            hdGUID.Value = SessionManager.GUID
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))

            Call ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#Region " Private Member Functions "

#Region "Export to Excel "

    ''' <summary>
    ''' Refresh starts a new search. It goes through InitialGridBind so the results begin at the
    ''' first page with the initial page size.
    ''' </summary>
    Protected Sub imgbtnRefresh_Click(sender As Object, e As EventArgs) Handles imgbtnRefresh.Click
        Try
            Call InitialGridBind()
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))

            Call ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub


#End Region

#Region "Grid Binding Of Dossiar"

    ''' <summary>
    ''' The page size and page are reset first. BindGridview runs before PopulatePager, so
    ''' PagerRecordCount and PagerMaxPageIndex are already set for the new result when the pager is
    ''' built.
    ''' </summary>
    Private Sub InitialGridBind()


        GridViewPager.PagerDataContainerSize = GridViewPager.PagerInitialDataContainerSize
        GridViewPager.PagerCurrentPage = GridViewPager.FirstPage
        BindGridview()
        GridViewPager.PopulatePager(GridViewPager.PagerCurrentPage)

    End Sub
    ''' <summary>
    ''' Fetches one page of results from GetQCBrowse and binds it to the grid. The filters come from
    ''' the hidden fields, the QC status list and the two date boxes. Tables(0) holds the rows for
    ''' the page and the first cell of Tables(1) holds the total record count. Any failure,
    ''' including unparsable date text, goes to ExceptionHandler.
    ''' </summary>
    Private Sub BindGridview()
        Try
            Dim pageNumber As Integer
            Dim dsTaskRecord As DataSet
            Dim objBLL As BusinessLogicLayer.QualityCheckBrowseBL
            Dim intProjectId As Integer
            Dim intTaskCategory As Integer
            Dim intLabTaskLib As Integer
            Dim intQCList As Integer
            Dim intSpotList As Integer
            Dim strQCStatus As String
            ' Converts the pager's page into the page number the business layer expects, by
            ' subtracting the pager's fixed page-index difference.
            pageNumber = GridViewPager.PagerCurrentPage - GridViewPager.DataContainerPageIndexPageNumberDifference
            dsTaskRecord = New DataSet()
            objBLL = New BusinessLogicLayer.QualityCheckBrowseBL()
            Dim pagesize As Integer = 0
            Dim dt As New DataTable()
            ' Turns the status dropdown into a comma-separated list of codes. Checking rework adds
            ' code 3 to the lists for selections 1 to 3. For example, selection 2 gives "1,3,5"
            ' with rework checked and "1,5" without. Any other selection gives "" with rework and
            ' "3" without. ExportToExcel repeats this mapping, so both places must be changed
            ' together.
            If ChkRework.Checked Then
                If ddlQcStatus.SelectedValue = 0 Then
                    strQCStatus = "0"
                ElseIf ddlQcStatus.SelectedValue = 1 Then
                    strQCStatus = "0,3,4"
                ElseIf ddlQcStatus.SelectedValue = 2 Then
                    strQCStatus = "1,3,5"
                ElseIf ddlQcStatus.SelectedValue = 3 Then
                    strQCStatus = "2,3,6"

                Else
                    strQCStatus = ""
                End If
            Else
                If ddlQcStatus.SelectedValue = 0 Then
                    strQCStatus = "0"
                ElseIf ddlQcStatus.SelectedValue = 1 Then
                    strQCStatus = "0,4"
                ElseIf ddlQcStatus.SelectedValue = 2 Then
                    strQCStatus = "1,5"
                ElseIf ddlQcStatus.SelectedValue = 3 Then
                    strQCStatus = "2,6"
                Else
                    strQCStatus = "3"
                End If

            End If

            dsTaskRecord = objBLL.GetQCBrowse( _
            hdProjectId.Value, hdQcTriggerType.Value, hdLibLabourTask.Value, hdQcList.Value, hdSpotList.Value, hdTaskStatus.Value, strQCStatus, Convert.ToDateTime(txtFromDate.Text), Convert.ToDateTime(txtToDate.Text), pageNumber, GridViewPager.PagerDataContainerSize())

            ' The pager is hidden by default and shown again only when the current page has rows.
            GridViewPager.Visible = False
            If dsTaskRecord.Tables(1) IsNot Nothing AndAlso dsTaskRecord.Tables(1).Rows.Count > 0 Then
                ' The total count is read from the first cell of the first row of Tables(1). It
                ' drives both the count label and the page calculation below.
                GridViewPager.PagerRecordCount = CInt(dsTaskRecord.Tables(1).Rows(0).Item(0))
                lblRecordCount.Text = "Total Record : " & GridViewPager.PagerRecordCount.ToString()
            End If
            If dsTaskRecord IsNot Nothing Then
                ' When DataSource is a DataSet and no DataMember is set, the GridView binds to the
                ' first table, which is the same Tables(0) held in dt.
                dt = dsTaskRecord.Tables(0)
                If dsTaskRecord.Tables(0).Rows.Count > 0 Then
                    divGrid.Visible = True

                    gvQcBrowse.DataSource = dsTaskRecord
                    gvQcBrowse.DataBind()

                    ' Decimal.Divide keeps the fraction so that Ceiling can round a partial page
                    ' up. For example, 45 records at 20 per page gives 2.25, which becomes 3
                    ' pages.
                    Dim dbl As Double = Convert.ToDouble(Decimal.Divide(GridViewPager.PagerRecordCount, GridViewPager.PagerDataContainerSize))
                    Dim pagecount As Integer = Math.Ceiling(dbl)
                    GridViewPager.PagerMaxPageIndex = CType(Math.Ceiling(dbl), Integer)

                    GridViewPager.Visible = True
                Else
                    ' With no rows, the grid is cleared but divGrid keeps its earlier visibility,
                    ' so on a postback the last state set stays in force.
                    gvQcBrowse.DataSource = Nothing
                    gvQcBrowse.DataBind()
                End If
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            Call ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
#End Region

#End Region

#Region "  Exception Handling  "

    ''' <summary>
    ''' Accepts an optional context string. The catch block writes a red "Error in Application"
    ''' heading and the caught exception's text directly into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try

        Catch ex1 As Exception
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex1.ToString())
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Response.End inside ExportToExcel stops the request by raising a ThreadAbortException once
    ''' the file has been written. That exception is caught and ignored so a finished download is
    ''' not reported as an error. Every other exception goes to ExceptionHandler.
    ''' </summary>
    Protected Sub imgbtnExportToExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnExportToExcel.Click
        Try
            ExportToExcel()

        Catch s As ThreadAbortException

        Catch excep As Exception

            ExceptionHandler(excep, New StackTrace().GetFrame(0).GetMethod().Name)
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            Call ExceptionHandler(excep, strAdditionalInfo.ToString)
        End Try

    End Sub


#Region "Export to Excel"

    ''' <summary>
    ''' Builds a spreadsheet of every matching row, not just one page. The rows are written as
    ''' tab-separated text under an .xls file name with an Excel content type, so Excel opens the
    ''' file as a sheet. If the export table is empty, nothing is written and the page renders as
    ''' usual.
    ''' </summary>
    Private Sub ExportToExcel()
        Dim objbll As New BusinessLogicLayer.QualityCheckBrowseBL
        Dim dt As DataTable
        Dim pageNumber As Integer = 0
        Dim ds As New DataSet()
        Dim strQCStatus As String

        If ChkRework.Checked Then
            If ddlQcStatus.SelectedValue = 0 Then
                strQCStatus = "0"
            ElseIf ddlQcStatus.SelectedValue = 1 Then
                strQCStatus = "0,3,4"
            ElseIf ddlQcStatus.SelectedValue = 2 Then
                strQCStatus = "1,3,5"
            ElseIf ddlQcStatus.SelectedValue = 3 Then
                strQCStatus = "2,3,6"

            Else
                strQCStatus = ""
            End If
        Else
            If ddlQcStatus.SelectedValue = 0 Then
                strQCStatus = "0"
            ElseIf ddlQcStatus.SelectedValue = 1 Then
                strQCStatus = "0,4"
            ElseIf ddlQcStatus.SelectedValue = 2 Then
                strQCStatus = "1,5"
            ElseIf ddlQcStatus.SelectedValue = 3 Then
                strQCStatus = "2,6"
            Else
                strQCStatus = "3"
            End If

        End If

        ' Page 0 and size 0 are passed here instead of a real page. The rows used come from
        ' Tables(2), not from the paged Tables(0).
        ds = objbll.GetQCBrowse(hdProjectId.Value, hdQcTriggerType.Value, hdLibLabourTask.Value, hdQcList.Value, hdSpotList.Value, hdTaskStatus.Value, strQCStatus, Convert.ToDateTime(txtFromDate.Text), Convert.ToDateTime(txtToDate.Text), 0, 0)
        If ds.Tables(2).Rows.Count > 0 Then
            dt = ds.Tables(2)
            ' Each rename looks up its column by name. The lookup returns Nothing for a missing
            ' name, so the export fails with an exception if the stored procedure ever leaves out
            ' any of these columns.
            dt.Columns("ROW_NUM").ColumnName = "Sr No."
            dt.Columns("Lib_labTaskName").ColumnName = "Labour/Lib.Task"
            dt.Columns("QC_Name").ColumnName = "Quality Check"
            dt.Columns("SpotItem").ColumnName = "Spot"
            dt.Columns("TaskNm").ColumnName = "Task"
            dt.Columns("User_Name").ColumnName = "Username"
            dt.Columns("QC_Date").ColumnName = "Date"
            dt.Columns("Check_Remark").ColumnName = "Remark"
            dt.Columns("CheckStatus").ColumnName = "CStatus"
            dt.Columns("Check_User_Name").ColumnName = "CUsername"
            ' The new name keeps its trailing space, and that space appears in the exported
            ' header.
            dt.Columns("Check_Status_Date").ColumnName = "CDate "
            dt.Columns("Approve_Remark").ColumnName = "ARemark"
            dt.Columns("ApproveStatus").ColumnName = "AStatus"
            dt.Columns("Approve_User_Name").ColumnName = "AUsername"
            dt.Columns("Approve_Status_Date").ColumnName = "ADate"
            dt.AcceptChanges()
            ' ClearContent discards the page markup already buffered, so the download holds only
            ' the exported table.
            Response.ClearContent()
            Response.AddHeader("content-disposition", "attachment; filename=QualityCheckBrowse.xls")
            Response.ContentType = "application/ms-excel"
            Dim str As String = ""

            ' The separator is empty before the first name and a tab after it. Tabs therefore go
            ' between the headings, with none leading the line.
            For Each dc As DataColumn In dt.Columns
                Response.Write(str + dc.ColumnName)
                str = vbTab
            Next
            Response.Write(vbLf)
            Dim i As Integer
            For Each dr As DataRow In dt.Rows
                str = ""
                For i = 0 To dt.Columns.Count - 1
                    ' Tabs, carriage returns and line feeds inside a value become spaces, so no
                    ' value can split a cell or start a new row. For example, a remark containing
                    ' "ok" + tab + "done" is written as "ok done".
                    Response.Write(str + dr(i).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                    str = vbTab
                Next
                Response.Write(vbLf)
            Next
            ' Sends the buffered file and ends the request. The resulting ThreadAbortException is
            ' caught in imgbtnExportToExcel_Click.
            Response.End()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Adds a grouping header row above the grid's own header. Six cells span two rows, then
    ''' "Checked By" and "Approved By" each span four columns, then "Doc" spans two rows. That
    ''' covers 6 + 4 + 4 + 1 = 15 columns. RowCreated hides original header cells 0 to 5 and 14, so
    ''' the two-row cells take their place. The eight cells left visible, 6 to 13, sit under the two
    ''' four-column groups.
    ''' </summary>
    Protected Sub gvQcBrowse_DataBound(ByVal sender As Object, ByVal e As EventArgs) Handles gvQcBrowse.DataBound
        Dim oGridViewRow As GridViewRow = New GridViewRow(0, 0, DataControlRowType.Header, DataControlRowState.Normal)
        Dim oTableHeaderCell As TableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.Text = "Labour/Lib.Task"
        oTableHeaderCell.ColumnSpan = 1

        oTableHeaderCell.RowSpan = 2
        oGridViewRow.Controls.Add(oTableHeaderCell)


        oTableHeaderCell = New TableHeaderCell()

        oTableHeaderCell.RowSpan = 2
        oTableHeaderCell.Text = "Quality Check"
        oGridViewRow.Controls.Add(oTableHeaderCell)
        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.RowSpan = 2
        oTableHeaderCell.Text = "Spot"
        oGridViewRow.Controls.Add(oTableHeaderCell)
        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.RowSpan = 2

        oTableHeaderCell.Text = "Task"
        oGridViewRow.Controls.Add(oTableHeaderCell)
        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.RowSpan = 2

        oTableHeaderCell.Text = "UserName"
        oGridViewRow.Controls.Add(oTableHeaderCell)
        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.RowSpan = 2
        oTableHeaderCell.Text = "QCT Date"
        oGridViewRow.Controls.Add(oTableHeaderCell)
        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.ColumnSpan = 4
        oTableHeaderCell.Text = "Checked By"
        oGridViewRow.Controls.Add(oTableHeaderCell)

        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.ColumnSpan = 4
        oTableHeaderCell.Text = "Approved By"

        oGridViewRow.Controls.Add(oTableHeaderCell)

        oTableHeaderCell = New TableHeaderCell()
        oTableHeaderCell.RowSpan = 2
        oTableHeaderCell.Text = "Doc"
        oGridViewRow.Controls.Add(oTableHeaderCell)
        ' HeaderRow is Nothing when no header row was created, as happens after binding Nothing.
        ' In that case the extra row is skipped. Otherwise it is inserted at index 0 of the
        ' header's parent table, so it renders above the original header.
        If gvQcBrowse.HeaderRow IsNot Nothing Then
            gvQcBrowse.HeaderRow.Parent.Controls.AddAt(0, oGridViewRow)
        End If


    End Sub


    ''' <summary>
    ''' A page method with session access enabled. The project list for the session user and GUID is
    ''' serialized by Json.NET into a JSON array of row objects. It is returned as a string, so the
    ''' client receives JSON text that it still has to parse.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function getProjectListByName() As Object
        Dim objBALQcTrigger As New BusinessLogicLayer.QcTriggerBL
        Dim dtProject As New DataTable
        Dim strJSon As String
        Dim objJSon As Object
        dtProject = objBALQcTrigger.GetProjectList(CStr(HttpContext.Current.Session("UserName")), SessionManager.GUID())
        strJSon = Newtonsoft.Json.JsonConvert.SerializeObject(dtProject)
        objJSon = strJSon
        Return objJSon

    End Function


    ''' <summary>
    ''' Returns the QC list for a project as a JSON string, in the same form as
    ''' getProjectListByName.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQCBrowse_QcList(ProjectId As Integer) As Object


        Dim objQualityCheckBrowseBL As New BusinessLogicLayer.QualityCheckBrowseBL
        Dim dtQcList As New DataTable
        Dim strJSon As String
        Dim objJSon As Object
        dtQcList = objQualityCheckBrowseBL.GetQCBrowse_QcList(ProjectId)
        strJSon = Newtonsoft.Json.JsonConvert.SerializeObject(dtQcList)
        objJSon = strJSon
        Return objJSon

    End Function


    ''' <summary>
    ''' Returns the spot list for a project as a JSON string.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQCBrowse_SpotList(ProjectId As Integer) As Object


        Dim objQualityCheckBrowseBL As New BusinessLogicLayer.QualityCheckBrowseBL
        Dim dtSpotList As New DataTable
        Dim strJSon As String
        Dim objJSon As Object
        dtSpotList = objQualityCheckBrowseBL.GetQCBrowse_SpotList(ProjectId)
        strJSon = Newtonsoft.Json.JsonConvert.SerializeObject(dtSpotList)
        objJSon = strJSon
        Return objJSon

    End Function

    ''' <summary>
    ''' Returns the task categories for a project, trigger type and type, serialized to a JSON
    ''' string.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQcBrowse_TaskCategory(ProjectId As Integer, TriggerType As Integer, Type As Integer) As Object


        Dim objQualityCheckBrowseBL As New BusinessLogicLayer.QualityCheckBrowseBL
        Dim dtTaskCategory As New DataTable
        Dim strJSon As String
        Dim objJSon As Object
        dtTaskCategory = objQualityCheckBrowseBL.GetQcBrowse_TaskCategory(ProjectId, TriggerType, Type)
        strJSon = Newtonsoft.Json.JsonConvert.SerializeObject(dtTaskCategory)
        objJSon = strJSon
        Return objJSon

    End Function


    ''' <summary>
    ''' Returns the tasks for one category, type and project as a JSON string.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQcBrowse_TaskLibByCategory(Category As Integer, Type As Integer, ProjectId As Integer) As Object


        Dim objQualityCheckBrowseBL As New BusinessLogicLayer.QualityCheckBrowseBL
        Dim dtTaskCategory As New DataTable
        Dim strJSon As String
        Dim objJSon As Object
        dtTaskCategory = objQualityCheckBrowseBL.GetQcBrowse_TaskLibByCategory(Category, Type, ProjectId)
        strJSon = Newtonsoft.Json.JsonConvert.SerializeObject(dtTaskCategory)
        objJSon = strJSon
        Return objJSon

    End Function

    ''' <summary>
    ''' Hides header cells 0 to 5 and 14. The two-row cells added in gvQcBrowse_DataBound stand over
    ''' exactly these columns, while cells 6 to 13 stay visible beneath the two four-column groups.
    ''' </summary>
    Protected Sub gvQcBrowse_RowCreated(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvQcBrowse.RowCreated
        If e.Row.RowType = DataControlRowType.Header Then
            e.Row.Cells(0).Visible = False
            e.Row.Cells(1).Visible = False
            e.Row.Cells(2).Visible = False
            e.Row.Cells(3).Visible = False
            e.Row.Cells(4).Visible = False
            e.Row.Cells(5).Visible = False
            e.Row.Cells(14).Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Builds a relative link to the report viewer. This method runs without session access. When
    ''' the IsExeceedReportLimit setting exists and is true, no value is assigned, so the method
    ''' returns Nothing. If the setting is absent, Convert.ToBoolean of Nothing gives False, so the
    ''' link is built.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function PrintBill(ByVal ProjectId As String, _
                                     ByVal TaskStatus As String, _
                                     ByVal QCT_Type_No As String, ByVal QCT_Type_Id As String, _
                                     ByVal QCList_Id As String, ByVal SpotList_Id As String, _
                                     ByVal FromDate As String, ByVal ToDate As String _
                                     ) As String
        Dim objURLMessage As New URLMessage
        Dim strFileName As String = "QCReport"
        Dim strIsExceedReportLimit As String
        'Gettting the value from the AppSettings
        If AppSettings("IsExeceedReportLimit") IsNot Nothing And Convert.ToBoolean(AppSettings("IsExeceedReportLimit")) Then
        Else
            PrintBill = "../ReportViewer.aspx?FileName=QC&ProjNo=" & ProjectId
            ' Every parameter is joined into the query as given, along with the fixed file name.
            ' For example, ProjectId 12 and TaskStatus 1 give
            ' "../ReportViewer.aspx?ProjectId=12&FileName=QCReport&TaskStatus=1&QCT_Type_No=...",
            ' followed by the remaining parameters in order.
            PrintBill = "../ReportViewer.aspx?ProjectId=" & ProjectId & "&FileName=" & strFileName & "&TaskStatus=" & TaskStatus & "&QCT_Type_No=" & QCT_Type_No & "&QCT_Type_Id=" & QCT_Type_Id & _
                    "&QCList_Id=" & QCList_Id & "&SpotList_Id=" & SpotList_Id & "&FromDate=" & FromDate & "&ToDate=" & ToDate
        End If

    End Function

End Class
