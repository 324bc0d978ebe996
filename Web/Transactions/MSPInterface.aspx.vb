Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports BusinessLogicLayer

Partial Class Transactions_MSPInterface
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' TaskBL helper shared by the tree-building methods; the page makes one per request, and
    ''' PopulateTreeview and GetLibraryNoForProject both go through it.
    ''' </summary>
    Dim objTaskBL As BusinessLogicLayer.TaskBL = New BusinessLogicLayer.TaskBL()
    ''' <summary>
    ''' MSPBL helper used by the XML read-back, predecessor, export and schedule-update paths, so
    ''' all of one request's schedule calls go through this one object.
    ''' </summary>
    Dim objMSPBL As BusinessLogicLayer.MSPBL = New BusinessLogicLayer.MSPBL()

    ''' <summary>
    ''' Shared error sink for the event handlers. The text shown comes from
    ''' Services.ErrorHandlingService, given the exception and the extra info; the callers pass
    ''' "User=" plus the session user name. If building or showing that text throws, the raw
    ''' exception is written into the response under a red heading, so a failure here does not
    ''' escape the page.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As System.Exception, Optional strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exp As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exp.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. The tree-search step comes before the IsPostBack
    ''' check, so a search target posted back in hdnSearchNodeTreeID rebuilds the tree for the
    ''' chosen project and opens it at that tree id. The project list and defaults load only on the
    ''' first request.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        ' The update-from-XML button is hidden again on each load.
        imageUpdateHighrise.Visible = False

        ' "-1" marks that no search is pending; any other value is a tree id to locate.
        If hdnSearchNodeTreeID.Value <> "-1" Then
            Dim count As Integer = 0
            If ddlProject.SelectedItem IsNot Nothing Then
                PopulateTreeview(CInt(ddlProject.SelectedValue), Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
            End If
        End If
        ' Reset at once so later postbacks, including the expand events that pass this field on,
        ' do not repeat the search unless the client posts a new tree id.
        hdnSearchNodeTreeID.Value = "-1"
        Try

            If Not Page.IsPostBack Then
                BindMasters()
                DefaultSettings()
            End If

        Catch exp As Exception
            Dim objStrBldr As New StringBuilder()

            ' Only the user name is attached as context. Every handler's Catch follows this same
            ' pattern.
            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(exp, objStrBldr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' First-request setup, called after BindMasters. It marks the page type and zeroes the
    ''' selected node and task, so export treats the selection as the whole project. It builds the
    ''' tree for whatever project item is first, which is the value-0 placeholder when projects were
    ''' bound. It also caches the MSP XML folder in hdMSPXMLServerPath.
    ''' </summary>
    Private Sub DefaultSettings()
        hdPageType.Value = CInt(Services.PageTypes.MSP_InterFace)
        ' 0 means no node is selected; imgbtnExport_Click reads 0 as "export the whole project".
        hdSelectedNode.Value = 0
        HdTaskID.Value = 0
        If ddlProject.SelectedItem IsNot Nothing Then
            PopulateTreeview(CInt(ddlProject.SelectedItem.Value))
        End If
        Dim dsMspXmlPath As DataSet
        Dim obj As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService()
        ' The folder is Item(2), the third column of the first row. With no row the hidden field
        ' keeps its old value. GetMSPXMLServerPath repeats this lookup for the upload paths.
        dsMspXmlPath = obj.GetDocumentPath(Constants.DocTypeID.MSPXML, SessionManager.GUID)
        If dsMspXmlPath.Tables(0).Rows.Count > 0 Then
            hdMSPXMLServerPath.Value = dsMspXmlPath.Tables(0).Rows(0).Item(2)
        End If
        ' "ALL" is the shown and hidden task name until TreeNodeSelected replaces both with the
        ' clicked node's text.
        txtTaskName.Text = "ALL"
        hdTaskName.Value = "ALL"
        ' An empty tree id matches the project-name node case in TreeNodeSelected.
        hdTreeId.Value = ""
    End Sub

    ''' <summary>
    ''' Fills the project list from ProjectBL for the session's GUID and UserId, with ProjNo as
    ''' value and ProjNM as text. A null or empty result leaves the list as it was, with no
    ''' placeholder added.
    ''' </summary>
    Private Sub BindMasters()
        Dim dt As DataTable = New DataTable
        Dim objProjectBL As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL
        Dim bl As TaskBL = New BusinessLogicLayer.TaskBL
        dt = objProjectBL.GetProjectList(String.Empty, SessionManager.GUID, Session("UserId").ToString())
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                Me.ddlProject.Items.Clear()
                ' AppendDataBoundItems keeps items added around DataBind. The Clear just before it
                ' stops a second bind from listing projects twice.
                Me.ddlProject.AppendDataBoundItems = True
                Me.ddlProject.DataSource = dt
                Me.ddlProject.DataValueField = "ProjNo"
                Me.ddlProject.DataTextField = "ProjNM"
                Me.ddlProject.DataBind()
                ' The placeholder is inserted after DataBind at index 0 with value 0. The export
                ' and tree-expand handlers treat value 0 as "no project chosen".
                Dim newListItem As ListItem = New ListItem()
                newListItem.Value = 0
                newListItem.Text = "--Select project--"
                Me.ddlProject.Items.Insert(0, newListItem)
            End If
        End If
    End Sub

    Private Enum ExportImportInterfaceOption
        MPD = 0
        XML = 1
        ACCESS = 2
    End Enum

    ''' <summary>
    ''' Passes a tree id to MSPBL.Export. It uses the same tree-id form that imgbtnExport_Click
    ''' builds: a project number plus "." for a whole project, or a node's tree id.
    ''' </summary>
    Private Sub Export(strTreeId As String)
        objMSPBL.Export(strTreeId)
    End Sub

    ''' <summary>
    ''' Saves the posted file into the folder from GetMSPXMLServerPath and returns the upload
    ''' control's file name. The callers append that name to the same folder to reopen the file.
    ''' When no file is posted, nothing is saved and the returned name is empty.
    ''' </summary>
    Private Function UploadFile() As String

        If MSPFileUpload.HasFile Then
            Dim fileName As String = MSPFileUpload.PostedFile.FileName.ToString()

            Dim blnUpload As Boolean = False
            Dim MS_SERVER3_Path As String = GetMSPXMLServerPath()
            Dim i As Integer
            Dim uploadedFiles As HttpFileCollection = Request.Files
            ' The loop covers index 0 only, so just the first file in Request.Files is written
            ' even when several are posted.
            For i = 0 To 0
                Dim userPostedFile As HttpPostedFile = uploadedFiles(i)

                If (userPostedFile.ContentLength > 0) Then

                    ' Path.GetFileName drops any folder part of the client's file name. SaveAs
                    ' replaces an existing file of the same name in that folder.
                    userPostedFile.SaveAs(MS_SERVER3_Path.Trim() & "\" & Path.GetFileName(userPostedFile.FileName))

                End If
            Next i
        End If

        Return MSPFileUpload.FileName
    End Function

    ''' <summary>
    ''' Looks up the MSP XML folder for the session GUID. Returns the first row's third column as
    ''' text, or an empty string when the lookup has no rows.
    ''' </summary>
    Private Function GetMSPXMLServerPath() As String
        Dim obj As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService()
        Dim dsPath As DataSet = obj.GetDocumentPath(Constants.DocTypeID.MSPXML, SessionManager.GUID)
        If dsPath.Tables(0).Rows.Count > 0 Then
            Return dsPath.Tables(0).Rows(0).Item(2).ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads every Task element of a schedule XML and makes one MSPImportInsert call per task. The
    ''' ID child becomes the task number and Start and Finish are cut to their date part. Duration
    ''' is scaled by 600, and the ExtendedAttribute Value goes in as PercentComplete. All
    ''' PredecessorLink children are folded into one comma-separated predecessor string. Elements
    ''' are matched by local name text only, so any namespace prefix would stop a match.
    ''' </summary>
    Private Sub ExtractDatafromXML(strFilePath As String)

        Dim xDoc As XmlDocument = New XmlDocument()
        Dim xNodeList As XmlNodeList
        Dim xnode As XmlNode
        Dim duration As Long
        Dim startDate As DateTime
        Dim finishDate As DateTime
        Dim num1 As Long
        Dim MSPAutoUpdate As String = String.Empty

        Dim PercentComplete As Double
        ' A null resolver stops Load from fetching any external DTD or entity named in the
        ' uploaded file.
        xDoc.XmlResolver = Nothing
        xDoc.Load(strFilePath)
        xnode = xDoc.DocumentElement
        xNodeList = xnode.SelectNodes("//*")
        For Each xn As XmlNode In xNodeList
            Dim status As Integer

            If xn.Name = "Task" Then
                For Each xn1 As XmlNode In xn.ChildNodes
                    If xn1.Name = "UID" Then
                        ' A UID of 0, or an empty UID that Val reads as 0, sets status to 0 and
                        ' stops reading the task, so no insert happens. Any other UID leaves
                        ' status alone, and the task's other children set it to 1.
                        If Val(xn1.InnerText) = 0 Then
                            status = Val(xn1.InnerText)
                            Exit For
                        End If
                    Else
                        status = 1

                        If xn1.Name = "ID" Then
                            num1 = Val(xn1.InnerText)
                        ElseIf xn1.Name = "Start" Then
                            ' Only the first ten characters are converted, which is the yyyy-MM-dd
                            ' part of the yyyy-MM-ddTHH:mm:ss text the export writes.
                            startDate = Mid(xn1.InnerText, 1, 10)
                        ElseIf xn1.Name = "Finish" Then
                            finishDate = Mid(xn1.InnerText, 1, 10)
                        ElseIf xn1.Name = "Duration" Then
                            Dim tmpIndex As Integer = 3
                            ' Duration text looks like PT8H0M0S. Mid from position 3 up to the H
                            ' gives the hours, so "PT8H0M0S" gives 8 * 600 = 4800; minutes and
                            ' seconds are ignored. The export divides by the same 600, so
                            ' "PT7.5H0M0S" reads back as 4500.
                            duration = Val(Mid(xn1.InnerText, tmpIndex, InStr(xn1.InnerText, "H") - tmpIndex)) * 600
                        ElseIf xn1.Name = "ExtendedAttribute" Then
                            For Each xn2 As XmlNode In xn1.ChildNodes
                                If xn2.Name = "Value" Then
                                    ' Only the last Value under an ExtendedAttribute is kept. The
                                    ' export writes task_no there, so this holds the task number
                                    ' despite the variable's name. Text that is not numeric throws
                                    ' when assigned to the Double.
                                    PercentComplete = xn2.InnerText
                                End If
                            Next
                        ElseIf xn1.Name = "PredecessorLink" Then

                            'Building Add Predessor part

                            Dim strPred As String = String.Empty
                            Dim strDependency As String = String.Empty
                            Dim strlag As String = String.Empty
                            For Each xn2 As XmlNode In xn1.ChildNodes
                                If xn2.Name = "PredecessorUID" Then
                                    strPred = xn2.InnerText
                                ElseIf xn2.Name = "Type" Then
                                    ' Link type codes become text as 0 FF, 1 FS, 2 SF, 3 SS; any
                                    ' other code leaves the dependency empty.
                                    ' ExtractDataforUpdateHighrise and InsertPred use the same
                                    ' pairing in numeric form.
                                    Dim i As Double = Val(xn2.InnerText)
                                    If i = 0 Then
                                        strDependency = "FF"
                                    ElseIf i = 1 Then
                                        strDependency = "FS"

                                    ElseIf i = 2 Then
                                        strDependency = "SF"
                                    ElseIf i = 3 Then
                                        strDependency = "SS"
                                    End If
                                ElseIf xn2.Name = "LinkLag" Then
                                    strlag = xn2.InnerText
                                    ' LinkLag is divided by 4800 and stored back as text, so 9600
                                    ' becomes "2" and -4800 becomes "-1". These are the day counts
                                    ' written with a d suffix below.
                                    strlag = Val(strlag) / 4800
                                End If
                            Next
                            ' A task's links are joined with commas. Links to 5 (type 1, LinkLag
                            ' 9600) and to 7 (type 3, LinkLag 0) give "5FS+2d,7SS".
                            If Trim(MSPAutoUpdate) <> "" Then
                                MSPAutoUpdate = MSPAutoUpdate & ","
                            End If
                            If Val(strlag) > 0 Then
                                If MSPAutoUpdate = "" Then
                                    MSPAutoUpdate = strPred & strDependency & "+" & strlag & "d"
                                Else
                                    MSPAutoUpdate = MSPAutoUpdate & strPred & strDependency & "+" & strlag & "d"
                                End If
                            ElseIf Val(strlag) < 0 Then
                                If MSPAutoUpdate = "" Then
                                    MSPAutoUpdate = strPred & strDependency & strlag & "d"
                                Else
                                    MSPAutoUpdate = MSPAutoUpdate & strPred & strDependency & strlag & "d"
                                End If
                            Else
                                If MSPAutoUpdate = "" Then
                                    MSPAutoUpdate = strPred & strDependency
                                Else
                                    MSPAutoUpdate = MSPAutoUpdate & strPred & strDependency
                                End If

                            End If
                        End If
                    End If

                Next
                ' status is an Integer used as a condition, so any non-zero value inserts. The
                ' predecessor string is cleared either way so it cannot carry into the next Task.
                If (status) Then
                    objMSPBL.MSPImportInsert(PercentComplete, startDate, duration, finishDate, MSPAutoUpdate, num1)
                    MSPAutoUpdate = ""
                Else
                    MSPAutoUpdate = ""
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads a returned schedule XML back into the database, task by task. It collects Start,
    ''' Finish, Duration, the ExtendedAttribute Value (the task number the export wrote) and the
    ''' predecessor data. It asks GetTaskStatusForUpdateHighrise for that task's status and updates
    ''' dates according to it. It then records one schedule link through ScheduleInsert.
    ''' imageUpdateHighrise_Click calls it after saving the file to the MSP XML folder.
    ''' </summary>
    Private Sub ExtractDataforUpdateHighrise(strFilePath As String)

        Dim xDoc As XmlDocument = New XmlDocument()
        Dim xNodeList As XmlNodeList
        Dim xnode As XmlNode
        Dim duration As Long = 0
        Dim intTaskid As Integer
        Dim startDate As DateTime
        Dim finishDate As DateTime
        Dim intLag As Integer
        Dim PercentComplete As Double = 0
        Dim intDependency As Integer
        Dim intCount As Integer = 0
        xDoc.XmlResolver = Nothing
        xDoc.Load(strFilePath)
        xnode = xDoc.DocumentElement
        xNodeList = xnode.SelectNodes("//*")

        For Each xn As XmlNode In xNodeList
            Dim dtResult As DataTable

            If xn.Name = "Task" Then
                ' The predecessor fields are reset for each Task, so a task with no
                ' PredecessorLink goes to ScheduleInsert with 0 for predecessor, dependency and
                ' lag. Dates, duration and PercentComplete are not reset here and keep the
                ' previous task's values when a child is absent.
                intTaskid = 0
                intDependency = 0
                intLag = 0
                ' When a task has several PredecessorLink children, each one overwrites the last,
                ' so only the final link reaches ScheduleInsert.
                For Each xn1 As XmlNode In xn.ChildNodes
                    If xn1.Name = "Start" Then
                        startDate = Mid(xn1.InnerText, 1, 10)
                    ElseIf xn1.Name = "Finish" Then
                        finishDate = Mid(xn1.InnerText, 1, 10)
                    ElseIf xn1.Name = "Duration" Then
                        Dim tmpIndex As Integer = 3
                        duration = Val(Mid(xn1.InnerText, tmpIndex, InStr(xn1.InnerText, "H") - tmpIndex)) * 600
                    ElseIf xn1.Name = "ExtendedAttribute" Then
                        For Each xn2 As XmlNode In xn1.ChildNodes
                            If xn2.Name = "Value" Then
                                PercentComplete = xn2.InnerText
                            End If
                        Next
                    ElseIf xn1.Name = "PredecessorLink" Then
                        For Each xn2 As XmlNode In xn1.ChildNodes
                            If xn2.Name = "PredecessorUID" Then
                                intTaskid = Val(xn2.InnerText)
                            ElseIf xn2.Name = "Type" Then
                                ' XML link types become the numeric codes InsertPred uses (FS 1,
                                ' SS 2, FF 3, SF 4): 0 to 3, 1 to 1, 2 to 4, 3 to 2, and 4 also to
                                ' 4. Other codes leave 0.
                                Dim i As Double = Val(xn2.InnerText)
                                If i = 1 Then
                                    intDependency = 1
                                ElseIf i = 2 Then
                                    intDependency = 4
                                ElseIf i = 3 Then
                                    intDependency = 2
                                ElseIf i = 4 Then
                                    intDependency = 4
                                ElseIf i = 0 Then
                                    intDependency = 3
                                End If
                            ElseIf xn2.Name = "LinkLag" Then
                                ' The lag is divided by 4800 and passes through text into the
                                ' Integer, so 9600 becomes 2. A fractional result such as 1.5 is
                                ' rounded when the text is converted back.
                                intLag = CStr(CLng(xn2.InnerText) / 4800)
                            End If
                        Next
                    End If

                Next
                dtResult = New DataTable()
                ' CInt rounds the Double read from the ExtendedAttribute to a whole task number
                ' for the status lookup and the updates below.
                dtResult = objMSPBL.GetTaskStatusForUpdateHighrise(CInt(PercentComplete))

                If dtResult.Rows.Count > 0 Then
                    ' Status 1, 2 and 3 rewrite both dates, 4 rewrites only the finish, and 5 or
                    ' any other value leaves the dates alone. Dates are sent in the current
                    ' culture's long date pattern.
                    Select Case CInt(dtResult.Rows(0)(0))
                        Case 1, 2, 3
                            objMSPBL.UpdateStartAndFinishDateForMSPUpdateHighrise(Format(startDate, "Long Date"), Format(finishDate, "Long Date"), duration, CInt(PercentComplete))
                        Case 4
                            objMSPBL.UpdateFinishDateForMSPUpdateHighrise(Format(finishDate, "Long Date"), duration, CInt(PercentComplete))
                        Case 5
                    End Select
                End If

                ' Runs for every Task whether or not a status row came back, with "N" as the last
                ' argument, the same value InsertPred passes.
                objMSPBL.ScheduleInsert(CInt(PercentComplete), intTaskid, intDependency, intLag, "N")

            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds schedule links for the rows from GetTaskToHighrise. Each row with a number1 is
    ''' first removed through RemoveTaskFromTaskToHighrise. Its predecessors text, in the form
    ''' ExtractDatafromXML builds, is then parsed one character at a time, and each finished link
    ''' goes to InsertPred. Rows with a null number1 are skipped. A null predecessors value leaves
    ''' the task removed with no links added.
    ''' </summary>
    Private Sub UpdatePred()
        Dim dtTaskToHighrise As DataTable = objMSPBL.GetTaskToHighrise()
        If dtTaskToHighrise.Rows.Count > 0 Then
            For Each row As DataRow In dtTaskToHighrise.Rows
                If IsDBNull(row("number1")) Then
                Else
                    objMSPBL.RemoveTaskFromTaskToHighrise(row("number1"))
                    If IsDBNull(row("predecessors")) Then
                    Else
                        ' A trailing d is added so the last entry is flushed by the d case even
                        ' when the text ends in a bare number or dependency. "5" becomes "5d" and
                        ' gives one FS link to 5 with no lag.
                        Dim strAddPredecessor As String = row("predecessors") + "d"
                        Dim strID As String = ""
                        Dim lngID As Long = 0
                        Dim strDependency As String = ""
                        ' The apostrophe is the neutral sign value; InsertPred negates the lag
                        ' only for "-".
                        Dim strPlusMinus As String = "'"
                        Dim lngLag As Long = 0
                        Dim i As Long = 1
                        Dim strChar As String
                        strChar = Mid(strAddPredecessor, i, 1)
                        ' Mid past the end returns an empty string, which ends the loop.
                        Do While Not (IsDBNull(strChar) Or strChar = "")
                            Select Case strChar
                                ' Digits extend the number being read. When the held text is a +
                                ' or - marker instead, the sign is recorded and the digit starts
                                ' the lag that follows the dependency.
                                Case "0" To "9"
                                    If strID = "" Or IsNumeric(strID) Then
                                        strID = strID + strChar
                                    End If
                                    If strID = "+" Or strID = "-" Then
                                        If strID = "+" Then
                                            strPlusMinus = "+"
                                        Else
                                            strPlusMinus = "-"
                                        End If
                                        strID = strChar
                                    End If
                                ' F or S closes a pending number as the predecessor id and starts
                                ' a two-letter dependency; a second F or S completes it, as in
                                ' "5FS".
                                Case "F"
                                    If strID = "F" Or strID = "S" Then
                                        strID = strID + strChar
                                    End If
                                    If IsNumeric(strID) Then
                                        lngID = Val(strID)
                                        strID = strChar
                                    End If
                                Case "S"
                                    If strID = "F" Or strID = "S" Then
                                        strID = strID + strChar
                                    End If
                                    If IsNumeric(strID) Then
                                        lngID = Val(strID)
                                        strID = strChar
                                    End If
                                ' A sign is accepted only right after a complete dependency code.
                                ' The code is stored and the sign waits in strID until the next
                                ' digit.
                                Case "+"
                                    If strID = "FS" Or strID = "SF" Or strID = "SS" Or strID = "FF" Then
                                        strDependency = Trim(strID)
                                        strID = strChar
                                    End If
                                Case "-"
                                    If strID = "FS" Or strID = "SF" Or strID = "SS" Or strID = "FF" Then
                                        strDependency = Trim(strID)
                                        strID = strChar
                                    End If
                                ' d ends an entry. A number with no dependency is the predecessor
                                ' id, and a number after a dependency is the lag. Non-numeric held
                                ' text is taken as the dependency, so "5FSd" gives id 5, FS and
                                ' lag 0.
                                Case "d"
                                    If IsNumeric(strID) Then
                                        If strDependency = "" Then
                                            lngID = CLng(strID)
                                        Else
                                            lngLag = CLng(strID)
                                        End If
                                        InsertPred(row("number1"), lngID, strDependency, strPlusMinus, lngLag)
                                        strID = "" : lngID = 0 : strDependency = "" : strPlusMinus = "'" : lngLag = 0

                                    Else
                                        lngLag = 0
                                        strDependency = strID
                                        InsertPred(row("number1"), lngID, strDependency, strPlusMinus, lngLag)
                                        strID = "" : lngID = 0 : strDependency = "" : strPlusMinus = "'" : lngLag = 0
                                    End If
                                ' A comma after a bare number flushes it as a link with no
                                ' dependency text, which InsertPred treats as FS; "5,7" gives
                                ' links to 5 and 7.
                                Case ","
                                    If IsNumeric(strID) Then
                                        lngID = Val(strID)
                                        InsertPred(row("number1"), lngID, strDependency, strPlusMinus, lngLag)
                                        strID = "" : lngID = 0 : strDependency = "" : strPlusMinus = "'" : lngLag = 0

                                    End If
                            End Select
                            i = i + 1
                            strChar = Mid(strAddPredecessor, i, 1)
                        Loop
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns one parsed link into a ScheduleInsert call. The dependency text maps to FS 1 (an empty
    ''' text too), SS 2, FF 3 and SF 4; any other text leaves 0. The predecessor id is translated
    ''' through GetNumber1FromTaskToHighrise, and a "-" sign negates the lag, so lag 2 with "-" is
    ''' sent as -2.
    ''' </summary>
    Private Sub InsertPred(ByVal TaskNo As Long, ByVal ID As Long, ByVal DType As String, ByVal PlusMinus As String, ByVal Lag As Long)
        Dim strdefault As String = "N"
        Dim DependencyNumber As Integer
        Dim DependencyType As Long
        If DType = "FS" Or DType = "" Then DependencyType = 1
        If DType = "SS" Then DependencyType = 2
        If DType = "FF" Then DependencyType = 3
        If DType = "SF" Then DependencyType = 4
        DependencyNumber = objMSPBL.GetNumber1FromTaskToHighrise(ID)
        If IsDBNull(DependencyNumber) Then
        Else
            If PlusMinus = "-" Then Lag = -Lag
            objMSPBL.ScheduleInsert(TaskNo, DependencyNumber, DependencyType, Lag, strdefault)
        End If
    End Sub

    ''' <summary>
    ''' Asks TaskBL for the project's library number under the given GUID. PopulateTreeview passes
    ''' it to the material, labour and equipment lookups.
    ''' </summary>
    Private Function GetLibraryNoForProject(intProjectNo As Integer, guid As Integer) As Integer

        Dim intLibraryNo As Integer = objTaskBL.GetLibraryNoForProject(intProjectNo, guid)

        Return intLibraryNo

    End Function

    ''' <summary>
    ''' Builds one level of the tree control. With no parent node, it loads the project's tasks
    ''' under intParentNodeNo as the root level. With a parent, it reads the parent's Value as
    ''' "type;id;treeId" and loads children by node type: tasks, library material, labour or
    ''' equipment for the node id, QC checks, or work orders and requisitions keyed from parts of
    ''' the tree id. strSearchNodeTreeID goes straight to the control, with "-1" meaning no search
    ''' target.
    ''' </summary>
    Private Sub PopulateTreeview(intProjectNo As Integer, Optional objParentNode As TreeNode = Nothing, Optional intParentNodeNo As Integer = 0, Optional strSearchNodeTreeID As String = "-1")

        Dim intLibraryNo As Integer = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        Dim strTextFilter As String = ""
        Dim strCategoryFilter As String = ""
        If objParentNode Is Nothing Then

            Dim Tasklist As List(Of HighriseEntityFramework.ProjectTask) = Nothing

            Tasklist = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

            tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.ProjectTaskTreeView, Tasklist, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

        Else

            Dim strSeparator As Char() = New Char(0) {";"}
            ' Split on ";": index 0 is the node type, 1 the numeric node id and 2 the tree id. All
            ' three parts must be present, because index 2 is read for every parent node.
            Dim strArray As String() = objParentNode.Value.Split(strSeparator)
            Dim nodeIdForChildNodes As Integer = Convert.ToInt32(strArray(1))
            Dim nodeTypeForChildNodes As HighriseTreeView.enumNodeTypes = CType(Convert.ToInt32(strArray(0)), HighriseTreeView.enumNodeTypes)
            Dim taskID As String = ""
            taskID = strArray(2).ToString().Trim()
            Select Case nodeTypeForChildNodes
                Case HighriseTreeView.enumNodeTypes.ProjectProjectTasks, HighriseTreeView.enumNodeTypes.ProjectTasks
                    Dim Tasklist As List(Of HighriseEntityFramework.ProjectTask) = Nothing

                    ' Task children are looked up by intParentNodeNo from the expand event, not by
                    ' the id parsed from the node Value.
                    Tasklist = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.ProjectTaskTreeView, Tasklist, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.MaterialGroup
                    Dim materialList As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
                    materialList = objTaskBL.GetMaterialRequirementForTaskAndLibrary(nodeIdForChildNodes, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.MaterialLibraryTreeView, materialList, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.LabourGroup
                    Dim labourList As List(Of HighriseEntityFramework.Labour) = Nothing
                    labourList = objTaskBL.GetLabourRequirementForTaskAndLibrary(nodeIdForChildNodes, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LabourTreeView, labourList, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.EquipmentGroup
                    Dim equipmentList As List(Of HighriseEntityFramework.EquipmentLibrary) = Nothing
                    equipmentList = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(nodeIdForChildNodes, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.EquipmentLibraryTreeView, equipmentList, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.QCGroup
                    Dim qualityCheckList As List(Of HighriseEntityFramework.QualityCheck) = Nothing
                    qualityCheckList = objTaskBL.GetQCRequirementForTask(nodeIdForChildNodes)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.QualityCheckTreeView, qualityCheckList, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.WorkorderGroup
                    ' For work orders the tree id is split on "_". Part 0 is the labour node and
                    ' part 2 the task node; part 1 is not used.
                    Dim strarrSeparator As Char() = New Char(0) {"_"}
                    Dim strLabourArray As String() = strArray(2).Split(strarrSeparator)
                    Dim intLabourNdNo As Integer = CInt(strLabourArray(0))

                    Dim intTaskNodeNo As Integer = CInt(strLabourArray(2))
                    Dim workorderList As List(Of BusinessLogicLayer.WorkOrder) = Nothing
                    workorderList = objTaskBL.GetWorkOrdersForTaskAndLabour(intLabourNdNo, intTaskNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.WorkOrderTreeView, workorderList, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.RequisitionsGroup
                    ' Requisitions use the same "_" layout, with part 0 as the task node and part
                    ' 2 as the material node.
                    Dim strarrSeparator As Char() = New Char(0) {"_"}
                    Dim strRequisitionArray As String() = strArray(2).Split(strarrSeparator)
                    Dim intTaskNdNo As Integer = CInt(strRequisitionArray(0))

                    Dim intMaterialNodeNo As Integer = CInt(strRequisitionArray(2))
                    Dim requisitionList As List(Of BusinessLogicLayer.Requisition) = Nothing
                    requisitionList = objTaskBL.GetRequisitionsForTaskAndMaterial(intTaskNdNo, intMaterialNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.RequisitionTreeView, requisitionList, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())
            End Select
        End If
    End Sub

#Region "Highrise Treeview Events"

    ''' <summary>
    ''' Lazy-load handler for a node being expanded. It records the node's ValuePath in hdNodePath
    ''' and builds that node's children. With no project, or the value-0 placeholder, selected it
    ''' falls back to project number 1. The current hdnSearchNodeTreeID is passed along as the
    ''' search target.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(objParentNode As TreeNode, intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand

        Try
            hdNodePath.Value = objParentNode.ValuePath
            Dim ProjectNumber As Integer = 1
            If ddlProject.SelectedItem IsNot Nothing Then
                If ddlProject.SelectedItem.Value <> 0 Then
                    ProjectNumber = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If
            End If
            PopulateTreeview(ProjectNumber, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())

        Catch ex As Exception
            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Copies the clicked node's state into hidden fields that the export and update handlers read
    ''' later. It also resets the message labels and sets the task name shown in the text box.
    ''' </summary>
    Protected Sub TreeNodeSelected(objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected

        Try
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""
            lblMessage.Visible = False
            lblMessage.InnerHtml = ""

            Dim script As String = ""
            Dim strSeparator As Char() = New Char(0) {";"}
            Dim strArray As String()
            Dim strTextArray As String()


            If objSelectedNode IsNot Nothing Then


                strArray = objSelectedNode.Value.Split(strSeparator)
                ' Both fields get the node id. A non-zero hdSelectedNode makes imgbtnExport_Click
                ' export by hdTreeId instead of the whole project.
                Me.HdTaskID.Value = Convert.ToInt32(strArray(1))
                hdSelectedNode.Value = Convert.ToInt32(strArray(1))
                ' strArray(0) is text and is compared with an Integer, so VB converts it and
                ' compares numerically.
                If strArray(0) = CInt(HighriseTreeView.enumNodeTypes.Project_Project_Name) Then
                    hdTreeId.Value = ""
                Else
                    hdTreeId.Value = strArray(2).ToString()
                End If

                ' The details panel shows only for the project-title, project-tasks and
                ' project-name node types; every other type hides it.
                If strArray(0) = CInt(HighriseTreeView.enumNodeTypes.Project_ProjectTitle) Then
                    divDetails.Visible = True
                ElseIf strArray(0) = CInt(HighriseTreeView.enumNodeTypes.ProjectProjectTasks) Then
                    divDetails.Visible = True
                Else
                    divDetails.Visible = False
                    If strArray(0) = CInt(HighriseTreeView.enumNodeTypes.Project_Project_Name) Then
                        divDetails.Visible = True
                    Else
                        divDetails.Visible = False
                    End If
                End If

                strSeparator = New Char() {"-"c}
                ' The text before the first "-", with the tree's highlight span markup stripped,
                ' becomes the task name, so a name that contains a dash is cut at it. The tooltip
                ' supplies the shown name in full.
                strTextArray = objSelectedNode.Text.Split(strSeparator)
                strTextArray(0) = strTextArray(0).Replace("<span class='con conNode' style='color:#2006C9!important' >", "")
                strTextArray(0) = strTextArray(0).Replace("<span class='sel conNode' style='color:#0099FF!important' >", "")
                strTextArray(0) = strTextArray(0).Replace("</span>", "")
                hdTaskName.Value = strTextArray(0)
                txtTaskName.Text = objSelectedNode.ToolTip
                hdChildCount.Value = objSelectedNode.ChildNodes.Count()

                hdNodeType.Value = Convert.ToInt32(strArray(0))
                hdNodePath.Value = objSelectedNode.ValuePath
            End If
            ' Queues the client pageLoadSearch function to run when the response loads.
            ScriptManager.RegisterStartupScript(Me.Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the root of the tree for the newly chosen project and hides the details panel. The
    ''' hidden selection fields are not reset here, so they keep the previous node until another one
    ''' is clicked.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlProject.SelectedIndexChanged
        Dim obj As MSPBL = New MSPBL()

        Try
            PopulateTreeview(CInt(ddlProject.SelectedValue))
            Dim MSPPath As String = obj.GetMPDPath(CInt(ddlProject.SelectedValue))

            divDetails.Visible = False

        Catch ex As Exception
            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Exports the selected project or node. It first hands the tree id to ExportToExl, then reads
    ''' GetMSPDetails for the project. It then either builds a schedule XML from those rows (XML
    ''' option) or streams them as a tab-separated sheet. Both branches end the response with
    ''' Response.End; the ThreadAbortException that raises is caught by the empty first Catch, so it
    ''' is not reported as an error.
    ''' </summary>
    Protected Sub imgbtnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnExport.Click
        Try
            Dim obj As BusinessLogicLayer.MSPBL = New BusinessLogicLayer.MSPBL()
            Dim dtPath As Data.DataTable = New Data.DataTable
            Dim fName As String = ""
            Dim fPath As String = ""
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""

            If ddlProject.SelectedValue = 0 Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please Select Project"
            End If

            dtPath = obj.GetDocumentType(21)
            ' The export folder comes from the Default_Location column. fPath is later used as a
            ' plain prefix for the file name, so the stored folder must end with a path separator.
            If IsNothing(dtPath.Rows(0).Item("Default_Location")) Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please configure export file path."
                Exit Sub
            End If
            fPath = dtPath.Rows(0).Item("Default_Location").ToString().Trim()


            Dim strTreeId As String
            ' 0 is the DefaultSettings value for no node. The project number plus "." then stands
            ' for the whole project; otherwise the selected node's tree id is used.
            If hdSelectedNode.Value = 0 Then
                strTreeId = ddlProject.SelectedValue.ToString() & "."
                objMSPBL.ExportToExl(strTreeId, SessionManager.GUID, Session("username"), Session("CompName"))
            Else
                strTreeId = hdTreeId.Value
                objMSPBL.ExportToExl(strTreeId, SessionManager.GUID, Session("username"), Session("CompName"))
            End If

            Dim dtMSPDetails As DataTable = New DataTable
            dtMSPDetails = objMSPBL.GetMSPDetails(ddlProject.SelectedItem.Value)

            If rbtLstType.SelectedValue = "XML" Then

                divImport.Visible = True
                Dim dtExtendedAttributes As Data.DataTable = New Data.DataTable
                Dim dtProjectDetails As Data.DataTable = New Data.DataTable
                ' Sortable "s" format, used when the project has no stored start or finish.
                Dim strStartDate As String = Now.ToString("s")
                Dim strFinishDate As String = Now.ToString("s")
                Dim objAutoGenMSPXMLNew As MSP = New MSP()
                Dim extendedAttributeData As ExtendedAttribute
                Dim listExtendedAttributeReference As List(Of ExtendedAttribute) = New List(Of ExtendedAttribute)()
                Dim predecessorData As PredecessorLink = New PredecessorLink
                Dim ListPredecessorData As List(Of PredecessorLink) = New List(Of PredecessorLink)
                Dim listCalendarReference As List(Of Calendar) = New List(Of Calendar)()
                Dim listWeekDaysReference As List(Of WeekDay) = New List(Of WeekDay)()
                Dim listWorkingTimesreference As List(Of WorkingTime) = New List(Of WorkingTime)()
                Dim listTaskReference As List(Of Task) = New List(Of Task)()
                extendedAttributeData = New ExtendedAttribute()
                Dim objTimephasedData As TimephasedData = New TimephasedData()
                Dim listResourcenameReference As List(Of Resource) = New List(Of Resource)()
                Dim listResourceassignmentReference As List(Of Assignment) = New List(Of Assignment)()

                dtProjectDetails = objMSPBL.GetProjectStartAndFinishDate(ddlProject.SelectedItem.Value)
                If dtProjectDetails.Rows.Count > 0 Then
                    If IsDBNull(dtProjectDetails.Rows(0).Item(0)) = False Then
                        ' Project dates are set to 08:00 for the start and 17:00 for the finish,
                        ' matching the default times and working hours set below.
                        strStartDate = Convert.ToDateTime(dtProjectDetails.Rows(0).Item(0)).ToString("yyyy-MM-dd")
                        strStartDate = strStartDate + "T08:00:00"
                    End If

                    If IsDBNull(dtProjectDetails.Rows(0).Item(1)) = False Then
                        strFinishDate = Convert.ToDateTime(dtProjectDetails.Rows(0).Item(1)).ToString("yyyy-MM-dd")
                        strFinishDate = strFinishDate + "T17:00:00"
                    End If
                End If


                objAutoGenMSPXMLNew.Name = "Project1.xml"
                objAutoGenMSPXMLNew.Title = "Highrise_to_MSP"
                objAutoGenMSPXMLNew.Author = Session("username")
                objAutoGenMSPXMLNew.CreationDate = Now.ToString("s")
                objAutoGenMSPXMLNew.ScheduleFromStart = "1"
                objAutoGenMSPXMLNew.StartDate = strStartDate
                objAutoGenMSPXMLNew.FinishDate = strFinishDate
                objAutoGenMSPXMLNew.FYStartDate = "1"
                objAutoGenMSPXMLNew.CriticalSlackLimit = "0"
                objAutoGenMSPXMLNew.CurrencyDigits = "2"
                objAutoGenMSPXMLNew.CurrencySymbol = "$"
                objAutoGenMSPXMLNew.CurrencySymbolPosition = "0"
                objAutoGenMSPXMLNew.CalendarUID = "1"
                objAutoGenMSPXMLNew.DefaultStartTime = "08:00:00"
                objAutoGenMSPXMLNew.DefaultFinishTime = "17:00:00"
                objAutoGenMSPXMLNew.MinutesPerDay = "480"
                objAutoGenMSPXMLNew.MinutesPerWeek = "2400"
                objAutoGenMSPXMLNew.DaysPerMonth = "20"
                objAutoGenMSPXMLNew.DefaultTaskType = "0"
                objAutoGenMSPXMLNew.DefaultFixedCostAccrual = "3"
                objAutoGenMSPXMLNew.DefaultStandardRate = "0"
                objAutoGenMSPXMLNew.DefaultOvertimeRate = "0"
                objAutoGenMSPXMLNew.DurationFormat = "7"
                objAutoGenMSPXMLNew.WorkFormat = "2"
                objAutoGenMSPXMLNew.EditableActualCosts = "0"
                objAutoGenMSPXMLNew.HonorConstraints = "0"
                objAutoGenMSPXMLNew.InsertedProjectsLikeSummary = "0"
                objAutoGenMSPXMLNew.MultipleCriticalPaths = "0"
                objAutoGenMSPXMLNew.NewTasksEffortDriven = "1"
                objAutoGenMSPXMLNew.NewTasksEstimated = "1"
                objAutoGenMSPXMLNew.SplitsInProgressTasks = "1"
                objAutoGenMSPXMLNew.SpreadActualCost = "0"
                objAutoGenMSPXMLNew.SpreadPercentComplete = "0"
                objAutoGenMSPXMLNew.TaskUpdatesResource = "1"
                objAutoGenMSPXMLNew.FiscalYearStart = "0"
                objAutoGenMSPXMLNew.WeekStartDay = "0"
                objAutoGenMSPXMLNew.MoveCompletedEndsBack = "0"
                objAutoGenMSPXMLNew.MoveRemainingStartsBack = "0"
                objAutoGenMSPXMLNew.MoveRemainingStartsForward = "0"
                objAutoGenMSPXMLNew.MoveCompletedEndsForward = "0"
                objAutoGenMSPXMLNew.BaselineForEarnedValue = "0"
                objAutoGenMSPXMLNew.AutoAddNewResourcesAndTasks = "1"
                objAutoGenMSPXMLNew.CurrentDate = Now.ToString("s")
                objAutoGenMSPXMLNew.MicrosoftProjectServerURL = "1"
                objAutoGenMSPXMLNew.Autolink = "1"
                objAutoGenMSPXMLNew.NewTaskStartDate = "0"
                objAutoGenMSPXMLNew.DefaultTaskEVMethod = "0"
                objAutoGenMSPXMLNew.ProjectExternallyEdited = "0"
                objAutoGenMSPXMLNew.ExtendedCreationDate = "1984-01-01T00:00:00"
                objAutoGenMSPXMLNew.ActualsInSync = "0"
                objAutoGenMSPXMLNew.RemoveFileProperties = "0"
                objAutoGenMSPXMLNew.AdminProject = "0"
                objAutoGenMSPXMLNew.OutlineCodes = ""
                objAutoGenMSPXMLNew.WBSMasks = ""
                ' One extended attribute definition is declared. Each task below carries its
                ' task_no in an attribute with this same FieldID, and imgUpdateMSP_Click and
                ' ExtractDataforUpdateHighrise read it back as the task number.
                listExtendedAttributeReference.Add(New ExtendedAttribute() With {.FieldID = "188743767", .FieldName = "Number1"})
                ' Day types 1 and 7 are non-working, while 2 to 6 work 08:00 to 12:00 and 13:00 to
                ' 17:00, eight hours, all sharing one WorkingTime list. imgUpdateMSP_Click reads
                ' these DayType and DayWorking pairs back to count working days.
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "1", .DayWorking = "0"}) 'without working times
                listWorkingTimesreference.Add(New WorkingTime() With {.FromTime = "08:00:00", .ToTime = "12:00:00"})

                listWorkingTimesreference.Add(New WorkingTime() With {.FromTime = "13:00:00", .ToTime = "17:00:00"})
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "2", .DayWorking = "1", .WorkingTimes = listWorkingTimesreference}) 'with working times
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "3", .DayWorking = "1", .WorkingTimes = listWorkingTimesreference}) 'with working times
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "4", .DayWorking = "1", .WorkingTimes = listWorkingTimesreference}) 'with working times
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "5", .DayWorking = "1", .WorkingTimes = listWorkingTimesreference}) 'with working times
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "6", .DayWorking = "1", .WorkingTimes = listWorkingTimesreference}) 'with working times
                listWeekDaysReference.Add(New WeekDay() With {.DayType = "7", .DayWorking = "0"}) ' without working times
                listCalendarReference.Add(New Calendar() With {.UID = "1", .Name = "Standard", .IsBaseCalendar = "1", .BaseCalendarUID = "-1", .WeekDays = listWeekDaysReference}) 'with week days

                objAutoGenMSPXMLNew.ExtendedAttributes = listExtendedAttributeReference
                objAutoGenMSPXMLNew.Calendars = listCalendarReference ''With week days

                Dim strOutLineNumber As String = ""

                dtMSPDetails = objMSPBL.GetMSPDetails(ddlProject.SelectedItem.Value)
                Dim strOutLineNumberTobeCompared As String
                Dim i As Integer = 0
                If dtMSPDetails.Rows.Count > 0 Then

                    For Each row As DataRow In dtMSPDetails.Rows
                        Dim strm As String = ""
                        ' The first row seeds the outline prefix even when it is not level 1.
                        If strOutLineNumberTobeCompared Is Nothing Then strOutLineNumberTobeCompared = row("Outline_Number").ToString().Trim()

                        ' Level-1 rows are numbered "1" and become the prefix for the rows after
                        ' them. For a deeper row, the prefix is replaced by "1.", all zeros are
                        ' removed and the last character is dropped. With a prefix "3.", a child
                        ' "3.02." becomes "1.02.", then "1.2.", then "1.2".
                        If (row("Outline_Level").ToString()) = 1 Then
                            strm = "1"
                            strOutLineNumberTobeCompared = row("Outline_Number").ToString().Trim()
                        Else
                            Dim strout As String = row("Outline_Number").ToString().Trim.Replace(strOutLineNumberTobeCompared, "1.")

                            Dim stroutreplce As String = strout.Replace("0", "")
                            strm = stroutreplce.Substring(0, stroutreplce.Length - 1)

                        End If

                        extendedAttributeData = New ExtendedAttribute()

                        extendedAttributeData.UID = row("ID").ToString()
                        extendedAttributeData.FieldID = "188743767"
                        extendedAttributeData.Value = row("task_no").ToString()
                        dtExtendedAttributes.Clear()
                        ' Predecessor rows come back already in link form with PredecessorUID,
                        ' Type and LinkLag. LagFormat and CrossProject are fixed values for every
                        ' link.
                        dtExtendedAttributes = objMSPBL.SP_webgetpredecessorlink(row("task_no").ToString(), row("Predecessors").ToString().Trim())
                        If dtExtendedAttributes.Rows.Count > 0 Then
                            For Each row2 As DataRow In dtExtendedAttributes.Rows
                                predecessorData = New PredecessorLink()
                                predecessorData.PredecessorUID = row2("PredecessorUID").ToString()
                                predecessorData.Type = row2("Type").ToString()
                                predecessorData.LinkLag = row2("LinkLag").ToString()
                                predecessorData.LagFormat = "7"
                                predecessorData.CrossProject = "0"
                                ListPredecessorData.Add(predecessorData)
                            Next
                        End If
                        Dim Duration As String

                        If row("Duration").Equals(DBNull.Value) Then
                            Duration = 0
                        Else
                            ' Stored durations are divided by 600 to give hours, so 4800 is
                            ' written as PT8H0M0S and 4500 as PT7.5H0M0S. ExtractDatafromXML
                            ' multiplies by 600 again.
                            Duration = Convert.ToString(Convert.ToInt32(row("Duration").ToString()) / 600)
                        End If
                        Dim OutLineLevel As String
                        If row("Outline_Level").Equals(DBNull.Value) Then
                            OutLineLevel = 0
                        Else
                            OutLineLevel = Convert.ToString(Convert.ToInt32(row("Outline_Level").ToString()))
                        End If

                        Dim Summary As String
                        If row("Summary").Equals(DBNull.Value) Then
                            Summary = 0
                        Else
                            Summary = Convert.ToString(Convert.ToInt32(row("Summary").ToString()))
                        End If


                        ' Every task gets the project's start and finish as its Start, Finish and
                        ' early and late dates. The per-task data are the name, outline number,
                        ' duration, Summary, predecessor links and the task_no attribute.
                        listTaskReference.Add(New Task() With {.UID = row("ID").ToString(), .ID = row("ID").ToString(), .Name = row("Name").ToString().Trim(), .Type = "0", .IsNull = "0", .CreateDate = Now.ToString("s"), .WBS = strm.ToString().Trim(), .OutlineNumber = strm, .OutlineLevel = row("Outline_Level").ToString(), .Priority = "500", .Start = strStartDate, .Finish = strFinishDate, .Duration = "PT" + Duration + "H0M0S", .DurationFormat = "7", .Work = "PT0H0M0S", .ResumeValid = "0", .EffortDriven = "0", .Recurring = "0", .OverAllocated = "0", .Estimated = "0", .Milestone = "0", .Summary = row("Summary").ToString().Trim(), .Critical = "1", .IsSubproject = "0", .IsSubprojectReadOnly = "0", .ExternalTask = "0", .EarlyStart = strStartDate, .EarlyFinish = strFinishDate, .LateStart = strStartDate, .LateFinish = strFinishDate, .StartVariance = "0", .FinishVariance = "0", .WorkVariance = "0", .FreeSlack = "0", .TotalSlack = "0", .FixedCost = "0", .FixedCostAccrual = "3", .Cost = "0", .OvertimeCost = "0", .OvertimeWork = "PT0H0M0S", .ActualDuration = "PT0H0M0S", .ActualCost = "0", .ActualOvertimeCost = "0", .ActualWork = "PT0H0M0S", .ActualOvertimeWork = "PT0H0M0S", .RegularWork = "PT0H0M0S", .RemainingDuration = "PT0H0M0S", .RemainingCost = "0", .RemainingWork = "PT0H0M0S", .RemainingOvertimeCost = "0", .RemainingOvertimeWork = "PT0H0M0S", .ACWP = "0", .CV = "0", .ConstraintType = "0", .CalendarUID = "-1", .LevelAssignments = "1", .LevelingCanSplit = "1", .LevelingDelay = "0", .LevelingDelayFormat = "8", .IgnoreResourceCalendar = "0", .HideBar = "0", .Rollup = "0", .BCWS = "0", .BCWP = "0", .PhysicalPercentComplete = "0", .EarnedValueMethod = "0", .ActualWorkProtected = "PT0H0M0S", .ActualOvertimeWorkProtected = "PT0H0M0S", .PredecessorLink = ListPredecessorData, .ExtendedAttribute = extendedAttributeData})

                        predecessorData = Nothing
                        ListPredecessorData = Nothing
                        ' A fresh list for each row keeps each task's links separate; reusing the
                        ' old list would hand every later task the earlier tasks' links as well.
                        ListPredecessorData = New List(Of PredecessorLink)

                    Next


                End If

                objAutoGenMSPXMLNew.Tasks = listTaskReference
                objAutoGenMSPXMLNew.LastSaved = Now.ToString("s")

                Dim objXmlSerializer As XmlSerializer = New XmlSerializer(GetType(MSP))


                fName = "Project1.xml"
                fPath = fPath + fName
                ' The XML is written to the export folder under the fixed name Project1.xml,
                ' replacing any earlier export there, and is then sent back as a download.
                Dim tw As TextWriter = New StreamWriter(fPath)
                objXmlSerializer.Serialize(tw, objAutoGenMSPXMLNew)
                tw.Close()
                If System.IO.File.Exists(fPath) Then

                    Dim fileStream As System.IO.FileStream = New System.IO.FileStream(fPath, System.IO.FileMode.Open)
                    Dim content As Byte() = New Byte(CInt(fileStream.Length)) {}
                    fileStream.Read(content, 0, CInt(fileStream.Length))
                    fileStream.Close()
                    Response.AddHeader("Content-disposition", "attachment; filename=" + fName)
                    Response.ContentType = "application/octet-stream"
                    ' WriteFile streams the saved file. Response.End then stops the page, raising
                    ' the ThreadAbortException caught below.
                    Response.WriteFile(fPath, False)
                    Response.Flush()
                    Response.[End]()

                End If

            Else
                ' The sheet is tab-separated text named Sheet1.xls with an Excel content type,
                ' written straight to the response: a header line of column names, then one line
                ' per row.
                Response.ClearContent()
                Response.AddHeader("content-disposition", "attachment; filename=Sheet1.xls")
                Response.ContentType = "application/ms-excel"
                Dim str As String = ""
                Dim dc As DataColumn
                Dim dr As DataRow
                For Each dc In dtMSPDetails.Columns
                    Response.Write(str + dc.ColumnName)
                    str = vbTab
                Next
                Response.Write(vbLf)
                For Each dr In dtMSPDetails.Rows
                    str = ""
                    Dim iColCount As Integer
                    For iColCount = 0 To dtMSPDetails.Columns.Count - 1

                        Select Case dtMSPDetails.Columns(iColCount).ColumnName.ToString()
                            Case "Summary"
                                ' A Summary of 0 prints False and any other value prints True.
                                If dr("summary") = 0 Then
                                    Response.Write(str + "False")
                                Else
                                    Response.Write(str + "True")
                                End If

                            Case "Duration"
                                Dim Duration As String
                                If dr("Duration").Equals(DBNull.Value) Then
                                    Duration = 0
                                Else
                                    ' 4800 is eight times the 600 used for hours in the XML
                                    ' branch, matching the 8-hour working day in that calendar, so
                                    ' 9600 prints as 2.
                                    Duration = Convert.ToString(Convert.ToInt32(dr("Duration").ToString()) / 4800)
                                End If

                                Response.Write(str + Duration)
                            Case Else
                                Response.Write(str + dr(iColCount).ToString())
                        End Select
                        str = vbTab
                    Next
                    Response.Write(vbLf)
                Next
                Response.[End]()
                Response.[End]()

            End If

        Catch ex1 As Threading.ThreadAbortException
        Catch ex As Exception
            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Releases a COM wrapper and then forces a garbage collection. For an object that is not a COM
    ''' wrapper, ReleaseComObject throws; that is caught, and the collection still runs in Finally.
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

    ''' <summary>
    ''' Encodes an ArrayList with BinaryFormatter and returns the bytes as Base64 text. Every item
    ''' in the list must be serializable, or Serialize throws.
    ''' </summary>
    Function SerializeArraylist(arraylst As ArrayList) As String
        Dim binaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

        Dim memoryStream As New System.IO.MemoryStream()

        binaryFormatter.Serialize(memoryStream, arraylst)

        Return Convert.ToBase64String(memoryStream.ToArray())
    End Function

    ''' <summary>
    ''' Imports task rows from an uploaded .xlsx workbook. The file is saved under ~/MSPFiles/ with
    ''' the user name as prefix and read by ImportFromExcel. Each row is stamped with GUID, user and
    ''' host, and its duration and dates are normalised. The table goes to Insert_TasksToHighrise,
    ''' then TaskEstDate_Update runs for the selected project. Outcomes are shown through
    ''' ShowMessage pop-ups.
    ''' </summary>
    Protected Sub imgBtnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgBtnImport.Click
        Try
            Dim obj As BusinessLogicLayer.MSPBL = New BusinessLogicLayer.MSPBL()
            Dim dtPath As Data.DataTable = New Data.DataTable
            Dim fName As String = ""
            Dim fPath As String = ""
            Dim mspId As String = ""
            lblErrorMessage.Visible = False
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblErrorMessage.InnerText = ""
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""
            If MSPFileUpload.HasFile Then

                Dim log = Logger.GetInstance
                Dim strServerPath As String = HttpContext.Current.Server.MapPath("~/MSPFiles/")
                ' The user-name prefix keeps the same file name from different users apart; a
                ' user's re-upload of a name replaces their earlier file.
                Dim fileName As String = "" & Session("username") & "_" & MSPFileUpload.FileName
                fPath = strServerPath + fileName
                log.WriteToFile("MSP InterFace File Path start")
                log.WriteToFile(fPath)
                log.WriteToFile("MSP InterFace File Path end")

                ' Path.GetExtension keeps the original case, so only a lowercase .xlsx passes. The
                ' check runs before SaveAs, so a refused file is never written.
                Dim strExtension As String = Path.GetExtension(fPath)

                ''Import the uploaded file
                If strExtension <> ".xlsx" Then
                    ShowMessage("Please Select XLSX File Only!", "error")
                    Exit Sub
                End If
                ''Save the upload file to the specified path
                MSPFileUpload.SaveAs(fPath)
                Dim dt As DataTable = ImportFromExcel(fPath)

                Dim row As Integer = 0
                If dt.Rows.Count > 0 Then

                    ' Besides the added audit columns, the sheet's header row must name columns
                    ' Duration, start_date and finish_date, since they are set by name below.
                    ' Start, duration and finish are read by position from columns 1, 2 and 3.
                    dt.Columns.Add("GUID")
                    dt.Columns.Add("UserName")
                    dt.Columns.Add("HostName")
                    Dim strDuration As String
                    For Each r As DataRow In dt.Rows

                        ' Rows with an empty first cell are left as read, without GUID, user or
                        ' host, and still go to Insert_TasksToHighrise with the rest.
                        If dt.Rows(row).Item(0).ToString <> "" Then
                            r("GUID") = SessionManager.GUID
                            r("UserName") = Session("username")
                            r("HostName") = Session("CompName")
                            strDuration = dt.Rows(row).Item(2).ToString

                            ' "5 days" becomes 5; text without "days" is kept as read.
                            If strDuration.Contains("days") Then
                                r("Duration") = Convert.ToInt32(strDuration.Replace("days", ""))
                            End If
                            r("start_date") = GetDate_ymd(dt.Rows(row).Item(1).ToString())
                            r("finish_date") = GetDate_ymd(dt.Rows(row).Item(3).ToString())

                            r.EndEdit()
                            ' AcceptChanges after each row leaves every row in the Unchanged state
                            ' when the table reaches Insert_TasksToHighrise.
                            dt.AcceptChanges()
                        End If
                        row = row + 1

                    Next
                    obj.Insert_TasksToHighrise(dt)

                    ' Runs once after the insert, for the project selected in the list.
                    obj.TaskEstDate_Update(ddlProject.SelectedValue, Session("username"), Session("CompName"), SessionManager.GUID)
                    ShowMessage("File Imported successfully !!", "success")
                Else
                    ShowMessage("Excel File has no records!", "error")
                End If
            Else
                ShowMessage("Please Select Excel File !!", "error")
            End If

        Catch ex As Exception
            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Turns day/month/year text into year-month-day. The first ten characters are split on "/" and
    ''' the three parts are written in reverse order with dashes, so dd/MM/yyyy text becomes
    ''' yyyy-MM-dd. Empty text, or text with fewer than three parts, gives "1900-01-01".
    ''' </summary>
    Public Function GetDate_ymd(ByVal strDate As String) As String

        GetDate_ymd = "1900-01-01"
        If strDate = "" Then
        Else
            Dim strDate2 As String
            ' Ten characters is the whole date when day and month have two digits each; anything
            ' after it, such as a time, is dropped.
            strDate2 = Left(strDate, 10)
            Dim strSplitDate() As String
            strSplitDate = strDate2.Split("/")
            If strSplitDate.Count > 2 Then
                GetDate_ymd = strSplitDate(2) & "-" & strSplitDate(1) & "-" & strSplitDate(0)
            End If
        End If

    End Function
    ''' <summary>
    ''' Reads the first worksheet of an .xlsx file into a DataTable of text. Row 1 gives the column
    ''' names, and each later row becomes one DataRow holding each cell's shown Text. The whole file
    ''' is read into memory before OfficeOpenXml opens it.
    ''' </summary>
    Public Function ImportFromExcel(strFilePath As String) As DataTable
        Dim headers = New List(Of String)()
        Dim columnIndex = 1
        Dim columns = New List(Of String)()
        Dim dt As DataTable = New DataTable()

        Dim data() As Byte = File.ReadAllBytes(strFilePath)
        Dim ms As MemoryStream = New MemoryStream(data)

        Dim pk As OfficeOpenXml.ExcelPackage = New OfficeOpenXml.ExcelPackage(ms)

        For Each ws As OfficeOpenXml.ExcelWorksheet In pk.Workbook.Worksheets
            ' Create DataTable Columns List
            For Each cell As OfficeOpenXml.ExcelRangeBase In ws.Cells(1, 1, 1, ws.Dimension.End.Column)
                Dim headerText As String = cell.Text.Trim()

                ' When the header enumeration jumps a column, one Header_n column is added for the
                ' gap so later columns keep their positions. Headers in A and C give A, Header_2,
                ' C.
                If cell.Start.Column <> columnIndex Then
                    headers.Add("Header_" & columnIndex)
                    dt.Columns.Add("Header_" & columnIndex)
                    columnIndex = columnIndex + 1
                End If

                headers.Add(headerText)
                ' Two header cells with the same text make Columns.Add throw a
                ' DuplicateNameException.
                dt.Columns.Add(headerText)
                columnIndex = columnIndex + 1
            Next

            ' Data rows run from row 2 to the last used row. A row with no cells is still added,
            ' with no values set.
            For rowNumber As Integer = 2 To ws.Dimension.End.Row
                Dim objRange As OfficeOpenXml.ExcelRange = ws.Cells(rowNumber, 1, rowNumber, ws.Dimension.End.Column)
                Dim row = dt.NewRow()

                For Each cell As OfficeOpenXml.ExcelRangeBase In objRange
                    ' Cells are placed by their sheet column, so the header columns built above
                    ' must cover every column that holds data.
                    row(cell.Start.Column - 1) = cell.Text
                Next

                dt.Rows.Add(row)
            Next
            ' Only the first sheet is read, as exceldata does: another sheet would add its header
            ' columns again, and an empty one has no Dimension.
            Exit For
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Reads the first sheet through OLE DB, using the ACE provider for .xlsx and the Jet provider
    ''' for any other extension. isHeaderPresent is always "No", so HDR=No and the first row comes
    ''' back as data. The first table in the schema is read with SELECT *; if its name ends in "_",
    ''' an empty table is returned.
    ''' </summary>
    Public Shared Function exceldata(ByVal filePath As String) As DataTable
        Dim sTrCon As System.Data.OleDb.OleDbConnection
        Dim dt As New DataTable
        Dim isHeaderPresent As String = If(True, "No", "Yes")
        Dim row As DataRow

        If (filePath.Substring(filePath.LastIndexOf("."c)).ToLower() = ".xlsx") Then

            sTrCon = New System.Data.OleDb.OleDbConnection((((("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" _
                            + (filePath + (";Extended Properties=""Excel 12.0;HDR=" _
                            + (isHeaderPresent + ";IMEX=0"""))))))))

        Else
            sTrCon = New System.Data.OleDb.OleDbConnection((((("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" _
                        + (filePath + (";Extended Properties=""Excel 8.0;HDR=" _
                        + (isHeaderPresent + ";IMEX=0"""))))))))

        End If


        sTrCon.Open()
        Dim sdTmp As Data.DataTable = sTrCon.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        row = sdTmp.Rows(0)
        Dim firstSheet As String = row("TABLE_NAME").ToString()

        If (Not firstSheet.EndsWith("_")) Then
            Dim cmd As New OleDb.OleDbDataAdapter(("SELECT  * FROM [" _
                                + (firstSheet + "]")), sTrCon)
            dt.Locale = System.Globalization.CultureInfo.CurrentCulture
            cmd.Fill(dt)
        End If

        sTrCon.Close()

        Return dt

    End Function

    ''' <summary>
    ''' Saves the uploaded XML to the MSP XML folder and rebuilds its path from that folder plus the
    ''' file name. It then passes the path to ExtractDataforUpdateHighrise, which writes the file's
    ''' dates and links to the database.
    ''' </summary>
    Protected Sub imageUpdateHighrise_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imageUpdateHighrise.Click
        Try

            Dim strServer3FileName As String
            strServer3FileName = UploadFile()

            Dim XMLPath As String = GetMSPXMLServerPath().Trim() & strServer3FileName.Trim()
            ' Checks the last three characters of the path, upper-cased, so "plan.xml" passes and
            ' "plan.xlsx" (LSX) is refused. UploadFile has already saved the file by this point.
            If UCase(Mid(XMLPath, Len(XMLPath) - 2, 3)) <> "XML" Then

                lblMessage.Visible = True
                lblMessage.InnerText = "Please select .xml file"
                Exit Sub
            End If

            ExtractDataforUpdateHighrise(XMLPath)


        Catch ex As Exception
            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes database progress back into an uploaded schedule XML. For each row from
    ''' GetScheduleforMSPUpdate for the selected tree id, it computes a percentage and actual
    ''' duration. It finds the task whose ExtendedAttribute Value equals the row's TaskNo and
    ''' rewrites that task's duration, dates, actual dates and percent complete in place. The file
    ''' is reloaded at the start of each row and saved at its end, so edits from earlier rows are
    ''' kept.
    ''' </summary>
    Protected Sub imgUpdateMSP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgUpdateMSP.Click
        Dim xDoc As XmlDocument = New XmlDocument
        xDoc.XmlResolver = Nothing
        ' Seven day types by two values each: the day number and its working flag.
        Dim tmpDaysPresent(,) As Integer = New Integer(6, 1) {}
        lblErrorMessage.Visible = False
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        Try
            Dim strServerFileName As String

            strServerFileName = UploadFile()

            Dim XMLPath As String = GetMSPXMLServerPath().Trim() & strServerFileName.Trim()

            If UCase(Mid(XMLPath, Len(XMLPath) - 2, 3)) <> "XML" Then

                lblMessage.Visible = True
                lblMessage.InnerText = "Please select .xml file"
                Exit Sub
            End If
            If hdSelectedNode.Value = "" Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please select .xml file"
                Exit Sub
            End If

            Dim rightResult = True
            If rightResult = False Then
                Exit Sub
            End If
            Dim dtMspSchedule As DataTable
            dtMspSchedule = objMSPBL.GetScheduleforMSPUpdate(hdTreeId.Value.ToString().Trim())
            If dtMspSchedule.Rows.Count <> 0 Then
                For Each drMspSchedule As DataRow In dtMspSchedule.Rows

                    Dim Per As Double
                    ' Per is the share of work done, WC over VOLOFWORK times 100; a zero or
                    ' negative volume gives 0.
                    If drMspSchedule("VOLOFWORK") > 0 Then
                        Per = (drMspSchedule("WC") / drMspSchedule("VOLOFWORK")) * 100
                    Else
                        Per = 0
                    End If

                    Dim Day As Double
                    Day = drMspSchedule("DaysReqd") * Per

                    Dim duration As Long
                    Dim Hour As Long
                    duration = 0
                    Hour = 0

                    ' Day is split at the decimal point through its text form. The fraction is cut
                    ' to three digits, the whole part becomes duration, and the fractional digits
                    ' times 6 become Hour. A Day of 12.5 gives duration 12 and Hour 30, written
                    ' later as PT12H30M0S.
                    If InStr(Day, ".") > 0 Then
                        Dim strBeforeDecimal As String = Mid(Day, 1, InStr(Day, ".") - 1)
                        Dim strAfterDecimal As String = Mid(Day, InStr(Day, ".") + 1, Len(Day) - InStr(Day, "."))

                        Day = strBeforeDecimal + "." + Mid(strAfterDecimal, 1, 3)

                        If InStr(Day, ".") > 0 Then
                            duration = Val(Left(Day, InStr(Day, ".") - 1))
                            Hour = Val(Mid(Day, InStr(Day, ".") + 1, Len(Day))) * 6
                        Else
                            duration = Val(Day)
                            Hour = 0
                        End If


                    Else
                        ' A whole Day is copied to duration, and Hour stays 0.
                        duration = Day
                    End If

                    Dim indexLoop As Integer
                    'initiate search
                    xDoc.Load(XMLPath)
                    Dim xnode As XmlNode = xDoc.DocumentElement
                    Dim xNodeList As XmlNodeList = xnode.SelectNodes("//*")
                    ' intAttributeValue and intTaskUID are filled side by side, one entry per
                    ' ExtendedAttribute Value, so the same index names the same task. This holds
                    ' as long as each Task's first child is its UID.
                    Dim intTask, intTaskUID(0) As Long
                    Dim intAttributeValue(0) As Long
                    Dim intTasksCount As Long = 0
                    Dim intAtributesCount As Long = 0
                    For Each xn0 As XmlNode In xNodeList
                        If xn0.Name = "Task" Then
                            'Check extended Attributes

                            For Each xn1 As XmlNode In xn0.ChildNodes
                                If xn1.Name = "ExtendedAttribute" Then
                                    For Each xn2 As XmlNode In xn1.ChildNodes
                                        If xn2.Name = "Value" Then
                                            ' ReDim Preserve grows the array by one and keeps the
                                            ' earlier entries; an empty Value is stored as 0.
                                            ReDim Preserve intAttributeValue(intAtributesCount)
                                            If xn2.InnerText <> "" Then
                                                intAttributeValue(intAtributesCount) = Val(xn2.InnerText)
                                            Else
                                                intAttributeValue(intAtributesCount) = 0
                                            End If
                                            intAtributesCount = intAtributesCount + 1

                                            'Populate Task UID
                                            ReDim Preserve intTaskUID(intTasksCount)
                                            ' The UID is read from the first child of the Task
                                            ' element two levels above this Value.
                                            If xn2.ParentNode.ParentNode.ChildNodes(0) IsNot Nothing Then
                                                If xn2.ParentNode.ParentNode.ChildNodes(0).Name = "UID" Then
                                                    intTaskUID(intTasksCount) = CDbl(xn2.ParentNode.ParentNode.ChildNodes(0).InnerText)
                                                    intTasksCount = intTasksCount + 1
                                                End If
                                            End If

                                        End If
                                    Next
                                End If

                            Next

                        End If


                    Next
                    ' The calendar table and its write position are reset for each schedule row.
                    tmpDaysPresent = New Integer(6, 1) {}

                    Dim tmpCount As Integer = 0
                    For indexLoop = 0 To UBound(intAttributeValue)
                        ' Compared numerically with the row's TaskNo, the value the export wrote
                        ' from task_no.
                        If intAttributeValue(indexLoop) = drMspSchedule("TaskNo") Then
                            'This is the index of extended attribute where its value equals to tasknumber.
                            intTask = intTaskUID(indexLoop)

                            For Each xn1 As XmlNode In xNodeList
                                ' DayType nodes are stored in document order, seven at most, with
                                ' the DayWorking text of the next sibling. They must come before
                                ' the Task nodes, because tmpCount is reused as the loop counter
                                ' in the day count below.
                                If xn1.Name = "DayType" Then
                                    If tmpCount <= UBound(tmpDaysPresent) Then
                                        tmpDaysPresent(tmpCount, 0) = xn1.InnerText
                                        tmpDaysPresent(tmpCount, 1) = xn1.NextSibling.InnerText
                                    End If
                                    tmpCount = tmpCount + 1

                                ElseIf xn1.Name = "Task" Then
                                    Dim xnode1 As XmlNodeList
                                    Dim LoopIndex As Integer
                                    Dim Schedule_Date As Date
                                    Dim ScheduleDate As Date

                                    xnode1 = xn1.ChildNodes
                                    LoopIndex = 0
                                    Schedule_Date = Convert.ToDateTime(drMspSchedule("actualstart_date"))
                                    ScheduleDate = (Schedule_Date).ToString("dd/MM/yyyy")

                                    If ((Not (IsDBNull(drMspSchedule("Completion_date"))) And (drMspSchedule("Completion_date").ToString() <> " "))) Then
                                        Dim kkVarIndex As Integer
                                        ' Counts working days from actual start to completion,
                                        ' both ends included. Each date's weekday (Sunday 1) is
                                        ' matched against the stored DayType with a working flag
                                        ' of 1. Under the exported calendar, seven days in a row
                                        ' give 5.
                                        For kkVarIndex = 0 To CInt(DateDiff("d", drMspSchedule("actualstart_date"), drMspSchedule("Completion_date")))
                                            For tmpCount = 0 To UBound(tmpDaysPresent)
                                                If tmpDaysPresent(tmpCount, 0) = DatePart(DateInterval.Weekday, ScheduleDate) And tmpDaysPresent(tmpCount, 1) = 1 Then
                                                    LoopIndex = LoopIndex + 1
                                                End If
                                            Next tmpCount

                                            ScheduleDate = DateAdd("d", 1, ScheduleDate)
                                        Next kkVarIndex

                                    End If

                                    For Each xn2 As XmlNode In xnode1
                                        If xn2.Name = "UID" Then
                                            ' Children are scanned in order, and the loop stops at
                                            ' a UID that is not the matched task. So only the
                                            ' matched Task is edited, provided UID is its first
                                            ' child.
                                            If Val(xn2.InnerText) <> intTask Then
                                                Exit For
                                            End If
                                        ElseIf xn2.Name = "Duration" And LoopIndex > 0 Then
                                            ' Each working day counts as 8 hours, so 5 days gives
                                            ' PT40H0M0S. Without a completion date LoopIndex stays
                                            ' 0 and Duration is left unchanged.
                                            xn2.InnerText = "PT" & Val(LoopIndex) * 8 & "H0M0S"
                                        ElseIf xn2.Name = "EarlyFinish" Then
                                            If drMspSchedule("is_Completed") = 1 And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                ' A completed task's early and late finish get the
                                                ' completion date at 17:00, the calendar's end of
                                                ' day.
                                                xn2.InnerText = Format(drMspSchedule("Completion_date"), "yyyy-MM-dd") & "T17:00:00"

                                            End If
                                        ElseIf xn2.Name = "LateFinish" Then
                                            If drMspSchedule("is_Completed") = 1 And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                xn2.InnerText = Format(drMspSchedule("Completion_date"), "yyyy-MM-dd") & "T17:00:00"
                                            End If
                                        ElseIf xn2.Name = "OvertimeWork" Then
                                            Dim firstNode11 As XmlNode
                                            firstNode11 = xn2.NextSibling
                                            ' When Status is 4, an existing ActualStart right
                                            ' after OvertimeWork is overwritten; if it is missing,
                                            ' a new one is inserted there. Creating it in the
                                            ' root's namespace keeps it in the same namespace as
                                            ' its siblings when saved.
                                            If xn2.NextSibling.Name = "ActualStart" Then
                                                If drMspSchedule("Status") = 4 And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                    xn2.NextSibling.InnerText = Format(drMspSchedule("actualstart_date"), "yyyy-MM-dd")
                                                End If

                                            Else

                                                If drMspSchedule("Status") = 4 Then
                                                    Dim newxn2 As XmlElement
                                                    newxn2 = xDoc.CreateElement("ActualStart", xDoc.DocumentElement.NamespaceURI)

                                                    If drMspSchedule("is_started") = "Y" And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                        newxn2.InnerText = Format(drMspSchedule("actualstart_date"), "yyyy-MM-dd")
                                                    Else
                                                        newxn2.InnerText = ""
                                                    End If

                                                    Dim insertXn2 As XmlNode
                                                    insertXn2 = xn1.InsertBefore(newxn2, firstNode11)
                                                End If
                                            End If
                                        ElseIf xn2.Name = "ActualFinish" Then

                                            ' For Status 5 with a completion date other than
                                            ' 1900-01-01, the ActualDuration after ActualFinish
                                            ' gets the duration and Hour computed above.
                                            If Not IsDBNull(drMspSchedule("Completion_date")) = True And drMspSchedule("Status") = 5 Then
                                                If (Format(drMspSchedule("Completion_date"), "yyyy-MM-dd") <> "1900-01-01") Then
                                                    Dim firstNode11 As XmlNode
                                                    firstNode11 = xn2.NextSibling
                                                    If xn2.NextSibling.Name = "ActualDuration" Then
                                                        xn2.NextSibling.InnerText = "PT" & duration & "H" & Hour & "M0S"
                                                    End If
                                                End If
                                            End If

                                        ElseIf xn2.Name = "ActualStart" Then
                                            Dim firstNode11 As XmlNode
                                            firstNode11 = xn2.NextSibling


                                            ' ActualFinish after ActualStart follows the
                                            ' ActualStart pattern, keyed on Status 5 and the
                                            ' completion date.
                                            If xn2.NextSibling.Name = "ActualFinish" Then
                                                If drMspSchedule("Status") = 5 And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                    xn2.NextSibling.InnerText = Format(drMspSchedule("Completion_date"), "yyyy-MM-dd")
                                                End If
                                            Else
                                                If drMspSchedule("Status") = 5 Then
                                                    Dim newxn2 As XmlElement
                                                    newxn2 = xDoc.CreateElement("ActualFinish", xDoc.DocumentElement.NamespaceURI)

                                                    If drMspSchedule("is_started") = "Y" And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                        newxn2.InnerText = Format(drMspSchedule("Completion_date"), "yyyy-MM-dd")
                                                    Else
                                                        newxn2.InnerText = ""
                                                    End If

                                                    Dim insertXn2 As XmlNode
                                                    insertXn2 = xn1.InsertBefore(newxn2, firstNode11)
                                                End If
                                            End If

                                        ElseIf xn2.Name = "FixedCostAccrual" Then

                                            Dim firstNode11 As XmlNode
                                            firstNode11 = xn2.NextSibling
                                            ' PercentComplete after FixedCostAccrual is set to Per
                                            ' as text, or inserted there when absent.
                                            If xn2.NextSibling.Name = "PercentComplete" Then

                                                xn2.NextSibling.InnerText = Per
                                            Else
                                                Dim newxn2 As XmlElement
                                                newxn2 = xDoc.CreateElement("PercentComplete", xDoc.DocumentElement.NamespaceURI)
                                                newxn2.InnerText = Per
                                                Dim insertXn2 As XmlNode
                                                insertXn2 = xn1.InsertBefore(newxn2, firstNode11)
                                            End If

                                        ElseIf xn2.Name = "Start" Then
                                            'ADD Field to update MSP for Start date

                                            If drMspSchedule("is_started") = "Y" And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                ' Start gets the actual start date when the task is
                                                ' started and is emptied otherwise; a completed
                                                ' task's following Finish gets the completion date.
                                                xn2.InnerText = Format(drMspSchedule("actualstart_date"), "yyyy-MM-dd")
                                            Else
                                                xn2.InnerText = ""
                                            End If

                                            If xn2.NextSibling.Name = "Finish" Then
                                                If drMspSchedule("is_Completed") = 1 And drMspSchedule("TaskNo") = intAttributeValue(indexLoop) Then
                                                    xn2.NextSibling.InnerText = Format(drMspSchedule("Completion_date"), "yyyy-MM-dd")
                                                End If

                                            End If
                                        End If

                                    Next

                                End If

                            Next
                        End If

                    Next

                    'Save the document
                    xDoc.Save(XMLPath)
                    ShowMessage("Updated successfully!", "success")
                Next
            End If


        Catch ex As Exception


            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub

    Protected Sub imgbtnSavePath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnSavePath.Click
        Try

        Catch ex As Exception

            Dim objStrBldr As New StringBuilder()

            objStrBldr.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBldr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Shows the import panel again, clears the error label and queues the client pageLoadSearch
    ''' function.
    ''' </summary>
    Protected Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        divImport.Visible = True
        lblErrorMessage.Visible = False
        lblErrorMessage.InnerText = ""
        ScriptManager.RegisterStartupScript(Me.Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub
    ''' <summary>
    ''' Queues a swal call that shows Message with MessageType as its type and an empty title. Both
    ''' go between single quotes as they are, so text passed here must not contain an apostrophe.
    ''' </summary>
    Protected Sub ShowMessage(Message As String, MessageType As String)
        Dim ModuleName As String = System.Configuration.ConfigurationManager.AppSettings("ModuleName")
        '' This is the way to invoke sweet alert popup.
        Dim cstext1 As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});", "", Message, MessageType)
        Dim cstext2 As New StringBuilder()
        cstext2.Append("<script language='javascript'>")
        cstext2.Append(cstext1)
        cstext2.Append("<" & "/script>")
        ' The script tags are already written into the text, so RegisterStartupScript is told not
        ' to add its own.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", cstext2.ToString(), False)

    End Sub
End Class
