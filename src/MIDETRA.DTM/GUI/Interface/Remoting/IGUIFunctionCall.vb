Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' A function call of the DTM, as the data server hands it out by name.
    ''' </summary>
    Public Interface IGUIFunctionCall
    End Interface

End Namespace
