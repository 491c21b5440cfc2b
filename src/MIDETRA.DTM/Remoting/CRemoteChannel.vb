Namespace Remoting

    ''' <summary>
    ''' The in-process channel: a server registers its root stub under a channel id, and a proxy
    ''' made with that channel id attaches it (CRemoteProxy.CreateRemote).
    ''' </summary>
    Public NotInheritable Class CRemoteChannel

        Private Shared s_Stubs As New Hashtable()

        Private Sub New()
        End Sub

        Public Shared Sub RegisterStub(ByVal aChannelId As String, ByVal aStub As CRemoteStub)
            SyncLock s_Stubs
                s_Stubs(aChannelId) = aStub
            End SyncLock
        End Sub

        Public Shared Sub UnregisterStub(ByVal aChannelId As String)
            SyncLock s_Stubs
                s_Stubs.Remove(aChannelId)
            End SyncLock
        End Sub

        ''' <summary>
        ''' The stub registered under the channel id, or Nothing.
        ''' </summary>
        Public Shared Function GetStub(ByVal aChannelId As String) As CRemoteStub
            SyncLock s_Stubs
                Return CType(s_Stubs(aChannelId), CRemoteStub)
            End SyncLock
        End Function

    End Class

End Namespace
