' Exposes the GUI data-server interface as a client-side proxy that forwards each request to a
' remote stub. Attach stores the stub as m_DataServer, and most methods then route their call
' through the inherited AsyncCompletedInvoke with an argument array. A few members read the stub
' directly. Sub-objects such as the mirror, communicator, function calls and data areas are built
' as child proxies with this instance as their creator, then bound with CreateRemote. Attach must
' have run before any forwarding member is used.
Imports MIDETRA.DTM.Remoting
Imports MIDETRA.DTM.GUI.Interface.Remoting

<System.Runtime.InteropServices.ComVisible(False)>
Public Class CRemoteDataServer
    Inherits CRemoteProxy
    Implements IGUIDataServer

    ''' <summary>
    ''' Nothing until Attach accepts a stub. It is the forwarding target of every delegate and
    ''' direct call below, and DispatchInterface returns it.
    ''' </summary>
    Private m_DataServer As IGUIDataServer

    ''' <summary>
    ''' Typed signatures for stub methods that have no matching shared delegate type, so the static
    ''' delegates below can be built with AddressOf.
    ''' </summary>
    Private Delegate Function GetDictionaryTextsDelegate(ByVal astrDictionary As String, ByVal astrKeys() As String) As String()
    Private Delegate Function RegisterDeregisterGuiObserverDelegate(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean

    Public Sub New(ByVal aChannelId As String)
        MyBase.New(aChannelId)
        m_DataServer = Nothing
    End Sub

    ''' <summary>
    ''' Child-proxy constructor used by CreateServer. The creator is handed to the base class
    ''' instead of a channel id.
    ''' </summary>
    Protected Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
        m_DataServer = Nothing
    End Sub

    ''' <summary>
    ''' Each Create helper follows one pattern: build a child proxy with Me as creator and call
    ''' CreateRemote. If that returns False, the helper returns Nothing, so callers of the public
    ''' members can receive Nothing.
    ''' </summary>
    Private Function CreateServer(ByVal astrFunction As String) As CRemoteDataServer
        Dim lServer As New CRemoteDataServer(Me)
        If lServer.CreateRemote(astrFunction) Then
            Return lServer
        End If
        Return Nothing
    End Function

    Private Function CreateMirror() As CRemoteMirror
        Dim lMirror As New CRemoteMirror(Me)
        If lMirror.CreateRemote() Then
            Return lMirror
        End If
        Return Nothing
    End Function

    Private Function CreateFunctionCall(ByVal astrFunctionCall As String) As CRemoteFunctionCall
        Dim lFunctionCall As New CRemoteFunctionCall(Me)
        If lFunctionCall.CreateRemote(astrFunctionCall) Then
            Return lFunctionCall
        End If
        Return Nothing
    End Function

    Private Function CreateCommunicator() As CRemoteCommunicator
        Dim lCommunicator As New CRemoteCommunicator(Me)
        If lCommunicator.CreateRemote() Then
            Return lCommunicator
        End If
        Return Nothing
    End Function

    Private Function CreateDataState() As CRemoteDataState
        Dim lDataState As New CRemoteDataState(Me)
        If lDataState.CreateRemote() Then
            Return lDataState
        End If
        Return Nothing
    End Function

    Private Function CreateApplicationArea() As CRemoteApplicationArea
        Dim lApplicationArea As New CRemoteApplicationArea(Me)
        If lApplicationArea.CreateRemote() Then
            Return lApplicationArea
        End If
        Return Nothing
    End Function

    Private Function CreateOfflineParametersWarningData() As IGUIOfflineParametersWarningData
        Dim lOfflineParametersWarningData As New CRemoteOfflineParametersWarningData(Me)
        If lOfflineParametersWarningData.CreateRemote() Then
            Return lOfflineParametersWarningData
        End If
        Return Nothing
    End Function

    Private Function CreateIdentificationData() As CRemoteIdentificationData
        Dim lIdentificationData As New CRemoteIdentificationData(Me)
        If lIdentificationData.CreateRemote() Then
            Return lIdentificationData
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Rejects any stub not implementing IGUIDataServer and returns False without calling the base
    ''' Attach, leaving m_DataServer unchanged. Otherwise it stores the stub before the base Attach
    ''' runs, so m_DataServer is set even if the base returns False.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub IsNot IGUIDataServer Then
            Return False
        End If

        m_DataServer = CType(aStub, IGUIDataServer)

        Return MyBase.Attach(aStub)
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_DataServer
        End Get
    End Property

    ''' <summary>
    ''' The interface type this proxy stands for; it matches the type test in Attach.
    ''' </summary>
    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIDataServer)
        End Get
    End Property

    ''' <summary>
    ''' Constant True, since every instance of this class is the remote side of the interface.
    ''' </summary>
    ReadOnly Property IsRemote() As Boolean Implements IGUIDataServer.IsRemote
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns a new child data-server proxy on every call, or Nothing when CreateRemote fails.
    ''' </summary>
    Public Function StartSubServer(ByVal astrFunction As String) As IGUIDataServer Implements IGUIDataServer.StartSubServer
        Return CreateServer(astrFunction)
    End Function
    Public Function OpenActiveXControlRequest(ByVal aFunctionId As String, ByVal aNodeId As String) As Boolean Implements IGUIDataServer.OpenActiveXControlRequest
        ' A Static local in an instance method is initialised once per instance, on the first
        ' call. The delegate therefore binds to whatever m_DataServer holds at that moment and
        ' keeps that target afterwards. Building it while m_DataServer is Nothing fails, so Attach
        ' must come first. The same holds for every Static delegate below.
        Static s_FuncCall As FuncStringStringRetBooleanDelegate = AddressOf m_DataServer.OpenActiveXControlRequest
        ' The call and its arguments go to AsyncCompletedInvoke with False as the third argument.
        ' DirectCast needs the returned object to be a Boolean, or it throws InvalidCastException.
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {aFunctionId, aNodeId}, False), Boolean)
    End Function

    Public Function CloseActiveXControlRequest(ByVal astrInvokeId As String) As Boolean Implements IGUIDataServer.CloseActiveXControlRequest
        Static s_FuncCall As FuncStringRetBooleanDelegate = AddressOf m_DataServer.CloseActiveXControlRequest
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {astrInvokeId}, False), Boolean)
    End Function

    ''' <summary>
    ''' Read straight from the stub, not through AsyncCompletedInvoke, as are DeviceState and
    ''' UpdateOfflineWarningArea.
    ''' </summary>
    ReadOnly Property RegisteredGuiCount() As Integer Implements IGUIDataServer.RegisteredGuiCount
        Get
            Return m_DataServer.RegisteredGuiCount
        End Get
    End Property

    Public Function RegisterGuiObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean Implements IGUIDataServer.RegisterGuiObserver
        Static s_FuncCall As RegisterDeregisterGuiObserverDelegate = AddressOf m_DataServer.RegisterGuiObserver
        ' Every call wraps the caller's observer in a fresh CRemoteObserver before the argument
        ' array is handed on.
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {anContext, New CRemoteObserver(aGuiObserver)}, False), Boolean)
    End Function

    Public Function DeregisterGuiObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean Implements IGUIDataServer.DeregisterGuiObserver
        Static s_FuncCall As RegisterDeregisterGuiObserverDelegate = AddressOf m_DataServer.DeregisterGuiObserver
        ' Deregistration builds its own new CRemoteObserver wrapper, distinct from the one created
        ' when registering.
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {anContext, New CRemoteObserver(aGuiObserver)}, False), Boolean)
    End Function

    Public Function GetDictionaryTexts(ByVal astrDictionary As String, ByVal astrKeys() As String) As String() Implements IGUIDataServer.GetDictionaryTexts
        Static s_FuncCall As GetDictionaryTextsDelegate = AddressOf m_DataServer.GetDictionaryTexts
        ' CType here means Nothing passes through as Nothing rather than throwing. The third
        ' argument is an empty array.
        Return CType(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {astrDictionary, astrKeys}, New String() {}), String())
    End Function

    Public Function GetLanguageText(ByVal astrKey As String) As String Implements IGUIDataServer.GetLanguageText
        Static s_FuncCall As FuncStringRetStringDelegate = AddressOf m_DataServer.GetLanguageText
        ' Same pattern, with String.Empty as the third argument.
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {astrKey}, String.Empty), String)
    End Function

    Public Function GetTableEntries(ByVal astrTableName As String, Optional ByVal isSilentError As Boolean = False) As Hashtable Implements IGUIDataServer.GetTableEntries
        Static s_FuncCall As FuncStringRetHashTableDelegate = AddressOf m_DataServer.GetTableEntries
        ' Both the table name and the isSilentError flag go into the argument array, in that
        ' order.
        Return CType(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {astrTableName, isSilentError}, New Hashtable), Hashtable)
    End Function

    Public Function GetMainTableEntries() As Hashtable Implements IGUIDataServer.GetMainTableEntries
        Static s_FuncCall As FuncRetHashTableDelegate = AddressOf m_DataServer.GetMainTableEntries
        ' The empty array means the remote method takes no arguments. A new Hashtable is built on
        ' every call for the third argument.
        Return CType(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {}, New Hashtable), Hashtable)
    End Function

    Public Function GetHelpMenuEntries() As Hashtable Implements IGUIDataServer.GetHelpMenuEntries
        Static s_FuncCall As FuncRetHashTableDelegate = AddressOf m_DataServer.GetHelpMenuEntries
        Return CType(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {}, New Hashtable), Hashtable)
    End Function

    Public Function OnTerminateGUI(ByVal abIsDeviceDataSource As Boolean, ByVal astrInvokeId As String) As Boolean Implements IGUIDataServer.OnTerminateGUI
        Static s_FuncCall As FuncBooleanStringRetBooleanDelegate = AddressOf m_DataServer.OnTerminateGUI
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {abIsDeviceDataSource, astrInvokeId}, False), Boolean)
    End Function

    Public Function LoadAllFromDevice() As Boolean Implements IGUIDataServer.LoadAllFromDevice
        Static s_FuncCall As FuncRetBooleanDelegate = AddressOf m_DataServer.LoadAllFromDevice
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {}, False), Boolean)
    End Function

    Public Function DoSaveRequest() As Boolean Implements IGUIDataServer.DoSaveRequest
        Static s_FuncCall As FuncRetBooleanDelegate = AddressOf m_DataServer.DoSaveRequest
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {}, False), Boolean)
    End Function

    Public Function IsDeviceDataSource() As Boolean Implements IGUIDataServer.IsDeviceDataSource
        Static s_FuncCall As FuncRetBooleanDelegate = AddressOf m_DataServer.IsDeviceDataSource
        Return DirectCast(Me.AsyncCompletedInvoke(s_FuncCall, New Object() {}, False), Boolean)
    End Function

    ''' <summary>
    ''' Created on first read and cached in a per-instance Static. If CreateMirror returns Nothing,
    ''' the cache stays Nothing and the next read tries again.
    ''' </summary>
    ReadOnly Property Mirror() As IGUIMirror Implements IGUIDataServer.Mirror
        Get
            Static ls_Mirror As IGUIMirror = Nothing
            If ls_Mirror Is Nothing Then
                ls_Mirror = CreateMirror()
            End If
            Return ls_Mirror
        End Get
    End Property

    Public Function GetFunctionCall(ByVal astrFunctionCall As String) As IGUIFunctionCall Implements IGUIDataServer.GetFunctionCall
        ' Not cached: each call builds and binds a new function-call proxy for the given name.
        Return CreateFunctionCall(astrFunctionCall)
    End Function

    Sub UpdateOfflineWarningArea() Implements IGUIDataServer.UpdateOfflineWarningArea
        Me.m_DataServer.UpdateOfflineWarningArea()
    End Sub

