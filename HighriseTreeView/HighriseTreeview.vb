Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

<DefaultProperty("Text"), ToolboxData("<{0}:HighriseTreeview runat=server></{0}:HighriseTreeview>")> _
Public Class HighriseTreeview
    Inherits TreeView


#Region "Class fields"
    ' While traversing node hierarchy and looking up a node, this field
    ' holds the node that is found.
    Public Shared FoundNode As TreeNode
#End Region

#Region "Class properties"
    ''' <summary>
    ''' Defaults to False, which gives the selected node SelectAction None.
    ''' </summary>
    Property TreeNodeSelectActionMode_Select() As Boolean
    ''' <summary>
    ''' This method would traverse through nodes and find the specified node.
    ''' </summary>
    ''' <param name="objNode">Root node from where to start search.</param>
    ''' <param name="strNodeValue">Value of node to be searched</param>
    Public Shared Function FindSelectedNode(ByVal objNode As TreeNode, ByVal strNodeValue As String, ByVal strNodeText As String) As Node
        Try
            ' Terminate recursive calls once the node has been found.
            If FoundNode IsNot Nothing Then
                Return CType(FoundNode, Node)
            End If
            ' Check if root node has at least one child node
            If objNode.ChildNodes.Count > 0 Then
                ' Check if node is the root node
                If objNode.Value = strNodeValue And objNode.Text.Trim = strNodeText.Trim Then
                    FoundNode = objNode
                End If
                ' Traverse child nodes to find the selected node
                For Each objChildNode As Node In objNode.ChildNodes
                    ' If node has been found specified values, then return the node
                    If objChildNode IsNot Nothing Then
                        If objChildNode.NodeValue = strNodeValue And objChildNode.NodeName.Trim = strNodeText.Trim Then
                            FoundNode = objChildNode
                            Exit For
                        Else
                            ' Call this function recursively until the node is found.
                            FindSelectedNode(objChildNode, strNodeValue, strNodeText)
                        End If
                    End If
                Next
            Else
                ' If root node does not have child notes, then check if that is the
                ' node we are looking for.
                If objNode.Value = strNodeValue And objNode.Text.Trim = strNodeText.Trim Then
                    FoundNode = objNode
                End If
            End If

            Return CType(FoundNode, Node)
        Catch objExcepiton As Exception
            Throw
        End Try


    End Function
#End Region

#Region "Overriden methods"
    ''' <summary>
    ''' Overriden. <see cref="M:System.Web.UI.Control.OnLoad(System.EventArgs)"></see>
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Set attributes of "SelectedNode" object to "Select" action 
        ' and cssclass to SelectedNode
        If Not Me.SelectedNode Is Nothing Then
            ' The CssClass goes on the tree's SelectedNodeStyle, not on the node, and the False
            ' branch does not reset it.
            If TreeNodeSelectActionMode_Select Then
                Me.SelectedNode.SelectAction = TreeNodeSelectAction.Select
                Me.SelectedNodeStyle.CssClass = "SelectedNode"
            Else
                ' Set selectaction to SelectAction.none
                Me.SelectedNode.SelectAction = TreeNodeSelectAction.None
            End If
            ' To highlight selected node, we use a class called "SelectedNode" 
            ' inside our stylesheet that centralizes the colour styles of selected
            ' nodes
        End If
    End Sub

    ''' <summary>
    ''' The base call comes first, so registered handlers run before SelectAction changes. Keep this
    ''' block in step with OnLoad.
    ''' </summary>
    Protected Overrides Sub OnSelectedNodeChanged(ByVal e As EventArgs)
        ' Ensures that any registered handler to this event are invoked.
        MyBase.OnSelectedNodeChanged(e)
        ' Here, we fetch the currently selected node and set some of its
        ' properties. Namely the "SelectAction" to Select, so selcting the
        ' current node does not cause a postback. The only postback occurs
        ' when we click on notes in the current path of the root node. The
        ' the currently selected node becomes our severside property that
        ' can be compared with each node after postback to highlight the current
        ' node.
        If Not Me.SelectedNode Is Nothing Then
            If TreeNodeSelectActionMode_Select Then
                Me.SelectedNode.SelectAction = TreeNodeSelectAction.Select
                Me.SelectedNodeStyle.CssClass = "SelectedNode"
            Else
                ' Set selectaction to SelectAction.none
                Me.SelectedNode.SelectAction = TreeNodeSelectAction.None
            End If
            ' To highlight selected node, we use a class called "SelectedNode" 
            ' inside our stylesheet that centralizes the colour styles of selected
            ' nodes
        End If

    End Sub

#End Region

End Class
