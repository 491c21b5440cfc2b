Namespace GUI.Interface

    ''' <summary>
    ''' State shown in the status bar's application panel.
    ''' </summary>
    Public Enum ApplicationStatusStates
        None = 0
        ' communication set or device connected
        Online = 1
    End Enum

    ''' <summary>
    ''' The FDT role of the logged in user.
    ''' </summary>
    Public Enum UserRoleStates
        None = 0
    End Enum

    ''' <summary>
    ''' Whether a communication with the device is running.
    ''' </summary>
    Public Enum CommunicationInProgressStates
        None = 0
    End Enum

    ''' <summary>
    ''' Change of the data source (GUI or device). A started, failed or interrupted change
    ''' locks the GUI.
    ''' </summary>
    Public Enum DataSourceStates
        eGuiSourceChangeStared = 0
        eDeviceSourceChangeStared = 1
        eDataSourceChangeFailed = 2
        eDataSourceChangeInterrupted = 3
    End Enum

    ''' <summary>
    ''' State of the instance data set.
    ''' </summary>
    Public Enum InstanceDataSetStates
        None = 0
    End Enum

    ''' <summary>
    ''' Diagnosis state of the device.
    ''' </summary>
    Public Enum DeviceDiagnosisStates
        None = 0
    End Enum

    ''' <summary>
    ''' Read or write request of a GUI area: the whole data set, a node with its children, or
    ''' the node alone.
    ''' </summary>
    Public Enum GuiCommunicationRequest
        ReadAll = 0
        ReadNodeChilds = 1
        ReadNodeOnly = 2
        WriteAll = 3
        WriteNodeChilds = 4
        WriteNodeOnly = 5
    End Enum

    ''' <summary>
    ''' The configuration tables of the GUI. A table is looked up by the member's name, e.g.
    ''' "eMain", "eIdent".
    ''' </summary>
    Public Enum TableNames
        eMain = 0
        eIdent = 1
        eToolbar = 2
        eNavigation = 3
        eAppl = 4
        eActionArea = 5
        eStatusBar = 6
        eOfflineParameters = 7
        CustomizationFiles = 8
    End Enum

End Namespace
