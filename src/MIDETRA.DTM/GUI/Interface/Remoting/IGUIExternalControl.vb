Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' A control of the data model that a navigation node shows instead of its parameters.
    ''' </summary>
    Public Interface IGUIExternalControl
    End Interface

End Namespace
