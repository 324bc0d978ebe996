Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Configuration
Imports System.Collections.Generic
Imports System.Web.Configuration
Imports System.Text
Imports BusinessLogicLayer
Imports System.Web.Services.WebService
Imports System.Web.Services.WebMethodAttribute
Imports System.Web.Script.Services.ScriptServiceAttribute
Imports System.Data.SqlClient

''' <summary>
''' Page that picks a Crystal Reports file and builds its record-selection formula and formula-field
''' values from URL parameters and session values. It then points every table at the database
''' configured in appSettings and shows the document in CrystalReportViewer1.
''' </summary>
Public Class EngineeringReportViewer
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CrystalReportViewer1 As Global.CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents hdParentPage As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' One document per page instance. DisplayReport loads and fills it through a local alias, and
    ''' ViewReport_Unload closes and disposes it when the request ends, so both touch the same
    ''' object.
    ''' </summary>
    Dim objReportDocument As New ReportDocument

    ''' <summary>
    ''' Runs after DisplayReport has loaded a report and set its formulas. It rewrites the logon of
    ''' every table in rptDoc.Database.Tables to one shared ConnectionInfo, then binds the viewer. A
    ''' missing appSettings key makes ToString throw NullReferenceException, which the Load handler
    ''' catches.
    ''' </summary>
    Private Sub ShowReport(ByVal rptDoc As ReportDocument)
        Dim conninfo As New ConnectionInfo
        conninfo.DatabaseName = ConfigurationManager.AppSettings("ReportsInitialCatalog").ToString()
        conninfo.ServerName = ConfigurationManager.AppSettings("ReportsDatasourceName").ToString()
        ' IntegratedSecurity is a Boolean, so the setting text is converted implicitly; text such
        ' as "True" or "False" converts, while other text throws.
        conninfo.IntegratedSecurity = ConfigurationManager.AppSettings("ReportsIntegratedSecurity").ToString()
        ' The setting is trimmed and upper-cased before the test, so " false " also matches. Only
        ' in that case are the user ID and password copied; otherwise the connection relies on
        ' integrated security.
        If "FALSE" = ConfigurationManager.AppSettings("ReportsIntegratedSecurity").ToString().Trim.ToUpper() Then
            conninfo.UserID = ConfigurationManager.AppSettings("ReportsUserID").ToString()
            conninfo.Password = ConfigurationManager.AppSettings("ReportsPassword").ToString()
        End If

        Dim tbls As Tables = rptDoc.Database.Tables
        For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In tbls
            ' Each table's own TableLogOnInfo is taken and only its ConnectionInfo replaced, so
            ' the table keeps the rest of its logon settings while being redirected to the
            ' configured server and catalog.
            Dim tblLogonInfo As TableLogOnInfo = tbl.LogOnInfo
            tblLogonInfo.ConnectionInfo = conninfo
            tbl.ApplyLogOnInfo(tblLogonInfo)
        Next tbl

        'Apply Report to Viewer
        CrystalReportViewer1.HasCrystalLogo = False
        CrystalReportViewer1.HasToggleGroupTreeButton = False
        CrystalReportViewer1.ReportSource = rptDoc
        ' ReportSource must be set before DataBind, so the viewer renders the document prepared
        ' above with its selection formula and formula fields in place.
        CrystalReportViewer1.DataBind()
    End Sub

    ''' <summary>
    ''' Shows the text returned by ErrorHandlingServiceForPopup for ex and strAdditionalInfo in
    ''' lblMessage. If that call itself throws, a red heading plus the second exception's full
    ''' ToString text is written straight into the response, and that second exception goes no
    ''' further.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Text = ErrorHandlingServiceForPopup(ex, strAdditionalInfo)
        Catch exx As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exx.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Doubles every occurrence of the quote character so the value can sit inside a Crystal
    ''' formula string literal delimited by that character. For example, O'Neil with quote ' becomes
    ''' O''Neil. Nothing is returned as Nothing, and concatenating that with the surrounding quotes
    ''' yields an empty literal ''.
    ''' </summary>
    Private Function FormulaEscape(ByVal value As String, ByVal quote As String) As String
        If value Is Nothing Then Return value
        Return value.Replace(quote, quote & quote)
    End Function

    ''' <summary>
    ''' Reads FileName to choose a report family, then uses the other URL or query-string values for
    ''' that family. It loads the .rpt at the path returned by ReportCall and appends conditions to
    ''' sb_query. It also sets named formula fields before handing the document to ShowReport.
    ''' </summary>
    Private Sub DisplayReport()
        Dim objUrlMessage As New URLMessage
        Dim FromDate, ToDate, report_todate As Date
        Dim strFromDate, strTodate, FName, strselectionformula As String
        Dim ReportId, Projectno, Lib_No, Taskno As Integer
        Dim BudgetProjectno, BudgetTaskno As Integer
        Dim TreeID, strpath As String
        Dim Projectname As String
        Dim dictionary As Dictionary(Of String, Object)
        Dim strReportName As String
        Dim hostname As String
        Dim objRptDocument As ReportDocument = objReportDocument
        Dim login_name As String
        Dim RdstartEnd As String
        Dim SelectedCategory As String
        Dim BuiltUpArea As Double
        Dim TaskName, Tree_Id, strSelectedItem, strTaskName As String

        Dim sb_query As New StringBuilder

        ' Default login name comes from the session; only the VarianceReport and BalanceCost
        ' branches replace it with a URL value.
        login_name = Session("username")


        ' Chr(34) is the double-quote character. It delimits the Tree_Id patterns in several
        ' formulas and is passed to FormulaEscape, so embedded double quotes are doubled rather
        ' than closing the literal.
        Dim x As String = Chr(34)


        FName = ""
        strFromDate = ""
        strTodate = ""
        RdstartEnd = ""

        ' In Visual Basic, a string compared with <> Nothing is compared with the empty string, so
        ' this test skips both a missing and an empty value. Convert.ToInt32 throws on non-numeric
        ' text, and the Load handler catches that.
        If objUrlMessage.GetParam("ReportId", "") IsNot Nothing And objUrlMessage.GetParam("ReportId", "") <> Nothing Then
            ReportId = Convert.ToInt32(objUrlMessage.GetParam("ReportId", ""))
        End If

        If objUrlMessage.GetParam("ProjectNo", "") IsNot Nothing And objUrlMessage.GetParam("ProjectNo", "") <> Nothing Then
            ' The string is assigned to an Integer through implicit conversion, so non-numeric
            ' text throws here as well.
            Projectno = objUrlMessage.GetParam("ProjectNo", "")
        End If


        If objUrlMessage.GetParam("FileName", "") IsNot Nothing And objUrlMessage.GetParam("FileName", "") <> Nothing Then
            FName = objUrlMessage.GetParam("FileName", "")
        End If

        Dim Pattern As String
        Dim report_fromdate As Date
        Dim strProjectno As String

        ' With a blank FileName no branch runs, sb_query stays empty, and the document is passed
        ' on without any Load call.
        If FName.Trim <> "" Then
            sb_query = New StringBuilder
            If objUrlMessage.GetParam("Lib_No", "") IsNot Nothing And objUrlMessage.GetParam("Lib_No", "") <> Nothing Then
                Lib_No = objUrlMessage.GetParam("Lib_No", "")
            End If
            If objUrlMessage.GetParam("Tree_Id", "") IsNot Nothing And objUrlMessage.GetParam("Tree_Id", "") <> Nothing Then
                ' Tree_Id is read once here and used by the three library reports. Each of them
                ' matches every record whose tree ID starts with this value.
                Tree_Id = objUrlMessage.GetParam("Tree_Id", "")
            End If
            Select Case FName.Trim
                Case "CategoryBudget"
                    ' Reads with a default of 0, so a missing project or task number produces
                    ' conditions such as =0 instead of throwing.
                    BudgetProjectno = CInt(objUrlMessage.GetParam("Report_ProjectID", 0))
                    BudgetTaskno = CInt(objUrlMessage.GetParam("Report_Taskno", 0))
                    strReportName = "CatBudget.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                    ' The same project number filters both Project and CatBudget. Project 12 with
                    ' task 3 gives {Project.Projno}=12 and {CatBudget.Proj_no}=12 and
                    ' {CatBudget.TaskNo}=3.
                    sb_query.Append("{Project.Projno}=" & CStr(BudgetProjectno) & " and {CatBudget.Proj_no}=" & CStr(BudgetProjectno) & " and {CatBudget.TaskNo}=" & CStr(BudgetTaskno) & "")

                ' report based on material library
                Case "MaterialLibrary"
                    strReportName = "material.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                    ' The quoted value is joined to '*' inside the formula, so like acts as a
                    ' prefix match. Tree_Id 01.02 selects 01.02 as well as 01.02.05.
                    sb_query.Append("{material_lib1.Lib_No}= " & CStr(Lib_No) & " and {material_lib1.Tree_Id} like '" & FormulaEscape(Tree_Id, "'") & "'+'*'")

                ' report based on labour library
                Case "LabourLibrary"
                    strReportName = "Labour.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                    ' Besides the library and tree-prefix filters used for materials, labour rows
                    ' must also have Lib_child_no equal to 0.
                    sb_query.Append("{labour_lib.Lib_child_no}=0 and {labour_lib.Lib_No} = " & CStr(Lib_No) & " and {labour_lib.Tree_Id} like '" & FormulaEscape(Tree_Id, "'") & "'+'*'")

                ' Report based on euipment library
                Case "EquipmentLibrary"
                    strReportName = "equipment.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                    sb_query.Append("{Equip_lib1.Lib_No} = " & CStr(Lib_No) & " and {Equip_lib1.Tree_Id} like '" & FormulaEscape(Tree_Id, "'") & "'+'*'")

                Case "EngineeringReports"
                    ' These parameters are read again, and this time only Nothing is excluded. An
                    ' empty ProjectNo or ReportId therefore reaches CInt, which throws on empty
                    ' text.
                    If objUrlMessage.GetParam("ReportId", "") IsNot Nothing Then ReportId = CInt(objUrlMessage.GetParam("ReportId", ""))
                    If objUrlMessage.GetParam("ProjectNo", "") IsNot Nothing Then Projectno = CInt(objUrlMessage.GetParam("ProjectNo", ""))
                    If objUrlMessage.GetParam("Pattern", "") IsNot Nothing Then Pattern = objUrlMessage.GetParam("Pattern", "")
                    If objUrlMessage.GetParam("FromDate", "") IsNot Nothing Then strFromDate = objUrlMessage.GetParam("FromDate", "")
                    If objUrlMessage.GetParam("ToDate", "") IsNot Nothing Then strTodate = objUrlMessage.GetParam("ToDate", "")
                    If objUrlMessage.GetParam("RdstartEnd", "") IsNot Nothing Then RdstartEnd = objUrlMessage.GetParam("RdstartEnd", "")
                    strReportName = ""
                    ' Maps ReportId 1 to 8 to a report file. Any other ID leaves strReportName
                    ' empty before it is passed to ReportCall.
                    Select Case ReportId
                        Case 1
                            strReportName = "task_details.rpt"
                        Case 2
                            strReportName = "task_matreq.rpt"
                        Case 3
                            strReportName = "task_labreq.rpt"
                        Case 4
                            strReportName = "task_equipreq.rpt"
                        Case 5
                            strReportName = "taskwisetotalestimates.rpt"
                        Case 6
                            strReportName = "projectwisematerialvariance.rpt"
                        Case 7
                            strReportName = "itemrate.rpt"
                        Case 8
                            strReportName = "task_depp.rpt"
                    End Select
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)

                    'Selection formulas for parent report 

                    sb_query.Append("{TASK.Tree_Id} like " & x & FormulaEscape(Pattern, x) & "*" & x & "")

                    ' The condition holds for every ID from 1 to 8, which are exactly the IDs
                    ' given a file above. The date range is added after the Tree_Id prefix
                    ' condition built from Pattern. Both strings are parsed with
                    ' Convert.ToDateTime under the current culture.
                    If ReportId = 1 Or ReportId = 2 Or ReportId = 3 Or ReportId = 4 Or ReportId = 5 Or ReportId = 6 Or ReportId = 7 Or ReportId = 8 Then
                        FromDate = Convert.ToDateTime(strFromDate)
                        ToDate = Convert.ToDateTime(strTodate)
                        ' Only the exact value "start" filters on ActualStart_Date. Any other
                        ' value, including the empty default set at the top, filters on
                        ' Completion_Date. Month and day are written without padding, so year Y,
                        ' month 3, day 5 becomes Date(Y,3,5).
                        If RdstartEnd = "start" Then
                            sb_query.Append("And {TASK.ActualStart_Date} in Date(" & FromDate.Year & "," & FromDate.Month & "," & FromDate.Day & ") To Date(" & ToDate.Year & "," & ToDate.Month & "," & ToDate.Day & ")")
                        Else
                            sb_query.Append("And {TASK.Completion_Date} in Date(" & FromDate.Year & "," & FromDate.Month & "," & FromDate.Day & ") To Date(" & ToDate.Year & "," & ToDate.Month & "," & ToDate.Day & ")")
                        End If
                    End If

                    strselectionformula = sb_query.ToString()
                    ' This assignment is repeated from the same builder at the end of
                    ' DisplayReport, so both give the same formula.
                    objRptDocument.RecordSelectionFormula = strselectionformula
                Case "MIS"
                    If objUrlMessage.GetParam("ReportId", "") IsNot Nothing Then ReportId = CInt(objUrlMessage.GetParam("ReportId", ""))
                    If objUrlMessage.GetParam("Projectno", "") IsNot Nothing Then Projectno = CInt(objUrlMessage.GetParam("Projectno", ""))
                    ' A missing date leaves the variable at Date's default value. It is then
                    ' turned into a string and parsed back below using the current culture's
                    ' format.
                    If objUrlMessage.GetParam("Report_FromDate", "") IsNot Nothing Then report_fromdate = CDate(objUrlMessage.GetParam("Report_FromDate", ""))
                    If objUrlMessage.GetParam("Report_ToDate", "") IsNot Nothing Then report_todate = CDate(objUrlMessage.GetParam("Report_ToDate", ""))
                    If objUrlMessage.GetParam("Pattern", "") IsNot Nothing Then Pattern = objUrlMessage.GetParam("Pattern", "")
                    strFromDate = report_fromdate
                    strTodate = report_todate

                    ' sb_query was already replaced by an empty builder when FileName was read, so
                    ' this reset changes nothing. This branch never sets RecordSelectionFormula
                    ' itself and relies on the final assignment.
                    sb_query = New StringBuilder

                    strReportName = ""
                    Select Case ReportId
                        Case 1
                            strReportName = "MatReqProjectwise.rpt"
                            strpath = ReportCall(strReportName)
                            objRptDocument.Load(strpath)
                            sb_query.Append("{TASK.Tree_Id} like " & x & FormulaEscape(Pattern, x) & "*" & x & "")
                            FromDate = Convert.ToDateTime(strFromDate)
                            ToDate = Convert.ToDateTime(strTodate)
                            'Date initialization
                            objRptDocument.DataDefinition.FormulaFields("FromDate").Text = "'" & Format(FromDate, "dd/MM/yyyy") & "'"
                            objRptDocument.DataDefinition.FormulaFields("ToDate").Text = "'" & Format(ToDate, "dd/MM/yyyy") & "'"

                            ' Report 1 combines the Tree_Id prefix, a Start_Date range and the
                            ' project number. Report 2 below filters only by Finish_Date range and
                            ' project, with no Tree_Id condition.
                            sb_query.Append(" And {TASK.Start_Date} in Date(" & FromDate.Year & "," & FromDate.Month & "," & FromDate.Day & ") To Date(" & ToDate.Year & "," & ToDate.Month & "," & ToDate.Day & ") and {TASK.PROJNO}=" & CStr(Projectno) & "")
                        Case 2

                            strReportName = "LabAmtReqProjectwise.rpt"
                            strpath = ReportCall(strReportName)
                            objRptDocument.Load(strpath)
                            FromDate = Convert.ToDateTime(strFromDate)
                            ToDate = Convert.ToDateTime(strTodate)
                            ' Date initialization
                            objRptDocument.DataDefinition.FormulaFields("FromDate").Text = "'" & Format(FromDate, "dd/MM/yyyy") & "'"
                            objRptDocument.DataDefinition.FormulaFields("ToDate").Text = "'" & Format(ToDate, "dd/MM/yyyy") & "'"

                            sb_query.Append("{TASK.Finish_Date} in date(" & FromDate.Year & "," & FromDate.Month & " ," & FromDate.Day & ") to date(" & ToDate.Year & "," & ToDate.Month & " ," & ToDate.Day & ") and {TASK.PROJNO}=" & CStr(Projectno) & "")
                    End Select


                Case "BuiltUpReports"
                    If objUrlMessage.GetParam("ReportId", "") IsNot Nothing Then ReportId = CInt(objUrlMessage.GetParam("ReportId", ""))
                    If objUrlMessage.GetParam("ProjectNo", "") IsNot Nothing Then Projectno = CInt(objUrlMessage.GetParam("ProjectNo", ""))
                    If objUrlMessage.GetParam("BuiltUpArea", "") IsNot Nothing Then BuiltUpArea = CDbl(objUrlMessage.GetParam("BuiltUpArea", ""))
                    If objUrlMessage.GetParam("TreeID", "") IsNot Nothing Then TreeID = objUrlMessage.GetParam("TreeID", "")
                    If objUrlMessage.GetParam("TaskName", "") IsNot Nothing Then TaskName = objUrlMessage.GetParam("TaskName", "")

                    Select Case ReportId
                        Case 9
                            strReportName = "MatConsumptionBuiltUpAreawise.rpt"
                            strpath = ReportCall(strReportName)
                            objRptDocument.Load(strpath)
                            ' The area goes in without quotes, so the formula field receives a
                            ' numeric literal in the text produced by Double.ToString.
                            objRptDocument.DataDefinition.FormulaFields("Builtup").Text = BuiltUpArea.ToString.Trim
                            ' Reports 9 to 12 all use a Tree_Id prefix match from TreeID. Report 9
                            ' tests it on V_MatReqCategoryWise, while the others test it on TASK.
                            ' Report 12 also sets Task_Name as a quoted, escaped string.
                            sb_query.Append("{V_MatReqCategoryWise.Tree_Id} like " & x & FormulaEscape(TreeID, x) & "*" & x & "")
                            strselectionformula = sb_query.ToString()
                            objRptDocument.RecordSelectionFormula = strselectionformula
                        Case 10
                            strReportName = "MatCostBreakUp1.rpt"
                            strpath = ReportCall(strReportName)
                            objRptDocument.Load(strpath)
                            objRptDocument.DataDefinition.FormulaFields("Builtup").Text = BuiltUpArea.ToString.Trim
                            sb_query.Append("{TASK.Tree_Id} like " & x & FormulaEscape(TreeID, x) & "*" & x & "")
                            strselectionformula = sb_query.ToString()
                            objRptDocument.RecordSelectionFormula = strselectionformula

                        Case 11
                            strReportName = "TaskCostBreakUp.rpt"
                            strpath = ReportCall(strReportName)
                            objRptDocument.Load(strpath)
                            objRptDocument.DataDefinition.FormulaFields("Builtup").Text = BuiltUpArea.ToString.Trim
                            sb_query.Append("{TASK.Tree_Id} like " & x & FormulaEscape(TreeID, x) & "*" & x & "")
                            strselectionformula = sb_query.ToString()
                            objRptDocument.RecordSelectionFormula = strselectionformula

                        Case 12
                            strReportName = "LabCostBreakUp.rpt"
                            strpath = ReportCall(strReportName)
                            objRptDocument.Load(strpath)
                            objRptDocument.DataDefinition.FormulaFields("Builtup").Text = BuiltUpArea.ToString.Trim
                            objRptDocument.DataDefinition.FormulaFields("Task_Name").Text = "'" & FormulaEscape(TaskName.ToString.Trim, "'") & "'"
                            sb_query.Append("{TASK.Tree_Id} like " & x & FormulaEscape(TreeID, x) & "*" & x & "")
                            strselectionformula = sb_query.ToString()
                            objRptDocument.RecordSelectionFormula = strselectionformula
                    End Select


                Case "VarianceReport"
                    ' strReportName is cleared below before being used, so the FileName value read
                    ' here does not choose the report file.
                    If objUrlMessage.GetParam("FileName", "") IsNot Nothing Then strReportName = objUrlMessage.GetParam("FileName", "")
                    If objUrlMessage.GetParam("hostname", "") IsNot Nothing Then hostname = objUrlMessage.GetParam("hostname", "")
                    If objUrlMessage.GetParam("login_name", "") IsNot Nothing Then login_name = objUrlMessage.GetParam("login_name", "")

                    If objUrlMessage.GetParam("Taskno", "") IsNot Nothing Then Taskno = CInt(objUrlMessage.GetParam("Taskno", ""))
                    If objUrlMessage.GetParam("Projectno", "") IsNot Nothing Then Projectno = CInt(objUrlMessage.GetParam("Projectno", ""))
                    If objUrlMessage.GetParam("ProjectName", "") IsNot Nothing Then Projectname = objUrlMessage.GetParam("ProjectName", "")
                    If objUrlMessage.GetParam("SelectedCategory", "") IsNot Nothing Then SelectedCategory = objUrlMessage.GetParam("SelectedCategory", "")
                    If objUrlMessage.GetParam("strSelectedItem", "") IsNot Nothing Then strSelectedItem = objUrlMessage.GetParam("strSelectedItem", "")
                    If objUrlMessage.GetParam("strTaskName", "") IsNot Nothing Then strTaskName = objUrlMessage.GetParam("strTaskName", "")


                    strReportName = ""
                    ' ReportId here is the value parsed from the URL before the branch was chosen.
                    ' IDs 1, 2, 13 and 14 share Rpt_taskvariance.rpt and differ only in
                    ' Summary_Val further down. IDs 3, 15 and 16 use the material variants.
                    Select Case ReportId

                        Case 1, 13
                            strReportName = "Rpt_taskvariance.rpt"
                        Case 2, 14
                            strReportName = "Rpt_taskvariance.rpt"
                        Case 3, 15
                            strReportName = "Rpt_taskvariance_Mat.rpt"
                        Case 16
                            strReportName = "Rpt_taskvariance_Mat_det.rpt"
                    End Select

                    ' Rows are limited to the session's CompName, escaped, and the login name,
                    ' which may have been replaced by the URL value. The hostname read from the
                    ' URL is not part of this formula.
                    sb_query.Append(" {Rpt_taskvariance.hostname} = '" & FormulaEscape(Session("CompName").ToString.Trim, "'") & "' And {Rpt_taskvariance.login_name} = '" & FormulaEscape(login_name, "'") & "'")
                    If SelectedCategory <> 0 Then
                        sb_query.Append(" and {Rpt_taskvariance.Taskno} = " & CStr(CDbl(SelectedCategory)) & " ")
                    End If
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                    ' Taskno is wrapped in single quotes, so the Heading formula receives a
                    ' string. Task 7 becomes '7'.
                    objRptDocument.DataDefinition.FormulaFields("Heading").Text = "'" & Taskno & "'"
                    ' A task number of 0 gives the title "<task name> - ALL TASK". Any other
                    ' number gives "<task name> - <project name>".
                    If Taskno = 0 Then objRptDocument.DataDefinition.FormulaFields("Tasknm").Text = "'" & FormulaEscape(strTaskName, "'") & " - ALL TASK'" Else objRptDocument.DataDefinition.FormulaFields("Tasknm").Text = "'" & FormulaEscape(strTaskName, "'") & " - " & FormulaEscape(Projectname, "'") & "'"

                    ' Summary_Val is '0' for IDs 1 and 13 and '1' for IDs 2 and 14. Other IDs keep
                    ' whatever value the report file stores.
                    If ReportId = 1 Or ReportId = 13 Then
                        objRptDocument.DataDefinition.FormulaFields("Summary_Val").Text = "'0'"
                    ElseIf ReportId = 2 Or ReportId = 14 Then
                        objRptDocument.DataDefinition.FormulaFields("Summary_Val").Text = "'1'"
                    End If


                    strselectionformula = sb_query.ToString()
                    objRptDocument.RecordSelectionFormula = strselectionformula

                Case "UserRights"
                    strReportName = "UserRights.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                Case "LoginRights"
                    strReportName = "LoginRights.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)
                Case "Rpt_Estimateversion"
                    Dim al As New ArrayList
                    Dim objEstimateChangeBrowseBL As New EstimateChangeBrowseBL
                    Dim i As Integer
                    Dim dt As New DataTable
                    Dim TaskName1, ProjectName1 As String

                    ' This branch reads Request.QueryString directly instead of URLMessage, and it
                    ' reuses ReportId to hold the project ID passed to GetProjectVersionList.
                    ReportId = Convert.ToInt32(Request.QueryString("Project_Id"))
                    TaskName1 = Request.QueryString("TaskName").ToString.Trim
                    ProjectName1 = Request.QueryString("ProjectName").ToString.Trim

                    dt = objEstimateChangeBrowseBL.GetProjectVersionList(ReportId)

                    If dt.Rows.Count > 0 Then
                        ' Collects the first column of up to four rows. The loop adds row 3 before
                        ' exiting, so al holds at most four names, and none when the table is
                        ' empty.
                        For i = 0 To dt.Rows.Count - 1

                            al.Add(dt.Rows(i).Item(0).ToString.Trim)

                            If i = 3 Then
                                Exit For
                            End If
                        Next
                    End If


                    strReportName = "Rpt_Estimateversion.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)

                    sb_query.Append(" {TempTask_Version.username} = '" & FormulaEscape(CStr(Session("username")), "'") & "' ")
                    objRptDocument.DataDefinition.FormulaFields.Item("aName").Text = "'" & FormulaEscape(TaskName1, "'") & "'"
                    ' Fills AVNAME1 to AVNAMEn, where n is the number of names collected, at most
                    ' four. With fewer versions, the higher-numbered fields keep the text stored
                    ' in the report.
                    For i = 0 To al.Count - 1
                        objRptDocument.DataDefinition.FormulaFields.Item("AVNAME" & (i + 1)).Text = "'" & FormulaEscape(CStr(al(i)), "'") & "'"

                    Next
                    objRptDocument.DataDefinition.FormulaFields.Item("bName").Text = "'" & FormulaEscape(ProjectName1, "'") & "'"
                Case "material_Rate"

                    ' CDate parses the query-string text with the current culture and throws when
                    ' a date is missing or unparsable.
                    report_fromdate = CDate(Request.QueryString("Report_FromDate"))
                    report_todate = CDate(Request.QueryString("Report_ToDate"))
                    strReportName = "material_Rate.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)

                    ' A missing query-string value is passed as Nothing, and FormulaEscape returns
                    ' it unchanged, so the field becomes the empty literal ''.
                    objRptDocument.DataDefinition.FormulaFields.Item("Lib_Name").Text = "'" & FormulaEscape(Request.QueryString("Lib_Name"), "'") & "'"
                    objRptDocument.DataDefinition.FormulaFields.Item("Material_Group").Text = "'" & FormulaEscape(Request.QueryString("MatLab_Name"), "'") & "'"
                    objRptDocument.DataDefinition.FormulaFields.Item("From_Date").Text = "'" & Format(report_fromdate, "dd/MM/yyyy") & "'"
                    objRptDocument.DataDefinition.FormulaFields.Item("To_Date").Text = "'" & Format(report_todate, "dd/MM/yyyy") & "'"
                    objRptDocument.DataDefinition.FormulaFields.Item("RateList_Name").Text = "'" & FormulaEscape(Request.QueryString("RateList_Name"), "'") & "'"
                    ' Rate rows are limited to the session user and the session company name, each
                    ' escaped for single-quoted literals. The Labour_Rate branch applies the same
                    ' filter to the same table.
                    sb_query.Append("{Rpt_MatLabLibRate.user_Name} = '" & FormulaEscape(CStr(Session("username")), "'") & "'")
                    sb_query.Append(" and {Rpt_MatLabLibRate.comp_Name} = '" & FormulaEscape(Session("CompName").ToString, "'") & "'")

                Case "Labour_Rate"
                    report_fromdate = CDate(Request.QueryString("Report_FromDate"))
                    report_todate = CDate(Request.QueryString("Report_ToDate"))
                    strReportName = "Labour_Rate.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)

                    objRptDocument.DataDefinition.FormulaFields.Item("Lib_Name").Text = "'" & FormulaEscape(Request.QueryString("Lib_Name"), "'") & "'"
                    ' MatLab_Name feeds Labour_Group here, while the material branch puts the same
                    ' parameter into Material_Group.
                    objRptDocument.DataDefinition.FormulaFields.Item("Labour_Group").Text = "'" & FormulaEscape(Request.QueryString("MatLab_Name"), "'") & "'"

                    objRptDocument.DataDefinition.FormulaFields.Item("From_Date").Text = "'" & Format(report_fromdate, "dd/MM/yyyy") & "'"
                    objRptDocument.DataDefinition.FormulaFields.Item("To_Date").Text = "'" & Format(report_todate, "dd/MM/yyyy") & "'"
                    objRptDocument.DataDefinition.FormulaFields.Item("RateList_Name").Text = "'" & FormulaEscape(Request.QueryString("RateList_Name"), "'") & "'"


                    sb_query.Append("{Rpt_MatLabLibRate.user_Name} = '" & FormulaEscape(CStr(Session("username")), "'") & "'")
                    sb_query.Append(" and {Rpt_MatLabLibRate.comp_Name} = '" & FormulaEscape(Session("CompName").ToString, "'") & "'")


                ' This branch only loads BalanceCost.rpt. It appends nothing, so the final
                ' assignment gives the report an empty selection formula.
                Case "BalanceCost"
                    If objUrlMessage.GetParam("hostname", "") IsNot Nothing Then hostname = objUrlMessage.GetParam("hostname", "")
                    If objUrlMessage.GetParam("login_name", "") IsNot Nothing Then login_name = objUrlMessage.GetParam("login_name", "")
                    If objUrlMessage.GetParam("Projectno", "") IsNot Nothing Then strProjectno = objUrlMessage.GetParam("Projectno", "")

                    strReportName = "BalanceCost.rpt"
                    strpath = ReportCall(strReportName)
                    objRptDocument.Load(strpath)


            End Select
        End If
        ' Applied for every branch. Branches that appended nothing, such as UserRights,
        ' LoginRights and BalanceCost, get an empty string as their selection formula.
        objRptDocument.RecordSelectionFormula = sb_query.ToString
        ShowReport(objRptDocument)
    End Sub
    ''' <summary>
    ''' Builds the whole report on each page load. Any exception from parsing, loading or logon is
    ''' passed to ExceptionHandler with "User=" followed by the session user name, so the page shows
    ''' a message instead of failing.
    ''' </summary>
    Protected Sub ReportViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            DisplayReport()
        Catch ex As Exception
            Dim expMsg As New Text.StringBuilder
            expMsg.Append("User=" & Session("username"))
            ExceptionHandler(ex, expMsg.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Closes and disposes the page-level document at the end of every request, then forces a full
    ''' garbage collection. The document is not reused across requests.
    ''' </summary>
    Public Sub ViewReport_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objReportDocument.Close()
        objReportDocument.Dispose()
        GC.Collect()
    End Sub

End Class
