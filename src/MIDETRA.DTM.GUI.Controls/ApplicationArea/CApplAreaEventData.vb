Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace ApplicationArea

  ''' <summary>
  ''' Event data between CGUIControl and the application area: its configuration
  ''' (SetApplicationData), the edits and actions it reports (PA...), and the result of a
  ''' token's communication (SetProcessMsgBoxTrace).
  ''' </summary>
  Public Class CApplAreaEventData
    Inherits CGUIEventData

#Region "Privates"
    Private m_ApplicationData As IGUIApplicationArea = Nothing
    Private m_Parameter As IGUIParameter = Nothing
    Private m_Node As IGUINavigationNode = Nothing
    Private m_NewValue As Object = Nothing
    Private m_Token As String = String.Empty
    Private m_bSuccess As Boolean = False
#End Region

    Public Sub New(ByVal aEventId As CGUIEventData.eId)
      MyBase.New(aEventId)
    End Sub

    Public Sub New(ByVal aEventId As CGUIEventData.eId, ByVal aApplicationData As IGUIApplicationArea, ByVal abIsOnline As Boolean)
      MyBase.New(aEventId)
      m_ApplicationData = aApplicationData
    End Sub

    Public Sub New(ByVal aEventId As CGUIEventData.eId, ByVal aToken As String, ByVal abSuccess As Boolean)
      MyBase.New(aEventId)
      m_Token = aToken
      m_bSuccess = abSuccess
    End Sub

    Public ReadOnly Property ApplicationData() As IGUIApplicationArea
      Get
        Return m_ApplicationData
      End Get
    End Property

    ''' <summary>
    ''' The parameter edited (PAbeforeEditParameter, PAeditParameter) or executed
    ''' (PAdoParameterAction).
    ''' </summary>
    Public Property Parameter() As IGUIParameter
      Get
        Return m_Parameter
      End Get
      Set(ByVal Value As IGUIParameter)
        m_Parameter = Value
      End Set
    End Property

    ''' <summary>
    ''' The node whose group is edited (PAbeforeEditGroup, PAafterEditGroup).
    ''' </summary>
    Public Property Node() As IGUINavigationNode
      Get
        Return m_Node
      End Get
      Set(ByVal Value As IGUINavigationNode)
        m_Node = Value
      End Set
    End Property

    Public Property NewValue() As Object
      Get
        Return m_NewValue
      End Get
      Set(ByVal Value As Object)
        m_NewValue = Value
      End Set
    End Property

    Public ReadOnly Property Token() As String
      Get
        Return m_Token
      End Get
    End Property

    Public ReadOnly Property Success() As Boolean
      Get
        Return m_bSuccess
      End Get
    End Property

  End Class

End Namespace
