' Connects a service manager to the GUI mediator. ServicesUpdateGUIColleague turns mediator events
' into UpdateServices calls: mode or configuration changes pass Accepted, a login passes
' UserLoggedIn, and a logout passes UserLoggedOut. ServicesUpdateGUIObserver only stores the
' manager it is given and answers its observer members with empty or default values.
Option Strict On
Option Explicit On
Imports System
Imports System.Windows.Forms

Imports MIDETRA.DTM.Global.Tracing
Imports MIDETRA.DTM.Model.DataBinding
Imports MIDETRA.DTM.PrivateFunctions
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator
Imports MIDETRA.DTM.GUI.Interface


''' Colleague used to update services when the mode, the configuration or the logged in user changes
Public Class ServicesUpdateGUIColleague
#Region "Implements IGUIColleague"
  Implements IGUIColleague
  ''' <summary>
  ''' The mediator passed in is discarded, so this colleague never sends events itself.
  ''' </summary>
  Public WriteOnly Property Mediator() As CGUIMediator Implements IGUIColleague.Mediator
    Set(ByVal value As CGUIMediator)

    End Set
  End Property

  ''' <summary>
  ''' Accepts any change notification and reports Completed without acting on it.
  ''' </summary>
  Public Function ChangedGUI(ByVal aEventData As CGUIEventData, ByVal aColleague As IGUIColleague) As CGUIEventData.eResult Implements IGUIColleague.ChangedGUI
    ChangedGUI = CGUIEventData.eResult.Completed
  End Function

  Public Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult Implements IGUIColleague.UpdateGUI
    ' Without a service manager every event fails and no update is attempted.
    If m_ServiceManager Is Nothing Then
      UpdateGUI = CGUIEventData.eResult.Failed
    Else

      ' ModeChanged and NewConfiguration share the same Accepted action; other event ids fall
      ' through and still return Completed.
      If (aEventData.EventId = eEventCodes.ModeChanged) OrElse (aEventData.EventId = eEventCodes.NewConfiguration) Then
        m_ServiceManager.UpdateServices(CallContextAction.Accepted)

      ElseIf aEventData.EventId = eEventCodes.UserLoggedIn Then
        m_ServiceManager.UpdateServices(CallContextAction.UserLoggedIn)

      ElseIf aEventData.EventId = eEventCodes.UserLoggedOut Then
        m_ServiceManager.UpdateServices(CallContextAction.UserLoggedOut)

      End If

      UpdateGUI = CGUIEventData.eResult.Completed
    End If

  End Function
#End Region

#Region "Private"
  Private m_ServiceManager As IServiceManager
#End Region

#Region "Public"
  Public Sub New(ByVal serviceManager As IServiceManager)
    m_ServiceManager = serviceManager
  End Sub

#End Region

End Class

''' <summary>
''' Observer counterpart that holds a service manager; its field is assigned but not read in this
''' class.
''' </summary>
Public Class ServicesUpdateGUIObserver
  Implements IGUIObserver

#Region "Privates"
  Private m_ServiceManager As IServiceManager
#End Region


#Region "Done by colleague"
  ''' <summary>
  ''' Both ids are empty strings.
  ''' </summary>
  Public ReadOnly Property InvokeId() As String Implements IGUIObserver.InvokeId
    Get
      Return ""
    End Get
  End Property
  Public ReadOnly Property FunctionId() As String Implements IGUIObserver.FunctionId
    Get
      Return ""
    End Get
  End Property
  ''' <summary>
  ''' The empty bodies return the defaults, False for GUIEvent and 0 for Release.
  ''' </summary>
  Public Overloads Function GUIEvent(ByVal aEvent As IGUIObserver.GuiManEventType, Optional ByVal aEventParameter As Object = Nothing) As Boolean Implements IGUIObserver.GUIEvent

  End Function
  Public Function Release() As Integer Implements IGUIObserver.Release

  End Function
#End Region

#Region "Public"
  Public Sub New(ByVal serviceManager As IServiceManager)
    m_ServiceManager = serviceManager
  End Sub

#End Region

End Class
