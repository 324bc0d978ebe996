' A search box with an autocomplete extender and a popup results grid, whose lookup depends on
' SearchType and AutoExtenderContextKey, both kept in view state and set by the hosting page.
' Clicking the search image raises CheckValidation, then BindGridview runs GetSearchResult, which
' picks a SearchBL list call by SearchType, and opens or collapses the panel depending on whether
' rows came back. A pick, from a grid row button or from the autocomplete through hidden fields,
' fills SelectedText and SelectedValue, lets SetOtherValues look up a tree id into
' SelectedItemValue1, and then raises SearchText_SearchSelected for the host to read those
' properties. PreRender points the extender at a service method that matches SearchType.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Permissions
Imports BusinessLogicLayer
Imports System.Web.UI.HtmlControls
Imports System.Text

Partial Class UserControls_SearchPopup
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Of these events, the code here raises CheckValidation before each search and
    ''' SearchText_SearchSelected after each pick.
    ''' </summary>
    Public Event Search()
    Public Event Pager_Search()
    Public Event SearchText_SearchSelected()
    Public Event SupplierSelected()
    Public Event ProjectSelected(ByVal SelectedProjectDetails As String)
    Public Event CheckValidation()

#Region " Variable "
    ''' <summary>
    ''' Kept in view state so the value survives postbacks; if it was never set, CType of Nothing
    ''' reads as False.
    ''' </summary>
    Public Property IsValid() As Boolean
        Get
            Return CType(ViewState("IsValid"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("IsValid") = Value
        End Set
    End Property

    Public Property AutoExtenderServiceCallMethod() As String
        Get
            Return CStr(ViewState("ServiceCallMethod"))
        End Get
        Set(ByVal Value As String)
            ViewState("ServiceCallMethod") = Value
        End Set
    End Property

    Public Property AutoExtenderItemSelectedMethod() As String
        Get
            Return CStr(ViewState("OnClientItemSelected"))
        End Get
        Set(ByVal Value As String)
            ViewState("OnClientItemSelected") = Value
        End Set
    End Property

    Private _ItemSelected As String
    ''' <summary>
    ''' Backed by a plain field rather than view state, so it only lasts for the current request. A
    ''' row pick sets it as "SearchType|id|button text", for example "5|42|Cement" when SearchType
    ''' is 5 and the row id is 42.
    ''' </summary>
    Public Property SelectedItem() As String
        Get
            Return _ItemSelected
        End Get
        Set(ByVal value As String)
            _ItemSelected = value
        End Set
    End Property

    ''' <summary>
    ''' For PackageNo, ResourceMasterLabID and ResourceMasterEquiID this must parse as a whole
    ''' number. For Task and WbsTask it must be two parts separated by "|".
    ''' </summary>
    Public Property AutoExtenderContextKey() As String
        Get
            Return CStr(ViewState("ContextKey"))
        End Get
        Set(ByVal Value As String)
            ViewState("ContextKey") = Value
        End Set
    End Property

    ''' <summary>
    ''' Read as CInt of the view-state entry, so it reads as 0 until the host sets it.
    ''' </summary>
    Public Property SearchType() As Integer
        Get
            Return CInt(ViewState("SearchType"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("SearchType") = Value
        End Set
    End Property


    Public Property SelectedText() As String
        Get
            Return CStr(ViewState("SelectedText"))
        End Get
        Set(ByVal Value As String)
            ViewState("SelectedText") = Value
        End Set
    End Property

    Public Property SelectedValue() As Integer
        Get
            Return CInt(ViewState("SelectedValue"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("SelectedValue") = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object because SetOtherValues stores a trimmed string here while ResetProperties
    ''' stores the integer 0, so readers can get either.
    ''' </summary>
    Public Property SelectedItemValue1() As Object
        Get
            Return ViewState("SelectedItemValue1")
        End Get
        Set(ByVal Value As Object)
            ViewState("SelectedItemValue1") = Value
        End Set
    End Property

    Public Property SelectedItemValue2() As Integer
        Get
            Return CInt(ViewState("SelectedItemValue2"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("SelectedItemValue2") = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Queries with the trimmed search text and sizes the popup to the result. When rows come back,
    ''' the grid shows inside a 300-high bordered, scrolling panel; an empty table rebinds the grid
    ''' to nothing and shrinks the panel to the 27-high single-line look used by Page_Load and
    ''' ResetGridAndPager. If the result is Nothing, the panel is left as it was.
    ''' </summary>
    Public Sub BindGridview()
        BtnClose.Visible = True
        Dim Lib_No As Integer
        Dim MatCatId As Integer
        Dim objBLSearch As New SearchBL
        Dim strName As String
        Dim intProject As Integer
        Dim Role_Id As String

        Role_Id = CStr(Session("RoleId"))
        strName = ""


        If Not Request.QueryString("Lib_No") = String.Empty Then
            Lib_No = Convert.ToInt32(Request.QueryString("Lib_No").ToString())
        End If

        If Not Request.QueryString("MatCatId") = String.Empty Then
            MatCatId = Convert.ToInt32(Request.QueryString("MatCatId").ToString())
        End If


        intProject = 0

        objds = New DataSet

        ' An empty box leaves strName as "", so the list call runs with an empty filter.
        If Not txtSearch.Text = "" Then
            strName = txtSearch.Text.Trim
        End If

        objds = GetSearchResult(strName)

        If Not objds Is Nothing Then
            If objds.Tables(0).Rows.Count > 0 Then
                gvSearch.DataSource = objds
                gvSearch.DataBind()
                gvSearch.Visible = True
                divSearch.Visible = True
                pnlSearchPopup.Height = 300
                pnlSearchPopup.BorderStyle = BorderStyle.Solid
                pnlSearchPopup.ScrollBars = ScrollBars.Both
            Else
                divSearch.Visible = False
                gvSearch.DataSource = Nothing
                gvSearch.DataBind()
                pnlSearchPopup.Height = 27
                pnlSearchPopup.BorderStyle = BorderStyle.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' For five search types, looks up a tree id for the picked id through SearchBL and stores the
    ''' first column of the first row, trimmed, in SelectedItemValue1. Visual Basic cases do not
    ''' fall through, so every other type leaves SelectedItemValue1 unchanged. An empty result also
    ''' leaves it unchanged, so it can still hold a value from an earlier pick.
    ''' </summary>
    Private Sub SetOtherValues(ByVal SearchType As Integer, ByVal Selected_Value As Integer)

        Dim objBLSearch As New SearchBL
        Dim dtResult As New DataTable

        Select Case SearchType
            Case SelectSearchType.Projects
            Case SelectSearchType.LibraryCodes
            Case SelectSearchType.Status
            Case SelectSearchType.PackageNo
                dtResult = objBLSearch.GetMaterialTreeIDUC(Selected_Value)
                If dtResult.Rows.Count > 0 Then
                    SelectedItemValue1 = dtResult.Rows(0).Item(0).ToString().Trim()
                End If
            Case SelectSearchType.MaterialList
            Case SelectSearchType.BudgetLabourLib
            Case SelectSearchType.BudgetBillLib
            Case SelectSearchType.BudgetMatLib
            Case SelectSearchType.SubBudgetLab
            Case SelectSearchType.Supplier
            Case SelectSearchType.SubBudgetMat
            Case SelectSearchType.EquipmentCode
            Case SelectSearchType.CategoryName
            Case SelectSearchType.ResourceMasterLabID
                dtResult = objBLSearch.GetLabourTreeIDUC(Selected_Value)
                If dtResult.Rows.Count > 0 Then
                    SelectedItemValue1 = dtResult.Rows(0).Item(0).ToString().Trim()
                End If
            Case SelectSearchType.ResourceMasterEquiID
                dtResult = objBLSearch.GetEquipTreeIDUC(Selected_Value)
                If dtResult.Rows.Count > 0 Then
                    SelectedItemValue1 = dtResult.Rows(0).Item(0).ToString().Trim()
                End If
            Case SelectSearchType.Task
                dtResult = objBLSearch.GetTaskTreeIDUC(Selected_Value)
                If dtResult.Rows.Count > 0 Then
                    SelectedItemValue1 = dtResult.Rows(0).Item(0).ToString().Trim()
                End If
            Case SelectSearchType.WbsTask
                dtResult = objBLSearch.GetWBSTaskTreeIDUC(Selected_Value)
                If dtResult.Rows.Count > 0 Then
                    SelectedItemValue1 = dtResult.Rows(0).Item(0).ToString().Trim()
                End If

            Case SelectSearchType.LabCodesLib
            Case SelectSearchType.Articles
            Case SelectSearchType.Forms
            Case SelectSearchType.WBS
        End Select
    End Sub

    ''' <summary>
    ''' dsSearch starts as a new, table-less DataSet, so any SearchType without a call here returns
    ''' that empty set. The list calls take their arguments in different orders, and the order has
    ''' to match each SearchBL method.
    ''' </summary>
    Public Function GetSearchResult(ByVal strName As String) As DataSet

        Dim dsSearch As New DataSet
        Dim objBLSearch As New SearchBL
        Dim sString As String
        Dim StringList As List(Of String)

        Dim strNameparent As String
        Dim StylevarList As List(Of String)

        Select Case SearchType
            Case SelectSearchType.Projects

            Case SelectSearchType.LibraryCodes

            Case SelectSearchType.Status

            Case SelectSearchType.PackageNo
                ' CInt of the context key throws when the key is not numeric.
                dsSearch = objBLSearch.GetMaterialListUC(strName.Trim(), CInt(AutoExtenderContextKey))
            Case SelectSearchType.MaterialList

            Case SelectSearchType.BudgetLabourLib

            Case SelectSearchType.BudgetBillLib

            Case SelectSearchType.BudgetMatLib

            Case SelectSearchType.SubBudgetLab

            Case SelectSearchType.Supplier

            Case SelectSearchType.SubBudgetMat

            Case SelectSearchType.EquipmentCode

            Case SelectSearchType.CategoryName

            Case SelectSearchType.ResourceMasterLabID
                dsSearch = objBLSearch.GetLabourListUC(CInt(AutoExtenderContextKey), strName.Trim())
            Case SelectSearchType.ResourceMasterEquiID
                ' Unlike the other branches, this one passes strName untrimmed; BindGridview
                ' already trims it before calling.
                dsSearch = objBLSearch.GetEquipmentLibraryUC(strName, CInt(AutoExtenderContextKey))
            Case SelectSearchType.Task
                ' The key is split on "|" and parts 0 and 1 are passed in that order; for "12|7"
                ' the call gets 12 then 7. Val turns a non-numeric part into 0, and a key without
                ' "|" has no Item(1), which throws.
                StringList = New List(Of String)()
                For Each sString In AutoExtenderContextKey.Split("|"c)
                    StringList.Add(sString)
                Next sString
                dsSearch = objBLSearch.GetTaskLibraryListUC(strName, CInt(Val(StringList.Item(0))), CInt(Val(StringList.Item(1))))
            Case SelectSearchType.WbsTask

                StylevarList = New List(Of String)()

                For Each strNameparent In AutoExtenderContextKey.Split("|"c)
                    StylevarList.Add(strNameparent)
                Next strNameparent
                ' The parts go in reverse order here compared with Task: for the key "12|7" the
                ' call gets 7 then 12.
                dsSearch = objBLSearch.GetWBSTaskListUC(strName, CInt(Val(StylevarList.Item(1))), CInt(Val(StylevarList.Item(0))))

            Case SelectSearchType.LabCodesLib

            Case SelectSearchType.Articles

            Case SelectSearchType.Forms

            Case SelectSearchType.WBS

        End Select
        Return dsSearch

    End Function

    ''' <summary>
    ''' Clears the pick and the search box. SelectedItem is not touched, but it does not outlive the
    ''' request anyway.
    ''' </summary>
    Public Sub ResetProperties()
        SelectedText = String.Empty
        SelectedValue = 0
        SelectedItemValue1 = 0
        SelectedItemValue2 = 0
        txtSearch.Text = String.Empty
    End Sub

    Public Sub InitialGridBind()
        BindGridview()
    End Sub

    ''' <summary>
    ''' CheckValidation is raised first so the host can check its inputs or set SearchType and the
    ''' context key before the query. The grid is bound whatever the handlers set IsValid to.
    ''' </summary>
    Protected Sub imgSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgSearch.Click
        Try
            RaiseEvent CheckValidation()
            InitialGridBind()
        Catch ex As Exception
            Dim st As New StringBuilder
            st.Append("User=" & Session("username"))
        End Try
    End Sub

    ''' <summary>
    ''' The id comes from the button's CommandArgument. A nonzero id becomes the selection, and the
    ''' grid then collapses; with a zero id nothing is selected and the grid stays open.
    ''' </summary>
    Protected Sub btnGridName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim Lib_No As Integer = 0
            Dim objBLSearch As New SearchBL
            Dim btngrdName As Button
            btngrdName = DirectCast(sender, Button)
            Dim UniqueCommand As String = btngrdName.CommandName
            Dim strCommandArgument As String = btngrdName.CommandArgument.ToString().Trim()
            Dim numValue As Integer
            Dim dtNames As DataTable

            If strCommandArgument <> "" Then
                numValue = CInt(Convert.ToString(strCommandArgument))
            Else
                numValue = CInt(String.Empty)
            End If
            If SearchType = SelectSearchType.Projects Then
                ' If no library row is found, Rows(0) throws, and the Catch ends the click before
                ' anything is selected.
                dtNames = objBLSearch.GetLibraryNo(numValue)
                Lib_No = CInt(dtNames.Rows(0).Item("Lib_No"))
            End If
            If CDbl(Request.QueryString("SearchTypeId")) = SelectSearchType.LabCodesLib Then
                Lib_No = Convert.ToInt32(Request.QueryString("Lib_No").ToString())
            End If

            If numValue <> 0 Then
                SelectedItem = SearchType & "|" & numValue & "|" & btngrdName.Text
                SelectedText = btngrdName.Text
                SelectedValue = numValue
                txtSearch.Text = btngrdName.Text
                ' SetOtherValues runs before the event is raised, so handlers already see
                ' SelectedItemValue1. The grid is only collapsed after they run.
                Call SetOtherValues(SearchType, SelectedValue)
                Session("IsSearch") = 1
                RaiseEvent SearchText_SearchSelected()
                Call ResetGridAndPager()
                Exit Sub
            End If

        Catch ex As Exception
            Dim st As New StringBuilder
            st.Append("User=" & Session("username"))
        End Try

    End Sub

    Protected Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        ' The selection comes from the hidden fields, not from the typed text: text typed without a pick
        ' (hdSelectedValue 0) selects nothing, and a pick is handed on once. An empty or
        ' non-numeric hdSelectedValue makes CInt throw here, and nothing catches it.
        If hdSelectedValue.Value = "0" Then Exit Sub
        SelectedText = hdSelectedText.Value
        SelectedValue = CInt(hdSelectedValue.Value)
        Call SetOtherValues(SearchType, SelectedValue)
        RaiseEvent SearchText_SearchSelected()
        hdSelectedValue.Value = "0"
    End Sub

    ''' <summary>
    ''' The collapsed look is set only on the first request; after that, the panel and button state
    ''' carry across postbacks in view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            pnlSearchPopup.Height = 27
            pnlSearchPopup.BorderStyle = BorderStyle.None
            BtnClose.Visible = False
        End If
    End Sub

    ' The extender is set again each request, at PreRender, after the host's handlers have set
    ' SearchType and AutoExtenderContextKey (both live in view state).
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Select Case SearchType
            Case SelectSearchType.PackageNo
                AutoCompleteExtenderSearchList.ContextKey = AutoExtenderContextKey
                AutoCompleteExtenderSearchList.ServiceMethod = "GetMaterialList"
            Case SelectSearchType.ResourceMasterLabID
                AutoCompleteExtenderSearchList.ContextKey = AutoExtenderContextKey
                AutoCompleteExtenderSearchList.ServiceMethod = "GetLabourList"
            Case SelectSearchType.ResourceMasterEquiID
                AutoCompleteExtenderSearchList.ContextKey = AutoExtenderContextKey
                AutoCompleteExtenderSearchList.ServiceMethod = "GetEquipmentList"
            Case SelectSearchType.Task
                AutoCompleteExtenderSearchList.ContextKey = AutoExtenderContextKey
                AutoCompleteExtenderSearchList.ServiceMethod = "GetTaskList"
            Case SelectSearchType.WbsTask
                AutoCompleteExtenderSearchList.ContextKey = AutoExtenderContextKey
                AutoCompleteExtenderSearchList.ServiceMethod = "GetWbsTaskList"
            Case SelectSearchType.Projects
                ' Projects keys the autocomplete on the session user name rather than on
                ' AutoExtenderContextKey.
                AutoCompleteExtenderSearchList.ContextKey = CStr(Session("username"))
                AutoCompleteExtenderSearchList.ServiceMethod = "GetProjectist"
            Case SelectSearchType.Supplier
                AutoCompleteExtenderSearchList.ContextKey = AutoExtenderContextKey
                AutoCompleteExtenderSearchList.ServiceMethod = "GetSupplierList"
            ' Any other type points the extender at "HelloWorld" and leaves its context key as it
            ' was.
            Case Else
                AutoCompleteExtenderSearchList.ServiceMethod = "HelloWorld"
        End Select
    End Sub

    Protected Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Call ResetGridAndPager()
    End Sub

    ''' <summary>
    ''' Returns the popup to the same collapsed state that Page_Load sets. Binding Nothing empties
    ''' the grid's rows as well as hiding it.
    ''' </summary>
    Sub ResetGridAndPager()
        divSearch.Visible = False
        gvSearch.Visible = False
        gvSearch.DataSource = Nothing
        gvSearch.DataBind()
        pnlSearchPopup.Height = 27
        pnlSearchPopup.BorderStyle = BorderStyle.None
        pnlSearchPopup.ScrollBars = ScrollBars.None
        BtnClose.Visible = False
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding, or the same page would show again; the
    ''' rebind runs the query again with the current search text.
    ''' </summary>
    Protected Sub gvSearch_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvSearch.PageIndexChanging
        gvSearch.PageIndex = e.NewPageIndex
        BindGridview()
    End Sub

    ''' <summary>
    ''' Holds the latest result set. BindGridview replaces it on every run, and it is not carried
    ''' across requests.
    ''' </summary>
    Private objds As New System.Data.DataSet

End Class
