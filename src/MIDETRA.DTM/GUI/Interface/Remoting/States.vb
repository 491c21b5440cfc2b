Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' Connection between the DTM and its device.
    ''' </summary>
    Public Enum ConnectionStates
        NotConnected = 0
        ConnectionEstablished = 1
    End Enum

    ''' <summary>
    ''' State of the device data behind the offline parameters warning. The business side and
    ''' the GUI side name the same states differently: not read = communication failure,
    ''' loading = upload list started, read = device does not violate offline.
    ''' </summary>
    Public Enum OfflineDataStates
        DeviceDataNone = 0
        DeviceDataNotRead = 1
        DeviceDataLoading = 2
        DeviceDataRead = 3
        NoConnection = 4
        HasConnection = 5
        Offline = 6
        CommunicationFailure = DeviceDataNotRead
        UploadListStarted = DeviceDataLoading
        DeviceDoesNotViolateOffline = DeviceDataRead
    End Enum

    ''' <summary>
    ''' Whether a navigation node's question covers its children too.
    ''' </summary>
    Public Enum NodeChildOption
        children = 0
    End Enum

End Namespace
