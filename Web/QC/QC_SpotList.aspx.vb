' Code-behind for a spot-list page that saves a spot list on postback and serves spot-list and
' spot-item data to client script through shared page methods. The save handler reads hidden
' fields to choose between insert and update, then appends a message call to
' strRegisterClientScript, which Page_PreRenderComplete registers as one startup script after
' every event handler has run. The shared methods keep no page state: each builds a business-layer
' object, passes SessionManager.GUID along with its arguments, and returns either a
' JSON-serialized table or a hand-built JSON result string. EnableDisableScreen switches the page
' between its search layout and its add/edit layout by setting inline display styles.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlControls
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web
Imports Newtonsoft.Json


''' <summary>
''' Code for Page 
''' </summary>
Partial Public Class QC_SpotList
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState


    'variable declarations
    Dim strRegisterClientScript As String = ""


    ''' <summary>
    ''' Page load event for this page
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        Try

        Catch ex As Exception
            Dim exceptionMessage As New Text.StringBuilder
            exceptionMessage.Append("User=" & Session("username"))
            exceptionMessage.Append("; Comp=" & Session("CompName"))
            ExceptionHandler(ex, exceptionMessage.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Print Exception 
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            ' Both the server-side Visible flag and an inline display style are set, so the label
            ' renders and also overrides any stylesheet or script that hid it.
            lblErrorMessage.Visible = True
            lblErrorMessage.Attributes.Add("style", "display:block")
            lblErrorMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)

        Catch exc As Exception

            ' Fallback used when the label or ErrorHandlingService itself throws: a red heading
            ' and the full text of the second exception are written straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exc.ToString())
        End Try
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try

            ' The add/edit layout is shown before saving, so if the save throws, the form stays
            ' visible next to the error message.
            EnableDisableScreen(False, True)
            Dim obj As New HighriseEntityFramework.SpotItemEntity
            Dim objSpotListBL As New BusinessLogicLayer.SpotListBL

            ' A value of 1 means an edit of the list held in hdSpotListId; any other value inserts
            ' with Id 0. The string field is compared to the number 1 through VB's implicit
            ' conversion.
            If hdInsertUpdate.Value = 1 Then
                obj.SpotList_Id = hdSpotListId.Value
            Else
                obj.SpotList_Id = 0
            End If

            obj.Spot_Name = txtSpotListName.Text
            obj.Spot_Description = txtDesc.Text
            ' Every save, whether an insert or an update, writes Status 0.
            obj.Status = 0
            objSpotListBL.SpotListInsertUpdate(obj, SessionManager.GUID, Session("Username").ToString, Session("CompName").ToString)

            ' After an update the page returns to the search layout. After an insert it stays on
            ' the form, and the text boxes are then cleared so another list can be entered.
            If hdInsertUpdate.Value = 1 Then
                strRegisterClientScript = strRegisterClientScript + "MsgBox('success', 'Item Updated Sucessfully');"
                EnableDisableScreen(True, False)
            Else
                strRegisterClientScript = strRegisterClientScript + "MsgBox('success', 'Item Added Sucessfully');"
            End If
            ClearAllControls()
        Catch ex As Exception
            Dim exceptionMessage As New Text.StringBuilder
            exceptionMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, exceptionMessage.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The flags are applied independently. If both are True, the insert layout wins because it is
    ''' applied last; if both are False, the current styles are left as they are.
    ''' </summary>
    Private Sub EnableDisableScreen(IsSearchScreen As Boolean, IsInsertScreen As Boolean)

        If IsSearchScreen Then
            midSection.Attributes.Add("style", "display:block")
            rightSection.Attributes.Add("style", "display:block")
            addEditSection.Attributes.Add("style", "display:none")
        End If

        If IsInsertScreen Then
            midSection.Attributes.Add("style", "display:none")
            rightSection.Attributes.Add("style", "display:none")
            addEditSection.Attributes.Add("style", "display:block")
        End If

    End Sub

    Protected Sub Page_PreRenderComplete(sender As Object, e As EventArgs) Handles Me.PreRenderComplete
        ' Runs after all postback handlers, so messages appended during btnSave_Click are
        ' included. The script is registered under the key "ajax" even when it is empty.
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "ajax", strRegisterClientScript, True)
    End Sub

    Private Sub ClearAllControls()
        txtSpotListName.Text = ""
        txtDesc.Text = ""

    End Sub

    ''' <summary>
    ''' WebMethod(True) enables session state. The DataTable is serialized to a JSON string, so the
    ''' client receives JSON text inside the page-method response and must parse it a second time.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetAllSpotList() As Object
        Dim objSpotListBL As New BusinessLogicLayer.SpotListBL
        Dim dt As New DataTable
        dt = objSpotListBL.GetAllSpotList(SessionManager.GUID)
        Dim jsonString As String = JsonConvert.SerializeObject(dt)
        Return jsonString
    End Function

    <WebMethod(True)> _
    Public Shared Function GetSpotItemBySpotList(ByVal SpotList_Id As Integer) As Object
        Dim objSpotListBL As New BusinessLogicLayer.SpotListBL
        Dim dt As New DataTable
        dt = objSpotListBL.GetSpotItemBySpotList(SessionManager.GUID, SpotList_Id)
        Dim jsonString As String = JsonConvert.SerializeObject(dt)
        Return jsonString
    End Function

    <WebMethod(True)> _
    Public Shared Function GetSpotCategoryByCatId(ByVal Category As Integer) As Object
        Dim objSpotItemBL As New BusinessLogicLayer.SpotItemBL
        Dim dt As New DataTable
        dt = objSpotItemBL.GetSpotCategoryByCatId(SessionManager.GUID, Category)
        Dim jsonString As String = JsonConvert.SerializeObject(dt)
        Return jsonString
    End Function

    <WebMethod(True)> _
    Public Shared Function GetSpotListBySpotListId(ByVal SpotListId As Integer) As Object
        Dim objSpotListBL As New BusinessLogicLayer.SpotListBL
        Dim dt As New DataTable
        dt = objSpotListBL.GetSpotListBySpotListId(SessionManager.GUID, SpotListId)
        Dim jsonString As String = JsonConvert.SerializeObject(dt)
        Return jsonString
    End Function

    <WebMethod(True)> _
    Public Shared Function GetNotLinkSpotItem(ByVal SpotList_Id As Integer, ByVal Category As Integer, ByVal PageNo As String, ByVal RowperPage As String) As Object
        Try
            Dim ListSpotItem As New BusinessLogicLayer.SpotListBL
            Dim dt As New HighriseEntityFramework.SpotItemList

            dt.lstSpotItemList = ListSpotItem.GetNotLinkSpotItem(SessionManager.GUID, SpotList_Id, Category)
            ' The total is recorded before paging, so the client can work out the number of pages.
            ' For example, with 25 items, PageNo "2" and RowperPage "10", RecordCount is 25 and
            ' the list returned holds items 11 to 20.
            dt.RecordCount = dt.lstSpotItemList.Count
            dt.lstSpotItemList = GetPage(dt.lstSpotItemList, CInt(Val(PageNo)), CInt(Val(RowperPage)))
            Dim jsonString As String = JsonConvert.SerializeObject(dt)
            Return jsonString

        Catch ex As ApplicationException

            Return ex.Message

        End Try


    End Function

    Private Shared Function GetPage(ByVal list As List(Of HighriseEntityFramework.SpotItemEntity), ByVal page As Integer, ByVal pageSize As Integer) As List(Of HighriseEntityFramework.SpotItemEntity)

        ' Pages are 1-based. Page 3 with size 10 skips 20 items and returns items 21 to 25. Val
        ' turns non-numeric input into 0, so a page size of 0 returns an empty list.
        Return list.Skip((page - 1) * pageSize).Take(pageSize).ToList()

    End Function

    ''' <summary>
    ''' Session is enabled because each item is saved with the Username and CompName read from
    ''' HttpContext.Current.Session.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    Public Shared Function AddItemInSpotList(ByVal objSpot As Object) As Object

        Dim SpotItemDB As Object = New Object
        Dim ListSpotItem As HighriseEntityFramework.SpotItemList
        Try
            Dim js As New System.Web.Script.Serialization.JavaScriptSerializer()
            ' The loosely typed client object is converted into SpotItemList. Each item then
            ' carries its own SpotList_Id, Spot_Id and Status, and they are saved one
            ' business-layer call per item.
            ListSpotItem = js.ConvertToType(Of HighriseEntityFramework.SpotItemList)(objSpot)

            Dim obj As New BusinessLogicLayer.SpotListBL
            For Each spotItem As HighriseEntityFramework.SpotItemEntity In ListSpotItem.lstSpotItemList
                obj.AddItemInSpotList(spotItem.SpotList_Id, spotItem.Spot_Id, spotItem.Status, SessionManager.GUID, CStr(HttpContext.Current.Session("Username")), CStr(HttpContext.Current.Session("CompName")))
            Next
            Return "{""Result"":""Success""}"

        Catch ex As System.Exception
            ' Any exception ends the loop, and its message is placed in ErrorDesc of the returned
            ' result.
            Return "{""Result"":""Error"",""ErrorDesc"":""" + ex.Message + """}"
        End Try


    End Function

    ''' <summary>
    ''' The result is JSON text built by hand. The IDs arrive as strings and are passed to the
    ''' business layer unconverted.
    ''' </summary>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    <WebMethod()>
    Public Shared Function RemoveItemFromSpotList(ByVal SpotListId As String, ByVal SpotItemId As String) As String
        Dim SpotItemDB As Object = New Object
        Try

            Dim obj As New BusinessLogicLayer.SpotListBL
            obj.RemoveItemFromSpotList(SpotListId, SpotItemId, SessionManager.GUID)
            Return "{""Result"":""Success""}"

        Catch ex As System.Exception
            Return "{""Result"":""Error"",""ErrorDesc"":""" + ex.Message + """}"
        End Try


    End Function

End Class
