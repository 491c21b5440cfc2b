Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' Data of the banner that warns that the parameters shown are not read from the device.
    ''' </summary>
    Public Interface IGUIOfflineParametersWarningData

        ReadOnly Property CloseButtonText() As String
        ReadOnly Property ReadParametersLinkText() As String
        ReadOnly Property ParametersNotReadMessageLabel() As String
        ReadOnly Property CloseButtonImagePath() As String
        ReadOnly Property ShowOfflineParametersWarningArea() As Boolean
        ReadOnly Property IsOnline() As Boolean
        ''' <summary>
        ''' ConnectionStates has only NotConnected and ConnectionEstablished, so this state is
        ''' either connected or not.
        ''' </summary>
        Property CurrentConnectionState() As ConnectionStates
        Property IsAreaDismissed() As Boolean
        ''' <summary>
        ''' CommunicationFailure, UploadListStarted and DeviceDoesNotViolateOffline equal
        ''' DeviceDataNotRead, DeviceDataLoading and DeviceDataRead, so the business and GUI
        ''' spellings set the same state here.
        ''' </summary>
        Property CurrentDataState() As OfflineDataStates
        Property IsCommunicationSet() As Boolean
        Sub LoadAllFromDevice()
        Sub OnCloseWarningArea()
        Function GetVisibility() As Boolean
        Function GetApplicationPath() As String
        Sub UpdateLanguage()

    End Interface

End Namespace
