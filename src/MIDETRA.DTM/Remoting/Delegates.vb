Namespace Remoting

    ' Call forms of the members the proxies forward through CRemoteProxy.AsyncCompletedInvoke.
    Public Delegate Function FuncRetBooleanDelegate() As Boolean
    Public Delegate Function FuncRetHashTableDelegate() As Hashtable
    Public Delegate Function FuncStringRetBooleanDelegate(ByVal astr As String) As Boolean
    Public Delegate Function FuncStringRetStringDelegate(ByVal astr As String) As String
    ''' <summary>
    ''' Takes a Boolean after the String, although the name lists only the String.
    ''' </summary>
    Public Delegate Function FuncStringRetHashTableDelegate(ByVal astr As String, ByVal ab As Boolean) As Hashtable
    ''' <summary>
    ''' AsyncCompletedInvoke passes aArguments to DynamicInvoke, so they must match these parameters
    ''' in count and type; passing one String makes the call throw and returns aDefault.
    ''' </summary>
    Public Delegate Function FuncStringStringRetBooleanDelegate(ByVal astr1 As String, ByVal astr2 As String) As Boolean
    Public Delegate Function FuncBooleanStringRetBooleanDelegate(ByVal ab As Boolean, ByVal astr As String) As Boolean

End Namespace
