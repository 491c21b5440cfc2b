Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace NavigationArea

  ''' <summary>
  ''' Navigation colleague: shows the nodes under the root as a tree (only nodes visible at the
  ''' user level) and reports each selection as AfterGUISelectedNode.
  ''' </summary>
  Public Class CNavigationArea
    Inherits CGUIColleague

#Region "Privates"
    Private WithEvents m_Tree As New TreeView()
    Private m_RootNode As IGUINavigationNode = Nothing
    Private m_UserLevel As Integer = 0
    ''' <summary>
    ''' True while the tree selection is set by code; AfterSelect then reports nothing.
    ''' </summary>
    Private m_bSelecting As Boolean = False
#End Region

    Public Sub New()
      MyBase.New()
      m_Tree.Dock = DockStyle.Fill
      m_Tree.HideSelection = False
      Me.Controls.Add(m_Tree)
    End Sub

    ''' <summary>
    ''' Searches aRootNode and the nodes below it for the node with Key aNodeId. Nothing when
    ''' none matches or there is no root.
    ''' </summary>
    Public Shared Function FindNavigationNode(ByVal aNodeId As String, ByVal aRootNode As IGUINavigationNode) As IGUINavigationNode
      If aRootNode Is Nothing Then Return Nothing
      If aRootNode.Key = aNodeId Then Return aRootNode
      For lIndex As Integer = 0 To aRootNode.ChildNodeCount - 1
        Dim lNode As IGUINavigationNode = FindNavigationNode(aNodeId, aRootNode.ChildNode(lIndex))
        If lNode IsNot Nothing Then Return lNode
      Next
      Return Nothing
    End Function

    Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
      UpdateGUI = CGUIEventData.eResult.Completed
      Select Case aEventData.EventId
        Case CNavigationAreaEventData.eId.SetNavigationConfig
          m_RootNode = DirectCast(aEventData, CNavigationAreaEventData).NavigationNode
          Me.FillTree()
        Case CNavigationAreaEventData.eId.UpdateSelectedNode
          UpdateGUI = Me.SelectNode(DirectCast(aEventData, CNavigationAreaEventData).NavigationNode)
        Case CNavigationAreaEventData.eId.ChangeGUIUpdateNodeStates, CGUIControlEventData.eId.SetLanguage
          Me.UpdateNodeTexts(m_Tree.Nodes)
        Case CGUIControlEventData.eId.SetUserLevel
          m_UserLevel = DirectCast(aEventData, CGUIControlEventData).UserLevel
          If m_RootNode IsNot Nothing Then
            ' The tree is built anew for the level; the selection is kept where its node is
            ' still shown.
            Dim lSelectedKey As String = Nothing
            If m_Tree.SelectedNode IsNot Nothing Then lSelectedKey = m_Tree.SelectedNode.Name
            Me.FillTree()
            Dim lTreeNode As TreeNode = Me.FindTreeNode(lSelectedKey)
            If lTreeNode IsNot Nothing Then
              m_bSelecting = True
              m_Tree.SelectedNode = lTreeNode
              m_bSelecting = False
            End If
          End If
      End Select
    End Function

    ''' <summary>
    ''' The root is always shown; below it only the nodes visible at the user level.
    ''' </summary>
    Private Sub FillTree()
      m_Tree.BeginUpdate()
      m_Tree.Nodes.Clear()
      If m_RootNode IsNot Nothing Then
        m_Tree.Nodes.Add(Me.CreateTreeNode(m_RootNode))
        m_Tree.ExpandAll()
      End If
      m_Tree.EndUpdate()
    End Sub

    Private Function CreateTreeNode(ByVal aNode As IGUINavigationNode) As TreeNode
      Dim lTreeNode As New TreeNode(aNode.Text)
      lTreeNode.Name = aNode.Key
      lTreeNode.Tag = aNode
      For lIndex As Integer = 0 To aNode.ChildNodeCount - 1
        Dim lChild As IGUINavigationNode = aNode.ChildNode(lIndex)
        If lChild IsNot Nothing AndAlso lChild.IsVisible(m_UserLevel) Then
          lTreeNode.Nodes.Add(Me.CreateTreeNode(lChild))
        End If
      Next
      Return lTreeNode
    End Function

    Private Function FindTreeNode(ByVal aKey As String) As TreeNode
      If aKey = "" Then Return Nothing
      Dim lFound As TreeNode() = m_Tree.Nodes.Find(aKey, True)
      If lFound.Length = 0 Then Return Nothing
      Return lFound(0)
    End Function

    ''' <summary>
    ''' Selects the tree node of aNode and reports it, also when it was selected already.
    ''' DidNotExecute when the tree does not show the node.
    ''' </summary>
    Private Function SelectNode(ByVal aNode As IGUINavigationNode) As CGUIEventData.eResult
      If aNode Is Nothing Then Return CGUIEventData.eResult.DidNotExecute
      Dim lTreeNode As TreeNode = Me.FindTreeNode(aNode.Key)
      If lTreeNode Is Nothing Then Return CGUIEventData.eResult.DidNotExecute
      m_bSelecting = True
      m_Tree.SelectedNode = lTreeNode
      m_bSelecting = False
      Return Me.ReportSelectedNode(lTreeNode)
    End Function

    Private Function ReportSelectedNode(ByVal aTreeNode As TreeNode) As CGUIEventData.eResult
      Dim lEventData As New CNavigationAreaEventData(CNavigationAreaEventData.eId.AfterGUISelectedNode)
      lEventData.SelectedNodeKey = aTreeNode.Name
      lEventData.SelectedNodeIndex = aTreeNode.Index
      Return Me.ChangedGUI(lEventData, Me)
    End Function

    Private Sub UpdateNodeTexts(ByVal aTreeNodes As TreeNodeCollection)
      For Each lTreeNode As TreeNode In aTreeNodes
        lTreeNode.Text = DirectCast(lTreeNode.Tag, IGUINavigationNode).Text
        Me.UpdateNodeTexts(lTreeNode.Nodes)
      Next
    End Sub

    Private Sub m_Tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_Tree.AfterSelect
      If m_bSelecting OrElse e.Node Is Nothing Then Exit Sub
      Me.ReportSelectedNode(e.Node)
    End Sub

  End Class

End Namespace
