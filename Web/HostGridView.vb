''' <summary>
''' GridView as .NET runs a grid that pages bind in code: Mono 6.8's DeleteRow reads Rows(rowIndex) before it raises
''' RowDeleting, which fails when the page's RowCommand handler has already rebound the grid with fewer rows.
''' web.config maps every asp:GridView to this class.
''' </summary>
Public Class HostGridView
    Inherits System.Web.UI.WebControls.GridView

    Public Overrides Sub DeleteRow(ByVal rowIndex As Integer)
        If rowIndex < Rows.Count Then
            MyBase.DeleteRow(rowIndex)
        Else
            OnRowDeleting(New System.Web.UI.WebControls.GridViewDeleteEventArgs(rowIndex))
        End If
    End Sub
End Class
