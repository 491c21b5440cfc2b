Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace IdentificationArea

    ''' <summary>
    ''' SetConfig and SetLanguage of the identification area: the data server and the eIdent table.
    ''' </summary>
    Public Class CIdentEventData
        Inherits CGUIEventData

        Private m_GUIDataServer As IGUIDataServer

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
