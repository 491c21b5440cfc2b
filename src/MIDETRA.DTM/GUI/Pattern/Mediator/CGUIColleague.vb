Namespace GUI.Pattern.Mediator

    ''' <summary>
    ''' A GUI area as a colleague of the mediator. Setting its Mediator registers it there (and
    ''' deregisters it from the one before); its changes reach the mediator through ChangedGUI.
    ''' Derived areas override UpdateGUI to react to the events the mediator broadcasts.
    ''' </summary>
    Public Class CGUIColleague
        Inherits UserControl
        Implements IGUIColleague

        Private m_Mediator As CGUIMediator = Nothing

        Public WriteOnly Property Mediator() As CGUIMediator Implements IGUIColleague.Mediator
            Set(ByVal value As CGUIMediator)
                If m_Mediator Is value Then Exit Property
                If m_Mediator IsNot Nothing Then
                    m_Mediator.Deregister(Me)
                End If
                m_Mediator = value
                If m_Mediator IsNot Nothing Then
                    m_Mediator.Register(Me)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Takes no action; a derived area answers the events it handles.
        ''' </summary>
        Public Overridable Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult Implements IGUIColleague.UpdateGUI
            Return CGUIEventData.eResult.Completed
        End Function

        ''' <summary>
        ''' Hands the event to the mediator, which handles it in its UpdateGUI. Without a
        ''' mediator nobody handles it.
        ''' </summary>
        Public Overridable Function ChangedGUI(ByVal aEventData As CGUIEventData, ByVal aColleague As IGUIColleague) As CGUIEventData.eResult Implements IGUIColleague.ChangedGUI
            If m_Mediator Is Nothing Then
                Return CGUIEventData.eResult.DidNotExecute
            End If
            Return m_Mediator.ChangedGUI(aEventData, aColleague)
        End Function

    End Class

End Namespace
