' Stands in for AjaxControlToolkit's ExtenderControlBase: an extender names its target control by
' TargetControlID and keeps a client state string that a hidden field carries across postbacks.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public MustInherit Class ExtenderControlBase
    Inherits Control
    Implements IPostBackDataHandler

    Public Property TargetControlID() As String
        Get
            Return CStr(ViewState("TargetControlID"))
        End Get
        Set(ByVal value As String)
            ViewState("TargetControlID") = value
        End Set
    End Property

    Public Property ClientState() As String
        Get
            Return CStr(ViewState("ClientState"))
        End Get
        Set(ByVal value As String)
            ViewState("ClientState") = value
        End Set
    End Property

    ' The page hands the posted hidden field over before Page_Load.
    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        ClientState = postCollection(postDataKey)
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Sub RenderClientState(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Value, ClientState)
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub

    ' Looks for the ID in this naming container and then in each one further out.
    Protected Function FindTargetControl(ByVal id As String) As Control
        If String.IsNullOrEmpty(id) Then Return Nothing
        Dim container As Control = NamingContainer
        Do While container IsNot Nothing
            Dim found As Control = container.FindControl(id)
            If found IsNot Nothing Then Return found
            container = container.NamingContainer
        Loop
        Return Nothing
    End Function

    Protected Shared Sub SetDisplay(ByVal ctl As Control, ByVal display As String)
        If TypeOf ctl Is WebControl Then
            CType(ctl, WebControl).Style("display") = display
        ElseIf TypeOf ctl Is HtmlControl Then
            CType(ctl, HtmlControl).Style("display") = display
        End If
    End Sub

    Protected Shared Sub SetAttribute(ByVal ctl As Control, ByVal name As String, ByVal value As String)
        If TypeOf ctl Is LinkButton AndAlso name = "onclick" Then
            CType(ctl, LinkButton).OnClientClick = value
        ElseIf TypeOf ctl Is WebControl Then
            CType(ctl, WebControl).Attributes(name) = value
        ElseIf TypeOf ctl Is HtmlControl Then
            CType(ctl, HtmlControl).Attributes(name) = value
        End If
    End Sub

    ' Client script that shows or hides a control and records the new state in this extender's field.
    Protected Function DisplayScript(ByVal ctl As Control, ByVal display As String, ByVal state As String) As String
        Return "document.getElementById('" & ctl.ClientID & "').style.display='" & display & "';document.getElementById('" & ClientID & "').value='" & state & "';return false;"
    End Function

End Class
