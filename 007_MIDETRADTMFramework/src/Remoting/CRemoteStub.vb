Namespace Remoting

    ''' <summary>
    ''' The server side of a remote object: DispatchInterface is the object that serves the
    ''' calls of the proxy attached to it.
    ''' </summary>
    Public MustInherit Class CRemoteStub
        Inherits MarshalByRefObject

        Public MustOverride ReadOnly Property DispatchInterface() As Object

    End Class

End Namespace
