Imports MIDETRA.DTM.Global.Tracing
Imports MIDETRA.DTM.GUI.Interface.Remoting

Namespace GUI.Interface

    ''' <summary>
    ''' The GUI control as its client (the DTM function) and the data model drive it.
    ''' </summary>
    Public Interface IGUIControl

        ''' <summary>
        ''' Takes the data server that supplies the configuration tables, language texts and mirror;
        ''' InitGUIControlCompleted and ExitGUIControl are separate calls, and ExitGUIControl
        ''' returns a Boolean like this one.
        ''' </summary>
        Function InitGUIControl(ByVal aGUIDataServer As IGUIDataServer) As Boolean
        Sub InitGUIControlCompleted()
        Function ExitGUIControl() As Boolean
        ''' <summary>
        ''' LanguageId is an integer language id of the kind IGUIMirror.LanguageIds lists, the same
        ''' ids the toolbar turns into CultureInfo names for its language menu.
        ''' </summary>
        Function SetGUILanguage(ByVal LanguageId As Integer) As Boolean
        Sub ValidateGUIControl()
        Sub DoApplyToDataSource()
        Sub UpdateGUIControl(ByVal bUpdateState As Boolean)

        Function GuiDisable() As Boolean
        Function GuiEnable() As Boolean
        Function GuiLock() As Boolean
        Function GuiUnLock() As Boolean

        Function SetGUICommunication(ByVal aSetCommunication As Boolean) As Boolean
        Function SetGUIConnenctionState(ByVal aConnectionState As ConnectionStates) As Boolean
        Function SetGUICommunicationInProgressState(ByVal aCommunicationInProgressState As CommunicationInProgressStates) As Boolean
        Function SetGUIDataSourceState(ByVal aDataSourceState As DataSourceStates) As Boolean
        Function SetGUIInstanceDataSetState(ByVal aInstanceDataSetState As InstanceDataSetStates) As Boolean
        Function SetGUIDeviceDiagnosisState(ByVal aDeviceDiagnosisState As DeviceDiagnosisStates) As Boolean
        ''' <summary>
        ''' aUserLevel is the same kind of Integer that IGUINavigationNode checks such as IsVisible,
        ''' IsWriteable and IsLocked take, next to the FDT role.
        ''' </summary>
        Function SetGUIUserLevel(ByVal aFDTUserRole As UserRoleStates, ByVal aUserLevel As Integer) As Boolean
        ''' <summary>
        ''' aClientInvokeId names the transaction reported on and aPercent is a Short percentage;
        ''' aIsCyclic and abIsPrivateFunc mark cyclic and private-function progress.
        ''' </summary>
        Function SetGUIProcessProgress(ByVal aClientInvokeId As String, ByVal aPercent As Short, ByVal aIsCyclic As Boolean, ByVal abIsPrivateFunc As Boolean) As Boolean
        ''' <summary>
        ''' astrCommRequestedByGuiId ties the outcome to a read or write the GUI itself asked for,
        ''' such as the ReadNodeChilds and WriteNodeChilds requests the toolbar sends for the
        ''' selected node; abSuccess carries the result.
        ''' </summary>
        Function SetGUIDoneReadNodeParameter(ByVal astrCommRequestedByGuiId As String, ByVal abSuccess As Boolean) As Boolean
        Function SetGUIDoneWriteNodeParameter(ByVal astrCommRequestedByGuiId As String, ByVal abSuccess As Boolean) As Boolean
        Function SetGUIDoneWriteParameter(ByVal astrParameterActionId As String, ByVal abSuccess As Boolean) As Boolean
        Function SetGUIDoWriteParameter() As Boolean
        Function SetGUISelectNode(ByVal aNodeId As String) As Boolean
        ''' <summary>
        ''' aCyclicRefreshId is the same kind of id that IGUIMirror.CyclicRefreshGroupParameter
        ''' takes, and IsValidCyclicRefreshId lets the caller test such an id.
        ''' </summary>
        Sub GuiCyclicRefresh(ByVal aCyclicRefreshContinued As Boolean, ByVal aCyclicRefreshId As String)
        Sub AllowFinalPrepareToRelease()
        Function IsValidCyclicRefreshId(ByVal aCyclicRefreshId As String) As Boolean

        Sub NotifyUpdateOfflineWarningState()
        Sub NotifyLoadFromDeviceStarted()
        Sub NotifyLoadFromDeviceEnded(ByVal success As Boolean)
        ''' <summary>
        ''' These return a Boolean, unlike the Notify subs above, and the end call carries the
        ''' success flag just as NotifyLoadFromDeviceEnded does.
        ''' </summary>
        Function SetStartLoadFromDevice() As Boolean
        Function SetEndLoadFromDevice(ByVal success As Boolean) As Boolean

        ''' <summary>
        ''' aSeverity may be left out, in which case the message is traced at
        ''' ITracer.RTSeverity.Warning; exceptions go through TraceException together with the
        ''' method they came from.
        ''' </summary>
        Sub TraceMessage(ByVal aMessage As String, ByVal aMethod As System.Reflection.MethodBase, Optional ByVal aSeverity As ITracer.RTSeverity = ITracer.RTSeverity.Warning)
        Sub TraceException(ByVal aEx As Exception, ByVal aMethod As System.Reflection.MethodBase)

    End Interface

End Namespace
