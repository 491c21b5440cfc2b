Imports System.Reflection

Namespace Remoting

    ''' <summary>
    ''' The client side of a remote object. A root proxy is made with a channel id and attaches
    ''' the stub registered there; a child proxy is made with its creator and attaches the stub
    ''' that the creator's stub hands out: the member of the creator's remote type named by the
    ''' first argument (called with the rest), or else the member that returns this proxy's
    ''' RemoteType (called with all arguments), or else the element of the creator's list
    ''' member at the index given.
    ''' </summary>
    Public MustInherit Class CRemoteProxy

        Private m_ChannelId As String = Nothing
        Private m_Creator As CRemoteProxy = Nothing

        Protected Sub New(ByVal aChannelId As String)
            m_ChannelId = aChannelId
        End Sub

        Protected Sub New(ByVal aCreator As CRemoteProxy)
            m_Creator = aCreator
        End Sub

        ''' <summary>
        ''' The object that serves this proxy's calls (the attached stub, as the remote type).
        ''' </summary>
        Public MustOverride ReadOnly Property DispatchInterface() As Object

        ''' <summary>
        ''' The interface this proxy forwards.
        ''' </summary>
        Public MustOverride ReadOnly Property RemoteType() As System.Type

        ''' <summary>
        ''' Takes the stub found by CreateRemote. A derived proxy keeps it, and accepts only a stub
        ''' that implements its RemoteType.
        ''' </summary>
        Protected Overridable Function Attach(ByVal aStub As CRemoteStub) As Boolean
            Return True
        End Function

        Public Function CreateRemote() As Boolean
            Return CreateRemote(New String() {})
        End Function

        Public Function CreateRemote(ByVal astrArgument As String) As Boolean
            Return CreateRemote(New String() {astrArgument})
        End Function

        ''' <summary>
        ''' Finds the stub and attaches it. False when there is none or Attach refuses it.
        ''' </summary>
        Public Function CreateRemote(ByVal astrArguments() As String) As Boolean
            Dim lStub As CRemoteStub
            If m_Creator Is Nothing Then
                lStub = CRemoteChannel.GetStub(m_ChannelId)
            Else
                lStub = GetStubFromCreator(astrArguments)
            End If
            If lStub Is Nothing Then
                Return False
            End If
            Return Attach(lStub)
        End Function

        Private Function GetStubFromCreator(ByVal astrArguments() As String) As CRemoteStub
            Dim lSource As Object = m_Creator.DispatchInterface
            If lSource Is Nothing Then
                Return Nothing
            End If

            Dim lMethods As New List(Of MethodInfo)(m_Creator.RemoteType.GetMethods())
            For Each lBase As Type In m_Creator.RemoteType.GetInterfaces()
                lMethods.AddRange(lBase.GetMethods())
            Next

            Try
                If astrArguments.Length > 0 Then
                    Dim lRest() As String = New String(astrArguments.Length - 2) {}
                    Array.Copy(astrArguments, 1, lRest, 0, lRest.Length)
                    For Each lMethod As MethodInfo In lMethods
                        If MemberName(lMethod) = astrArguments(0) AndAlso Fits(lMethod, lRest) Then
                            Return TryCast(Invoke(lSource, lMethod, lRest), CRemoteStub)
                        End If
                    Next
                End If
                For Each lMethod As MethodInfo In lMethods
                    If RemoteType.IsAssignableFrom(lMethod.ReturnType) AndAlso Fits(lMethod, astrArguments) Then
                        Return TryCast(Invoke(lSource, lMethod, astrArguments), CRemoteStub)
                    End If
                Next
                If astrArguments.Length = 1 Then
                    For Each lMethod As MethodInfo In lMethods
                        If GetType(IList).IsAssignableFrom(lMethod.ReturnType) AndAlso lMethod.GetParameters().Length = 0 Then
                            Dim lList As IList = CType(lMethod.Invoke(lSource, Nothing), IList)
                            Return TryCast(lList(Integer.Parse(astrArguments(0))), CRemoteStub)
                        End If
                    Next
                End If
            Catch ex As Exception
                ' the creator's stub could not hand it out
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' A property getter "get_Mirror" is named "Mirror".
        ''' </summary>
        Private Shared Function MemberName(ByVal aMethod As MethodInfo) As String
            If aMethod.IsSpecialName AndAlso aMethod.Name.StartsWith("get_") Then
                Return aMethod.Name.Substring(4)
            End If
            Return aMethod.Name
        End Function

        Private Shared Function Fits(ByVal aMethod As MethodInfo, ByVal astrArguments() As String) As Boolean
            Dim lParameters() As ParameterInfo = aMethod.GetParameters()
            If astrArguments.Length > lParameters.Length Then Return False
            For lIndex As Integer = astrArguments.Length To lParameters.Length - 1
                If Not lParameters(lIndex).IsOptional Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Calls the member with the arguments converted to its parameter types; parameters
        ''' left out take their optional value.
        ''' </summary>
        Private Shared Function Invoke(ByVal aSource As Object, ByVal aMethod As MethodInfo, ByVal astrArguments() As String) As Object
            Dim lParameters() As ParameterInfo = aMethod.GetParameters()
            Dim lValues(lParameters.Length - 1) As Object
            For lIndex As Integer = 0 To lParameters.Length - 1
                If lIndex < astrArguments.Length Then
                    lValues(lIndex) = Convert.ChangeType(astrArguments(lIndex), lParameters(lIndex).ParameterType, Globalization.CultureInfo.InvariantCulture)
                Else
                    lValues(lIndex) = lParameters(lIndex).DefaultValue
                End If
            Next
            Return aMethod.Invoke(aSource, lValues)
        End Function

        ''' <summary>
        ''' Runs the call on the stub and waits until it has completed; gives its result, or
        ''' aDefault when the call fails. In-process the call runs on the caller's thread, so
        ''' callbacks of the server reach the GUI on its own thread.
        ''' </summary>
        Protected Function AsyncCompletedInvoke(ByVal aDelegate As [Delegate], ByVal aArguments() As Object, ByVal aDefault As Object) As Object
            If aDelegate Is Nothing Then
                Return aDefault
            End If
            Try
                Return aDelegate.DynamicInvoke(aArguments)
            Catch ex As Exception
                Return aDefault
            End Try
        End Function

    End Class

End Namespace
