Imports MIDETRA.DTM.Remoting
Imports MIDETRA.DTM.GUI.Interface.Remoting

''' <summary>
''' Client proxy for the data model's mirror. Groups and the environment get proxies of their
''' own; a parameter handed back to the mirror goes as the stub its proxy is attached to.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteMirror
    Inherits CRemoteProxy
    Implements IGUIMirror

    ''' <summary>
    ''' The mirror stub set by Attach. Every forwarding member and each Static delegate reads it, so
    ''' they expect Attach to have succeeded first; until then it is Nothing.
    ''' </summary>
    Private m_Mirror As IGUIMirror = Nothing

    ''' <summary>
    ''' Each delegate matches the signature of a mirror method so AsyncCompletedInvoke can call it
    ''' with an object array. ReadGroupParameter and WriteGroupParameter share this one because
    ''' their parameter lists are the same.
    ''' </summary>
    Private Delegate Function ReadWriteGroupParameterDelegate(ByVal aInvokeId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aWithChilds As Boolean) As Boolean
    Private Delegate Function CyclicRefreshGroupParameterDelegate(ByVal nMilliseconds As Integer, ByVal aCyclicRefreshId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aReadChilds As Boolean) As Boolean
    Private Delegate Function PrintGroupParameterDelegate(ByVal aFunctionCall As String, ByVal aGroupId As String, ByVal aWithChilds As Boolean) As Boolean
    ''' <summary>
    ''' EditParameter and DoParameterAction take an IGUIParameter. The callers below unwrap it to
    ''' the server's parameter before it goes into the argument array.
    ''' </summary>
    Private Delegate Function EditParameterDelegate(ByVal aInvokeId As String, ByVal aParameter As IGUIParameter, ByVal aNewValue As Object) As Boolean
    Private Delegate Function DoParameterActionDelegate(ByVal aParameterActionId As String, ByVal aParameter As IGUIParameter) As Boolean

    ''' <summary>
    ''' The creating proxy goes to the base. The node and environment proxies made here are created
    ''' with Me, this mirror, as their creator.
    ''' </summary>
    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    ''' <summary>
    ''' Builds a node proxy whose creator is this mirror and asks the remote side to create it from
    ''' a two-element array: the mirror function name first, its argument second. For example,
    ''' GetGroup("Setup") sends {"GetGroup", "Setup"}. A failed CreateRemote gives Nothing rather
    ''' than an unattached proxy.
    ''' </summary>
    Private Function CreateNavigationNode(ByVal astrFunction As String, ByVal astrArgument As String) As CRemoteNavigationNode
        Dim lNode As New CRemoteNavigationNode(Me)
        If lNode.CreateRemote(New String() {astrFunction, astrArgument}) Then
            Return lNode
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same pattern without arguments: the environment proxy is returned only when CreateRemote
    ''' succeeds, otherwise Nothing.
    ''' </summary>
    Private Function CreateAppEnvironment() As CRemoteAppEnvironment
        Dim lEnv As New CRemoteAppEnvironment(Me)
        If lEnv.CreateRemote() Then
            Return lEnv
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The server's own parameter behind a parameter proxy.
    ''' </summary>
    Private Shared Function ServerParameter(ByVal aParameter As IGUIParameter) As IGUIParameter
        ' A proxy is unwrapped through its DispatchInterface, which for a CRemoteParameter is the
        ' attached stub. Any other IGUIParameter passes unchanged, and so does Nothing, because
        ' TypeOf Nothing is False.
        If TypeOf aParameter Is CRemoteProxy Then
            Return CType(CType(aParameter, CRemoteProxy).DispatchInterface, IGUIParameter)
        End If
        Return aParameter
    End Function

    ''' <summary>
    ''' Only a stub implementing IGUIMirror is accepted. Any other stub returns False without
    ''' calling the base Attach, leaving m_Mirror Nothing. Every proxy class in these files uses the
    ''' same check for its own interface.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIMirror Then
            m_Mirror = CType(aStub, IGUIMirror)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The attached stub itself, and Nothing while the proxy is unattached.
    ''' </summary>
    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_Mirror
        End Get
    End Property

    ''' <summary>
    ''' The interface type this proxy stands for on the remote side.
    ''' </summary>
    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIMirror)
        End Get
    End Property

    ''' <summary>
    ''' Each read builds and creates a new environment proxy, so a caller using it several times
    ''' gets a fresh proxy each time. The result is Nothing when CreateRemote fails.
    ''' </summary>
    Public ReadOnly Property Environment() As IGUIAppEnvironment Implements IGUIMirror.Environment
        Get
            Return CreateAppEnvironment()
        End Get
    End Property

    ''' <summary>
    ''' UserLevel, the language members and IsFunctionPrintable call the stub directly and
    ''' synchronously. Only the group, print and parameter operations go through
    ''' AsyncCompletedInvoke.
    ''' </summary>
    Public ReadOnly Property UserLevel() As Integer Implements IGUIMirror.UserLevel
        Get
            Return m_Mirror.UserLevel
        End Get
    End Property

    Public Function LanguageIds() As Integer() Implements IGUIMirror.LanguageIds
        Return m_Mirror.LanguageIds()
    End Function

    Public ReadOnly Property CurrentLanguageId() As Integer Implements IGUIMirror.CurrentLanguageId
        Get
            Return m_Mirror.CurrentLanguageId
        End Get
    End Property

    Public Sub SetCurrentLanguageId(ByVal aLanguageId As Integer) Implements IGUIMirror.SetCurrentLanguageId
        m_Mirror.SetCurrentLanguageId(aLanguageId)
    End Sub

    ''' <summary>
    ''' A new proxy on every call; Nothing when the mirror has no such group.
    ''' </summary>
    Public Function GetRootGroupOfFunction(ByVal aFunctionId As String) As IGUINavigationNode Implements IGUIMirror.GetRootGroupOfFunction
        ' The function id becomes the second array element. A Nothing id, as
        ' CGUIDataServer.LoadAllFromDevice passes, goes into the array unchanged.
        Return CreateNavigationNode("GetRootGroupOfFunction", aFunctionId)
    End Function

    ''' <summary>
    ''' Same node creation with the group id, so two calls for one group give two distinct proxies.
    ''' </summary>
    Public Function GetGroup(ByVal aGroupId As String) As IGUINavigationNode Implements IGUIMirror.GetGroup
        Return CreateNavigationNode("GetGroup", aGroupId)
    End Function

    Public Function IsFunctionPrintable(ByVal aFunctionCall As String) As Boolean Implements IGUIMirror.IsFunctionPrintable
        Return m_Mirror.IsFunctionPrintable(aFunctionCall)
    End Function

    Public Function PrintGroupParameter(ByVal aFunctionCall As String, ByVal aGroupId As String, ByVal aWithChilds As Boolean) As Boolean Implements IGUIMirror.PrintGroupParameter
        ' A Static local in an instance method is kept per instance and initialized only on the
        ' first call. The delegate therefore binds to the m_Mirror attached at that moment and is
        ' reused afterwards. The arguments go in the delegate's parameter order, and the returned
        ' object is converted with CBool.
        Static s_FuncCall As PrintGroupParameterDelegate = AddressOf m_Mirror.PrintGroupParameter
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aFunctionCall, aGroupId, aWithChilds}, False))
    End Function

    Public Function ReadGroupParameter(ByVal aInvokeId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aWithChilds As Boolean) As Boolean Implements IGUIMirror.ReadGroupParameter
        ' When the data server's mirror is this proxy, LoadAllFromDevice arrives here with the
        ' invoke id "LoadAllFromDevice", the root group's key, an empty aspect and aWithChilds
        ' True.
        Static s_FuncCall As ReadWriteGroupParameterDelegate = AddressOf m_Mirror.ReadGroupParameter
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aInvokeId, aGroupId, aAspect, aWithChilds}, False))
    End Function

    Public Function WriteGroupParameter(ByVal aInvokeId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aWithChilds As Boolean) As Boolean Implements IGUIMirror.WriteGroupParameter
        Static s_FuncCall As ReadWriteGroupParameterDelegate = AddressOf m_Mirror.WriteGroupParameter
        ' Uses the same delegate type as the read; only the bound mirror method differs.
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aInvokeId, aGroupId, aAspect, aWithChilds}, False))
    End Function

    Public Function CyclicRefreshGroupParameter(ByVal nMilliseconds As Integer, ByVal aCyclicRefreshId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aReadChilds As Boolean) As Boolean Implements IGUIMirror.CyclicRefreshGroupParameter
        ' The interval comes first in the array, matching the delegate, followed by the refresh
        ' id, group, aspect and child flag.
        Static s_FuncCall As CyclicRefreshGroupParameterDelegate = AddressOf m_Mirror.CyclicRefreshGroupParameter
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {nMilliseconds, aCyclicRefreshId, aGroupId, aAspect, aReadChilds}, False))
    End Function

    Public Function CancelReadWriteParameter(ByVal aInvokeId As String) As Boolean Implements IGUIMirror.CancelReadWriteParameter
        ' FuncStringRetBooleanDelegate fits this single string argument and Boolean result.
        Static s_FuncCall As FuncStringRetBooleanDelegate = AddressOf m_Mirror.CancelReadWriteParameter
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aInvokeId}, False))
    End Function

    Public Function EditParameter(ByVal aInvokeId As String, ByVal aParameter As IGUIParameter, ByVal aNewValue As Object) As Boolean Implements IGUIMirror.EditParameter
        Static s_FuncCall As EditParameterDelegate = AddressOf m_Mirror.EditParameter
        ' The parameter is replaced through ServerParameter, so the mirror receives the stub
        ' rather than this side's proxy. The new value passes as given.
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aInvokeId, ServerParameter(aParameter), aNewValue}, False))
    End Function

    Public Function DoParameterAction(ByVal aParameterActionId As String, ByVal aParameter As IGUIParameter) As Boolean Implements IGUIMirror.DoParameterAction
        Static s_FuncCall As DoParameterActionDelegate = AddressOf m_Mirror.DoParameterAction
        ' The parameter is unwrapped the same way, and the action id stays first in the array.
        Return CBool(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aParameterActionId, ServerParameter(aParameter)}, False))
    End Function

