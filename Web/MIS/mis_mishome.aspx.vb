' Backs an MIS home page. Server-side handlers open a WBS tree popup only when exactly one project
' is selected, then copy the chosen node into a label and hidden fields. Page methods called from
' client script return the user's project list as JSON and the planning tasks for a project.
' Selected project ids arrive as a comma-separated string in hdProjectId. Errors from the handlers
' go through ExceptionHandler.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Configuration
Imports System.Web.Script.Serialization
Imports System.Text
Imports Newtonsoft.Json
Imports System.Data
Imports BusinessLogicLayer

Partial Class MIS_MisHome
    Inherits System.Web.UI.Page

    Protected Sub imgbtnWBSFilter_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles imgbtnWBSFilter.Click

        Try

            ' An empty value or "0" means no project is chosen, so the method returns before
            ' counting selections.
            If hdProjectId.Value = String.Empty Or hdProjectId.Value = "0" Then
                lblErrorMsg.InnerHtml = "Please select project"
                lblErrorMsg.Attributes.Add("style", "display:block")
                Return
            End If

            Dim count As Integer
            ' Splitting on commas counts the selected projects: "12,15" gives 2 and the tree is
            ' refused, while "12" gives 1 and the tree opens.
            count = hdProjectId.Value.Split(","c).Length

            If (count > 1) Then
                lblErrorMsg.Attributes.Add("style", "display:block")
                lblErrorMsg.InnerText = "WBS is available only for single project selection"
            Else
                ' Hiding and clearing the label first removes any earlier error before the tree
                ' loads for the single project.
                lblErrorMsg.Attributes.Add("style", "display:none")
                lblErrorMsg.InnerText = String.Empty

                WbsTreePopUpQC1.InitiateWBSTree(hdProjectId.Value, SessionManager.GUID)
            End If


        Catch ex As Exception
            Dim sb As StringBuilder = New StringBuilder()
            ' The session user name is the only context passed with the exception from this click.
            sb.Append("User=" & Session("username"))
            Me.ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the popup reports a selection; storing the node text and tree id in hidden fields
    ''' lets later postbacks keep the filter.
    ''' </summary>
    Protected Sub WBSTreePopUp_NodeSelected() Handles WbsTreePopUpQC1.NodeSelected

        Try
            lblWBSFilterInfo.Text = WbsTreePopUpQC1.SelectedNodeText
            hdTreeId.Value = WbsTreePopUpQC1.SelectedNodeTreeId
            hd_TreeName.Value = WbsTreePopUpQC1.SelectedNodeText
        Catch ex As Exception

            ' The extra info is the name of the method at frame 0 of a new stack trace.
            Me.ExceptionHandler(ex, (New StackTrace).GetFrame(0).GetMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Shows the error service's message in lblErrorMsg; if the service itself throws, an HTML
    ''' heading and that second exception are written straight into the response instead.
    ''' </summary>
    Private Sub ExceptionHandler(ex As Exception, Optional strAdditionalInfo As String = "")

        Try

            Me.lblErrorMsg.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch legacyEx As Exception

            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + legacyEx.ToString())

        End Try

    End Sub
    ''' <summary>
    ''' WebMethod(True) turns on session state, which is needed to read the session's UserName.
    ''' </summary>
    <WebMethod(True)>
    Public Shared Function getProjectListByName() As Object

        Dim objQCTrigBL As New QcTriggerBL
        Dim dtProjects As New DataTable
        dtProjects = objQCTrigBL.GetProjectList(CStr(HttpContext.Current.Session("UserName")), SessionManager.GUID)
        Dim JSONString As [String]
        ' The DataTable is serialized to a JSON string and returned as Object, so the client
        ' receives that string.
        JSONString = JsonConvert.SerializeObject(dtProjects)
        Return JSONString
    End Function

    <WebMethod(True)>
    Public Shared Function GetTaskForPlanning(ByVal ProjID As Integer, ByVal ParantTID As String, ByVal UserName As String, ByVal HostName As String) As Task

        Dim dtTasks As New DataTable
        Dim objQCTrigBL As New QcTriggerBL
        Dim strSessionUser As String = CStr(HttpContext.Current.Session("UserName"))
        ' The user sent to the business layer is read from session rather than from the UserName
        ' argument.
        dtTasks = objQCTrigBL.GetTaskForPlanning(ProjID, ParantTID, strSessionUser, HostName)
        Dim lstPlnDtls As New List(Of PlanningData)
        If dtTasks.Rows.Count < 1000 Then
            For Each row As DataRow In dtTasks.Rows
                Dim objPlnDtl As New PlanningData
                ' Columns are read by name; a missing column, or DBNull in a numeric or boolean
                ' field, makes the lookup or Convert call throw.
                objPlnDtl.id = Convert.ToInt32(row("ID"))
                objPlnDtl.name = row("Name").ToString()
                objPlnDtl.description = row("Description").ToString()
                objPlnDtl.code = row("Code").ToString()
                objPlnDtl.progress = Convert.ToInt32(row("Progress"))
                objPlnDtl.level = Convert.ToInt32(row("Level"))
                objPlnDtl.status = row("Status").ToString()
                objPlnDtl.depends = row("Depends").ToString()
                ' Start and End are converted to Decimal, unlike the Int32 fields.
                objPlnDtl.start = Convert.ToDecimal(row("Start"))
                objPlnDtl.[end] = Convert.ToDecimal(row("End"))
                objPlnDtl.duration = Convert.ToInt32(row("Duration"))
                objPlnDtl.startIsMilestone = Convert.ToBoolean(row("StartIsMilestone"))
                objPlnDtl.endIsMilestone = Convert.ToBoolean(row("EndIsMilestone"))
                objPlnDtl.canWrite = Convert.ToBoolean(row("CanWrite"))
                objPlnDtl.hasChild = Convert.ToBoolean(row("HasChild"))
                objPlnDtl.progressByWorklog = Convert.ToBoolean(row("progressByWorklog"))
                objPlnDtl.relevance = Convert.ToInt32(row("relevance"))
                objPlnDtl.type = row("type").ToString()
                objPlnDtl.typeId = row("typeId").ToString()
                objPlnDtl.collapsed = Convert.ToBoolean(row("collapsed"))
                lstPlnDtls.Add(objPlnDtl)
            Next
        Else

        End If
        Dim ts As New Task
        ts.tasks = lstPlnDtls
        Return ts
    End Function

    Public Shared Function ShowMessageBox(strMessage As String) As String
        ' Produces a JavaScript alert; the exclamation style is used only by the VBScript branch.
        Return ShowMessageBox(strMessage, False, MsgBoxStyle.Exclamation)
    End Function

    Public Shared Function ShowMessageBox(strMessage As String, supportVB As Boolean, style As MsgBoxStyle, Optional strTitle As String = "") As String


        If (supportVB) Then
            ' Double quotes become single quotes so they cannot end the MsgBox string literal; the
            ' style is emitted as its integer value.
            strMessage = strMessage.Replace("""", "'")
            strMessage = strMessage.Replace(":", " ")
            Return "<script language=""vbscript"" type=""text/vbscript"" >MsgBox """ & strMessage & """," & CType(style, Integer).ToString() & ", """ & strTitle & """</script>"
        Else
            ' Single quotes become double quotes because the message sits inside a single-quoted
            ' alert argument; backslashes and colons become spaces.
            strMessage = strMessage.Replace("'", """")
            strMessage = strMessage.Replace("\", " ")
            strMessage = strMessage.Replace(":", " ")
            Return "<script>window.alert('" & strMessage & "')</script>"
        End If

    End Function


End Class
