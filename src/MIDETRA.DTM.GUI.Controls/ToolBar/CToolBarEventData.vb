Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace ToolBar

  ''' <summary>
  ''' Event data between CGUIControl and the toolbar: its configuration (SetConfig), a button
  ''' clicked or toggled by the user, and a button to release (SetPushedToolbarButtonState).
  ''' </summary>
  Public Class CToolBarEventData
    Inherits CGUIEventData

#Region "Privates"
    Private m_GUIDataServer As IGUIDataServer = Nothing
    Private m_bIsFunctionPrintable As Boolean = False
    Private m_bIsOnline As Boolean = False
    Private m_Button As CToolBarButton = Nothing
    Private m_MenuItem As MenuItem = Nothing
#End Region

    Public Sub New(ByVal aEventId As CGUIEventData.eId, ByVal aGUIDataServer As IGUIDataServer, ByVal abIsFunctionPrintable As Boolean, ByVal abIsOnline As Boolean)
      MyBase.New(aEventId)
      m_GUIDataServer = aGUIDataServer
      m_bIsFunctionPrintable = abIsFunctionPrintable
      m_bIsOnline = abIsOnline
    End Sub

    Public Sub New(ByVal aEventId As CGUIEventData.eId, ByVal aButton As CToolBarButton)
      MyBase.New(aEventId)
      m_Button = aButton
    End Sub

    Public ReadOnly Property GUIDataServer() As IGUIDataServer
      Get
        Return m_GUIDataServer
      End Get
    End Property

    Public ReadOnly Property IsFunctionPrintable() As Boolean
      Get
        Return m_bIsFunctionPrintable
      End Get
    End Property

    Public ReadOnly Property IsOnline() As Boolean
      Get
        Return m_bIsOnline
      End Get
    End Property

    Public ReadOnly Property Button() As CToolBarButton
      Get
        Return m_Button
      End Get
    End Property

    ''' <summary>
    ''' The entry chosen from the button's drop-down menu, Nothing for a plain click.
    ''' </summary>
    Public Property MenuItem() As MenuItem
      Get
        Return m_MenuItem
      End Get
      Set(ByVal Value As MenuItem)
        m_MenuItem = Value
      End Set
    End Property

  End Class

End Namespace
