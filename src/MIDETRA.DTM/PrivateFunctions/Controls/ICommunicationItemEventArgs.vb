Namespace PrivateFunctions.Controls

    ''' <summary>
    ''' What the host reports about a communication item (a read request) that failed.
    ''' Exception is Nothing when the host knows no cause.
    ''' </summary>
    Public Interface ICommunicationItemEventArgs

        ReadOnly Property Exception() As System.Exception

    End Interface

End Namespace
