' Stands in for AjaxControlToolkit.Accordion and AccordionPane: each visible pane renders its Header
' and its Content; only the SelectedIndex pane's content is open, and a header click opens or closes
' its content in the browser.
Imports System.Collections
Imports System.Web.UI
Imports System.Web.UI.WebControls

<ParseChildren(True), PersistChildren(False)>
Public Class Accordion
    Inherits WebControl

    Private ReadOnly mobjPanes As AccordionPaneCollection

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
        mobjPanes = New AccordionPaneCollection(Me)
    End Sub

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Panes() As AccordionPaneCollection
        Get
            Return mobjPanes
        End Get
    End Property

    Public Property SelectedIndex() As Integer
        Get
            Return If(ViewState("SelectedIndex") Is Nothing, 0, CInt(ViewState("SelectedIndex")))
        End Get
        Set(ByVal value As Integer)
            ViewState("SelectedIndex") = value
        End Set
    End Property

End Class

Public Class AccordionPaneCollection
    Inherits CollectionBase

    Private ReadOnly mobjOwner As Accordion

    Friend Sub New(ByVal owner As Accordion)
        mobjOwner = owner
    End Sub

    Public Sub Add(ByVal pane As AccordionPane)
        List.Add(pane)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As AccordionPane
        Get
            Return CType(List(index), AccordionPane)
        End Get
    End Property

    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        mobjOwner.Controls.Add(CType(value, AccordionPane))
    End Sub

    Friend Function IndexOfPane(ByVal pane As AccordionPane) As Integer
        Return List.IndexOf(pane)
    End Function

End Class

<ParseChildren(True), PersistChildren(False)>
Public Class AccordionPane
    Inherits WebControl

    Private ReadOnly mobjHeader As New Panel
    Private ReadOnly mobjContent As New Panel

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single)>
    Public Property Header() As ITemplate

    <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single)>
    Public Property Content() As ITemplate

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        If Header IsNot Nothing Then Header.InstantiateIn(mobjHeader)
        If Content IsNot Nothing Then Content.InstantiateIn(mobjContent)
        Controls.Add(mobjHeader)
        Controls.Add(mobjContent)
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Dim owner As Accordion = CType(Parent, Accordion)
        Dim isOpen As Boolean = owner.Panes.IndexOfPane(Me) = owner.SelectedIndex
        mobjContent.Style("display") = If(isOpen, "block", "none")
        ' A header click toggles only its own pane and posts nothing back, so several panes can be
        ' open at once and SelectedIndex keeps its server value; the toolkit's Accordion closes
        ' the open pane when another opens.
        mobjHeader.Attributes("onclick") = "var c=this.nextElementSibling;c.style.display=c.style.display=='none'?'block':'none';"
    End Sub

End Class
