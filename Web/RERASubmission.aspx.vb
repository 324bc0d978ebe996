Imports BusinessLogicLayer
Imports System.Web.Services
Imports System.Web
Imports Newtonsoft.Json
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Reflection
Imports System.IO
Imports System.Text

Public Partial Class RERASubmission
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState
#Region "Declarations"
    Private strRegisterClientScript As String = String.Empty
#End Region

#Region "PageEvents"

    Protected Overrides Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        ' The hidden field receives the session GUID on every request, postbacks included, so
        ' client script always has the current value.
        hdguid.Value = SessionManager.GUID
        Try

            ' The success and error labels start hidden only on the first load; on postbacks their
            ' display style is left as it was set.
            If Not IsPostBack Then

                lblSuccessMessage.Attributes.CssStyle.Add("display", "none")
                lblErrMessage.Attributes.CssStyle.Add("display", "none")
            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region

#Region "Functions"
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")


        Try

        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the user's projects as one JSON string made from the DataTable. The project filter
    ''' is an empty string, and the user id comes from the session, so a missing "UserId" entry
    ''' throws before the business call. Any error is rethrown to the caller rather than turned into
    ''' a message.
    ''' </summary>
    <WebMethod()>
    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    Public Shared Function GetProjectList() As String
        Try
            Dim objRERABL As New RERASubmissionBL
            Dim dt As New DataTable
            dt = objRERABL.GetProjectList("", SessionManager.GUID, HttpContext.Current.Session("UserId").ToString())
            Return JsonConvert.SerializeObject(dt)
        Catch ex As Exception
            Throw
        End Try
    End Function

    <WebMethod()>
    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    Public Shared Function GetRERA_Submission(ByVal intProjID As Integer) As String
        Try
            Dim objRERA As New RERASubmissionBL
            Dim dtRERA As New DataTable
            Dim js As New Script.Serialization.JavaScriptSerializer()
            Dim RERAList As New List(Of Dictionary(Of String, String))
            Dim RERADict As Dictionary(Of String, String)
            Dim jsonRERAbl As String
            Dim intColCount As Integer = 0

            ' The reply is a list of string dictionaries. The first dictionary maps each kept
            ' column name to itself and acts as a header row, and one dictionary follows for each
            ' data row.
            dtRERA = objRERA.GetRERA_Submission(intProjID)

            RERADict = New Dictionary(Of String, String)
            For Each col As DataColumn In dtRERA.Columns
                ' At most 500 columns are taken into the header. "Project_No" and "Tasks_Count"
                ' are skipped before the counter moves, so they do not count toward that limit.
                If intColCount < 500 Then
                    Select Case col.ColumnName
                        Case "Project_No", "Tasks_Count"
                            Continue For
                        Case Else
                            RERADict.Add(col.ColumnName, col.ColumnName)
                    End Select
                    intColCount += 1
                Else
                    Exit For
                End If
            Next
            RERAList.Add(RERADict)

            ' Each data row gets a fresh dictionary and a counter reset to zero, with the same
            ' column filter as the header so the keys line up.
            For Each RERARow As DataRow In dtRERA.Rows
                intColCount = 0
                RERADict = New Dictionary(Of String, String)
                For Each col As DataColumn In dtRERA.Columns
                    If intColCount < 500 Then
                        Select Case col.ColumnName
                            Case "Project_No", "Tasks_Count"
                                Continue For
                            Case Else
                                ' Database nulls become empty strings, so the client never sees a
                                ' null value.
                                If IsDBNull(RERARow(col)) Then
                                    RERADict.Add(col.ColumnName, "")
                                Else
                                    Select Case col.ColumnName
                                        Case "Approved_Date", "Date", "Submission_Date"
                                            ' Date columns are parsed from their string form and
                                            ' rewritten as day/month/year. A value that does not
                                            ' parse throws, and the whole call then returns the
                                            ' error text.
                                            RERADict.Add(col.ColumnName, Date.Parse(RERARow(col).ToString()).ToString("dd/MM/yyyy"))
                                            Continue For
                                        Case "Status"
                                            ' The numeric status is turned into a label, for
                                            ' example "0" becomes "Not Approved" and "1" becomes
                                            ' "Approved".
                                            Select Case RERARow(col).ToString
                                                Case "0"
                                                    RERADict.Add(col.ColumnName, "Not Approved")
                                                Case "1"
                                                    RERADict.Add(col.ColumnName, "Approved")
                                            End Select
                                            Continue For
                                        Case Else
                                            RERADict.Add(col.ColumnName, RERARow(col).ToString())

                                    End Select
                                End If
                        End Select
                        intColCount += 1
                    Else
                        Exit For
                    End If
                Next
                RERAList.Add(RERADict)
            Next

            jsonRERAbl = js.Serialize(RERAList)

            Return js.Serialize(RERAList)
        Catch ex As Exception
            ' Any failure comes back as this fixed text instead of JSON, so callers must check for
            ' it before parsing.
            Return "Error in Get RERA"
        End Try
    End Function

    <WebMethod()>
    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    Public Shared Function NewRERASubmission(ByVal intProjID As Integer) As String
        Try
            Dim objRERA As New RERASubmissionBL
            Dim newRERAMessage As String
            ' The session user name is passed as the actor for the new submission.
            Dim username As String = HttpContext.Current.Session("username")


            newRERAMessage = objRERA.NewRERASubmission(intProjID, username)

            Return newRERAMessage
        Catch ex As Exception
            ' The exception message itself is returned as the result string, so the client gets
            ' either the business message or the error text.
            Return ex.Message.ToString()
        End Try
    End Function

    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    <WebMethod()>
    Public Shared Function UpdateRERASubmissionStatus(ByVal intStatusID As Integer, ByVal SubmissionIds As String) As String
        Try
            Dim objRERA As New RERASubmissionBL
            Dim strRERAUpdate As String = ""
            Dim intSubmissionId As Integer = 0
            Dim username As String = HttpContext.Current.Session("username")
            ' A trailing comma from the client's id list is removed so that Split does not yield
            ' an empty last item. For example, "12,15," becomes "12,15" and then ["12","15"].
            If SubmissionIds.EndsWith(",") Then
                SubmissionIds = SubmissionIds.Remove(SubmissionIds.Length - 1, 1)
            End If
            Dim arr() = SubmissionIds.Split(",")
            For Each id As String In arr
                ' Convert.ToInt32 throws on an empty or non-numeric id. Ids before it have already
                ' been updated, and the caller gets the error text.
                intSubmissionId = Convert.ToInt32(id)
                ' Each id is updated separately, and only the message from the last update is
                ' returned.
                strRERAUpdate = objRERA.UpdateRERASubmissionStatus(id, username, intStatusID)
            Next
            Return strRERAUpdate
        Catch ex As Exception
            Return "Error in RERA Updation"
        End Try
    End Function

    <WebMethod()>
    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    Public Shared Function SubmitRERA(ByVal SubmissionIds As String) As String
        Try
            Dim objRERA As New RERASubmissionBL
            ' One date, taken from the server clock with no time part, is used for every
            ' submission in this call.
            Dim submissionDate As Date = Now.Date
            Dim strRERAUpdate As String = ""
            ' Trailing-comma trimming works the same way as in UpdateRERASubmissionStatus; an
            ' empty list makes a single empty id reach the business call.
            If SubmissionIds.EndsWith(",") Then
                SubmissionIds = SubmissionIds.Remove(SubmissionIds.Length - 1, 1)
            End If
            Dim arr() = SubmissionIds.Split(",")
            For Each id As String In arr
                strRERAUpdate = objRERA.SubmitRERA(id, submissionDate)
            Next
            Return strRERAUpdate
        Catch ex As Exception
            Return "Error in RERA Submission"
        End Try
    End Function

    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    <WebMethod()>
    Public Shared Function PrintForm1(ByVal SubmissionIds As String) As String
        Try
            Dim objRERA As New RERASubmissionBL

            Dim output As String = ""

            Return output
        Catch ex As Exception
            Return "Error in RERA Submission"
        End Try
    End Function

    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    <WebMethod()>
    Public Shared Function PrintForm2(ByVal SubmissionIds As String) As String
        Try
            Dim objRERA As New RERASubmissionBL
            Dim submissionDate As Date = Now.Date
            Dim output As String = ""


            Return output

        Catch ex As Exception
            Return "Error in RERA Submission"
        End Try
    End Function


    <WebMethod()>
    <Script.Services.ScriptMethod(ResponseFormat:=Script.Services.ResponseFormat.Json)>
    Public Shared Function ExportToExcel(ByVal intProjID As Integer) As String
        Try
            Dim objRERA As New RERASubmissionBL
            Dim dtRERA As New DataTable
            ' The same data as the grid is fetched, and two identifying columns are then dropped.
            ' If either column is absent, Remove throws and the method returns "Error in
            ' ExportToExcel".
            dtRERA = objRERA.GetRERA_Submission(intProjID)
            dtRERA.Columns.Remove("Submission_Id")
            dtRERA.Columns.Remove("Project_No")

            ' With no rows, no workbook is created, yet the method still reports success.
            If dtRERA.Rows.Count > 0 Then
                Dim missing As Object = System.Reflection.Missing.Value
                ' An Excel instance is started through COM interop for this request. The Finally
                ' block below must run so that the process and its objects are released.
                Dim xlApp As New Excel.ApplicationClass
                Dim myBook As Excel.Workbook = Nothing
                Dim mySheet As Excel.Worksheet = Nothing
                Dim fname As String = ""
                Try
                myBook = xlApp.Workbooks.Add(missing)
                mySheet = CType(myBook.Sheets("sheet1"), Excel.Worksheet)

                myBook.RefreshAll()

                'Set the columns
                Dim iCol As Integer
                Dim sCol As String = ""

                mySheet.Rows(1).Insert()
                mySheet.Rows(1).Select()

                ' Header cells go in row 1, and sheet columns are 1-based while DataTable columns
                ' are 0-based. Underscores become spaces, and a bare "Date" column is shown as
                ' "Submission Date".
                For iCol = 1 To dtRERA.Columns.Count
                    mySheet.Cells(1, iCol).font.bold = True
                    sCol = dtRERA.Columns(iCol - 1).ToString().Replace("_", " ")
                    If sCol = "Date" Then sCol = "Submission Date"
                    mySheet.Cells(1, iCol).value = sCol
                Next

                'Add cell values
                Dim strCellValue As String = ""


                Dim iRow As Integer
                Dim iColumn As Integer
                Dim objRow As DataRow

                ' Data starts at sheet row 2, so DataTable row index r is written to sheet row r +
                ' 2.
                For iRow = 1 To dtRERA.Rows.Count
                    objRow = dtRERA.Rows(iRow - 1)
                    For iColumn = 0 To objRow.ItemArray.Length - 1
                        strCellValue = objRow.ItemArray(iColumn).ToString()
                        ' After the two columns are removed, position 3 of the row is treated as
                        ' the status code and written as its label. Other values are written
                        ' unchanged.
                        If iColumn = 3 Then
                            Select Case strCellValue
                                Case 0
                                    strCellValue = "Not Approved"
                                Case 1
                                    strCellValue = "Approved"
                            End Select
                        End If


                        mySheet.Cells(1 + iRow, iColumn + 1).value = strCellValue
                    Next
                Next


                ' Code to save file 
                fname = Path.GetTempPath() + Format(System.DateTime.Now, "yyyy_MM_dd_HH_mm_ss") + ".xls"
                If System.IO.File.Exists(fname) = True Then
                    System.IO.File.Delete(fname)
                End If

                myBook.SaveAs(fname, , , , , , Excel.XlSaveAsAccessMode.xlNoChange)

                Finally
                    ' COM objects are released in order (sheet, then workbook, then application).
                    ' The workbook is closed without saving because it was already saved, and
                    ' GC.Collect drops the remaining runtime wrappers so Excel can exit.
                    If mySheet IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(mySheet)
                    End If
                    mySheet = Nothing

                    If myBook IsNot Nothing Then
                        myBook.Close(False)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(myBook)
                    End If
                    myBook = Nothing

                    xlApp.Quit()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
                    xlApp = Nothing
                    GC.Collect()
                End Try

                'Open file
                Process.Start(fname)

            End If

            ' The same success text is returned whether or not a file was written.
            Return "Exported successfully"

        Catch ex As Exception

            Return "Error in ExportToExcel"
        End Try
    End Function

#End Region


    Protected Sub lnk_btnUploadDocs_Click(sender As Object, e As EventArgs) Handles lnk_btnUploadDocs.Click
        Try



        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder()
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Releases a COM object's runtime wrapper and forces a garbage collection, even when the
    ''' release fails.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

#Region "Page events"

    ''' <summary>
    ''' Runs after every render, postbacks included, and queues a startup script that hides the wait
    ''' indicator. Registering under the fixed key "ajax" means it is added only once per response.
    ''' </summary>
    Protected Sub Page_PreRenderComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRenderComplete
        strRegisterClientScript = "$('#contentLogin_divwaitInProgress').addClass('disp-none');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", strRegisterClientScript, True)
    End Sub

#End Region


End Class
