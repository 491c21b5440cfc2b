Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' The communication of the data server with the device.
    ''' </summary>
    Public Interface IGUICommunicator
    End Interface

End Namespace
