Imports BusinessLogicLayer
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Web.Mail
Imports System.Data.OleDb
Imports System.Text
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports HighriseEntityFramework
Imports System.Web.Script.Services
Imports System.Collections.Generic
Imports System.Math

Partial Class Transactions_BudgetEntry
    Inherits PageBase

    ''' <summary>
    ''' Runs the base page's load first, then fills the project dropdown. Any exception is caught
    ''' here and reported through ExceptionHandler, tagged with the session's user name.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
        ' Binds only on the first request, so a postback keeps the user's current dropdown
        ' selection instead of rebuilding the list.
        If Not IsPostBack Then
            BindProject()
        End If
        Catch ex As Exception
            ' Extra context for the error report is just "User=" followed by the session's
            ' username, so the logged entry shows who hit the failure.
            Dim strError As New Text.StringBuilder
            strError.Append("User=" & Session("username"))
            ExceptionHandler(ex, strError.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a failure on the page. The message text comes from Services.ErrorHandlingService. If
    ''' that step throws in turn, the second exception is written straight into the response as a
    ''' red heading followed by its full text.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As System.Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMsg.Visible = True
            ' The label is made visible before its text is set. If the error service throws, the
            ' label stays visible but empty and the fallback below takes over.
            lblErrorMsg.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch Ex2 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & Ex2.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Loads every project visible to the session user and keeps only those whose Use_BudgetLock is
    ''' 4. It binds them to ddlProject with ProjNo as value and ProjNM as text, then adds a
    ''' "--Select Project--" entry with value 0 at the top.
    ''' </summary>
    Public Sub BindProject()
        Dim objProj As New BusinessLogicLayer.ProjectBL
        Dim ds As New DataSet
        ' Asks for up to 10000 projects starting at 0, with empty filter and sort text, scoped to
        ' the session GUID and UserId. The result holds the list in table 0 and a count in table
        ' 1.
        ds = objProj.GetAllProjects("", 0, 10000, "", SessionManager.GUID, Session("UserId"))
        Dim dv As DataTable
        Dim Record As Integer = 0
        ' Record takes the first cell of table 1 when that table has any rows; otherwise it stays
        ' 0.
        If ds.Tables(1) IsNot Nothing Then
            If ds.Tables(1).Rows.Count > 0 Then
                Record = CInt(ds.Tables(1).Rows(0).Item(0))
            End If
        End If
        dv = ds.Tables(0)
        'Project Information
        If (dv IsNot Nothing AndAlso dv.Rows.Count > 0) Then
            Try
                ' CopyToDataTable throws when no row matches the filter, so a project list with no
                ' budget-locked projects lands in the Catch below.
                dv = dv.Select("Use_BudgetLock = 4").CopyToDataTable()
            Catch ex As Exception
                ' An empty clone keeps the ProjNo and ProjNM columns, so the binding below still
                ' finds its value and text fields and the dropdown ends up with only the
                ' placeholder.
                dv = ds.Tables(0).Clone()
            End Try
        End If
        ddlProject.DataSource = dv
        ddlProject.DataValueField = dv.Columns("ProjNo").ToString
        ddlProject.DataTextField = dv.Columns("ProjNM").ToString
        ddlProject.DataBind()
        ' The placeholder is inserted after DataBind so binding does not wipe it. Its value "0" is
        ' the "no project chosen" marker.
        Dim Listitem As New ListItem
        Listitem.Text = "--Select Project--"
        Listitem.Value = CStr(0)
        ddlProject.Items.Insert(0, Listitem)
    End Sub
