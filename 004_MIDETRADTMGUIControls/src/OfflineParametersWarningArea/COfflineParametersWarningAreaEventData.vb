Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace OfflineParametersWarningArea

    ''' <summary>
    ''' Events of the offline parameters warning area. The id is an eId (SetOfflineDataStateConfig,
    ''' SetOfflineDataStateLanguage, UpdateWarningState) or the eEventCodes value of the same event.
    ''' </summary>
    Public Class COfflineParametersWarningAreaEventData
        Inherits CGUIEventData

        Private m_GUIDataServer As IGUIDataServer = Nothing
        Private m_ConfigurationEntries As Hashtable = Nothing
        Private m_ApplicationPath As String = String.Empty

        Public Sub New(ByVal aEventId As Integer)
            MyBase.New(aEventId)
        End Sub

        Public Sub New(ByVal aEventId As Integer, ByVal aGUIDataServer As IGUIDataServer)
            MyBase.New(aEventId)
            m_GUIDataServer = aGUIDataServer
        End Sub

        Public ReadOnly Property GUIDataServer() As IGUIDataServer
            Get
                Return m_GUIDataServer
            End Get
        End Property

        Public Property ConfigurationEntries() As Hashtable
            Get
                Return m_ConfigurationEntries
            End Get
            Set(ByVal Value As Hashtable)
                m_ConfigurationEntries = Value
            End Set
        End Property

        Public Property ApplicationPath() As String
            Get
                Return m_ApplicationPath
            End Get
            Set(ByVal Value As String)
                m_ApplicationPath = Value
            End Set
        End Property

    End Class

End Namespace
