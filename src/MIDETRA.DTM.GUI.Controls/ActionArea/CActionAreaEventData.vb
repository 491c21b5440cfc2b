Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace ActionArea

    ''' <summary>
    ''' SetActionAreaData (data server, eActionArea table) and
    ''' SetSelectedActionButton (the button clicked).
    ''' </summary>
    Public Class CActionAreaEventData
        Inherits CGUIEventData

        ''' <summary>
        ''' Set only by the SetActionAreaData constructor; it stays Nothing in click events.
        ''' </summary>
        Private m_GUIDataServer As IGUIDataServer = Nothing
        ''' <summary>
        ''' Set only by the click constructor, so it is Nothing in SetActionAreaData events.
        ''' </summary>
        Private m_Button As ActionAreaButton = Nothing

        ''' <summary>
        ''' Used for SetActionAreaData; Button stays Nothing.
        ''' </summary>
        Public Sub New(ByVal aEventId As Integer, ByVal aGUIDataServer As IGUIDataServer, ByVal aIsOnline As Boolean)
            MyBase.New(aEventId)
            m_GUIDataServer = aGUIDataServer
        End Sub

        ''' <summary>
        ''' Used for SetSelectedActionButton; GUIDataServer stays Nothing.
        ''' </summary>
        Public Sub New(ByVal aEventId As Integer, ByVal aButton As ActionAreaButton)
            MyBase.New(aEventId)
            m_Button = aButton
        End Sub

        Public ReadOnly Property GUIDataServer() As IGUIDataServer
            Get
                Return m_GUIDataServer
            End Get
        End Property

        Public ReadOnly Property Button() As ActionAreaButton
            Get
                Return m_Button
            End Get
        End Property

    End Class

End Namespace