#Region "IGUIDataServer - IGUINodeData"

    ''' <summary>
    ''' Same lazy per-instance caching as Mirror, with a retry after a failed creation.
    ''' </summary>
    ReadOnly Property Communicator() As IGUICommunicator Implements IGUIDataServer.Communicator
        Get
            Static ls_Communicator As IGUICommunicator = Nothing
            If ls_Communicator Is Nothing Then
                ls_Communicator = CreateCommunicator()
            End If
            Return ls_Communicator
        End Get
    End Property

    ''' <summary>
    ''' Cached like Communicator, so repeated reads return the same data-state proxy once creation
    ''' has succeeded.
    ''' </summary>
    ReadOnly Property DataState() As IGUIDataState Implements IGUIDataServer.DataState
        Get
            Static ls_DataState As IGUIDataState = Nothing
            If ls_DataState Is Nothing Then
                ls_DataState = CreateDataState()
            End If
            Return ls_DataState
        End Get
    End Property

    ReadOnly Property DeviceState() As Integer Implements IGUIDataServer.DeviceState
        Get
            Return Me.m_DataServer.DeviceState
        End Get
    End Property

    ''' <summary>
    ''' Not cached: every read creates and binds a new application-area proxy. Callers holding two
    ''' references get two distinct objects.
    ''' </summary>
    ReadOnly Property ApplicationData() As IGUIApplicationArea Implements IGUIDataServer.ApplicationData
        Get
            Return CreateApplicationArea()
        End Get
    End Property

    ReadOnly Property IdentificationData() As IGUIIdentificationData Implements IGUIDataServer.IdentificationData
        Get
            ' Also builds a new proxy on each read, and returns Nothing when CreateRemote fails.
            Return CreateIdentificationData()
        End Get
    End Property

    Public ReadOnly Property OfflineParameters_Data() As IGUIOfflineParametersWarningData Implements IGUIDataServer.OfflineParameters_Data
        Get
            ' Returns a new offline-parameters proxy on every read.
            ' CreateOfflineParametersWarningData already types it as the interface.
            Return CreateOfflineParametersWarningData()
        End Get
    End Property
#End Region

End Class
