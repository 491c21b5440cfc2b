Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' A GUI registered at a data server; the server tells it of events through GUIEvent.
    ''' </summary>
    Public Interface IGUIObserver

        ''' <summary>
        ''' The context an observer is registered in.
        ''' </summary>
        Enum eControlingContext
            Gui = 0
        End Enum

        ''' <summary>
        ''' The events a data server sends to its observers.
        ''' </summary>
        Enum GuiManEventType
            UpdateOfflineWarningState = 0
        End Enum

        Function GUIEvent(ByVal aEvent As GuiManEventType, Optional ByVal aEventParameter As Object = Nothing) As Boolean
        ReadOnly Property InvokeId() As String
        ReadOnly Property FunctionId() As String
        Function Release() As Integer

    End Interface

End Namespace
