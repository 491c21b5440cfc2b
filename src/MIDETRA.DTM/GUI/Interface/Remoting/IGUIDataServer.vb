Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' What a GUI gets from the business side: configuration tables, language texts, the data
    ''' model's mirror and the data of its areas.
    ''' </summary>
    Public Interface IGUIDataServer

        ReadOnly Property IsRemote() As Boolean
        ''' <summary>
        ''' Returns another IGUIDataServer, for the function named by astrFunction.
        ''' </summary>
        Function StartSubServer(ByVal astrFunction As String) As IGUIDataServer
        Function OpenActiveXControlRequest(ByVal aFunctionId As String, ByVal aNodeId As String) As Boolean
        Function CloseActiveXControlRequest(ByVal astrInvokeId As String) As Boolean
        ReadOnly Property RegisteredGuiCount() As Integer
        ''' <summary>
        ''' Observers are registered per controlling context, so deregistering needs the same
        ''' context and observer; RegisteredGuiCount reports how many GUIs are registered.
        ''' </summary>
        Function RegisterGuiObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean
        Function DeregisterGuiObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean
        Function GetDictionaryTexts(ByVal astrDictionary As String, ByVal astrKeys() As String) As String()
        Function GetLanguageText(ByVal astrKey As String) As String
        ''' <summary>
        ''' isSilentError defaults to False. The toolbar reads its configuration as such a Hashtable
        ''' keyed by entry name, with values read via ToString().Trim(): CYCLIC_REFRESH_INTERVAL "
        ''' 500 " gives 500 ms, while "0" or "abc" is reported as invalid.
        ''' </summary>
        Function GetTableEntries(ByVal astrTableName As String, Optional ByVal isSilentError As Boolean = False) As Hashtable
        Function GetMainTableEntries() As Hashtable
        Function GetHelpMenuEntries() As Hashtable
        Function OnTerminateGUI(ByVal abIsDeviceDataSource As Boolean, ByVal astrInvokeId As String) As Boolean
        Function LoadAllFromDevice() As Boolean
        Function DoSaveRequest() As Boolean
        Function IsDeviceDataSource() As Boolean
        ''' <summary>
        ''' The toolbar builds its language menu from Mirror.LanguageIds, so the mirror must be
        ''' available before the toolbar is configured.
        ''' </summary>
        ReadOnly Property Mirror() As IGUIMirror
        Function GetFunctionCall(ByVal astrFunctionCall As String) As IGUIFunctionCall
        Sub UpdateOfflineWarningArea()

        ''' <summary>
        ''' These expose each area's data through its own interface; DeviceState alone is a plain
        ''' Integer rather than a typed state.
        ''' </summary>
        ReadOnly Property Communicator() As IGUICommunicator
        ReadOnly Property DataState() As IGUIDataState
        ReadOnly Property DeviceState() As Integer
        ReadOnly Property ApplicationData() As IGUIApplicationArea
        ReadOnly Property IdentificationData() As IGUIIdentificationData
        ReadOnly Property OfflineParameters_Data() As IGUIOfflineParametersWarningData

    End Interface

End Namespace
