Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace NavigationArea

  ''' <summary>
  ''' Event data between CGUIControl and the navigation area: the tree's root and
  ''' configuration (SetNavigationConfig), the node to select (UpdateSelectedNode), the node
  ''' the user selected (AfterGUISelectedNode) and a refresh of the node states.
  ''' </summary>
  Public Class CNavigationAreaEventData
    Inherits CGUIEventData

#Region "Privates"
    Private m_NavigationNode As IGUINavigationNode = Nothing
    Private m_SelectedNodeKey As String = String.Empty
    Private m_SelectedNodeIndex As Integer = -1
    Private m_bHidden As Boolean = False
#End Region

    Public Sub New(ByVal aEventId As CGUIEventData.eId)
      MyBase.New(aEventId)
    End Sub

    Public Sub New(ByVal aEventId As CGUIEventData.eId, ByVal aGUIDataServer As IGUIDataServer)
      MyBase.New(aEventId)
    End Sub

    Public Sub New(ByVal aEventId As CGUIEventData.eId, ByVal aGUIDataServer As IGUIDataServer, ByVal abIsOnline As Boolean)
      MyBase.New(aEventId)
    End Sub

    ''' <summary>
    ''' The root node (SetNavigationConfig), the node to select (UpdateSelectedNode) or the
    ''' node now selected (AfterGUISelectedNode, broadcast by CGUIControl).
    ''' </summary>
    Public Property NavigationNode() As IGUINavigationNode
      Get
        Return m_NavigationNode
      End Get
      Set(ByVal Value As IGUINavigationNode)
        m_NavigationNode = Value
      End Set
    End Property

    ''' <summary>
    ''' Key of the node the navigation area reports as selected.
    ''' </summary>
    Public Property SelectedNodeKey() As String
      Get
        Return m_SelectedNodeKey
      End Get
      Set(ByVal Value As String)
        m_SelectedNodeKey = Value
      End Set
    End Property

    ''' <summary>
    ''' Index of the selected tree node among its siblings.
    ''' </summary>
    Public Property SelectedNodeIndex() As Integer
      Get
        Return m_SelectedNodeIndex
      End Get
      Set(ByVal Value As Integer)
        m_SelectedNodeIndex = Value
      End Set
    End Property

    ''' <summary>
    ''' SetVisibleNavigationArea: True when the navigation area is to be hidden.
    ''' </summary>
    Public Property Hidden() As Boolean
      Get
        Return m_bHidden
      End Get
      Set(ByVal Value As Boolean)
        m_bHidden = Value
      End Set
    End Property

  End Class

End Namespace
