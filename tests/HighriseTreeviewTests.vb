Imports System.Web.UI.WebControls
Imports Xunit

''' <summary>
''' The tree control that the project and library trees (UCHighriseEngineeringTreeview_ContextMenu, TasksTreeviewPopup)
''' use: the selected node's SelectAction follows TreeNodeSelectActionMode_Select on load and when the selection changes.
''' </summary>
Public Class HighriseTreeviewTests

    ''' <summary>
    ''' Subclass that exposes the protected OnLoad and OnSelectedNodeChanged, so the tests can run
    ''' the tree's load and selection-change handling directly instead of through a page request.
    ''' </summary>
    Private Class TreeUnderTest
        Inherits HighriseTreeView.HighriseTreeview

        Public Sub Load()
            OnLoad(EventArgs.Empty)
        End Sub

        Public Sub SelectionChanged()
            OnSelectedNodeChanged(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' Builds Project (value 1) over Foundation (value 2) and selects the child. Its SelectAction
    ''' is set to Expand only after Select(), so any Select or None seen later must come from the
    ''' tree's handlers and not from this setup.
    ''' </summary>
    Private Shared Function TreeWithSelection(ByVal blnSelectMode As Boolean) As TreeUnderTest
        Dim objTree As New TreeUnderTest()
        Dim objPage As New System.Web.UI.Page()
        ' Adding the tree to a Page's Controls gives it a page and a parent before its handlers
        ' run.
        objPage.Controls.Add(objTree)
        objTree.TreeNodeSelectActionMode_Select = blnSelectMode
        Dim objRoot As New TreeNode("Project", "1")
        objRoot.ChildNodes.Add(New TreeNode("Foundation", "2"))
        objTree.Nodes.Add(objRoot)
        ' Select() makes this child the tree's SelectedNode, which the tests read back.
        objRoot.ChildNodes(0).Select()
        objRoot.ChildNodes(0).SelectAction = TreeNodeSelectAction.Expand
        Return objTree
    End Function

    <Fact>
    Public Sub SelectModeMakesTheSelectedNodeSelectableAndStyled()
        Dim objTree As TreeUnderTest = TreeWithSelection(True)
        objTree.Load()
        Assert.Equal(TreeNodeSelectAction.Select, objTree.SelectedNode.SelectAction)
        Assert.Equal("SelectedNode", objTree.SelectedNodeStyle.CssClass)

        ' The action is reset to Expand before the selection change is raised, so the assertion
        ' below checks that the handler reapplies Select, not a value left over from load.
        objTree.SelectedNode.SelectAction = TreeNodeSelectAction.Expand
        objTree.SelectionChanged()
        Assert.Equal(TreeNodeSelectAction.Select, objTree.SelectedNode.SelectAction)
    End Sub

    <Fact>
    Public Sub WithoutSelectModeTheSelectedNodeTakesNoAction()
        Dim objTree As TreeUnderTest = TreeWithSelection(False)
        objTree.Load()
        Assert.Equal(TreeNodeSelectAction.None, objTree.SelectedNode.SelectAction)
        ' With select mode off, the selected-node style gets no CSS class.
        Assert.Equal("", objTree.SelectedNodeStyle.CssClass)

        objTree.SelectedNode.SelectAction = TreeNodeSelectAction.Expand
        objTree.SelectionChanged()
        Assert.Equal(TreeNodeSelectAction.None, objTree.SelectedNode.SelectAction)
        ' The handler cleared the node's action, but the selection itself stays on Foundation.
        Assert.Equal("Foundation", objTree.SelectedNode.Text)
    End Sub

End Class
