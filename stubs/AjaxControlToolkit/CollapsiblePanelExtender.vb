' Stands in for AjaxControlToolkit.CollapsiblePanelExtender: the target panel is hidden while
' Collapsed; ClientState holds the same flag as text ("true" = collapsed) across postbacks.
Imports System.Web.UI

Public Class CollapsiblePanelExtender
    Inherits ExtenderControlBase

    Public Property CollapseControlID() As String
        Get
            Return CStr(ViewState("CollapseControlID"))
        End Get
        Set(ByVal value As String)
            ViewState("CollapseControlID") = value
        End Set
    End Property

    Public Property ExpandControlID() As String
        Get
            Return CStr(ViewState("ExpandControlID"))
        End Get
        Set(ByVal value As String)
            ViewState("ExpandControlID") = value
        End Set
    End Property

    Public Property Collapsed() As Boolean
        Get
            Return String.Equals(ClientState, "true", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            ClientState = value.ToString().ToLowerInvariant()
        End Set
    End Property

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Dim panel As Control = FindTargetControl(TargetControlID)
        If panel Is Nothing Then Return
        ' The panel is shown or hidden at once, here and in the click scripts below; the toolkit's
        ' extender animates the change in size.
        SetDisplay(panel, If(Collapsed, "none", "block"))
        Dim collapser As Control = FindTargetControl(CollapseControlID)
        Dim expander As Control = FindTargetControl(ExpandControlID)
        If collapser IsNot Nothing AndAlso collapser Is expander Then
            SetAttribute(collapser, "onclick", "var p=document.getElementById('" & panel.ClientID & "'),c=p.style.display!='none';p.style.display=c?'none':'block';document.getElementById('" & ClientID & "').value=c?'true':'false';return false;")
            Return
        End If
        If collapser IsNot Nothing Then SetAttribute(collapser, "onclick", DisplayScript(panel, "none", "true"))
        If expander IsNot Nothing Then SetAttribute(expander, "onclick", DisplayScript(panel, "block", "false"))
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        RenderClientState(writer)
    End Sub

End Class
