' Stands in for AjaxControlToolkit.TabContainer and TabPanel: a row of tab headers above the panels;
' the ActiveTabIndex panel is shown, a header click shows its panel and records the index in a hidden
' field that the next postback reads.
Imports System.Web.UI
Imports System.Web.UI.WebControls

<ParseChildren(GetType(TabPanel)), PersistChildren(True)>
Public Class TabContainer
    Inherits WebControl
    Implements IPostBackDataHandler

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property ActiveTabIndex() As Integer
        Get
            Return If(ViewState("ActiveTabIndex") Is Nothing, 0, CInt(ViewState("ActiveTabIndex")))
        End Get
        Set(ByVal value As Integer)
            ViewState("ActiveTabIndex") = value
        End Set
    End Property

    Protected Overrides Sub AddParsedSubObject(ByVal obj As Object)
        If TypeOf obj Is TabPanel Then Controls.Add(CType(obj, TabPanel))
    End Sub

    ''' <summary>
    ''' Returning False, with the empty RaisePostDataChangedEvent below, means a tab switch raises
    ''' no change event; the toolkit's TabContainer raises ActiveTabChanged when the active tab
    ''' changes on postback.
    ''' </summary>
    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        If Not String.IsNullOrEmpty(postCollection(postDataKey)) Then ActiveTabIndex = CInt(postCollection(postDataKey))
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        For intIndex As Integer = 0 To Controls.Count - 1
            Dim tab As TabPanel = TryCast(Controls(intIndex), TabPanel)
            If tab Is Nothing OrElse Not tab.Visible Then Continue For
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "var d=document.getElementById('" & ClientID & "').children;for(var i=1;i<d.length-1;i++)d[i].style.display='none';document.getElementById('" & tab.ClientID & "').style.display='block';document.getElementById('" & ClientID & "_state').value='" & intIndex & "';")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.WriteEncodedText(tab.HeaderText)
            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
        For intIndex As Integer = 0 To Controls.Count - 1
            Dim tab As TabPanel = TryCast(Controls(intIndex), TabPanel)
            If tab Is Nothing Then Continue For
            tab.Style("display") = If(intIndex = ActiveTabIndex, "block", "none")
            tab.RenderControl(writer)
        Next
        writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_state")
        writer.AddAttribute(HtmlTextWriterAttribute.Value, ActiveTabIndex.ToString())
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub

End Class

<ParseChildren(True), PersistChildren(False)>
Public Class TabPanel
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property HeaderText() As String
        Get
            Return CStr(ViewState("HeaderText"))
        End Get
        Set(ByVal value As String)
            ViewState("HeaderText") = value
        End Set
    End Property

    <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single)>
    Public Property ContentTemplate() As ITemplate

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        If ContentTemplate IsNot Nothing Then ContentTemplate.InstantiateIn(Me)
    End Sub

End Class
