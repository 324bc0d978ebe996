' Stands in for AjaxControlToolkit.ModalPopupExtender: Show/Hide toggle the popup control's display
' server-side; the target, OK and cancel controls show or hide it in the browser.
Imports System.Web.UI

Public Class ModalPopupExtender
    Inherits ExtenderControlBase

    Public Property PopupControlID() As String
        Get
            Return CStr(ViewState("PopupControlID"))
        End Get
        Set(ByVal value As String)
            ViewState("PopupControlID") = value
        End Set
    End Property

    Public Property OkControlID() As String
        Get
            Return CStr(ViewState("OkControlID"))
        End Get
        Set(ByVal value As String)
            ViewState("OkControlID") = value
        End Set
    End Property

    Public Property CancelControlID() As String
        Get
            Return CStr(ViewState("CancelControlID"))
        End Get
        Set(ByVal value As String)
            ViewState("CancelControlID") = value
        End Set
    End Property

    Public Sub Show()
        ClientState = "true"
    End Sub

    Public Sub Hide()
        ClientState = "false"
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Dim popup As Control = FindTargetControl(PopupControlID)
        If popup Is Nothing Then Return
        Dim shown As Boolean = String.Equals(ClientState, "true", StringComparison.OrdinalIgnoreCase)
        ' The popup is only shown or hidden in place; the toolkit's extender also centres it and
        ' covers the page behind it so the rest cannot be used.
        SetDisplay(popup, If(shown, "block", "none"))
        Dim target As Control = FindTargetControl(TargetControlID)
        If target IsNot Nothing Then SetAttribute(target, "onclick", DisplayScript(popup, "block", "true"))
        For Each id As String In New String() {OkControlID, CancelControlID}
            Dim closer As Control = FindTargetControl(id)
            If closer IsNot Nothing Then SetAttribute(closer, "onclick", DisplayScript(popup, "none", "false"))
        Next
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        RenderClientState(writer)
    End Sub

End Class
