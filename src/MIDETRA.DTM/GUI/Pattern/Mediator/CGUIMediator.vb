Namespace GUI.Pattern.Mediator

    ''' <summary>
    ''' The mediator of the GUI areas. DataExchange broadcasts an event to the registered
    ''' colleagues; a colleague's ChangedGUI reaches the mediator's UpdateGUI, which a derived
    ''' control (CGUIControl) overrides to handle the events of its areas.
    ''' </summary>
    Public Class CGUIMediator
        Inherits UserControl

        Private m_Colleagues As New ArrayList()

        Public Sub Register(ByVal aColleague As IGUIColleague)
            SyncLock m_Colleagues
                If Not m_Colleagues.Contains(aColleague) Then
                    m_Colleagues.Add(aColleague)
                End If
            End SyncLock
        End Sub

        Public Sub Deregister(ByVal aColleague As IGUIColleague)
            SyncLock m_Colleagues
                m_Colleagues.Remove(aColleague)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Calls UpdateGUI on every registered colleague except the sender. Gives CanExecuted
        ''' unless a colleague answered DidNotExecute or Failed; then the first such answer.
        ''' </summary>
        Public Function DataExchange(ByVal aEventData As CGUIEventData, ByVal aSender As IGUIColleague) As CGUIEventData.eResult
            Dim lColleagues() As Object
            SyncLock m_Colleagues
                ' A copy, so a colleague may (de)register while the event goes round.
                lColleagues = m_Colleagues.ToArray()
            End SyncLock

            Dim lResult As CGUIEventData.eResult = CGUIEventData.eResult.CanExecuted
            For Each lColleague As IGUIColleague In lColleagues
                If lColleague Is aSender Then Continue For
                Dim lAnswer As CGUIEventData.eResult = lColleague.UpdateGUI(aEventData)
                If lResult = CGUIEventData.eResult.CanExecuted AndAlso _
                   (lAnswer = CGUIEventData.eResult.DidNotExecute OrElse lAnswer = CGUIEventData.eResult.Failed) Then
                    lResult = lAnswer
                End If
            Next
            Return lResult
        End Function

        ''' <summary>
        ''' A colleague's change, handled by the mediator's UpdateGUI.
        ''' </summary>
        Public Function ChangedGUI(ByVal aEventData As CGUIEventData, ByVal aColleague As IGUIColleague) As CGUIEventData.eResult
            Return Me.UpdateGUI(aEventData)
        End Function

        ''' <summary>
        ''' Broadcasts the event to all colleagues; a derived control overrides it.
        ''' </summary>
        Public Overridable Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
            Return Me.DataExchange(aEventData, Nothing)
        End Function

    End Class

End Namespace
