Namespace GUI.Pattern.Mediator

    ''' <summary>
    ''' A colleague of the mediator. UpdateGUI takes an event the mediator broadcasts;
    ''' ChangedGUI reports a change of the colleague to the mediator.
    ''' </summary>
    Public Interface IGUIColleague

        WriteOnly Property Mediator() As CGUIMediator
        Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
        Function ChangedGUI(ByVal aEventData As CGUIEventData, ByVal aColleague As IGUIColleague) As CGUIEventData.eResult

    End Interface

End Namespace
