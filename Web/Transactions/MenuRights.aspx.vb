' Lets users edit the menu permissions of the "Engineering" group through a grid user control. The
' grid requests its data through events. The page supplies rows from UserRightService and fills
' each row's dropdown with Y/N choices. On save, the page calls SaveGridControl and reads the
' application-state item "passingdt" while holding the application lock. It then passes that table
' back to the service.
Imports System.Web.SessionState
Imports System.Security
Imports System.Web.UI.WebControls


Public Class Transactions_MenuRights
Inherits PageBase
Implements IRequiresSessionState

    Protected WithEvents lblMessage As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgSaveRights As LinkButton
    Protected WithEvents ImageCancel As LinkButton
    Protected WithEvents GV As GridviewUsercontrol

    Dim objUserRightService As New UserRightService.UserRightService

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub GV_SetGridViewDataSource() Handles GV.SetGridViewDataSource
        '=============================================
        'Load Web grid data source
        '=============================================
        GV.CreateGridViewDataSource(objUserRightService.GetMenuPermissionsDetail("Engineering"))
    End Sub

    ''' <summary>
    ''' Builds a two-row list, "Y" with value 1 and "N" with value 2, then preselects it from cell
    ''' (dIndex, cnt) of dt. A "Y" selects index 0, any other value selects index 1, and DBNull
    ''' leaves the selection unchanged. DataBind is not called here.
    ''' </summary>
    Protected Sub GV_SetDropDownListDataSource(ByVal ddl As DropDownList, ByVal dIndex As Integer, ByVal cnt As Integer, ByVal dt As DataTable) Handles GV.SetDropDownListDataSource
        Dim dtasset As New DataTable()
        Dim drasset As DataRow
        dtasset.Columns.Add("permission", Type.GetType("System.String"))
        dtasset.Columns.Add("permissionId", Type.GetType("System.Int32"))
        drasset = dtasset.NewRow()
        drasset("permission") = "Y"
        drasset("permissionId") = 1
        dtasset.Rows.Add(drasset)
        drasset = dtasset.NewRow()
        drasset("permission") = "N"
        drasset("permissionId") = 2
        dtasset.Rows.Add(drasset)
        ddl.DataSource = dtasset
        ddl.DataTextField = "permission"
        ddl.DataValueField = "permissionId"
        If dt.Rows(dIndex).Item(cnt) IsNot DBNull.Value Then
            If dt.Rows(dIndex).Item(cnt).ToString() = "Y" Then
                ddl.SelectedIndex = 0
            Else
                ddl.SelectedIndex = 1
            End If
        End If
    End Sub

    Protected Sub imgSaveRights_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSaveRights.Click
        Dim dt As New DataTable

        ' The lock covers both the save and the read, so another request cannot replace
        ' "passingdt" between them. Finally releases the lock even if saving throws.
        Application.Lock()
        Try
            GV.SaveGridControl()
            dt = CType(Application.Get("passingdt"), DataTable)
        Finally
            Application.UnLock()
        End Try
        objUserRightService.InsertUpdateMenuPermissions(dt, "Engineering")
    End Sub

    Protected Overrides Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
    End Sub

    Protected Sub ImageCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImageCancel.Click
        ' Passing False skips ending the response, so the Session value below is still set.
        Response.Redirect("~/Transactions/MenuRights.aspx?tab=4", False)
        Session("SelectedMenu") = "webMenuMenuRights"
    End Sub

End Class