End Class

''' <summary>
''' Client proxy for the application environment; every member calls the stub directly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteAppEnvironment
    Inherits CRemoteProxy
    Implements IGUIAppEnvironment

    ''' <summary>
    ''' The environment stub set by Attach; Nothing until Attach accepts an IGUIAppEnvironment.
    ''' </summary>
    Private m_Environment As IGUIAppEnvironment = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    ''' <summary>
    ''' Any stub that does not implement IGUIAppEnvironment is refused with False, and the proxy
    ''' stays unattached.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIAppEnvironment Then
            m_Environment = CType(aStub, IGUIAppEnvironment)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_Environment
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIAppEnvironment)
        End Get
    End Property

    Public ReadOnly Property ApplicationPath() As String Implements IGUIAppEnvironment.ApplicationPath
        Get
            Return m_Environment.ApplicationPath
        End Get
    End Property

    Public ReadOnly Property UserDataPath() As String Implements IGUIAppEnvironment.UserDataPath
        Get
            Return m_Environment.UserDataPath
        End Get
    End Property

    Public ReadOnly Property PrivateDialogEnabled() As Boolean Implements IGUIAppEnvironment.PrivateDialogEnabled
        Get
            Return m_Environment.PrivateDialogEnabled
        End Get
    End Property

    Public Sub LogErrorMessage(ByVal aMessage As String) Implements IGUIAppEnvironment.LogErrorMessage
        m_Environment.LogErrorMessage(aMessage)
    End Sub

    ''' <summary>
    ''' All seven arguments are forwarded unchanged and in order, and the dialog result comes
    ''' straight from the stub.
    ''' </summary>
    Public Function DisplayMessage(ByVal aText As String, ByVal aCaption As String, ByVal aButtons As MessageBoxButtons, ByVal aIcon As MessageBoxIcon, ByVal aDefaultButton As MessageBoxDefaultButton, ByVal aOptions As MessageBoxOptions, ByVal aHelpFilePath As String) As DialogResult Implements IGUIAppEnvironment.DisplayMessage
        Return m_Environment.DisplayMessage(aText, aCaption, aButtons, aIcon, aDefaultButton, aOptions, aHelpFilePath)
    End Function

