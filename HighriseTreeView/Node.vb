Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI

''' <summary>
''' A TreeNode whose Value puts the node type in front of the caller's value, and whose Text is
''' always stored HTML-encoded.
''' </summary>
<Serializable()> _
Public Class Node
    Inherits TreeNode


#Region "Class fields"

    ''' <summary>
    ''' No constructor sets NodeID, NodeType or NodeParentID. They stay 0 (NodeType Project) until
    ''' assigned.
    ''' </summary>
    Private _NodeID As Integer
    Private _NodeType As enumNodeTypes
    Private _NodeParentID As Integer
    Private _StatusColor As ColorStatus

    ''' <summary>
    ''' Kept apart from ChildNodes. FindSelectedNode walks ChildNodes only, so nodes held only in
    ''' this list are never searched.
    ''' </summary>
    Private _NodeDataSource As List(Of Node)


#End Region

#Region "Constructors"

    ''' <summary>
    ''' Used when the tree rebuilds its saved nodes on a postback.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal strText As String, ByVal strValue As String, ByVal intNodeType As enumNodeTypes)
        ' The NodeName assignment below replaces the text set here, so Text ends up encoded once,
        ' not twice.
        MyBase.New(System.Web.HttpUtility.HtmlEncode(strText), strValue)

        ' Concatenate NodeType and NodeID separated by semi-colon (having
        ' node ID is good for traversing node hierarchy)
        Me.NodeValue = CInt(intNodeType) & ";" & strValue

        Me.NodeName = strText
        Me.NodeDataSource = New List(Of Node)
    End Sub 'New

    Public Sub New(ByVal strText As String, ByVal strValue As String, ByVal intNodeType As enumNodeTypes, ByVal strNodeImageURL As String, ByVal strTreeID As String)
        MyBase.New(System.Web.HttpUtility.HtmlEncode(strText), strValue)

        ' With tree ID "T1" the same unit becomes "3;42;T1".
        Me.NodeValue = CInt(intNodeType) & ";" & strValue & ";" & strTreeID

        Me.NodeImageUrl = strNodeImageURL
        Me.NodeName = strText
        Me.NodeDataSource = New List(Of Node)
    End Sub 'New

    Public Sub New(ByVal strText As String, ByVal strValue As String, ByVal intNodeType As enumNodeTypes, ByVal strNodeImageURL As String)
        MyBase.New(System.Web.HttpUtility.HtmlEncode(strText), strValue)

        ' Concatenate NodeType and NodeID separated by semi-colon (having
        ' node ID is good for traversing node hierarchy)
        Me.NodeValue = CInt(intNodeType) & ";" & strValue
        Me.NodeImageUrl = strNodeImageURL

        Me.NodeName = strText
        Me.NodeDataSource = New List(Of Node)

    End Sub 'New

    ''' <summary>
    ''' objSalesStatus must not be Nothing. A status name not listed below leaves the image URL
    ''' empty, and several statuses share the sold icon.
    ''' </summary>
    Public Sub New(ByVal strText As String, ByVal strValue As String, ByVal objSalesStatus As ColorStatus, ByVal intNodeType As enumNodeTypes)
        MyBase.New(System.Web.HttpUtility.HtmlEncode(strText), strValue)
        ' Concatenate NodeType and NodeID separated by semi-colon (having
        ' node ID is good for traversing node hierarchy)
        Me.NodeValue = CInt(intNodeType) & ";" & strValue


        Me.NodeName = strText
        Me.NodeDataSource = New List(Of Node)

        Select Case objSalesStatus.StatusName
            Case "TempBooked"
                Me.NodeImageUrl = "~\Images\10_Unsold.png"
            Case "Hold"
                Me.NodeImageUrl = "~\Images\20_On-Hold.PNG"
            Case "TempTillDateBooked"
                Me.NodeImageUrl = "~\Images\30_Temp-Booked.png"
            Case "Booking"
                Me.NodeImageUrl = "~\Images\40_Booking.png"
            Case "AgrrNotDoneSaleNotLock"
                Me.NodeImageUrl = "~\Images\50_Sold.png"
            Case "AgrrDoneSaleNotLock"
                Me.NodeImageUrl = "~\Images\60_Agreement.png"
            Case "AgrrNotDoneSaleLock"
                Me.NodeImageUrl = "~\Images\50_Sold.png"
            Case "AgrrDoneSaleLock"
                Me.NodeImageUrl = "~\Images\50_Sold.png"
            Case "BookingPSNotAttached"
                Me.NodeImageUrl = "~\Images\50_Sold.png"
            Case "Freeze"
                Me.NodeImageUrl = "~\Images\50_Sold.png"
        End Select
    End Sub 'New

    Public Sub New(ByVal strText As String, ByVal strValue As String, ByVal strImageURL As String, ByVal strNavigateURL As String, ByVal strTarget As String, ByVal intNodeType As enumNodeTypes)
        MyBase.New(System.Web.HttpUtility.HtmlEncode(strText), strValue, strImageURL, strNavigateURL, strTarget)

        ' Concatenate NodeType and NodeID separated by semi-colon (having
        ' node ID is good for traversing node hierarchy)
        Me.NodeValue = CInt(intNodeType) & ";" & strValue

        Me.NodeName = strText
        Me.NodeImageUrl = strImageURL
        Me.NodeNavigateUrl = strNavigateURL
        Me.NodeTarget = strTarget
        Me.NodeDataSource = New List(Of Node)
    End Sub 'New

