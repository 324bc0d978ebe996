Imports System.Configuration
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Text


''' <summary>
''' Renders a Crystal report chosen by the query string. On Load, DisplayReport reads "FileName" to
''' pick a report file and builds its record selection formula and formula field values from further
''' query values, setting the back link for some reports. ShowReport then points every table of the
''' document at the database named in the app settings and binds it to the viewer. Any exception
''' raised on the way reaches ExceptionHandler and is shown in the message label. On Unload the
''' document held as the viewer's ReportSource is closed and disposed, so cleanup only covers a
''' document that ShowReport actually handed to the viewer.
''' </summary>
Public Class ViewReport
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents hlinkBack As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CrystalReportViewer1 As Global.CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents hdParentPage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Applies one shared ConnectionInfo, built from the "Reports*" app settings, to the loaded
    ''' document and then gives the document to the viewer. DisplayReport calls it last, after the
    ''' file, selection formula and formula fields are already set.
    ''' </summary>
    Private Sub ShowReport(ByVal rptDoc As ReportDocument)
        Dim conInfo As New ConnectionInfo
        conInfo.DatabaseName = ConfigurationManager.AppSettings("ReportsInitialCatalog").ToString
        conInfo.ServerName = ConfigurationManager.AppSettings("ReportsDatasourceName").ToString
        ' A missing setting makes ToString throw, and CBool accepts only boolean text such as
        ' "True" or "False"; any other value throws InvalidCastException, which the Load handler
        ' catches.
        conInfo.IntegratedSecurity = CBool(ConfigurationManager.AppSettings("ReportsIntegratedSecurity").ToString)
        ' User name and password are only supplied when integrated security is off, compared
        ' case-insensitively after trimming, so " false " also counts.
        If "FALSE" = ConfigurationManager.AppSettings("ReportsIntegratedSecurity").ToString.Trim.ToUpper Then
            conInfo.UserID = ConfigurationManager.AppSettings("ReportsUserID").ToString
            conInfo.Password = ConfigurationManager.AppSettings("ReportsPassword").ToString
        End If

        Dim tblReport As CrystalDecisions.CrystalReports.Engine.Table
        Dim tblLogOnInfo As TableLogOnInfo
        ' Every table gets the same connection, so each one queries the configured server and
        ' catalog rather than the one stored in the .rpt file.
        For Each tblReport In rptDoc.Database.Tables
            ' Editing the copy returned by LogOnInfo has no effect on its own; it only takes hold
            ' through ApplyLogOnInfo below.
            tblLogOnInfo = tblReport.LogOnInfo
            tblLogOnInfo.ConnectionInfo = conInfo
            tblReport.ApplyLogOnInfo(tblLogOnInfo)
        Next

        ' Hides the Crystal logo and the group-tree toggle before the document is bound.
        CrystalReportViewer1.HasCrystalLogo = False
        CrystalReportViewer1.HasToggleGroupTreeButton = False
        CrystalReportViewer1.ReportSource = rptDoc
        CrystalReportViewer1.DataBind()
    End Sub

    ''' <summary>
    ''' Turns an exception into the label text returned by Services.ErrorHandlingService, passing
    ''' along optional context such as the current user.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exHandler As Exception
            ' If the error service itself throws, the handler's exception text is written straight
            ' into the response under a red heading, so some error output always reaches the page.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exHandler.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Every failure in DisplayReport or ShowReport ends up here, including missing query keys, bad
    ''' numbers and report load errors. The session user name is appended as context for the error
    ''' service.
    ''' </summary>
    Protected Sub ViewReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            DisplayReport()
        Catch ex As Exception
            Dim sbInfo As New StringBuilder
            sbInfo.Append("User=" & Session("username"))
            sbInfo.Append("; ConnName=HighriseEnggWebConnectionString")
            ExceptionHandler(ex, sbInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after rendering and releases the report engine's resources for this request. TryCast
    ''' yields Nothing when no document was ever bound, for example when FileName was absent, so
    ''' nothing is closed then.
    ''' </summary>
    Protected Sub ViewReport_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Dim rptLoaded As ReportDocument = TryCast(CrystalReportViewer1.ReportSource, ReportDocument)
        If rptLoaded IsNot Nothing Then
            rptLoaded.Close()
            rptLoaded.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Selects the report from FileName and fills strSelectionFormula plus any formula fields. The
    ''' order matters: formula fields can only be set after rptDoc.Load, and the selection formula
    ''' is applied after the Select block.
    ''' </summary>
    Private Sub DisplayReport()
        Dim dtReportFromDate As Date
        Dim dtReportToDate As Date
        Dim intLib_No As Integer
        Dim intProjectID As Integer
        Dim intId As Integer
        Dim strSelectedCategory As String
        Dim intTaskno As Integer
        Dim rptDoc As New ReportDocument
        ' Copies the query string into a case-insensitive dictionary. Its Item throws
        ' KeyNotFoundException for an absent key, whereas Request.QueryString returns Nothing, so
        ' cases that read through dictData need all their keys present.
        Dim dictData As Dictionary(Of String, Object) = Request.QueryString.AllKeys.ToDictionary(Function(strKey) strKey, Function(strKey) CObj(Request.QueryString(strKey)), StringComparer.OrdinalIgnoreCase)
        Dim strSelectionFormula As New StringBuilder
        Dim Iduser As String
        Dim strHostName As String
        ' Holds the session user by default; the VarianceReport case overwrites it with the
        ' login_name query value.
        Dim strUsername As String = Session("username")
        Dim strProjectName, strReportPath, strReportName, strSelectedItem As String
        Dim strQuote As String = """"
        Dim dblBuiltUpArea As Double
        Dim strTaskname As String
        Dim strTreeIDForSQL As String
        Dim intSubmissionID As Integer
        Dim intSubmissionNo As Integer

        If Not Request.QueryString("FileName") Is Nothing Then
            strSelectionFormula = New StringBuilder
            ' The match is exact and case-sensitive after trimming. An unrecognised name loads no
            ' report and leaves the formula empty.
            Select Case Request.QueryString("FileName").ToString.Trim
                Case "CategoryBudget"
                    ' Example: Report_ProjectID=12 and Report_Taskno=3 give "{Project.Projno}=12
                    ' and {CatBudget.Proj_no}=12 and {CatBudget.TaskNo}=3".
                    intProjectID = Convert.ToInt32(dictData.Item("Report_ProjectID"))
                    intTaskno = Convert.ToInt32(dictData.Item("Report_Taskno"))
                    hlinkBack.NavigateUrl = "~/Transactions/CategoryBudget.aspx?tab=0"
                    strReportPath = Server.MapPath("~/Reports/CatBudget.rpt")
                    rptDoc.Load(strReportPath)
                    strSelectionFormula.Append("{Project.Projno}=" & intProjectID & " and {CatBudget.Proj_no}=" & intProjectID & " and {CatBudget.TaskNo}=" & intTaskno & "")

                Case "MaterialLibrary"
                    ' Convert.ToInt32 turns a missing Lib_No, which arrives as Nothing, into 0
                    ' instead of throwing.
                    intLib_No = Convert.ToInt32(Request.QueryString("Lib_No"))
                    strReportPath = Server.MapPath("~/Reports/material.rpt")
                    rptDoc.Load(strReportPath)
                    ' Single quotes in Tree_Id are doubled, and the "+'*'" makes the like test a
                    ' prefix match. With Lib_No=5 and Tree_Id=01.02 the formula matches every
                    ' Tree_Id that starts with 01.02 in library 5.
                    strSelectionFormula.Append("{material_lib1.Lib_No}= " & intLib_No & " and {material_lib1.Tree_Id} like '" & Replace(Request.QueryString("Tree_Id"), "'", "''") & "'+'*'")

                Case "LabourLibrary"
                    intLib_No = Convert.ToInt32(Request.QueryString("Lib_No"))
                    strReportPath = Server.MapPath("~/Reports/Labour.rpt")
                    rptDoc.Load(strReportPath)
                    ' Limited to rows whose Lib_child_no is 0, besides the same library and
                    ' Tree_Id prefix filter as the other library reports.
                    strSelectionFormula.Append("{labour_lib.Lib_child_no}=0 and {labour_lib.Lib_No} = " & intLib_No & " and {labour_lib.Tree_Id} like '" & Replace(Request.QueryString("Tree_Id"), "'", "''") & "'+'*'")

                Case "EquipmentLibrary"
                    intLib_No = Convert.ToInt32(Request.QueryString("Lib_No"))
                    strReportPath = Server.MapPath("~/Reports/equipment.rpt")
                    rptDoc.Load(strReportPath)
                    ' Unlike the material and labour cases, Tree_Id is trimmed first, so a missing
                    ' Tree_Id throws here.
                    strSelectionFormula.Append("{Equip_lib1.Lib_No} = " & intLib_No & " and {Equip_lib1.Tree_Id} like '" & Replace(Request.QueryString("Tree_Id").ToString.Trim, "'", "''") & "'+'*'")

                Case "TaskLibrary"
                    intLib_No = Convert.ToInt32(Request.QueryString("Lib_No"))
                    strReportPath = Server.MapPath("~/Reports/Task_Lib.rpt")
                    rptDoc.Load(strReportPath)
                    strSelectionFormula.Append("{Task_Lib.Lib_No} = " & intLib_No & " and {Task_Lib.Tree_Id} like '" & Replace(Request.QueryString("Tree_Id").ToString.Trim, "'", "''") & "'+'*'")

                Case "EngineeringReports"
                    intId = Convert.ToInt32(dictData.Item("ReportId"))
                    intProjectID = Convert.ToInt32(dictData.Item("Projectno"))
                    hlinkBack.NavigateUrl = "~/ReportPages/EngineeringReports.aspx?tab=1&SelectedReport=" & intId & "&Projectno=" & intProjectID & ""
                    strReportName = ""
                    ' Maps ReportId 1 to 8 onto a report file. Any other id leaves strReportName
                    ' empty, so no report file is named for the load that follows.
                    Select Case intId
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

                    strReportPath = Server.MapPath("~/Reports/" & strReportName)
                    rptDoc.Load(strReportPath)

                    ' Builds a prefix match on the raw Pattern value in double quotes. For
                    ' example, Pattern=01 gives {TASK.Tree_Id} like "01*".
                    strSelectionFormula.Append("{TASK.Tree_Id} like " & strQuote & dictData.Item("Pattern") & "*" & strQuote & "")

                Case "MIS"
                    intId = Convert.ToInt32(dictData.Item("ReportId"))
                    intProjectID = Convert.ToInt32(dictData.Item("Projectno"))
                    ' The query text is converted implicitly to Date using the server's culture;
                    ' text that cannot be parsed throws InvalidCastException.
                    dtReportFromDate = dictData.Item("Report_FromDate")
                    dtReportToDate = dictData.Item("Report_ToDate")
                    hlinkBack.NavigateUrl = "~/ReportPages/MIS.aspx?tab=5&id=1&ReportId=" & intId & "&Projectno=" & intProjectID & "&Report_FromDate=" & dtReportFromDate & "&Report_ToDate=" & dtReportToDate & ""
                    strReportName = ""
                    Select Case intId
                        Case 1
                            strReportName = "MatReqProjectwise.rpt"
                            ' Dates are passed as Crystal date(year,month,day) built from their
                            ' parts, so the formula does not depend on how the culture formats
                            ' dates. A row qualifies when its start date minus the material
                            ' inspection lead time falls within the range.
                            strSelectionFormula.Append("{TASK.Start_date}-{Material_lib.Inspection_Lead_Time} in date(" & dtReportFromDate.Year & "," & dtReportFromDate.Month & " ," & dtReportFromDate.Day & ") to date(" & dtReportToDate.Year & "," & dtReportToDate.Month & " ," & dtReportToDate.Day & ") and {TASK.PROJNO}=" & intProjectID & "")
                        Case 2
                            strReportName = "LabAmtReqProjectwise.rpt"
                            ' Keeps tasks of the project whose finish date lies between the two
                            ' dates inclusive. ReportId values other than 1 and 2 leave both the
                            ' file name and the formula empty.
                            strSelectionFormula.Append("{TASK.Finish_Date} >= date(" & dtReportFromDate.Year & "," & dtReportFromDate.Month & " ," & dtReportFromDate.Day & ") and  {TASK.Finish_Date}<= date(" & dtReportToDate.Year & "," & dtReportToDate.Month & " ," & dtReportToDate.Day & ") and {TASK.PROJNO}=" & intProjectID & "")
                    End Select
                    strReportPath = Server.MapPath("~/Reports/" & strReportName)
                    rptDoc.Load(strReportPath)

                    ' Shows the range on the report as quoted string literals in day/month/year
                    ' order. This needs the loaded document, which is why it comes after Load.
                    rptDoc.DataDefinition.FormulaFields("Fromdate").Text = "'" & Format(dtReportFromDate, "dd/MM/yyyy") & "'"
                    rptDoc.DataDefinition.FormulaFields("ToDate").Text = "'" & Format(dtReportToDate, "dd/MM/yyyy") & "'"

                Case "BuiltUpReports"
                    intId = Convert.ToInt32(dictData.Item("ReportId"))
                    intProjectID = Convert.ToInt32(dictData.Item("ProjectNo"))
                    dblBuiltUpArea = Convert.ToDouble(dictData.Item("BuiltUpArea"))
                    strTreeIDForSQL = dictData.Item("TreeID").ToString.Trim
                    strTaskname = dictData.Item("TaskName").ToString.Trim
                    hlinkBack.NavigateUrl = "~/ReportPages/BuiltUpReports.aspx?tab=1&SelectedReport=" & intId & "&Projectno=" & intProjectID & ""
                    ' Every built-up report receives the area through the "Builtup" formula field
                    ' as plain number text, and a Tree_Id prefix filter. Each case also sets
                    ' RecordSelectionFormula itself, and the end of the method sets the same text
                    ' again.
                    Select Case intId
                        Case 1
                            strReportPath = Server.MapPath("~/Reports/MatConsumptionBuiltUpAreawise.rpt")
                            rptDoc.Load(strReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = dblBuiltUpArea.ToString.Trim
                            strSelectionFormula.Append("{V_MatReqCategoryWise.Tree_Id} like " & strQuote & strTreeIDForSQL & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = strSelectionFormula.ToString

                        Case 2
                            strReportPath = Server.MapPath("~/Reports/MatCostBreakUp1.rpt")
                            rptDoc.Load(strReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = dblBuiltUpArea.ToString.Trim
                            strSelectionFormula.Append("{TASK.Tree_Id} like " & strQuote & strTreeIDForSQL & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = strSelectionFormula.ToString

                        Case 3
                            strReportPath = Server.MapPath("~/Reports/TaskCostBreakUp.rpt")
                            rptDoc.Load(strReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = dblBuiltUpArea.ToString.Trim
                            strSelectionFormula.Append("{TASK.Tree_Id} like " & strQuote & strTreeIDForSQL & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = strSelectionFormula.ToString

                        Case 4
                            strReportPath = Server.MapPath("~/Reports/LabCostBreakUp.rpt")
                            rptDoc.Load(strReportPath)
                            rptDoc.DataDefinition.FormulaFields("Builtup").Text = dblBuiltUpArea.ToString.Trim
                            ' The task name is doubled-quote escaped and wrapped in single quotes
                            ' so that the report formula reads it as a string literal.
                            rptDoc.DataDefinition.FormulaFields("Task_Name").Text = "'" & Replace(strTaskname.ToString.Trim, "'", "''") & "'"
                            strSelectionFormula.Append("{TASK.Tree_Id} like " & strQuote & strTreeIDForSQL & "*" & strQuote & "")
                            rptDoc.RecordSelectionFormula = strSelectionFormula.ToString
                    End Select

                Case "VarianceReport"
                    intId = Convert.ToInt32(dictData.Item("ReportId"))
                    strHostName = dictData.Item("hostname")
                    strUsername = dictData.Item("login_name")
                    ' Taskno converts implicitly from the query text, and non-numeric text throws
                    ' InvalidCastException.
                    intTaskno = dictData.Item("Taskno")
                    intProjectID = Convert.ToInt32(dictData.Item("Projectno"))
                    strProjectName = dictData.Item("ProjectName")
                    strSelectedCategory = dictData.Item("SelectedCategory")
                    strSelectedItem = dictData.Item("strSelectedItem")

                    hlinkBack.NavigateUrl = "~/ReportPages/TaskVarianceReport.aspx?tab=1&SelectedCategory=" & strSelectedCategory.ToString.Trim & "&SelectedItem=" & intId.ToString.Trim & "&Projectno=" & intProjectID & ""

                    strReportName = ""
                    ' Ids 1 and 2 share one report file and differ only through Summary_Val
                    ' further down; id 3 uses the material variance file.
                    Select Case intId
                        Case 1
                            strReportName = "Rpt_taskvariance.rpt"
                        Case 2
                            strReportName = "Rpt_taskvariance.rpt"

                        Case 3 'Material Variance
                            strReportName = "Rpt_taskvariance_Mat.rpt"

                    End Select
                    ' Rows are restricted to the hostname and login name taken from the query
                    ' string.
                    strSelectionFormula.Append(" {Rpt_taskvariance.hostname} = '" & strHostName & "' And {Rpt_taskvariance.login_name} = '" & strUsername & "'")

                    ' The string is compared numerically, so "0" skips the extra filter and
                    ' non-numeric text throws InvalidCastException. Otherwise the category value
                    ' filters Taskno.
                    If strSelectedCategory <> 0 Then
                        strSelectionFormula.Append(" and {Rpt_taskvariance.Taskno} = " & strSelectedCategory & " ")
                    End If
                    strReportPath = Server.MapPath("~/Reports/" & strReportName)

                    rptDoc.Load(strReportPath)
                    ' The heading receives the task number as a quoted string.
                    rptDoc.DataDefinition.FormulaFields("Heading").Text = "'" & intTaskno & "'"
                    ' Task number 0 labels the report "<project> - ALL TASK"; otherwise the
                    ' selected item name follows the project name.
                    If (intTaskno = 0) Then
                        rptDoc.DataDefinition.FormulaFields("Tasknm").Text = "'" & Replace(strProjectName, "'", "''") & " - ALL TASK'"
                    Else
                        rptDoc.DataDefinition.FormulaFields("Tasknm").Text = "'" & Replace(strProjectName, "'", "''") & " - " & Replace(strSelectedItem, "'", "''") & "'"
                    End If

                    ' Summary_Val is '0' for id 1 and '1' for id 2; id 3 keeps whatever the report
                    ' file defines.
                    If (intId = 1) Then
                        rptDoc.DataDefinition.FormulaFields("Summary_Val").Text = "'0'"
                    ElseIf (intId = 2) Then
                        rptDoc.DataDefinition.FormulaFields("Summary_Val").Text = "'1'"
                    End If

                Case "RERAForm1"
                    ' This case reads the key "Submission_Id", while RERAForm2 reads
                    ' "SubmissionId". A missing key becomes 0 through Convert.ToInt32.
                    intSubmissionID = Convert.ToInt32(Request.QueryString("Submission_Id"))
                    strReportPath = Server.MapPath("~/Reports/Rera_Form1.rpt")
                    rptDoc.Load(strReportPath)
                    strSelectionFormula.Append("{RERA_Submission.Submission_Id} = " & intSubmissionID & "")

                Case "RERAForm2"
                    intSubmissionNo = Convert.ToInt32(Request.QueryString("SubmissionId"))
                    strReportPath = Server.MapPath("~/Reports/Rera_Form2.rpt")
                    rptDoc.Load(strReportPath)
                    strSelectionFormula.Append("{RERA_Submission.Submission_Id} = " & intSubmissionNo & "")

                Case "MB_Steel"
                    If Not IsNothing(Request.QueryString("MbId")) Then
                        Iduser = Request.QueryString("MbId")
                    End If
                    strReportName = "TaskMB.Rpt"
                    ' Each comma-separated MbId piece goes through Val, so only a numeric value
                    ' enters the list. Example: "3,x,12abc" gives "{TaskMB.TaskMB_Id} in
                    ' [3,0,12]", and a missing MbId gives "in [0]".
                    strSelectionFormula.Append("{TaskMB.TaskMB_Id} in [" & String.Join(",", (Iduser & "").Split(","c).Select(Function(strId) Val(strId).ToString())) & "]")
                    ' The path comes from Services.ReportCall instead of Server.MapPath as in the
                    ' other cases.
                    strReportPath = Services.ReportCall(strReportName)
                    rptDoc.Load(strReportPath)

            End Select
        End If

        ' Applied once for every case after its Select branch, so cases that only append to
        ' strSelectionFormula still take effect. An empty builder yields an empty formula.
        rptDoc.RecordSelectionFormula = strSelectionFormula.ToString
        ShowReport(rptDoc)
    End Sub

End Class
