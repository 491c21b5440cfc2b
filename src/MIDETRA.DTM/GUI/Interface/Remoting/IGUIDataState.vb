Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' The state of the data set behind the data server.
    ''' </summary>
    Public Interface IGUIDataState
    End Interface

End Namespace
