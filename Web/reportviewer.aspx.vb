Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class ReportViewer
    Inherits System.Web.UI.Page
    '-----Object of Report Document file
    Dim objReportDocument As New ReportDocument()
#Region "Private Functions/Procedure"

    ''' <summary>
    ''' Takes a loaded report with its selection formula already set and binds it to the viewer. One
    ''' ConnectionInfo is built from the app settings and applied to every table in the report, so
    ''' all tables read from the same server and database. DisplayReport calls this as its last
    ''' step, after Load and after the formula fields and RecordSelectionFormula are set.
    ''' </summary>
    Private Sub ShowReport(ByVal rptDoc As ReportDocument)
        '------Initiate Database connection
        Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo()

        '------Assugning database connection values from web config file
        myConnectionInfo.DatabaseName = System.Configuration.ConfigurationManager.AppSettings("ReportsInitialCatalog").ToString()
        ' ToString() is called on each setting, so if a key is missing from the config,
        ' AppSettings returns Nothing and a NullReferenceException is thrown.
        myConnectionInfo.ServerName = System.Configuration.ConfigurationManager.AppSettings("ReportsDatasourceName").ToString()
        ' The setting text is converted to Boolean. Text that does not convert throws, so this
        ' line fails before the UserID and Password branch below is reached.
        myConnectionInfo.IntegratedSecurity = CType(System.Configuration.ConfigurationManager.AppSettings("ReportsIntegratedSecurity").ToString(), Boolean)
        ' The setting is trimmed and upper-cased before the comparison, so " false " also matches.
        ' When it matches, the user ID and password settings are read. For any other value, no
        ' credentials are set and the connection depends on integrated security.
        If "FALSE" = System.Configuration.ConfigurationManager.AppSettings("ReportsIntegratedSecurity").ToString().Trim.ToUpper() Then
            myConnectionInfo.UserID = System.Configuration.ConfigurationManager.AppSettings("ReportsUserID").ToString()
            myConnectionInfo.Password = System.Configuration.ConfigurationManager.AppSettings("ReportsPassword").ToString()
        End If

        '-Set infomration to cyrstal report table
        For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In rptDoc.Database.Tables
            ' Each table's existing LogOnInfo is fetched, its ConnectionInfo is replaced, and it
            ' is written back through ApplyLogOnInfo. Changing the fetched object alone would not
            ' take effect on the table.
            Dim rptTableLogonInfo As TableLogOnInfo = tbl.LogOnInfo
            rptTableLogonInfo.ConnectionInfo = myConnectionInfo
            tbl.ApplyLogOnInfo(rptTableLogonInfo)
        Next
        '-Hide unwanted controls
        Me.CrystalReportViewer1.HasCrystalLogo = False
        ' The group tree toggle button is hidden as well, so the viewer shows only the report
        ' pages and toolbar.
        Me.CrystalReportViewer1.HasToggleGroupTreeButton = False
        '---Bind the report to the viewer	
        CrystalReportViewer1.ReportSource = rptDoc
        ' DataBind is called only after ReportSource is assigned, so the viewer renders the report
        ' prepared above.
        CrystalReportViewer1.DataBind()

    End Sub

    'This routine shows the error message, which has occurred.
    'This routine is usually called in the Catch block of functions.
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")

        ' The message text is built by Services.ErrorHandlingServiceForPopup and shown in
        ' lblMessage. The optional extra text (the Load handler passes the user name) is handed
        ' through unchanged.
        Try
            Me.lblMessage.Text = Services.ErrorHandlingServiceForPopup(ex, strAdditionalInfo)
        Catch exc As Exception
            ' This runs only when building or showing the message itself throws. The second
            ' exception's full text is written straight into the response under a red heading.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Reads FileName from the query string and picks a report file through Services.ReportCall.
    ''' The file is loaded into the page's shared document, and for each report a Crystal record
    ''' selection formula is built in builder and formula fields are filled. Every path then reaches
    ''' the assignment at the end and ShowReport. If FileName is blank or unknown, nothing is
    ''' loaded, and the empty formula is still assigned before ShowReport.
    ''' </summary>
    Private Sub DisplayReport()
        ' rptDoc refers to the same object as objReportDocument, so the Unload handler closes
        ' whatever report was loaded here.
        Dim rptDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = objReportDocument
        Dim intProjectNo As Integer
        Dim intTaskNo As Integer

        '------Initiate Report Path
        Dim ReportPath As String
        '------Initiate Report Name
        Dim ReportName As String
        '------Set Record selction formula for the report
        Dim builder As New System.Text.StringBuilder()
        Dim Login_Name As String
        ' The session user name is used in the VarianceReport filter, where its single quotes are
        ' doubled.
        Login_Name = Session("username")
        Dim strQuote As String
        Dim strFromDate As String
        Dim strTodate As String
        Dim FromDate As Date
        Dim ToDate As Date
        ' strQuote holds one double-quote character. It wraps Crystal string literals, and every
        ' double quote inside a value is doubled. For example, Pattern 1.2"A becomes "1.2""A*".
        strQuote = """"
        Dim FileName As String = ""

        strFromDate = ""

        '---Code for Rate list
        Dim dictParNameValue As Dictionary(Of String, Object) = Request.QueryString.AllKeys.ToDictionary(Function(strKey) strKey, Function(strKey) CObj(Request.QueryString(strKey)), StringComparer.OrdinalIgnoreCase)
        Dim Lib_No As Integer
        strTodate = ""

        ' FileName defaults to an empty string, so when it is absent the check below skips all
        ' report selection.
        If Not Request.QueryString("FileName") Is Nothing Then
            FileName = Request.QueryString("FileName")
        End If

        If Request.QueryString("Report_ProjectID") IsNot Nothing Then
            ' The text is converted implicitly to Integer. Non-numeric text throws, and an absent
            ' parameter leaves the value at 0.
            intProjectNo = Request.QueryString("Report_ProjectID").ToString()
        End If

        If Request.QueryString("Report_Taskno") IsNot Nothing Then
            intTaskNo = Request.QueryString("Report_Taskno").ToString()
        End If
        ' Only a nonblank FileName selects a report. Leading and trailing spaces are ignored here
        ' and in the Select.
        If FileName.Trim <> "" Then

            builder = New System.Text.StringBuilder
            ' The names are matched exactly and case-sensitively. Any name not listed leaves
            ' rptDoc unloaded and builder empty.
            Select Case FileName.Trim
                Case "CategoryBudget"


                    ReportName = "CatBudget.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' For example, project 5 and task 3 give {Project.Projno}=5 and
                    ' {CatBudget.Proj_no}=5 and {CatBudget.TaskNo}=3.
                    builder.Append("{Project.Projno}=" & intProjectNo & " and {CatBudget.Proj_no}=" & intProjectNo & " and {CatBudget.TaskNo}=" & intTaskNo & "")
                Case "MaterialLibrary"

                    ' The dictionary value goes through Convert.ToInt32, so non-numeric text
                    ' throws FormatException.
                    Lib_No = Convert.ToInt32(dictParNameValue.Item("Lib_No"))
                    ReportName = "material.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' Crystal's + joins the Tree_Id literal with '*', so like matches that node
                    ' and everything below it. For example, Lib_No 2 and Tree_Id 01.03 give
                    ' {material_lib1.Lib_No}= 2 and {material_lib1.Tree_Id} like '01.03'+'*'.
                    builder.Append("{material_lib1.Lib_No}= " & Lib_No & " and {material_lib1.Tree_Id} like '" & dictParNameValue.Item("Tree_Id") & "'+'*'")
                Case "LabourLibrary"

                    Lib_No = Convert.ToInt32(dictParNameValue.Item("Lib_No"))
                    ReportName = "Labour.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' This is the same prefix match as the material library, plus Lib_child_no=0,
                    ' which keeps only rows whose child number is zero.
                    builder.Append("{labour_lib.Lib_child_no}=0 and {labour_lib.Lib_No} = " & Lib_No & " and {labour_lib.Tree_Id} like '" & dictParNameValue.Item("Tree_Id") & "'+'*'")
                Case "EquipmentLibrary"

                    Lib_No = Convert.ToInt32(dictParNameValue.Item("Lib_No"))
                    ReportName = "equipment.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' This uses the same Lib_No and Tree_Id prefix filter as the other two
                    ' libraries, on the equipment table.
                    builder.Append("{Equip_lib1.Lib_No} = " & Lib_No & " and {Equip_lib1.Tree_Id} like '" & dictParNameValue.Item("Tree_Id") & "'+'*'")
                Case "EngineeringReports"
                    Dim Selected_ReportId As Integer
                    ' ReportId picks one of eight report files below. Projectno is read for this
                    ' case, but the filter built here uses only Pattern and the dates.
                    Selected_ReportId = Convert.ToInt32(Request.QueryString("ReportId"))
                    Dim Selected_ProjectNo As Integer
                    Selected_ProjectNo = Convert.ToInt32(Request.QueryString("Projectno"))
                    Dim RdStatus As String
                    ReportName = ""
                    ' IDs 1 to 8 each map to their own report file. For any other ID, ReportName
                    ' stays empty when it is passed to ReportCall.
                    Select Case Selected_ReportId
                        Case 1
                            ReportName = "task_details.rpt"
                        Case 2
                            ReportName = "task_matreq.rpt"
                        Case 3
                            ReportName = "task_labreq.rpt"
                        Case 4
                            ReportName = "task_equipreq.rpt"
                        Case 5
                            ReportName = "taskwisetotalestimates.rpt"

                        Case 6
                            ReportName = "projectwisematerialvariance.rpt"

                        Case 7
                            ReportName = "itemrate.rpt"
                        Case 8
                            ReportName = "task_depp.rpt"
                    End Select

                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' Pattern is required; if it is absent, ToString() on Nothing throws. For
                    ' example, Pattern 2.1 gives {TASK.Tree_Id} like "2.1*", which selects task
                    ' 2.1 and all tasks under it.
                    builder.Append("{TASK.Tree_Id} like " & strQuote & Replace(Request.QueryString("Pattern").ToString().Trim, strQuote, strQuote & strQuote) & "*" & strQuote & "")
                    If Not Request.QueryString("FromDate") Is Nothing Then
                        strFromDate = Request.QueryString("FromDate").ToString()
                    End If
                    If Not Request.QueryString("ToDate") Is Nothing Then
                        strTodate = Request.QueryString("ToDate").ToString()
                    End If
                    If Not Request.QueryString("RdstartEnd") Is Nothing Then
                        RdStatus = Request.QueryString("RdstartEnd").ToString()
                    End If
                    ' This condition holds for exactly IDs 1 to 8, the same IDs the inner Select
                    ' names. So FromDate and ToDate are required for every engineering report. A
                    ' missing date leaves its string empty, and Convert.ToDateTime then throws
                    ' FormatException.
                    If Selected_ReportId = 1 Or Selected_ReportId = 2 Or Selected_ReportId = 3 Or Selected_ReportId = 4 Or Selected_ReportId = 5 Or Selected_ReportId = 6 Or Selected_ReportId = 7 Or Selected_ReportId = 8 Then
                        FromDate = Convert.ToDateTime(strFromDate)
                        ToDate = Convert.ToDateTime(strTodate)
                        ' Only the exact text "start" filters on ActualStart_Date. Any other
                        ' value, or a missing RdstartEnd, filters on Completion_Date.
                        If RdStatus = "start" Then
                            ' The range is built as Date(year,month,day) To Date(year,month,day)
                            ' from the date parts. The formula therefore does not depend on how
                            ' dates are formatted as text.
                            builder.Append("And {TASK.ActualStart_Date} in Date(" & FromDate.Year & "," & FromDate.Month & "," & FromDate.Day & ") To Date(" & ToDate.Year & "," & ToDate.Month & "," & ToDate.Day & ")")
                        Else
                            builder.Append("And {TASK.Completion_Date} in Date(" & FromDate.Year & "," & FromDate.Month & "," & FromDate.Day & ") To Date(" & ToDate.Year & "," & ToDate.Month & "," & ToDate.Day & ")")

                        End If
                    End If

                    ' The formula is assigned here and again with the same text just before
                    ' ShowReport.
                    rptDoc.RecordSelectionFormula = builder.ToString()
                Case "MIS"
                    Dim Selected_ReportId As Integer
                    Selected_ReportId = Convert.ToInt32(Request.QueryString("ReportId"))
                    Dim Selected_ProjectNo As Integer
                    Selected_ProjectNo = Convert.ToInt32(Request.QueryString("Projectno"))
                    Dim intStartDate As Date
                    Dim intEndDate As Date
                    intStartDate = Request.QueryString("Report_FromDate")
                    intEndDate = Request.QueryString("Report_ToDate")
                    builder = New System.Text.StringBuilder
                    ReportName = ""
                    ' Only IDs 1 and 2 load a report. Any other ID leaves rptDoc unloaded and
                    ' builder empty.
                    Select Case Selected_ReportId
                        Case 1

                            ReportName = "MatReqProjectwise.rpt"
                            ReportPath = Services.ReportCall(ReportName)
                            rptDoc.Load(ReportPath)
                            builder.Append("{TASK.Tree_Id} like " & strQuote & Replace(Request.QueryString("Pattern").ToString().Trim, strQuote, strQuote & strQuote) & "*" & strQuote & "")
                            If Not Request.QueryString("Report_FromDate") Is Nothing Then
                                strFromDate = Request.QueryString("Report_FromDate").ToString()
                            End If
                            If Not Request.QueryString("Report_ToDate") Is Nothing Then
                                strTodate = Request.QueryString("Report_ToDate").ToString()
                            End If
                            FromDate = Convert.ToDateTime(strFromDate)
                            ToDate = Convert.ToDateTime(strTodate)
                            ' The FromDate and ToDate formula fields receive the dates as quoted
                            ' text in dd/MM/yyyy form for display. Row selection uses the
                            ' Date(y,m,d) form built below.
                            rptDoc.DataDefinition.FormulaFields("FromDate").Text = "'" & Format(FromDate, "dd/MM/yyyy") & "'"
                            rptDoc.DataDefinition.FormulaFields("ToDate").Text = "'" & Format(ToDate, "dd/MM/yyyy") & "'"
                            ' Unlike the engineering filter, this part starts with a space before
                            ' And. It limits rows to tasks that start in the range and belong to
                            ' the selected project.
                            builder.Append(" And {TASK.Start_Date} in Date(" & FromDate.Year & "," & FromDate.Month & "," & FromDate.Day & ") To Date(" & ToDate.Year & "," & ToDate.Month & "," & ToDate.Day & ") and {TASK.PROJNO}=" & Selected_ProjectNo & "")


                        Case 2
                            ReportName = "LabAmtReqProjectwise.rpt"
                            ReportPath = Services.ReportCall(ReportName)
                            rptDoc.Load(ReportPath)
                            If Not Request.QueryString("Report_FromDate") Is Nothing Then
                                strFromDate = Request.QueryString("Report_FromDate").ToString()
                            End If
                            If Not Request.QueryString("Report_ToDate") Is Nothing Then
                                strTodate = Request.QueryString("Report_ToDate").ToString()
                            End If
                            FromDate = Convert.ToDateTime(strFromDate)
                            ToDate = Convert.ToDateTime(strTodate)
                            rptDoc.DataDefinition.FormulaFields("FromDate").Text = "'" & Format(FromDate, "dd/MM/yyyy") & "'"
                            rptDoc.DataDefinition.FormulaFields("ToDate").Text = "'" & Format(ToDate, "dd/MM/yyyy") & "'"
                            ' This report ignores Pattern. It filters only on Finish_Date within
                            ' the range and the project number.
                            builder.Append("{TASK.Finish_Date} in date(" & FromDate.Year & "," & FromDate.Month & " ," & FromDate.Day & ") to date(" & ToDate.Year & "," & ToDate.Month & " ," & ToDate.Day & ") and {TASK.PROJNO}=" & Selected_ProjectNo & "")


                    End Select

                Case "BuiltUpReports"
                    Dim Selected_ReportId As Integer
                    Selected_ReportId = Convert.ToInt32(Request.QueryString("ReportId"))
                    Dim Selected_ProjectNo As Integer
                    Selected_ProjectNo = Convert.ToInt32(Request.QueryString("ProjectNo"))
                    Dim strBuiltUp As Double
                    Dim strTaskName As String
                    Dim strTreeID As String
                    strBuiltUp = Convert.ToDouble(Request.QueryString("BuiltUpArea"))
                    strTreeID = Request.QueryString("TreeID").ToString().Trim
                    strTaskName = Request.QueryString("TaskName").ToString().Trim
                    Select Case Selected_ReportId
                        ' Each report can be reached by two IDs (9 or 1, 10 or 2, 11 or 3, 12 or
                        ' 4). Any other ID loads nothing.
                        Case 9, 1

                            ReportName = "MatConsumptionBuiltUpAreawise.rpt"
                            ReportPath = Services.ReportCall(ReportName)
                            rptDoc.Load(ReportPath)
                            ' The area goes in without quotes, so the Builtup formula field holds
                            ' a number rather than a string literal.
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = strBuiltUp.ToString().Trim()
                            builder.Append("{V_MatReqCategoryWise.Tree_Id} like " & strQuote & Replace(strTreeID, strQuote, strQuote & strQuote) & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = builder.ToString()

                        Case 10, 2
                            ReportName = "MatCostBreakUp1.rpt"
                            ReportPath = Services.ReportCall(ReportName)
                            rptDoc.Load(ReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = strBuiltUp.ToString().Trim()
                            builder.Append("{TASK.Tree_Id} like " & strQuote & Replace(strTreeID, strQuote, strQuote & strQuote) & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = builder.ToString()

                        Case 11, 3
                            ReportName = "TaskCostBreakUp.rpt"
                            ReportPath = Services.ReportCall(ReportName)
                            rptDoc.Load(ReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = strBuiltUp.ToString().Trim()
                            builder.Append("{TASK.Tree_Id} like " & strQuote & Replace(strTreeID, strQuote, strQuote & strQuote) & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = builder.ToString()
                        Case 12, 4
                            ReportName = "LabCostBreakUp.rpt"
                            ReportPath = Services.ReportCall(ReportName)
                            rptDoc.Load(ReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = strBuiltUp.ToString().Trim()
                            ' The task name is wrapped in single quotes with embedded quotes
                            ' doubled. For example, Slab's becomes 'Slab''s'.
                            rptDoc.DataDefinition.FormulaFields("Task_Name").Text = "'" & Replace(strTaskName.ToString().Trim(), "'", "''") & "'"
                            builder.Append("{TASK.Tree_Id} like " & strQuote & Replace(strTreeID, strQuote, strQuote & strQuote) & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = builder.ToString()
                    End Select
                Case "VarianceReport"
                    Dim Selected_ReportId As Integer
                    Dim CompanyName As String
                    Dim Project_Name As String
                    Dim SelectedTaskNo As Integer
                    Dim Selected_ProjectNo As Integer
                    Dim CatCode As String
                    Dim Strsql_Tasknm As String
                    Dim strSelectitem As String

                    Selected_ReportId = Convert.ToInt32(Request.QueryString("ReportId"))
                    CompanyName = Request.QueryString("hostname")
                    ' Taskno is converted implicitly to Integer, so a missing value gives 0, which
                    ' selects the ALL TASK title below.
                    SelectedTaskNo = Request.QueryString("Taskno")
                    Selected_ProjectNo = Convert.ToInt32(Request.QueryString("Projectno"))
                    Project_Name = Request.QueryString("ProjectName")
                    CatCode = Request.QueryString("SelectedCategory")
                    strSelectitem = Request.QueryString("strSelectedItem")
                    Strsql_Tasknm = Trim(Request.QueryString("strTaskName"))
                    ReportName = ""
                    ' IDs 1/13 and 2/14 load the same report file. They differ only in the
                    ' Summary_Val field set further down.
                    Select Case Selected_ReportId
                        Case 1, 13
                            ReportName = "Rpt_taskvariance.rpt"
                        Case 2, 14
                            ReportName = "Rpt_taskvariance.rpt"
                        Case 3, 15
                            ReportName = "Rpt_taskvariance_Mat.rpt"
                        Case 16
                            ReportName = "Rpt_taskvariance_Mat_det.rpt"
                    End Select
                    ' Rows are limited to the session's company name and the current login.
                    ' Session("CompName") must be set, or ToString() throws.
                    builder.Append(" {Rpt_taskvariance.hostname} = '" + Session("CompName").ToString().Trim + "' And {Rpt_taskvariance.login_name} = '" & Replace(Login_Name, "'", "''") & "'")
                    ' CatCode is compared as a number, so a missing SelectedCategory counts as 0
                    ' and adds no Taskno filter. The value is formatted with the invariant culture
                    ' so the decimal point is always a dot; for example, 12.5 becomes
                    ' {Rpt_taskvariance.Taskno} = 12.5.
                    If CatCode <> 0 Then
                        builder.Append(" and {Rpt_taskvariance.Taskno} = " & CDbl(CatCode).ToString(System.Globalization.CultureInfo.InvariantCulture) & " ")
                    End If


                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' Heading receives the task number as quoted text.
                    rptDoc.DataDefinition.FormulaFields("Heading").Text = "'" & SelectedTaskNo & "'"
                    ' A task number of 0 shows the task name followed by " - ALL TASK". Any other
                    ' number shows the task name followed by the project name.
                    If SelectedTaskNo = 0 Then
                        rptDoc.DataDefinition.FormulaFields("Tasknm").Text = "'" & Replace(Strsql_Tasknm, "'", "''") & " - ALL TASK'"
                    Else
                        rptDoc.DataDefinition.FormulaFields("Tasknm").Text = "'" & Replace(Strsql_Tasknm, "'", "''") & " - " & Replace(Project_Name, "'", "''") & "'"
                    End If

                    ' Summary_Val is '0' for IDs 1 and 13 and '1' for IDs 2 and 14. IDs 3, 15 and
                    ' 16 keep whatever value the report file defines.
                    If Selected_ReportId = 1 Or Selected_ReportId = 13 Then
                        rptDoc.DataDefinition.FormulaFields("Summary_Val").Text = "'0'"
                    ElseIf Selected_ReportId = 2 Or Selected_ReportId = 14 Then
                        rptDoc.DataDefinition.FormulaFields("Summary_Val").Text = "'1'"
                    End If
                    rptDoc.RecordSelectionFormula = builder.ToString()

                Case "UserRights"

                    ' No filter is added, so the empty builder clears the record selection formula
                    ' at the end of DisplayReport.
                    ReportName = "UserRights.rpt"

                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)

                Case "LoginRights"

                    ' Like UserRights, this loads a report with no row filter.
                    ReportName = "LoginRights.rpt"

                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)

                Case "Rpt_Estimateversion"
                    Dim Versionlst As ArrayList
                    Dim i As Integer
                    Dim j As Integer
                    Dim project_Id As Integer
                    Dim estimateChangeBrowseBL As BusinessLogicLayer.EstimateChangeBrowseBL
                    Dim dt_Smver As DataTable
                    Dim Projectname As String
                    Dim taskname As String
                    Versionlst = New ArrayList()
                    estimateChangeBrowseBL = New BusinessLogicLayer.EstimateChangeBrowseBL()
                    dt_Smver = New DataTable()
                    project_Id = Convert.ToInt32(Request.QueryString("Project_Id"))
                    taskname = Request.QueryString("TaskName").ToString.Trim
                    Projectname = Request.QueryString("ProjectName").ToString.Trim

                    ' The loop adds the first column of each row, trimmed, and exits after index
                    ' 3. So Versionlst holds at most four version names, in the order the rows are
                    ' returned.
                    dt_Smver = estimateChangeBrowseBL.GetProjectVersionList(project_Id)
                    If dt_Smver.Rows.Count > 0 Then
                        For i = 0 To dt_Smver.Rows.Count - 1
                            Versionlst.Add(dt_Smver.Rows(i)(0).ToString().Trim())
                            If i = 3 Then
                                Exit For
                            End If
                        Next
                    End If
                    ReportName = "Rpt_Estimateversion.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' Rows of the temporary version table are limited to the session user's name.
                    builder.Append(" {TempTask_Version.username} = '" & Session("username") & "' ")
                    rptDoc.DataDefinition.FormulaFields("aName").Text = "'" & Replace(taskname, "'", "''") & "'"
                    For j = 0 To Versionlst.Count - 1
                        ' The fields are named AVNAME1 up to AVNAMEn, where n is the number of
                        ' versions collected (at most four). If there are fewer versions, the
                        ' remaining fields keep their values from the report file.
                        rptDoc.DataDefinition.FormulaFields("AVNAME" & (j + 1)).Text = "'" & Versionlst(j) & "'"
                    Next
                    rptDoc.DataDefinition.FormulaFields("bName").Text = "'" & Replace(Projectname, "'", "''") & "'"
                Case "material_Rate"

                    Dim intStartDate As Date
                    Dim intEndDate As Date
                    ' The query-string dates are converted implicitly to Date. They are used only
                    ' as display text in the From_Date and To_Date fields, not in the row filter.
                    intStartDate = Request.QueryString("Report_FromDate")
                    intEndDate = Request.QueryString("Report_ToDate")
                    ReportName = "material_Rate.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    ' The library, group and rate-list names are placed inside single quotes as
                    ' they arrive.
                    rptDoc.DataDefinition.FormulaFields("Lib_Name").Text = "'" & Request.QueryString("Lib_Name") & "'"
                    rptDoc.DataDefinition.FormulaFields("Material_Group").Text = "'" & Request.QueryString("MatLab_Name") & "'"
                    rptDoc.DataDefinition.FormulaFields("From_Date").Text = "'" & Format(intStartDate, "dd/MM/yyyy") & "'"
                    rptDoc.DataDefinition.FormulaFields("To_Date").Text = "'" & Format(intEndDate, "dd/MM/yyyy") & "'"
                    rptDoc.DataDefinition.FormulaFields("RateList_Name").Text = "'" & Request.QueryString("RateList_Name") & "'"

                    ' Rows of the shared rate table are limited to the session user and company.
                    builder.Append("{Rpt_MatLabLibRate.user_Name} = '" & Session("username") & "'")
                    builder.Append(" and {Rpt_MatLabLibRate.comp_Name} = '" & Session("CompName").ToString() & "'")

                Case "Labour_Rate"

                    Dim intStartDate As Date
                    Dim intEndDate As Date
                    intStartDate = Request.QueryString("Report_FromDate")
                    intEndDate = Request.QueryString("Report_ToDate")
                    ReportName = "Labour_Rate.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
                    rptDoc.DataDefinition.FormulaFields("Lib_Name").Text = "'" & Request.QueryString("Lib_Name") & "'"
                    rptDoc.DataDefinition.FormulaFields("Labour_Group").Text = "'" & Request.QueryString("MatLab_Name") & "'"
                    rptDoc.DataDefinition.FormulaFields("From_Date").Text = "'" & Format(intStartDate, "dd/MM/yyyy") & "'"
                    rptDoc.DataDefinition.FormulaFields("To_Date").Text = "'" & Format(intEndDate, "dd/MM/yyyy") & "'"
                    rptDoc.DataDefinition.FormulaFields("RateList_Name").Text = "'" & Request.QueryString("RateList_Name") & "'"

                    ' This is the same user and company filter as the material rate list, on the
                    ' same table.
                    builder.Append("{Rpt_MatLabLibRate.user_Name} = '" & Session("username") & "'")
                    builder.Append(" and {Rpt_MatLabLibRate.comp_Name} = '" & Session("CompName").ToString() & "'")

                Case "BalanceCost"
                    Dim CompanyName As String
                    Dim Selected_ProjectNo As String
                    CompanyName = Request.QueryString("hostname")
                    Login_Name = Request.QueryString("login_name")
                    Selected_ProjectNo = Request.QueryString("Projectno")
                    ' This report is loaded without any filter, so the empty builder clears the
                    ' selection formula at the end of DisplayReport.
                    ReportName = "BalanceCost.rpt"
                    ReportPath = Services.ReportCall(ReportName)
                    rptDoc.Load(ReportPath)
            End Select
        End If

        ' This runs for every FileName, including ones that already set the formula; in those
        ' cases it assigns the same text again. For branches that build no filter, it assigns an
        ' empty formula.
        rptDoc.RecordSelectionFormula = builder.ToString()
        ' ShowReport always receives rptDoc, even when no case loaded a report file into it.
        ShowReport(rptDoc)

    End Sub
#End Region

#Region "Page Event"
    ''' <summary>
    ''' Any exception from DisplayReport or ShowReport is caught here and shown through
    ''' ExceptionHandler, so the page still renders with the message label.
    ''' </summary>
    Protected Sub ReportViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try


            DisplayReport()
        Catch ex As Exception
            Dim StrAdditional As New System.Text.StringBuilder

            ' The extra text is "User=" followed by the session user name, and it is passed to the
            ' error service.
            StrAdditional.Append("User=" & Session("username"))
            ExceptionHandler(ex, StrAdditional.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Each request's page closes and disposes the document it loaded. A forced garbage collection
    ''' follows to reclaim the report engine's memory.
    ''' </summary>
    Public Sub ViewReport_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objReportDocument.Close()
        objReportDocument.Dispose()
        System.GC.Collect()
    End Sub
#End Region
End Class