#Region "Get Budget Amount Approved on Item Amount----- 27 May 2011"
    ''' <summary>
    ''' Page method returning the budget rows of a project's WBS tasks as JSON text. Each row
    ''' becomes a string-to-string dictionary of every column plus ParentId and LevelId. Parent 0
    ''' requests the top level; any other value requests that task's children.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function GetAllData(ByVal ProjNo As Integer, ByVal Parent As Integer, ByVal identification As Integer) As String
        Dim objLib As New BusinessLogicLayer.ProjectBL
        Dim dtSplitedWbs As New DataTable
        Dim dtWbs As New DataTable
        Dim i, j As Integer
        Dim ParentId, Level, initialLevel As Integer
        ' Clears the project id kept in session on every load. SaveBudgetData,
        ' ApproveWbsTransaction and DeleteWbsTransaction set it again.
        HttpContext.Current.Session("ProjectId") = Nothing
        Dim objSerial As New System.Web.Script.Serialization.JavaScriptSerializer
        Dim Rows As Dictionary(Of String, String)
        Dim ParentRows As Dictionary(Of String, String)
        Dim WBS As List(Of Dictionary(Of String, String))
        WBS = New List(Of Dictionary(Of String, String))
        Dim strValue As String()
        Dim j1 As String
        Dim Message As String

        i = 0
        ' The two branches fetch and reshape the rows the same way. They differ in output: Parent
        ' 0 adds a header dictionary and keeps rows in their fetched order, while a child request
        ' has no header and emits rows last to first.
        If Parent = 0 Then
            ' identification 0 uses GetTaskBudgetDetails; any other value uses the identification
            ' variant of the same lookup.
            If identification = 0 Then
                dtWbs = objLib.GetTaskBudgetDetails(ProjNo, Parent)

            Else
                dtWbs = objLib.SP_Web_GetTaskBudgetDetails_identification(ProjNo, Parent)
            End If

            ' Clone copies only the schema, so every reshaped row is rebuilt column by column from
            ' the fetched table.
            dtSplitedWbs = dtWbs.Clone()
            For i = 0 To dtWbs.Rows.Count - 1
                Dim drSplited As DataRow
                drSplited = dtSplitedWbs.NewRow()
                drSplited("Task_No") = dtWbs.Rows(i).Item("Task_No")
                drSplited("Task_Name") = dtWbs.Rows(i).Item("Task_Name")
                drSplited("Tree_id") = dtWbs.Rows(i).Item("Tree_id")
                drSplited("Task_type") = dtWbs.Rows(i).Item("Task_type")
                drSplited("Task_Status_Id") = dtWbs.Rows(i).Item("Task_Status_Id")
                drSplited("Task_Status") = dtWbs.Rows(i).Item("Task_Status")
                drSplited("LibTaskNo") = dtWbs.Rows(i).Item("LibTaskNo")
                drSplited("Parent") = dtWbs.Rows(i).Item("Parent")
                ' Format with "0" renders Built_Up with no decimals. For example, 12.6 becomes
                ' "13".
                drSplited("Built_Up") = Format(dtWbs.Rows(i).Item("Built_Up"), "0")
                ' Money and rate columns follow one pattern: DBNull becomes 0, anything else
                ' becomes text with two decimals. For example, 1500 becomes "1500.00".
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_Rate")) = True Then
                    drSplited("Budget_Rate") = 0
                Else
                    drSplited("Budget_Rate") = Format(dtWbs.Rows(i).Item("Budget_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_Amt")) = True Then
                    drSplited("Budget_Amt") = 0
                Else
                    drSplited("Budget_Amt") = Format(dtWbs.Rows(i).Item("Budget_Amt"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_Allocated")) = True Then
                    drSplited("Budget_Allocated") = 0
                Else
                    drSplited("Budget_Allocated") = Format(dtWbs.Rows(i).Item("Budget_Allocated"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("BudgetAllocated_Rate")) = True Then
                    drSplited("BudgetAllocated_Rate") = 0
                Else
                    drSplited("BudgetAllocated_Rate") = Format(dtWbs.Rows(i).Item("BudgetAllocated_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Est_Allocated_Rate")) = True Then
                    drSplited("Est_Allocated_Rate") = 0
                Else
                    drSplited("Est_Allocated_Rate") = Format(dtWbs.Rows(i).Item("Est_Allocated_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Est_Allocated")) = True Then
                    drSplited("Est_Allocated") = 0
                Else
                    drSplited("Est_Allocated") = Format(dtWbs.Rows(i).Item("Est_Allocated"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("BudgetUnAllocated_Rate")) = True Then
                    drSplited("BudgetUnAllocated_Rate") = 0
                Else
                    drSplited("BudgetUnAllocated_Rate") = Format(dtWbs.Rows(i).Item("BudgetUnAllocated_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_UnAllocated")) = True Then
                    drSplited("Budget_UnAllocated") = 0
                Else
                    drSplited("Budget_UnAllocated") = Format(dtWbs.Rows(i).Item("Budget_UnAllocated"), "0.00")
                End If
                drSplited("Est_Rate") = Format(dtWbs.Rows(i).Item("Est_Rate"), "0.00")
                drSplited("Est_Amount") = Format(dtWbs.Rows(i).Item("Est_Amount"), "0.00")
                drSplited("Expended_Rate") = Format(dtWbs.Rows(i).Item("Expended_Rate"), "0.00")
                drSplited("Expended_Amount") = Format(dtWbs.Rows(i).Item("Expended_Amount"), "0.00")

                drSplited("WBSBudget_Id") = dtWbs.Rows(i).Item("WBSBudget_Id")
                dtSplitedWbs.Rows.Add(drSplited)

            Next

            ' The first dictionary maps each column name to itself, so the client receives the
            ' column list as a header row ahead of the data.
            Rows = New Dictionary(Of String, String)
            For Each col As DataColumn In dtSplitedWbs.Columns
                If i < 500 Then
                    Rows.Add(col.ColumnName, col.ColumnName)
                    i = i + 1
                Else
                    Exit For
                End If
            Next
            ' ParentId and LevelId are not database columns. They are appended to the header and
            ' to every row so the client can place rows in the tree.
            Rows.Add("ParentId", "ParentId")
            Rows.Add("LevelId", "LevelId")
            WBS.Add(Rows)
            ' Each data row gets every column as text, with DBNull sent as an empty string. The
            ' counter i resets for each row, so up to 500 columns per row are copied.
            For Each row As DataRow In dtSplitedWbs.Rows
                i = 0
                Rows = New Dictionary(Of String, String)
                For Each col As DataColumn In dtSplitedWbs.Columns
                    If i < 500 Then
                        If IsDBNull(row(col)) Then
                            Rows.Add(col.ColumnName, "")
                        Else
                            Rows.Add(col.ColumnName, row(col).ToString())
                        End If
                        i = i + 1
                    Else
                        Exit For
                    End If
                Next
                ' ParentId is the Parent argument of this request, not the row's own Parent
                ' column. Every row in one response therefore carries the same value.
                Rows.Add("ParentId", Parent.ToString())
                'level(Id)
                j1 = row("Tree_id").ToString()
                ' LevelId is the count of dot-separated parts in Tree_id minus two. For example,
                ' "1.2.3" splits into 3 parts, giving initialLevel 2 and LevelId 1; "1" gives -1.
                strValue = j1.Split("."c)
                initialLevel = strValue.Length() - 1
                Level = initialLevel - 1
                Rows.Add("LevelId", Level.ToString())
                WBS.Add(Rows)
            Next
        ElseIf Parent <> 0 Then
            ' Child rows are fetched with the same identification switch as the top level, using
            ' the parent task number.
            If identification = 0 Then
                dtWbs = objLib.GetTaskBudgetDetails(ProjNo, Parent)

            Else
                dtWbs = objLib.SP_Web_GetTaskBudgetDetails_identification(ProjNo, Parent)
            End If

            dtSplitedWbs = dtWbs.Clone()
            For i = 0 To dtWbs.Rows.Count - 1
                Dim drSplited As DataRow
                drSplited = dtSplitedWbs.NewRow()
                drSplited("Task_No") = dtWbs.Rows(i).Item("Task_No")
                drSplited("Task_Name") = dtWbs.Rows(i).Item("Task_Name")
                drSplited("Tree_id") = dtWbs.Rows(i).Item("Tree_id")
                drSplited("Task_type") = dtWbs.Rows(i).Item("Task_type")
                drSplited("Task_Status_Id") = dtWbs.Rows(i).Item("Task_Status_Id")
                drSplited("Task_Status") = dtWbs.Rows(i).Item("Task_Status")
                drSplited("LibTaskNo") = dtWbs.Rows(i).Item("LibTaskNo")
                drSplited("Parent") = dtWbs.Rows(i).Item("Parent")
                drSplited("Built_Up") = Format(dtWbs.Rows(i).Item("Built_Up"), "0")
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_Rate")) = True Then
                    drSplited("Budget_Rate") = 0
                Else
                    drSplited("Budget_Rate") = Format(dtWbs.Rows(i).Item("Budget_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_Amt")) = True Then
                    drSplited("Budget_Amt") = 0
                Else
                    drSplited("Budget_Amt") = Format(dtWbs.Rows(i).Item("Budget_Amt"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_Allocated")) = True Then
                    drSplited("Budget_Allocated") = 0
                Else
                    drSplited("Budget_Allocated") = Format(dtWbs.Rows(i).Item("Budget_Allocated"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("BudgetAllocated_Rate")) = True Then
                    drSplited("BudgetAllocated_Rate") = 0
                Else
                    drSplited("BudgetAllocated_Rate") = Format(dtWbs.Rows(i).Item("BudgetAllocated_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Est_Allocated_Rate")) = True Then
                    drSplited("Est_Allocated_Rate") = 0
                Else
                    drSplited("Est_Allocated_Rate") = Format(dtWbs.Rows(i).Item("Est_Allocated_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Est_Allocated")) = True Then
                    drSplited("Est_Allocated") = 0
                Else
                    drSplited("Est_Allocated") = Format(dtWbs.Rows(i).Item("Est_Allocated"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("BudgetUnAllocated_Rate")) = True Then
                    drSplited("BudgetUnAllocated_Rate") = 0
                Else
                    drSplited("BudgetUnAllocated_Rate") = Format(dtWbs.Rows(i).Item("BudgetUnAllocated_Rate"), "0.00")
                End If
                If Convert.IsDBNull(dtWbs.Rows(i).Item("Budget_UnAllocated")) = True Then
                    drSplited("Budget_UnAllocated") = 0
                Else
                    drSplited("Budget_UnAllocated") = Format(dtWbs.Rows(i).Item("Budget_UnAllocated"), "0.00")
                End If
                drSplited("Est_Rate") = Format(dtWbs.Rows(i).Item("Est_Rate"), "0.00")
                drSplited("Est_Amount") = Format(dtWbs.Rows(i).Item("Est_Amount"), "0.00")
                drSplited("Expended_Rate") = Format(dtWbs.Rows(i).Item("Expended_Rate"), "0.00")
                drSplited("Expended_Amount") = Format(dtWbs.Rows(i).Item("Expended_Amount"), "0.00")
                drSplited("WBSBudget_Id") = dtWbs.Rows(i).Item("WBSBudget_Id")
                dtSplitedWbs.Rows.Add(drSplited)
            Next
            ' Rows are walked from last to first, so the JSON lists children in reverse of the
            ' fetched order.
            For j = dtSplitedWbs.Rows.Count - 1 To 0 Step -1
                i = 0
                Rows = New Dictionary(Of String, String)
                For Each col As DataColumn In dtSplitedWbs.Columns
                    ' i only counts the columns of this same table, so every column is copied for
                    ' each row.
                    If i < dtSplitedWbs.Columns.Count Then
                        If IsDBNull(dtSplitedWbs.Rows(j)(col)) Then
                            Rows.Add(col.ColumnName, "")
                        Else
                            Rows.Add(col.ColumnName, dtSplitedWbs.Rows(j)(col).ToString())
                        End If
                        i = i + 1
                    Else
                        Exit For
                    End If
                Next
                Rows.Add("ParentId", Parent.ToString())
                'level(Id)
                j1 = dtSplitedWbs.Rows(j)("Tree_id").ToString()
                strValue = j1.Split("."c)
                initialLevel = strValue.Length() - 1
                Level = initialLevel - 1
                Rows.Add("LevelId", Level.ToString())
                WBS.Add(Rows)
            Next
        End If
        ' JavaScriptSerializer turns the list of dictionaries into a JSON array of objects whose
        ' values are all strings.
        Message = objSerial.Serialize(WBS)
        Return objSerial.Serialize(WBS)

        
    End Function
#End Region 'Get Budget Amount Approved on Item Amount------ 27 May 2011------------

#Region "Save Budget----- 2 june 2011"
    ''' <summary>
    ''' Page method that records one budget transaction for a task. It first checks the session
    ''' user's BudgetSave right on the project and returns a denial message if the right is missing.
    ''' Otherwise it builds a WBSBudget and hands it to WBSBudgetTrans_InsertUpdate.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function SaveBudgetData(ByVal TaskNo As Integer, ByVal BudgAmount As Double, ByVal ProjectId As String, ByVal Remark As String, ByVal Trans_Type As String, ByVal ValidTill_Date As String, ByVal Ref_Type As Integer) As String
        Dim objLib As BusinessLogicLayer.ProjectBL
        Dim WbsBudget1 As WBSBudget
        Dim Message, MessageBox As String
        Dim dtRoles As DataTable
        Dim Msgbox1 As String
        Try
            Msgbox1 = ""
            dtRoles = New DataTable
            ' Rights are looked up by session UserId, the Budget process, the project and the save
            ' action. ProjectId must be numeric text or Convert.ToInt32 throws.
            dtRoles = services.GetProcessListByUserId(HttpContext.Current.Session("UserId"), ProcessEnum.Budget, Convert.ToInt32(ProjectId), ProcessActionEnum.BudgetSave)
            If dtRoles.Rows.Count = 0 Then
                Msgbox1 = "You Don't have rights to Save Budget,Please Contact Adminiistrator !!"
            Else
                ' Only the first returned row is checked. A zero in its "right" column counts as
                ' no permission, the same as getting no rows at all.
                If dtRoles.Rows(0).Item("right") = 0 Then
                    Msgbox1 = "You Don't have rights to Save Budget,Please Contact Adminiistrator !!"
                End If
            End If
            ' Returning the denial text early means nothing is written and the session project id
            ' is left untouched.
            If String.IsNullOrEmpty(Msgbox1) = False Then
                Return Msgbox1
            End If
            HttpContext.Current.Session("ProjectId") = ProjectId
            WbsBudget1 = New WBSBudget
            objLib = New BusinessLogicLayer.ProjectBL
            ' New entries always use WBTran_Id 0, Budget_Type 4 and Ref_Id "0". Only the task,
            ' amount, remark, transaction type, validity date and Ref_Type come from the caller.
            WbsBudget1.WBTran_Id = 0
            WbsBudget1.TaskNo = TaskNo
            WbsBudget1.Budget_Type = 4
            WbsBudget1.BudgAmount = BudgAmount
            ' The client sends "N/A" when there is no remark; it is stored as an empty string. The
            ' validity date below follows the same rule.
            If Remark = "N/A" Then
                Remark = ""
            End If
            WbsBudget1.Remark = Remark
            WbsBudget1.UserName = HttpContext.Current.Session("username")
            WbsBudget1.CompName = HttpContext.Current.Session("CompName")
            WbsBudget1.Ref_Type = Ref_Type.ToString()
            WbsBudget1.Ref_Id = CStr(0)
            ' Any Trans_Type other than "1" is saved as "2".
            If Trans_Type = "1" Then
                WbsBudget1.Trans_Type = "1"
            Else
                WbsBudget1.Trans_Type = "2"
            End If

            If ValidTill_Date = "N/A" Then
                ValidTill_Date = ""
            End If
            WbsBudget1.ValidTill_Date = ValidTill_Date
            ' The text returned by the insert/update is passed back to the client inside the
            ' success message.
            MessageBox = objLib.WBSBudgetTrans_InsertUpdate(WbsBudget1)

            HttpContext.Current.Session("ProjectId") = ProjectId
            ' Builds "Success-" + insert result + "-" + raw Trans_Type + "-1". For example, result
            ' "Saved" with Trans_Type "1" gives "Success-Saved-1-1". An input of "3" is stored as
            ' "2", but "3" still appears in the message.
            Message = "Success" & "-" & MessageBox & "-" & Trans_Type & "-" & "1"
        Catch ex As SqlException
            ' Only SqlException is caught, and its first error message is returned in place of the
            ' success text. Any other exception propagates to the caller.
            Message = ex.Errors(0).Message
        End Try
        Return Message
    End Function
#End Region '“Save Budget”------2 June 2011----------

#Region " Get WBS Transaction"
    ''' <summary>
    ''' Page method listing a task's budget transactions of the given Trans_Type. Each row is mapped
    ''' into a WBSTransaction, which the page-method framework serializes to JSON.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function GetWBSTransaction(ByVal TaskNo As Integer, ByVal Trans_Type As Integer) As WBSTransaction()

        Dim objWbs As New HighriseEntityFramework.WBSBudget
        Dim dtWbs As New DataTable
        Dim dtWbstransaction As New DataTable
        Dim objProj As New BusinessLogicLayer.ProjectBL
        dtWbs = objProj.GetWBSTransaction(TaskNo, Trans_Type)
        Dim listWbsTran As New List(Of WBSTransaction)
        For Each drWbs As DataRow In dtWbs.Rows
            Dim oWbsTran As New WBSTransaction
            oWbsTran.WBTrans_Id = Convert.ToInt32(drWbs("WBTrans_Id").ToString())
            ' A null amount becomes the text "0"; otherwise the amount is rounded to two decimals,
            ' so 10.456 becomes 10.46.
            If IsDBNull(drWbs("Trans_Amt")) = True Then
                oWbsTran.Trans_Amt = "0"
            Else
                oWbsTran.Trans_Amt = Round(drWbs("Trans_Amt"), 2)
            End If
            oWbsTran.Remark = drWbs("Remark").ToString()
            oWbsTran.Status_Name = drWbs("Status_Name").ToString()
            oWbsTran.Status = drWbs("Status").ToString()
            ' Rate keeps four decimals while Qty keeps two. Entry and validity dates are passed on
            ' as their default text form.
            oWbsTran.Rate = Round(drWbs("Rate"), 4)
            oWbsTran.Qty = Round(drWbs("Qty"), 2)
            oWbsTran.Entry_Date = drWbs("Entry_Date").ToString()
            oWbsTran.Enter_By = drWbs("User_Name").ToString()
            oWbsTran.Approved_By = drWbs("Approved_By").ToString()
            oWbsTran.Parent_Build_Up = drWbs("Parent_Built_up").ToString()
            oWbsTran.Trans_Type = drWbs("Trans_Type").ToString()
            oWbsTran.ValidTill_Date = drWbs("ValidTill_Date").ToString()
            listWbsTran.Add(oWbsTran)
        Next
        Return listWbsTran.ToArray()

    End Function
#End Region ' Get WBS Transaction

#Region " Approve Wbs Transaction"
    ''' <summary>
    ''' Approves one budget transaction under the session's user and company names. It returns JSON
    ''' text with a Result of "Success", or "Error" plus ErrorDesc.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function ApproveWbsTransaction(ByVal TransId As String, ByVal ProjectId As String) As String
        Dim objLib As New BusinessLogicLayer.ProjectBL
        Dim Result As String
        ' TransId is converted before the Try, so non-numeric text throws instead of producing the
        ' error JSON.
        Dim tarnsactionId As Integer = Convert.ToInt32(TransId)
        Dim UserName As String = HttpContext.Current.Session("username")
        Dim Compname As String = HttpContext.Current.Session("CompName")
        HttpContext.Current.Session("ProjectId") = ProjectId
        Try
            ' The session project id is set before this call, so it is updated even when approval
            ' fails.
            objLib.ApproveWbsTransaction(tarnsactionId, UserName, Compname)
            Result = "{""Result"":""Success""}"
        Catch ex As Exception
            ' For a SqlException the first SQL error message is reported; for any other exception
            ' its own Message is used. The text is concatenated into the JSON string as it is.
            Result = "{""Result"":""Error"",""ErrorDesc"":""" & If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) & """}"
        End Try
        Return Result
    End Function
#End Region ' Approve Wbs Transaction

#Region " Delete Wbs Transaction"
    ''' <summary>
    ''' Deletes one budget transaction by id and reports the outcome in the same JSON shape as
    ''' ApproveWbsTransaction.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function DeleteWbsTransaction(ByVal TransId As String, ByVal ProjectId As String) As String
        Dim objLib As New BusinessLogicLayer.ProjectBL
        Dim Result As String
        ' As in the approve method, a non-numeric TransId throws before the Try and never reaches
        ' the error JSON.
        Dim tarnsactionId As Integer = Convert.ToInt32(TransId)
        Dim UserName As String = HttpContext.Current.Session("username")
        Dim Compname As String = HttpContext.Current.Session("CompName")
        HttpContext.Current.Session("ProjectId") = ProjectId
        Try
            objLib.DeleteWbsTransaction(tarnsactionId)
            Result = "{""Result"":""Success""}"
        Catch ex As Exception
            Result = "{""Result"":""Error"",""ErrorDesc"":""" & If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) & """}"
        End Try
        Return Result
    End Function
#End Region ' Delete Wbs Transaction

#Region "Approve Wbs TransactionValidate----29 May 2012"

    ''' <summary>
    ''' Tells the client whether the session user may approve budgets on the project. It returns the
    ''' text "true" or "False", which differ in case, so client checks must compare against these
    ''' exact strings.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function ApproveWbsTransactionValidate(ByVal ProjectId As String) As String
        Dim dtRoles As DataTable
        dtRoles = New DataTable
        ' The same rights lookup as in SaveBudgetData, but for the approve action. No rows, or a
        ' zero "right" in the first row, means "False".
        dtRoles = services.GetProcessListByUserId(HttpContext.Current.Session("UserId"), ProcessEnum.Budget, Convert.ToInt32(ProjectId), ProcessActionEnum.BudgetApprove)
        If dtRoles.Rows.Count = 0 Then
            Return "False"
        Else
            If dtRoles.Rows(0).Item("right") = 0 Then
                Return "False"
            Else
                Return "true"
            End If
        End If
    End Function

#End Region '---Approve Wbs Transaction----29 May 2012

#Region " Get WbsBudget Details"

    ''' <summary>
    ''' Returns the approved, released, balance-to-release and consumed budget figures for one WBS
    ''' budget id, one WBSBalanceDetails per row.
    ''' </summary>
    <WebMethod()> _
   <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
Public Shared Function GetWBSBudgetDetails(ByVal WB_Id As Integer) As WBSBalanceDetails()
        Dim dtWbstransaction As New DataTable
        Dim objProj As New BusinessLogicLayer.ProjectBL
        dtWbstransaction = objProj.GetWBSBudgetDetails(WB_Id)
        Dim listWbsTran As New List(Of WBSBalanceDetails)
        For Each drWbs As DataRow In dtWbstransaction.Rows
            Dim oWbsTran As New WBSBalanceDetails
            ' Each value goes through ToString before Convert.ToDecimal, so a DBNull column
            ' becomes empty text and makes the conversion throw.
            oWbsTran.Approved_Budget = Convert.ToDecimal(drWbs("Approved_Budget").ToString())
            oWbsTran.Release_Approved_Budget = Convert.ToDecimal(drWbs("Release_Approved_Budget").ToString())
            oWbsTran.Balance_to_Release_Budget = Convert.ToDecimal(drWbs("Balance_to_Release_Budget").ToString())

            oWbsTran.Consumed_Budget = Convert.ToDecimal(drWbs("Consumed_Budget").ToString())
            listWbsTran.Add(oWbsTran)
        Next
        Return listWbsTran.ToArray()
    End Function
#End Region '-- Get WbsBudget Details

#Region "Budget close GetWBSBudgetDetails-- ------7 oct 2013"

    ''' <summary>
    ''' Returns the closing figures for one WBS budget id: the last released budget, its consumption
    ''' and the remaining balance.
    ''' </summary>
    <WebMethod()> _
  <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
Public Shared Function GetCloseWBSBudgetDetails(ByVal WB_Id As Integer) As WBSCloseBalanceDetails()
        Dim dtWbstransaction As New DataTable
        Dim objProj As New BusinessLogicLayer.ProjectBL
        dtWbstransaction = objProj.GetCloseWBSBudgetDetails(WB_Id)
        Dim listWbsTran As New List(Of WBSCloseBalanceDetails)
        For Each drWbs As DataRow In dtWbstransaction.Rows
            Dim oWbsTran As New WBSCloseBalanceDetails
            ' The data columns LastRelease, Consumption and Balance map onto properties with
            ' different names. Any rename on either side must update this mapping.
            oWbsTran.Last_ReleaseBudget = Convert.ToDecimal(drWbs("LastRelease").ToString())
            oWbsTran.Consume_LastReleaseBudget = Convert.ToDecimal(drWbs("Consumption").ToString())
            oWbsTran.Balance_Budget = Convert.ToDecimal(drWbs("Balance").ToString())
            listWbsTran.Add(oWbsTran)
        Next
        Return listWbsTran.ToArray()
    End Function

#End Region 'End Budget close GetWBSBudgetDetails-- ------7 oct 2013

End Class