End Class

''' <summary>
''' Client proxy for a parameter. DoPreEdit waits through AsyncCompletedInvoke like the node's
''' edit calls; the other members call the stub directly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteParameter
    Inherits CRemoteProxy
    Implements IGUIParameter

    ''' <summary>
    ''' The parameter stub. CRemoteMirror.ServerParameter reaches it through DispatchInterface.
    ''' </summary>
    Private m_Parameter As IGUIParameter = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIParameter Then
            m_Parameter = CType(aStub, IGUIParameter)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            ' This value is what EditParameter and DoParameterAction hand to the mirror in place
            ' of the proxy.
            Return m_Parameter
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIParameter)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGUIParameter.Name
        Get
            Return m_Parameter.Name
        End Get
    End Property

    Public ReadOnly Property ProtectedByEdit() As Boolean Implements IGUIParameter.ProtectedByEdit
        Get
            Return m_Parameter.ProtectedByEdit
        End Get
    End Property

    ''' <summary>
    ''' A direct, synchronous forward, without the AsyncCompletedInvoke wait that DoPreEdit uses.
    ''' </summary>
    Public Sub SetProtectedByEdit(ByVal abProtected As Boolean) Implements IGUIParameter.SetProtectedByEdit
        m_Parameter.SetProtectedByEdit(abProtected)
    End Sub

    Public Function DoPreEdit(ByVal astrClient As String) As Boolean Implements IGUIParameter.DoPreEdit
        ' Static, so it is bound per instance to the stub attached at the first call. The client
        ' name is the only argument.
        Static ldlgt As FuncStringRetBooleanDelegate = AddressOf m_Parameter.DoPreEdit
        Return CBool(MyBase.AsyncCompletedInvoke(ldlgt, New Object() {astrClient}, False))
    End Function

End Class

''' <summary>
''' Client proxy for a separator of a navigation node.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteSeparator
    Inherits CRemoteProxy
    Implements IGUISeparator

    ''' <summary>
    ''' The separator stub. This class forwards no members of its own, only attachment,
    ''' DispatchInterface and RemoteType.
    ''' </summary>
    Private m_Separator As IGUISeparator = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUISeparator Then
            m_Separator = CType(aStub, IGUISeparator)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_Separator
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUISeparator)
        End Get
    End Property

End Class

''' <summary>
''' Client proxy for the external control of a navigation node.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteExternalControl
    Inherits CRemoteProxy
    Implements IGUIExternalControl

    ''' <summary>
    ''' The external control stub. As with the separator, only attachment, DispatchInterface and
    ''' RemoteType are provided here.
    ''' </summary>
    Private m_ExternalControl As IGUIExternalControl = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIExternalControl Then
            m_ExternalControl = CType(aStub, IGUIExternalControl)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_ExternalControl
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIExternalControl)
        End Get
    End Property

End Class
