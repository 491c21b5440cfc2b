Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' A separator between the parameters of a navigation node.
    ''' </summary>
    Public Interface IGUISeparator
    End Interface

End Namespace
