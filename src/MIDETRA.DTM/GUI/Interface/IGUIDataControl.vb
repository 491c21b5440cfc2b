Namespace GUI.Interface

    ''' <summary>
    ''' The GUI side of an external control, made by the GUI control for an IGUIExternalControl.
    ''' </summary>
    Public Interface IGUIDataControl
    End Interface

End Namespace