#End Region

#Region "Public methods"
    ''' <summary>
    ''' The attribute must be added before the base call, because AddAttribute applies to the next
    ''' tag the writer opens.
    ''' </summary>
    Protected Overrides Sub RenderPreText(ByVal writer As HtmlTextWriter)
        Dim strBuilderClick As New StringBuilder

        strBuilderClick.Append("var rightclick;")
        strBuilderClick.Append("var e = window.event;")
        strBuilderClick.Append("if (e.which) rightclick = (e.which == 3);")
        strBuilderClick.Append("else if (e.button) rightclick = (e.button == 2);")
        ' NodeName returns the HTML-encoded text, so a node named "A&B" alerts "A&amp;B".
        strBuilderClick.Append("if (rightclick) alert('" + System.Web.HttpUtility.JavaScriptStringEncode(Me.NodeName) + "');")

        writer.WriteBeginTag("div")
        writer.Write(HtmlTextWriter.TagRightChar)
        writer.AddAttribute("onmousedown", strBuilderClick.ToString())
        MyBase.RenderPreText(writer)
    End Sub

    Protected Overrides Sub RenderPostText(ByVal writer As HtmlTextWriter)
        writer.WriteEndTag("div")
        MyBase.RenderPostText(writer)

    End Sub
#End Region

#Region "Public properties"

    ' A couple of properties to access node id and node type 
    Public Property NodeID() As Integer
        Get
            Return Me._NodeID
        End Get
        Set(ByVal value As Integer)
            Me._NodeID = value
        End Set
    End Property
    Public Property NodeType() As enumNodeTypes
        Get
            Return Me._NodeType
        End Get
        Set(ByVal value As enumNodeTypes)
            Me._NodeType = value
        End Set
    End Property

    ''' <summary>
    ''' Intended to hold ID of parent node.
    ''' </summary>
    Public Property NodeParentID() As Integer
        Get
            Return Me._NodeParentID
        End Get
        Set(ByVal value As Integer)
            Me._NodeParentID = value
        End Set
    End Property


    Public Property StatusColor() As ColorStatus
        Get
            Return Me._StatusColor
        End Get
        Set(ByVal value As ColorStatus)
            Me._StatusColor = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or gets the text of the node.
    ''' </summary>
    Public Property NodeName() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            ' HTML-Encoded text of node. This would ensure that any
            ' HTML-based text is displayed as is. 
            Me.Text = System.Web.HttpUtility.HtmlEncode(value)
        End Set
    End Property
    Public Property NodeValue() As String
        Get
            Return Me.Value
        End Get
        Set(ByVal value As String)
            Me.Value = value
        End Set
    End Property
    ''' <summary>
    ''' Sets or gets the collection of child nodes that the node may contain.
    ''' </summary>
    Public Property NodeDataSource() As List(Of Node)
        Get
            Return Me._NodeDataSource
        End Get
        Set(ByVal value As List(Of Node))
            Me._NodeDataSource = value
        End Set
    End Property

    Public Property NodeImageUrl() As String
        Get
            Return Me.ImageUrl
        End Get
        Set(ByVal value As String)
            Me.ImageUrl = value
        End Set
    End Property
    Public Property NodeNavigateUrl() As String
        Get
            Return Me.NavigateUrl
        End Get
        Set(ByVal value As String)
            Me.NavigateUrl = value
        End Set
    End Property
    Public Property NodeTarget() As String
        Get
            Return Me.Target
        End Get
        Set(ByVal value As String)
            Me.Target = value
        End Set
    End Property

    Public Property NodeToolTip() As String
        Get
            Return Me.ToolTip
        End Get
        Set(ByVal value As String)
            Me.ToolTip = value
        End Set
    End Property
#End Region

End Class
