Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

''' <summary>
''' Read or write request of an area (the toolbar's read and write buttons). CGUIControl
''' handles it as GuiCommunication and answers CanExecuted when the mirror accepted it.
''' </summary>
Public Class CGUICommEventData
  Inherits CGUIEventData

#Region "Privates"
  Private m_GuiCommunicationRequest As GuiCommunicationRequest
  Private m_Node As IGUINavigationNode
  Private m_Token As String
#End Region

  ''' <summary>
  ''' A token, when given, is added to the invoke id, and the done callback hands it back to
  ''' the application area (SetProcessMsgBoxTrace).
  ''' </summary>
  Public Sub New(ByVal aGuiCommunicationRequest As GuiCommunicationRequest, ByVal aNode As IGUINavigationNode, Optional ByVal aToken As String = Nothing)
    MyBase.New(CGUIEventData.eId.GuiCommunication)
    m_GuiCommunicationRequest = aGuiCommunicationRequest
    m_Node = aNode
    m_Token = aToken
  End Sub

  Public ReadOnly Property GuiCommunicationRequest() As GuiCommunicationRequest
    Get
      Return m_GuiCommunicationRequest
    End Get
  End Property

  ''' <summary>
  ''' The node to read or write; ReadAll and WriteAll use the data set root instead.
  ''' </summary>
  Public ReadOnly Property IGUINavigationNode() As IGUINavigationNode
    Get
      Return m_Node
    End Get
  End Property

  Public ReadOnly Property Token() As String
    Get
      Return m_Token
    End Get
  End Property

End Class
