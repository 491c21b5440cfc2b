Namespace GUI.Pattern.Mediator

    ''' <summary>
    ''' A colleague that is not one of the GUI control's designed areas but a common strip
    ''' added to it (e.g. the offline parameters warning area); it is registered like them.
    ''' </summary>
    Public Class CCommonGUIColleague
        Inherits CGUIColleague

    End Class

End Namespace
