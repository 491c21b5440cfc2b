Imports DtmRuntime
Imports MIDETRA.DTM.DeviceDTM.Presentation.Remoting
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.Remoting

''' <summary>
''' Each test runs a TestRuntime data server on a channel name of its own and unregisters the stub
''' in Finally. That keeps channels from one test out of the others.
''' </summary>
Public Class CRemoteDataServerTests

    ''' <summary>
    ''' A GUI as observer: counts the events the server sends it.
    ''' </summary>
    Private Class CCountingObserver
        Implements IGUIObserver

        ''' <summary>
        ''' Events are kept in arrival order, so a test can check both which event came and that
        ''' only one did.
        ''' </summary>
        Public Events As New List(Of IGUIObserver.GuiManEventType)

        Public Function GUIEvent(ByVal aEvent As IGUIObserver.GuiManEventType, Optional ByVal aEventParameter As Object = Nothing) As Boolean Implements IGUIObserver.GUIEvent
            Events.Add(aEvent)
            Return True
        End Function

        Public ReadOnly Property InvokeId() As String Implements IGUIObserver.InvokeId
            Get
                ' The same invoke id is passed to DoPreEdit and EditParameter in the navigation
                ' test.
                Return "GUI-1"
            End Get
        End Property

        Public ReadOnly Property FunctionId() As String Implements IGUIObserver.FunctionId
            Get
                Return Runtime.ParameterizeFunction
            End Get
        End Property

        ''' <summary>
        ''' Release gives 0.
        ''' </summary>
        Public Function Release() As Integer Implements IGUIObserver.Release
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' The server has to be started on the channel before CreateRemote. Without a stub on the
    ''' channel, CreateRemote returns False, as the last test shows.
    ''' </summary>
    Private Shared Function Connect(ByVal aRuntime As Runtime, ByVal astrChannel As String) As CRemoteDataServer
        aRuntime.StartDataServer(astrChannel, Runtime.ParameterizeFunction)
        Dim lRemote As New CRemoteDataServer(astrChannel)
        Assert.True(lRemote.CreateRemote())
        Return lRemote
    End Function

    <Fact>
    Public Sub RemoteDataServerReachesTheBusinessServer()
        Dim lRuntime As Runtime = TestRuntime.Create()
        Dim lRemote As CRemoteDataServer = Connect(lRuntime, "remote-server")
        Try
            ' Texts come back in the order of the keys, and a key the dictionary lacks gives an
            ' empty string rather than failing the call.
            Assert.Equal({"Close", ""}, lRemote.GetDictionaryTexts("", {"GuiAcBtnCloseTxt", "NoSuchKey"}))
            Assert.Equal("Transmitter", lRemote.GetTableEntries("eIdent")("LINE1_TEXT"))

            ' LoadAllFromDevice fills the runtime's own parameters, so the tag is read straight
            ' from the runtime and not through the proxy.
            Assert.True(lRemote.LoadAllFromDevice())
            Assert.Equal("TT-101", TestRuntime.Parameter(lRuntime, "Identification", "Tag").Value)

            ' Each data object the server hands out arrives on this side as a remote proxy of the
            ' matching kind.
            Dim lWarning As IGUIOfflineParametersWarningData = lRemote.OfflineParameters_Data
            Assert.IsType(Of CRemoteOfflineParametersWarningData)(lWarning)
            Assert.Equal("Close", lWarning.CloseButtonText)
            Assert.Equal("/opt/dtm", lWarning.GetApplicationPath())

            Dim lIdent As IGUIIdentificationData = lRemote.IdentificationData
            Assert.IsType(Of CRemoteIdentificationData)(lIdent)
            Assert.Equal("HART", lIdent.Line3Text)
            Assert.True(lRemote.ApplicationData.ShowInvisibleParameter)

            Dim lMirror As IGUIMirror = lRemote.Mirror
            Assert.IsType(Of CRemoteMirror)(lMirror)
            Assert.Equal("/opt/dtm", lMirror.Environment.ApplicationPath)
            Assert.Equal({1033, 1031}, lMirror.LanguageIds())
        Finally
            CRemoteChannel.UnregisterStub("remote-server")
        End Try
    End Sub

    <Fact>
    Public Sub NavigationReachesGroupsItemsAndParameters()
        Dim lRuntime As Runtime = TestRuntime.Create()
        Dim lRemote As CRemoteDataServer = Connect(lRuntime, "remote-navigation")
        Try
            Dim lMirror As IGUIMirror = lRemote.Mirror
            ' The root group of the parameterize function arrives as a navigation node proxy. Its
            ' children are reached by index, and groups are reached by key through the mirror.
            Dim lRoot As IGUINavigationNode = lMirror.GetRootGroupOfFunction(Runtime.ParameterizeFunction)
            Assert.IsType(Of CRemoteNavigationNode)(lRoot)
            Assert.Equal(3, lRoot.ChildNodeCount)
            Assert.Equal("Setup", lRoot.ChildNode(1).Key)
            Assert.Equal("Setup", lMirror.GetGroup("Setup").Text)
            ' A key that names no group gives Nothing instead of a proxy.
            Assert.Null(lMirror.GetGroup("NoSuchGroup"))

            ' The first child's items are a parameter, then a separator, then one more item.
            Dim lItems As ArrayList = lRoot.ChildNode(0).GetNodeItems()
            Assert.Equal(3, lItems.Count)
            ' A separator item gives a separator and no parameter.
            Dim lSeparatorItem As IGUINodeItem = CType(lItems(1), IGUINodeItem)
            Assert.True(lSeparatorItem.IsSeparator)
            Assert.NotNull(lSeparatorItem.GetSeparator)
            Assert.Null(lSeparatorItem.GetParameter)

            ' a parameter proxy handed back to the mirror reaches the server's parameter
            Dim lTag As IGUIParameter = CType(lItems(0), IGUINodeItem).GetParameter
            Assert.IsType(Of CRemoteParameter)(lTag)
            Assert.Equal("Tag", lTag.Name)
            ' The edit is prepared under the invoke id before the mirror is asked to change the
            ' value. The new value then shows up in the runtime.
            Assert.True(lTag.DoPreEdit("GUI-1"))
            Assert.True(lMirror.EditParameter("GUI-1", lTag, "TT-202"))
            Assert.Equal("TT-202", TestRuntime.Parameter(lRuntime, "Identification", "Tag").Value)
            ' After the edit, the root reports its subtree as valid.
            Assert.True(lRoot.IsValidModified(True, 0))
        Finally
            CRemoteChannel.UnregisterStub("remote-navigation")
        End Try
    End Sub

    <Fact>
    Public Sub RemoteObserverCarriesServerEventsToTheGui()
        Dim lRuntime As Runtime = TestRuntime.Create()
        Dim lRemote As CRemoteDataServer = Connect(lRuntime, "remote-observer")
        Try
            Dim lObserver As New CCountingObserver()
            ' Registering one observer for the GUI context makes the count 1.
            Assert.True(lRemote.RegisterGuiObserver(IGUIObserver.eControlingContext.Gui, lObserver))
            Assert.Equal(1, lRemote.RegisteredGuiCount)

            ' closing the banner makes the server ask its GUIs to update it
            lRemote.OfflineParameters_Data.OnCloseWarningArea()
            ' Assert.Single fails on zero events and on more than one, so the close sends exactly
            ' one update.
            Assert.Equal(IGUIObserver.GuiManEventType.UpdateOfflineWarningState, Assert.Single(lObserver.Events))

            ' each call wraps the observer anew; the server still finds it
            Assert.True(lRemote.DeregisterGuiObserver(IGUIObserver.eControlingContext.Gui, lObserver))
            Assert.Equal(0, lRemote.RegisteredGuiCount)
        Finally
            CRemoteChannel.UnregisterStub("remote-observer")
        End Try
    End Sub

    <Fact>
    Public Sub WithoutStubOnTheChannelNothingIsReached()
        ' No data server was started on this channel, so CreateRemote fails and every accessor
        ' below gives Nothing. No stub was registered, so no Finally is needed.
        Dim lRemote As New CRemoteDataServer("no-server-here")
        Assert.False(lRemote.CreateRemote())
        Assert.Null(lRemote.Mirror)
        Assert.Null(lRemote.OfflineParameters_Data)
        Assert.Null(lRemote.IdentificationData)
        Assert.Null(lRemote.ApplicationData)
        Assert.Null(lRemote.Communicator)
        Assert.Null(lRemote.GetFunctionCall(Runtime.ParameterizeFunction))
    End Sub

End Class
