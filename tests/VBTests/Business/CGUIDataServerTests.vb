Imports DtmRuntime
Imports MIDETRA.DTM.GUI.Interface.Remoting

''' <summary>
''' Each test builds its own runtime and data server through TestRuntime.Create, so warning state
''' set in one test never reaches another.
''' </summary>
Public Class CGUIDataServerTests

    <Fact>
    Public Sub OfflineWarningBannerFollowsDataStateAndConnection()
        Dim lServer As DtmDataServer = TestRuntime.Create().CreateDataServer(Runtime.ParameterizeFunction)
        Dim lData As IGUIOfflineParametersWarningData = lServer.OfflineParameters_Data
        ' A second read of the property gives the same object, so states set on lData are the ones
        ' the server itself keeps.
        Assert.Same(lData, lServer.OfflineParameters_Data)

        ' The banner starts visible and stays visible while parameters are unread or an upload
        ' list has only started; of the states set here, only DeviceDoesNotViolateOffline hides
        ' it.
        Assert.True(lData.GetVisibility())
        lData.CurrentDataState = OfflineDataStates.DeviceDataNotRead
        Assert.True(lData.GetVisibility())
        lData.CurrentDataState = OfflineDataStates.UploadListStarted
        Assert.True(lData.GetVisibility())
        lData.CurrentDataState = OfflineDataStates.DeviceDoesNotViolateOffline
        Assert.False(lData.GetVisibility())
        ' read once, it stays hidden until a new connection
        lData.CurrentDataState = OfflineDataStates.CommunicationFailure
        ' Order matters: a CommunicationFailure after a good read leaves the banner hidden, and
        ' only the later ConnectionEstablished state shows it again.
        Assert.False(lData.GetVisibility())
        lData.CurrentConnectionState = ConnectionStates.ConnectionEstablished
        Assert.True(lData.GetVisibility())

        ' Closing hides the area, and the test expects a new assignment of IsCommunicationSet to
        ' show it once more.
        lData.OnCloseWarningArea()
        Assert.False(lData.GetVisibility())
        lData.IsCommunicationSet = True
        Assert.True(lData.GetVisibility())
    End Sub

    <Fact>
    Public Sub OfflineWarningTextsAndDisabledArea()
        Dim lData As IGUIOfflineParametersWarningData = TestRuntime.Create().CreateDataServer(Runtime.ParameterizeFunction).OfflineParameters_Data
        Assert.Equal("Close", lData.CloseButtonText)
        Assert.Equal("Read now", lData.ReadParametersLinkText)
        ' Without communication the label is the ConnectToDevice text with the not-read text put
        ' into its {0} placeholder; once communication is set only the not-read text remains.
        Assert.Equal("Connect to the device. Parameters not read.", lData.ParametersNotReadMessageLabel)
        lData.IsCommunicationSet = True
        Assert.Equal("Parameters not read.", lData.ParametersNotReadMessageLabel)

        ' without an eOfflineParameters table the runtime does not show the area
        Dim lHidden As IGUIOfflineParametersWarningData = TestRuntime.Create(False).CreateDataServer(Runtime.ParameterizeFunction).OfflineParameters_Data
        ' Both the flag and GetVisibility are false, so without the table the banner is hidden
        ' even in the initial state that shows it in the first test.
        Assert.False(lHidden.ShowOfflineParametersWarningArea)
        Assert.False(lHidden.GetVisibility())
    End Sub

    <Fact>
    Public Sub IdentificationAndApplicationDataComeFromTheirTables()
        Dim lServer As DtmDataServer = TestRuntime.Create().CreateDataServer(Runtime.ParameterizeFunction)

        Dim lIdent As IGUIIdentificationData = lServer.IdentificationData
        ' Each line and path is read from the matching key of the eIdent table built in
        ' TestRuntime.Create.
        Assert.Equal({"Transmitter", "Temperature", "HART"}, {lIdent.Line1Text, lIdent.Line2Text, lIdent.Line3Text})
        Assert.Equal({"images/company.png", "images/device.png", "http://localhost/company", "http://localhost/device"},
                     {lIdent.CompanyImagePath, lIdent.DeviceImagePath, lIdent.CompanyImageUrlPath, lIdent.DeviceImageUrlPath})

        Dim lAppl As IGUIApplicationArea = lServer.ApplicationData
        ' The table value is " true " with spaces, so this passes only if the text is trimmed
        ' before it is read as a Boolean.
        Assert.True(lAppl.ShowInvisibleParameter)
        ' Of the three eAppl keys only VALUE_IMAGE_Alarm becomes an entry, keyed by the text after
        ' the prefix; BACKCOLOR is not taken into the list.
        Assert.Equal(1, lAppl.ValueImageList.Count)
        Assert.Equal("images/alarm.png", lAppl.ValueImageList("Alarm"))
    End Sub

    <Fact>
    Public Sub MissingTableIsEmptyAndLoggedUnlessSilent()
        Dim lRuntime As Runtime = TestRuntime.Create()
        Dim lServer As DtmDataServer = lRuntime.CreateDataServer(Runtime.ParameterizeFunction)

        ' The True argument makes the lookup of the missing eToolbar table silent: an empty result
        ' and no error log entry.
        Assert.Equal(0, lServer.GetTableEntries("eToolbar", True).Count)
        Assert.Empty(lRuntime.Environment.ErrorLog)
        ' No main table is configured, so this lookup gives nothing and writes exactly one error
        ' log entry.
        Assert.Equal(0, lServer.GetMainTableEntries().Count)
        Assert.Single(lRuntime.Environment.ErrorLog)
        ' An unknown language key gives an empty string instead of throwing.
        Assert.Equal(String.Empty, lServer.GetLanguageText("NoSuchKey"))
    End Sub

    <Fact>
    Public Sub LoadAllFromDeviceReadsTheWholeDataSet()
        Dim lRuntime As Runtime = TestRuntime.Create()
        Dim lServer As DtmDataServer = lRuntime.CreateDataServer(Runtime.ParameterizeFunction)

        ' With the device disconnected LoadAllFromDevice still returns True, and the Tag keeps its
        ' stored value "TAG".
        lRuntime.Device.Connected = False
        Assert.True(lServer.LoadAllFromDevice())
        Assert.Equal("TAG", TestRuntime.Parameter(lRuntime, "Identification", "Tag").Value)

        lRuntime.Device.Connected = True
        ' Once connected the whole data set is read, so values in both the Identification and
        ' Setup groups take the device values.
        Assert.True(lServer.LoadAllFromDevice())
        Assert.Equal("TT-101", TestRuntime.Parameter(lRuntime, "Identification", "Tag").Value)
        Assert.Equal("2", TestRuntime.Parameter(lRuntime, "Setup", "Damping").Value)
    End Sub

End Class
