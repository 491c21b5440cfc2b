' Client-side proxy classes expose a navigation tree, its node items, an observer and
' offline-warning data through the GUI interfaces across a remoting boundary. Each proxy derives
' from CRemoteProxy and is built with its creating proxy as parent. It becomes usable once its
' Attach override has accepted a stub of the matching interface, and members then forward to that
' stub. Child proxies are made by passing the parent and string arguments to CreateRemote, and a
' failed creation yields Nothing. Child nodes, node items, parameters and separators are cached
' after first use, while environments and external controls are created fresh on each request.
' CRemoteObserver works the other way: it is a stub around a local observer.
Imports MIDETRA.DTM.Remoting
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.Model.DataBinding

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteNavigationNode
    Inherits CRemoteProxy
    Implements IGUINavigationNode 'V2

    ''' <summary>
    ''' Typed reference to the attached stub, set only in Attach; every forwarding member below
    ''' dereferences it, so calling them before a successful Attach raises a NullReferenceException.
    ''' </summary>
    Private m_NavigationNode As IGUINavigationNode 'V2
    ''' <summary>
    ''' Cache for the node item proxies, filled on the first GetNodeItems call and never rebuilt
    ''' afterwards, even if the remote item count changes.
    ''' </summary>
    Private m_NodeItems() As IGUINodeItem = Nothing
    ''' <summary>
    ''' Cache for the child node proxies, filled on the first access to ChildNode or ChildNodeCount;
    ''' it is never refreshed afterwards.
    ''' </summary>
    Private m_ChildNodes() As IGUINavigationNode = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.new(aCreator)

    End Sub

    ''' <summary>
    ''' Creates a child proxy whose CreateRemote receives the function id and the index as strings,
    ''' for example {"ChildNode", "2"}; on failure it returns Nothing, and that Nothing is stored in
    ''' the child array as is.
    ''' </summary>
    Private Function CreateNavigationNode(ByVal astrFuncId As String, ByVal aChildNodeIndex As Integer) As CRemoteNavigationNode
        Dim lNode As New CRemoteNavigationNode(Me)

        If (lNode.CreateRemote(New String() _
            {astrFuncId, _
             aChildNodeIndex.ToString})) Then
            Return lNode
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a new environment proxy on every call; there is no cache, so each access to
    ''' Environment costs a remote creation.
    ''' </summary>
    Private Function CreateAppEnvironment() As CRemoteAppEnvironment
        Dim lEnv As New CRemoteAppEnvironment(Me)

        If (lEnv.CreateRemote()) Then
            Return lEnv
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The control name is the only CreateRemote argument; the result is Nothing if remote creation
    ''' fails.
    ''' </summary>
    Private Function CreateExternalControl(ByVal aName As String) As CRemoteExternalControl
        Dim lControl As New CRemoteExternalControl(Me)

        If (lControl.CreateRemote(New String() {aName})) Then
            Return lControl
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The key passed in is the item's zero-based index as a string, supplied by CreateNodeItems.
    ''' </summary>
    Private Function CreateNodeItem(ByVal astrKey As String) As CRemoteNodeItem
        Dim lItem As New CRemoteNodeItem(Me)

        If (lItem.CreateRemote(New String() {astrKey})) Then
            Return lItem
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Asks the stub for the current item count and makes one proxy per index. For a count of 3 it
    ''' creates proxies with keys "0", "1" and "2". It writes m_NodeItems directly as well as
    ''' returning the array.
    ''' </summary>
    Private Function CreateNodeItems() As IGUINodeItem()
        Dim lItemCount As Integer = m_NavigationNode.NodeItemsCount

        ' An empty array is returned without touching m_NodeItems; GetNodeItems then stores it, so
        ' a zero count is also cached.
        If (lItemCount = 0) Then
            Return New IGUINodeItem() {}
        End If

        ' ReDim takes the upper bound, so count minus one gives exactly count slots.
        ReDim m_NodeItems(lItemCount - 1)

        For lIndex As Integer = 0 To lItemCount - 1
            m_NodeItems(lIndex) = CreateNodeItem(lIndex.ToString)
        Next

        Return m_NodeItems
    End Function

    ''' <summary>
    ''' Has no zero check: for a count of 0, ReDim with -1 yields a zero-length array and the loop
    ''' does not run. For a count of 2, the bounds are 0 to 1 and proxies are requested for indexes
    ''' 0 and 1. Entries whose remote creation failed stay Nothing.
    ''' </summary>
    Private Function CreateChildNodes() As IGUINavigationNode()
        ReDim m_ChildNodes(m_NavigationNode.ChildNodeCount - 1)

        For lIndex As Integer = 0 To m_ChildNodes.Length - 1
            m_ChildNodes(lIndex) = CreateNavigationNode("ChildNode", lIndex)
        Next

        Return m_ChildNodes

    End Function

    ''' <summary>
    ''' Accepts only stubs that implement IGUINavigationNode. The typed reference is stored before
    ''' the base Attach runs, so DispatchInterface already returns it. On rejection the field keeps
    ''' its previous value and False is returned.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUINavigationNode Then  'V2
            m_NavigationNode = CType(aStub, IGUINavigationNode) 'V2
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the attached stub as the dispatch target, or Nothing before a successful Attach.
    ''' </summary>
    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_NavigationNode
        End Get
    End Property

    ''' <summary>
    ''' Tells the remoting base which interface the remote end must provide for this proxy.
    ''' </summary>
    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUINavigationNode)  'V2
        End Get
    End Property
    Public ReadOnly Property ChildNode(ByVal aChildNodeIndex As Integer) As IGUINavigationNode Implements IGUINavigationNode.ChildNode 'V2
        Get
            ' die Childnodes können noch nicht in CreateRemote abgearbeitet werden
            ' da das Navigation Model erst in UIDTM_ShowInitialScreen aufgebaut wird
            If m_ChildNodes Is Nothing Then m_ChildNodes = CreateChildNodes()

            ' The index is not range-checked here; an index outside 0 to count minus one raises
            ' IndexOutOfRangeException, and a valid index can still return Nothing if that child's
            ' creation failed.
            Return m_ChildNodes(aChildNodeIndex)

        End Get
    End Property

    ''' <summary>
    ''' Reads the length of the cached array rather than the stub's live count, so the value is
    ''' fixed after first use; the first call also creates every child proxy.
    ''' </summary>
    Public ReadOnly Property ChildNodeCount() As Integer Implements IGUINavigationNode.ChildNodeCount 'V2
        Get
            If m_ChildNodes Is Nothing Then m_ChildNodes = CreateChildNodes()
            Return m_ChildNodes.Length
        End Get
    End Property

    Public Function DoPostEdit(ByVal astrClient As String) As Boolean Implements IGUINavigationNode.DoPostEdit 'V2
        ' A Static local in an instance method is kept per instance, so the delegate is bound to
        ' the stub held at the first call; a later Attach does not rebind it.
        Static ldlgt As FuncStringRetBooleanDelegate = AddressOf m_NavigationNode.DoPostEdit
        ' The call is routed through the base AsyncCompletedInvoke instead of calling the stub
        ' directly, and its Object result is converted with CBool.
        Return CBool(MyBase.AsyncCompletedInvoke(ldlgt, New Object() {astrClient}, False))
    End Function

    Public Function DoPreEdit(ByVal astrClient As String) As Boolean Implements IGUINavigationNode.DoPreEdit 'V2
        ' Same per-instance Static delegate pattern as DoPostEdit, bound on the first call to the
        ' stub attached at that time.
        Static ldlgt As FuncStringRetBooleanDelegate = AddressOf m_NavigationNode.DoPreEdit
        Return CBool(MyBase.AsyncCompletedInvoke(ldlgt, New Object() {astrClient}, False))
    End Function

    ''' <summary>
    ''' Each call creates a new control proxy, with "View" as the default name; Nothing is returned
    ''' when creation fails.
    ''' </summary>
    Public Function GetExternalControl(Optional ByVal aName As String = "View") As IGUIExternalControl Implements IGUINavigationNode.GetExternalControl
        Return CreateExternalControl(aName)
    End Function

    ''' <summary>
    ''' Queried live from the stub on every access, unlike the cached array used by GetNodeItems, so
    ''' the two can differ after the remote model changes.
    ''' </summary>
    Public ReadOnly Property NodeItemsCount() As Integer Implements IGUINavigationNode.NodeItemsCount 'V2
        Get
            Return m_NavigationNode.NodeItemsCount
        End Get
    End Property

    ''' <summary>
    ''' Returns a new ArrayList each time, so callers can reorder or remove entries without altering
    ''' the cached array; the proxies inside are shared.
    ''' </summary>
    Public Function GetNodeItems() As System.Collections.ArrayList Implements IGUINavigationNode.GetNodeItems 'V2
        If m_NodeItems Is Nothing Then m_NodeItems = CreateNodeItems()

        Return New ArrayList(m_NodeItems)

    End Function

    Public Function GetParameterPersistentValue(ByVal aParameterName As String) As String Implements IGUINavigationNode.GetParameterPersistentValue 'V2
        Return m_NavigationNode.GetParameterPersistentValue(aParameterName)
    End Function

    Public ReadOnly Property HasEditableParameters(ByVal aUserLevel As Integer, _
                                                   ByVal aNodeChildOption As NodeChildOption) As Boolean Implements IGUINavigationNode.HasEditableParameters 'V2
        Get
            Return m_NavigationNode.HasEditableParameters(aUserLevel, aNodeChildOption)
        End Get
    End Property


    Public ReadOnly Property IsControl(Optional ByVal aName As String = "View") As Boolean Implements IGUINavigationNode.IsControl
        Get
            Return m_NavigationNode.IsControl(aName)
        End Get
    End Property

    Public ReadOnly Property ControlViewOption(Optional ByVal aName As String = "ViewOption") As String Implements IGUINavigationNode.ControlViewOption
        Get
            Return m_NavigationNode.ControlViewOption(aName)
        End Get
    End Property

    Public ReadOnly Property IsDirectMode() As Boolean Implements IGUINavigationNode.IsDirectMode
        Get
            Return m_NavigationNode.IsDirectMode
        End Get
    End Property

    Public Function IsExpanded(ByVal aUserLevel As Integer) As Boolean Implements IGUINavigationNode.IsExpanded 'V2
        Return m_NavigationNode.IsExpanded(aUserLevel)
    End Function

    Public Function IsInvalidModified(ByVal aCheckChilds As Boolean, ByVal aUserLevel As Integer) As Boolean Implements IGUINavigationNode.IsInvalidModified 'V2
        Return m_NavigationNode.IsInvalidModified(aCheckChilds, aUserLevel)
    End Function

    Public ReadOnly Property IsLocked(ByVal aUserLevel As Integer) As Boolean Implements IGUINavigationNode.IsLocked
        Get
            Return m_NavigationNode.IsLocked(aUserLevel)
        End Get
    End Property

    Public ReadOnly Property IsReadable(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean Implements IGUINavigationNode.IsReadable
        Get
            Return m_NavigationNode.IsReadable(aUserLevel, aNodeChildOption)
        End Get
    End Property

    Public Function IsValidModified(ByVal aCheckChilds As Boolean, ByVal aUserLevel As Integer) As Boolean Implements IGUINavigationNode.IsValidModified
        Return m_NavigationNode.IsValidModified(aCheckChilds, aUserLevel)
    End Function

    Public Function IsVisible(ByVal aUserLevel As Integer) As Boolean Implements IGUINavigationNode.IsVisible
        Return m_NavigationNode.IsVisible(aUserLevel)
    End Function

    Public ReadOnly Property IsWriteable(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean Implements IGUINavigationNode.IsWriteable
        Get
            Return m_NavigationNode.IsWriteable(aUserLevel, aNodeChildOption)
        End Get
    End Property

    Public ReadOnly Property Key() As String Implements IGUINavigationNode.Key
        Get
            Return m_NavigationNode.Key
        End Get
    End Property

    ''' <summary>
    ''' Matches the SetParameter signature so the call can be passed as a delegate to
    ''' AsyncCompletedInvoke.
    ''' </summary>
    Private Delegate Sub SetParameterDelegate(ByVal aParameterName As String, ByVal aUserLevel As Integer, ByVal aValue As String)
    Public Sub SetParameter(ByVal aParameterName As String, ByVal aUserLevel As Integer, ByVal aValue As String) Implements IGUINavigationNode.SetParameter 'V2

        ' Static, so it is bound once per instance to the stub attached at the first call.
        Static ldlgt As SetParameterDelegate = AddressOf m_NavigationNode.SetParameter
        ' The result of the invoke is discarded, because SetParameter returns nothing.
        MyBase.AsyncCompletedInvoke(ldlgt, New Object() {aParameterName, aUserLevel, aValue}, Nothing)

    End Sub

    Public ReadOnly Property State() As ParameterState Implements IGUINavigationNode.State 'V2
        Get
            Return m_NavigationNode.State
        End Get
    End Property

    Public ReadOnly Property Text() As String Implements IGUINavigationNode.Text 'V2
        Get
            Return m_NavigationNode.Text
        End Get
    End Property

    Public ReadOnly Property UiLabel() As String Implements IGUINavigationNode.UiLabel 'V2
        Get
            Return m_NavigationNode.UiLabel
        End Get
    End Property

    Public ReadOnly Property ToolTipText() As String Implements IGUINavigationNode.ToolTipText 'V2
        Get
            Return m_NavigationNode.ToolTipText
        End Get
    End Property

    Public ReadOnly Property ToolTipText(ByVal aParameterName As String) As String Implements IGUINavigationNode.ToolTipText 'V2
        Get
            Return m_NavigationNode.ToolTipText(aParameterName)
        End Get
    End Property

    Public ReadOnly Property SeparatorToolTipText(ByVal aSeparatorName As String) As String Implements IGUINavigationNode.SeparatorToolTipText 'V2
        Get
            Return m_NavigationNode.SeparatorToolTipText(aSeparatorName)
        End Get
    End Property

    ''' <summary>
    ''' Each access creates a new environment proxy, so callers get a different object every time,
    ''' or Nothing on failure.
    ''' </summary>
    Public ReadOnly Property Environment() As IGUIAppEnvironment Implements IGUINavigationNode.Environment 'V2
        Get
            Return CreateAppEnvironment()
        End Get
    End Property

    Public ReadOnly Property IsPrintable(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean Implements IGUINavigationNode.IsPrintable
        Get
            Return m_NavigationNode.IsPrintable(aUserLevel, aNodeChildOption)
        End Get
    End Property


End Class

''' <summary>
'''CRemoteNodeItem implements the interface IGUINodeItem.
'''It links the CRemoteNodeItem instance with the appropriated instance
'''of the class NodeItem or verticalSeparator (Therefore two created instances of
'''CRemoteNodeItem can be linked to one instance of NodeItem or to a separator.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class CRemoteNodeItem
    Inherits CRemoteProxy
    Implements IGUINodeItem


    ''' <summary>
    ''' Set by Attach; all forwarding members below dereference it without a check.
    ''' </summary>
    Private m_NodeItem As IGUINodeItem
    ''' <summary>
    ''' Lazy cache for GetParameter; if creation fails it stays Nothing, so the next access tries
    ''' again.
    ''' </summary>
    Private m_Parameter As IGUIParameter = Nothing
    ''' <summary>
    ''' Lazy cache for GetSeparator, with the same retry-on-Nothing behaviour as m_Parameter.
    ''' </summary>
    Private m_Separator As IGUISeparator = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.new(aCreator)
    End Sub

    ''' <summary>
    ''' CreateRemote gets no arguments, so the remote end resolves the parameter from this item
    ''' proxy as creator.
    ''' </summary>
    Private Function CreateParameter() As CRemoteParameter
        Dim lParam As New CRemoteParameter(Me)

        If (lParam.CreateRemote()) Then
            Return lParam
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Like CreateParameter, it passes no arguments and relies on this item as creator.
    ''' </summary>
    Private Function CreateSeparator() As CRemoteSeparator
        Dim lSeparator As New CRemoteSeparator(Me)

        If (lSeparator.CreateRemote()) Then
            Return lSeparator
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Accepts only IGUINodeItem stubs and stores the typed reference before the base Attach;
    ''' otherwise it returns False.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUINodeItem Then
            m_NodeItem = CType(aStub, IGUINodeItem)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_NodeItem
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUINodeItem)
        End Get
    End Property

    ''' <summary>
    ''' A proxy is created on first access whether or not IsParameter is true; callers are expected
    ''' to check IsParameter first.
    ''' </summary>
    Public ReadOnly Property GetParameter() As IGUIParameter Implements IGUINodeItem.GetParameter 'V2
        Get
            If m_Parameter Is Nothing Then m_Parameter = CreateParameter()

            Return m_Parameter

        End Get
    End Property

    ''' <summary>
    ''' The separator proxy is created and cached independently of the parameter proxy, so one item
    ''' can hold both.
    ''' </summary>
    Public ReadOnly Property GetSeparator() As IGUISeparator Implements IGUINodeItem.GetSeparator 'V2
        Get
            If m_Separator Is Nothing Then m_Separator = CreateSeparator()

            Return m_Separator
        End Get
    End Property

    ''' <summary>
    ''' This and the other user-level checks below are plain synchronous forwards to the attached
    ''' item stub.
    ''' </summary>
    Public Function IsEditable(ByVal anUserLevel As Integer) As Boolean Implements IGUINodeItem.IsEditable
        Return m_NodeItem.IsEditable(anUserLevel)
    End Function

    Public Function IsLocked(ByVal anUserLevel As Integer) As Boolean Implements IGUINodeItem.IsLocked
        Return m_NodeItem.IsLocked(anUserLevel)
    End Function

    Public ReadOnly Property IsParameter() As Boolean Implements IGUINodeItem.IsParameter
        Get
            Return m_NodeItem.IsParameter
        End Get
    End Property

    Public ReadOnly Property IsSeparator() As Boolean Implements IGUINodeItem.IsSeparator
        Get
            Return m_NodeItem.IsSeparator
        End Get
    End Property

    Public Function IsVisible(ByVal anUserLevel As Integer) As Boolean Implements IGUINodeItem.IsVisible
        Return m_NodeItem.IsVisible(anUserLevel)
    End Function

    Public Function IsExecutable(ByVal anUserLevel As Integer) As Boolean Implements IGUINodeItem.IsExecutable
        Return m_NodeItem.IsExecutable(anUserLevel)
    End Function

    Public ReadOnly Property Name() As String Implements IGUINodeItem.Name
        Get
            Return m_NodeItem.Name
        End Get
    End Property

    Public Function IsReadable(ByVal anUserLevel As Integer) As Boolean Implements IGUINodeItem.IsReadable
        Return m_NodeItem.IsReadable(anUserLevel)
    End Function

End Class


''' <summary>
''' Works in the reverse direction from the proxies: it derives from CRemoteStub and wraps a local
''' observer so the remote side can call into it.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteObserver
    Inherits CRemoteStub
    Implements IGUIObserver


    ''' <summary>
    ''' The local observer that receives every forwarded call.
    ''' </summary>
    Private m_Observer As IGUIObserver = Nothing

    ''' <summary>
    ''' The observer is stored without a Nothing check; a Nothing argument fails only when a member
    ''' is first used.
    ''' </summary>
    Sub New(ByVal aObserver As IGUIObserver)
        MyBase.New()
        m_Observer = aObserver
    End Sub

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            ' Exposes the wrapped local observer, not this stub, as the dispatch target.
            Return m_Observer
        End Get
    End Property


    ''' <summary>
    ''' Passes the event type and optional parameter through unchanged and returns the observer's
    ''' answer.
    ''' </summary>
    Public Function GUIEvent(ByVal aEvent As IGUIObserver.GuiManEventType, Optional ByVal aEventParameter As Object = vbNullString) As Boolean Implements IGUIObserver.GUIEvent
        Return m_Observer.GUIEvent(aEvent, aEventParameter)
    End Function

    Public ReadOnly Property InvokeId() As String Implements IGUIObserver.InvokeId
        Get
            Return m_Observer.InvokeId
        End Get
    End Property

    Public ReadOnly Property FunctionId() As String Implements IGUIObserver.FunctionId
        Get
            Return m_Observer.FunctionId
        End Get
    End Property

    ''' <summary>
    ''' The return value comes from the wrapped observer; this stub keeps no reference count of its
    ''' own.
    ''' </summary>
    Public Function Release() As Integer Implements IGUIObserver.Release
        Return m_Observer.Release
    End Function

End Class

''' <summary>
''' Proxy for the data behind the offline-parameters warning area; it keeps no cache, and every
''' getter, setter and method forwards directly to the attached stub.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteOfflineParametersWarningData
    Inherits CRemoteProxy
    Implements IGUIOfflineParametersWarningData


    ''' <summary>
    ''' Set in Attach; Nothing until a matching stub is accepted.
    ''' </summary>
    Private m_OfflineParametersWarningData As IGUIOfflineParametersWarningData = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    ''' <summary>
    ''' Accepts only IGUIOfflineParametersWarningData stubs and stores the reference before the base
    ''' Attach.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIOfflineParametersWarningData Then
            m_OfflineParametersWarningData = CType(aStub, IGUIOfflineParametersWarningData)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the attached stub, or Nothing before Attach.
    ''' </summary>
    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_OfflineParametersWarningData
        End Get
    End Property

    ''' <summary>
    ''' Interface type the remote end must implement for this proxy to attach.
    ''' </summary>
    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIOfflineParametersWarningData)
        End Get
    End Property

    Public ReadOnly Property CloseButtonText() As String Implements IGUIOfflineParametersWarningData.CloseButtonText
        Get
            Return m_OfflineParametersWarningData.CloseButtonText
        End Get
    End Property

    Public ReadOnly Property ReadParametersLinkText() As String Implements IGUIOfflineParametersWarningData.ReadParametersLinkText
        Get
            Return m_OfflineParametersWarningData.ReadParametersLinkText
        End Get
    End Property

    Public ReadOnly Property ParametersNotReadMessageLabel() As String Implements IGUIOfflineParametersWarningData.ParametersNotReadMessageLabel
        Get
            Return m_OfflineParametersWarningData.ParametersNotReadMessageLabel
        End Get
    End Property

    Public ReadOnly Property CloseButtonImagePath() As String Implements IGUIOfflineParametersWarningData.CloseButtonImagePath
        Get
            Return m_OfflineParametersWarningData.CloseButtonImagePath
        End Get
    End Property

    Public ReadOnly Property ShowOfflineParametersWarningArea() As Boolean Implements IGUIOfflineParametersWarningData.ShowOfflineParametersWarningArea
        Get
            Return m_OfflineParametersWarningData.ShowOfflineParametersWarningArea
        End Get
    End Property

    Public Property CurrentConnectionState() As ConnectionStates Implements IGUIOfflineParametersWarningData.CurrentConnectionState
        Get
            Return m_OfflineParametersWarningData.CurrentConnectionState
        End Get
        Set(ByVal Value As ConnectionStates)
            ' Setters write straight through to the stub, so a value read back reflects whatever
            ' the remote side keeps.
            m_OfflineParametersWarningData.CurrentConnectionState = Value
        End Set
    End Property

    Public Property IsAreaDismissed() As Boolean Implements IGUIOfflineParametersWarningData.IsAreaDismissed
        Get
            Return m_OfflineParametersWarningData.IsAreaDismissed
        End Get
        Set(ByVal Value As Boolean)
            ' Dismissal state is kept only on the remote side; this proxy holds no local copy.
            m_OfflineParametersWarningData.IsAreaDismissed = Value
        End Set
    End Property

    Public Property CurrentDataState() As OfflineDataStates Implements IGUIOfflineParametersWarningData.CurrentDataState
        Get
            Return m_OfflineParametersWarningData.CurrentDataState
        End Get
        Set(ByVal Value As OfflineDataStates)
            m_OfflineParametersWarningData.CurrentDataState = Value
        End Set
    End Property

    Public ReadOnly Property IsOnline() As Boolean Implements IGUIOfflineParametersWarningData.IsOnline
        Get
            Return m_OfflineParametersWarningData.IsOnline
        End Get
    End Property

    Public Property IsCommunicationSet() As Boolean Implements IGUIOfflineParametersWarningData.IsCommunicationSet
        Get
            Return m_OfflineParametersWarningData.IsCommunicationSet
        End Get
        Set(ByVal Value As Boolean)
            m_OfflineParametersWarningData.IsCommunicationSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Called directly on the stub rather than through AsyncCompletedInvoke, so the caller waits
    ''' until the remote call returns.
    ''' </summary>
    Public Sub LoadAllFromDevice() Implements IGUIOfflineParametersWarningData.LoadAllFromDevice
        m_OfflineParametersWarningData.LoadAllFromDevice()
    End Sub

    Public Sub OnCloseWarningArea() Implements IGUIOfflineParametersWarningData.OnCloseWarningArea
        m_OfflineParametersWarningData.OnCloseWarningArea()
    End Sub

    Public Function GetVisibility() As Boolean Implements IGUIOfflineParametersWarningData.GetVisibility
        Return m_OfflineParametersWarningData.GetVisibility()
    End Function

    Public Function GetApplicationPath() As String Implements IGUIOfflineParametersWarningData.GetApplicationPath
        Return m_OfflineParametersWarningData.GetApplicationPath()
    End Function

    ''' <summary>
    ''' Forwarded synchronously like the other members of this class.
    ''' </summary>
    Public Sub UpdateLanguage() Implements IGUIOfflineParametersWarningData.UpdateLanguage
        m_OfflineParametersWarningData.UpdateLanguage()
    End Sub

End Class
