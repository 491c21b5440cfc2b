Namespace Remoting

    ''' <summary>
    ''' The server side of a remote object: it serves the calls of the proxy attached to it.
    ''' </summary>
    Public MustInherit Class CRemoteStub
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Nothing reads it; it stays because CRemoteObserver (Presentation.Remoting) overrides it.
        ''' </summary>
        Public Overridable ReadOnly Property DispatchInterface() As Object
            Get
                Return Me
            End Get
        End Property

    End Class

End Namespace
