' Links material brands to a material or material group chosen from a library tree. On first load
' it fills the library drop-down, builds the top level of that library's material tree and binds
' every brand into a checkbox list. Selecting a tree node stores the node's id in a hidden field
' and ticks the brands already linked to it. Saving then replaces the stored links for that id
' with the ticked boxes. Expanding a node or changing the library reloads tree nodes for the
' current library, and every handler sends its exceptions to one helper that reports them in the
' message label.
Imports System.Text
Imports System.Web.UI
Imports BusinessLogicLayer
Imports HighriseEntityFramework
Imports System.Web.UI.WebControls

Public Class Master_Library_MaterialBrands_Old
    Inherits PageBase
    ''' <summary>
    ''' Shared by the first-load brand list and the node-selection lookup; a new instance is created
    ''' with each page instance.
    ''' </summary>
    Dim objMaterialbrand As New MaterialBrandBL

    Protected WithEvents ddlLibrary As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents tvw As Global.UCHighriseEngineeringTreeview
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkSelectAll As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkMaterialBrands As Global.System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents imgbtnSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents hdTreeId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdLibraryTreeScrollPosition As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents divPageContent As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region "Methods"

    ''' <summary>
    ''' With the default arguments (no parent node, parent number 0) this loads the top level of the
    ''' tree. Node expansion passes the expanded node and its number so that only its children are
    ''' loaded. The tree control receives the rows, the group and item image paths, and the trimmed
    ''' search id.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer,
                                             Optional ByVal objParentNode As TreeNode = Nothing,
                                             Optional ByVal intParentNodeNo As Integer = 0,
                                             Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objMaterialLibraryBL As New BusinessLogicLayer.MaterialLibraryBL
        Dim objList As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
        objList = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Materials,
                                               objList, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

    End Sub

    ''' <summary>
    ''' Shows Lib_Name and uses Lib_No as the value for the libraries returned for the session GUID.
    ''' When the table has no rows the drop-down is not bound.
    ''' </summary>
    Private Sub FillLibraryList()

        Dim objLibraryBL As New LibraryManagerBL
        Dim objLibrarydt As DataTable = objLibraryBL.GetLibraryList(SessionManager.GUID)
        If objLibrarydt.Rows.Count > 0 Then
            ddlLibrary.DataSource = objLibrarydt
            ddlLibrary.DataTextField = objLibrarydt.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = objLibrarydt.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()

        End If
    End Sub


#End Region

#Region "EventHandlers"

    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The base page load runs before any of this page's own loading.
        MyBase.Page_Load(sender, e)
        Try
            If (Not IsPostBack) Then
                FillLibraryList()
                ' A selected value of "Select" is overwritten with 0 so the CInt below succeeds,
                ' and the tree is then loaded for library 0.
                If (ddlLibrary.SelectedItem.Value = "Select") Then
                    ddlLibrary.SelectedItem.Value = 0
                End If
                'fill all material group
                Dim iLibrary As Integer = CInt(ddlLibrary.SelectedItem.Value)

                PopulateTreeview_LibraryWise(iLibrary)

                'fill all material brands
                Dim dtBrand As New DataTable
                dtBrand = objMaterialbrand.GetMaterialBrand()

                ' Each item's value is Brand_Id, which save and node selection later match
                ' against.
                If dtBrand.Rows.Count > 0 Then
                    chkMaterialBrands.DataSource = dtBrand
                    chkMaterialBrands.DataTextField = dtBrand.Columns("Brand").ToString().Trim()
                    chkMaterialBrands.DataValueField = dtBrand.Columns("Brand_Id").ToString().Trim()
                    chkMaterialBrands.DataBind()
                End If

            End If

        Catch ex As Exception
            ' Only the session user name is added as context to the error report.
            Dim sbPageInfo As New StringBuilder
            sbPageInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbPageInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the tree control when a node expands. It resolves the library the same way as the
    ''' first load, then adds that node's children.
    ''' </summary>
    Protected Sub TreeNodeExpand(ByVal parentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            lblMessage.Text = ""
            If (ddlLibrary.SelectedItem.Value = "Select") Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            Dim iLibrary As Integer = CInt(ddlLibrary.SelectedItem.Value)

            If IsNothing(ddlLibrary.SelectedItem) = False Then
                If ddlLibrary.SelectedItem.Value <> iLibrary Then
                    iLibrary = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            'Populate Child Node
            PopulateTreeview_LibraryWise(iLibrary, parentNode, intParentNodeNo)

        Catch ex As Exception
            Dim sbPageInfo As New StringBuilder
            sbPageInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbPageInfo.ToString)
        End Try
    End Sub
    Protected Sub imgbtnSave_Click(sender As Object, e As ImageClickEventArgs) Handles imgbtnSave.Click
        Try
            Dim iBrandId As Integer
            Dim objMaterialbrandbl As New MaterialBrandBL
            Dim iMaterialId As String = String.Empty
            ' An empty hidden field means no node has been selected yet, so saving stops with a
            ' prompt.
            If hdTreeId.Value <> "" Then
                iMaterialId = hdTreeId.Value
            Else
                lblMessage.Text = "Please Select Material or Material Group"
                Exit Sub
            End If


            ' The link for every listed brand is deleted first, and only ticked brands are
            ' inserted again, so the stored links for this id end up matching the ticks. Example:
            ' with brands 1, 2 and 3 listed and only 2 ticked, there are three deletes and one
            ' insert for brand 2.
            For i = 0 To chkMaterialBrands.Items.Count - 1
                objMaterialbrandbl.MaterialBrandDelete(iMaterialId, CInt(chkMaterialBrands.Items(i).Value))
                If (chkMaterialBrands.Items(i).Selected = True) Then
                    iBrandId = CInt(chkMaterialBrands.Items(i).Value)
                    objMaterialbrandbl.MaterialBrandInsert(iMaterialId, iBrandId)
                End If
            Next

            ' This message is only reached when the whole loop finishes; any exception goes to the
            ' handler instead.
            lblMessage.Text = "Record(s) saved successfully!"

        Catch ex As Exception
            Dim sbPageInfo As New StringBuilder
            sbPageInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbPageInfo.ToString)
        End Try
    End Sub

    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            lblMessage.Text = ""
            If (Not (objSelectedNode Is Nothing)) Then
                ' The node value is split on semicolons. The part at index 1 is parsed as the
                ' number used to look up linked brands, and the part at index 2 is kept as text
                ' for saving. Example: "a;5;x" gives 5 for the lookup and "x" in hdTreeId. A value
                ' with fewer than three parts throws and is caught below.
                Dim MainTreeID As String() = objSelectedNode.Value.Split(New Char() {";"c})
                Dim MainTreeNo As Integer = Convert.ToInt32(MainTreeID(1))
                hdTreeId.Value = MainTreeID(2)


                Dim dtBrandMat As New DataTable
                dtBrandMat = objMaterialbrand.GetMaterialBrandforMaterial(MainTreeNo)

                'Clear all brand checklist
                For i = 0 To chkMaterialBrands.Items.Count - 1
                    ' Clearing every tick first stops the previous node's brands from carrying
                    ' over.
                    chkMaterialBrands.Items(i).Selected = False
                Next

                'fill checkboxlist from database
                If dtBrandMat.Rows.Count > 0 Then
                    For Each dr As DataRow In dtBrandMat.Rows
                        ' Each row's Brand column is matched against item values. FindByValue
                        ' returns Nothing when no item has that value, and the resulting exception
                        ' is caught below.
                        chkMaterialBrands.Items.FindByValue(dr("Brand")).Selected = True
                    Next
                End If


            End If
        Catch ex As Exception
            Dim sbPageInfo As New StringBuilder
            sbPageInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbPageInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the text returned by the error service in the label. If that call itself throws, a red
    ''' heading plus the exception text is written directly into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch layerex As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & layerex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the tree from the top level for the newly chosen library. The selected value is
    ''' converted here without the "Select" check used elsewhere.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Try
            PopulateTreeview_LibraryWise(CInt(ddlLibrary.SelectedItem.Value))
        Catch ex As Exception
            Dim sbPageInfo As New StringBuilder
            sbPageInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbPageInfo.ToString)
        End Try

    End Sub

End Class
