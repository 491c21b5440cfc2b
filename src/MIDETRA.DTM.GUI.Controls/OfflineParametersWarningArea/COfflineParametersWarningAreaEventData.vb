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

    End Class

End Namespace
