' Drives the warning area shown when device parameters have not yet been read from the device.
' Connection and communication state feed IsOnline, which picks the message text, while data state
' and the user's dismissal feed GetVisibility. An established connection, or communication
' becoming set, calls ResetState, which clears the dismissal and returns the data state to
' DeviceDataNone so the warning can appear again. Localised texts come from the GUI data server at
' construction and on UpdateLanguage, and the server also performs the read-all and the area
' refresh.
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports System.Runtime.InteropServices


<ComVisible(False)> _
Friend Class CGUIOfflineParametersWarningData
    Inherits MIDETRA.DTM.Remoting.CRemoteStub
    Implements MIDETRA.DTM.GUI.Interface.Remoting.IGUIOfflineParametersWarningData

    Private m_CloseButtonImagePath As String = String.Empty
    Private m_ShowOfflineParametersWarningArea As Boolean = True
    Private m_isAreaDismissed As Boolean = False
    Private m_currentConnectionState As ConnectionStates
    Private m_ignoreConnectionChangeState As Boolean = False
    Private m_currentDataState As OfflineDataStates = OfflineDataStates.DeviceDataNone
    Private m_isCommunicationSet As Boolean = False
    Private lockState As New Object()

    Private m_GuiDataServer As IGUIDataServer = Nothing
    ''' <summary>
    ''' Texts returned by the server for TextKeys, looked up by the position of their key in
    ''' TextKeys, so both arrays must keep the same order and length.
    ''' </summary>
    Private m_dictionaryTexts() As String = Nothing

    '   Texts Keys
    Private Shared TextKeys() As String = {"GuiAcBtnCloseTxt", _
                                           "GuiOfflineParametersWarningAreaParametersNotRead", _
                                           "GuiOfflineParametersWarningAreaReadParametersLink", _
                                           "GuiOfflineParametersWarningAreaConnectToDevice"}
#Region "Constructor"

    Public Sub New(ByVal showOfflineParametersWarningArea As Boolean, ByRef guiDataServer As IGUIDataServer)
        m_ShowOfflineParametersWarningArea = showOfflineParametersWarningArea
        m_GuiDataServer = guiDataServer
        ' Loads the texts at once so the text properties work right after construction;
        ' guiDataServer must therefore already be set when the object is built.
        UpdateLanguage()
    End Sub

#End Region

#Region "Methods"
    Private Sub ResetState()
        IsAreaDismissed = False
        CurrentDataState = OfflineDataStates.DeviceDataNone
    End Sub

#End Region

#Region "Public Methods"

    Public Sub UpdateLanguage() Implements IGUIOfflineParametersWarningData.UpdateLanguage
        m_dictionaryTexts = m_GuiDataServer.GetDictionaryTexts(String.Empty, TextKeys)
    End Sub

    Public Function GetApplicationPath() As String Implements IGUIOfflineParametersWarningData.GetApplicationPath
        Return m_GuiDataServer.Mirror.Environment.ApplicationPath
    End Function

    Public Sub LoadAllFromDevice() Implements IGUIOfflineParametersWarningData.LoadAllFromDevice
        m_GuiDataServer.LoadAllFromDevice()
    End Sub

    Public Sub OnCloseWarningArea() Implements IGUIOfflineParametersWarningData.OnCloseWarningArea
        IsAreaDismissed = True
        ' The flag is set before asking the server to refresh the area, so any refresh it triggers
        ' already sees the area as dismissed.
        m_GuiDataServer.UpdateOfflineWarningArea()
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property CloseButtonText() As String Implements IGUIOfflineParametersWarningData.CloseButtonText
        Get
            Return m_dictionaryTexts(Array.IndexOf(TextKeys, "GuiAcBtnCloseTxt"))
        End Get
    End Property

    Public ReadOnly Property ParametersNotReadMessageLabel() As String Implements IGUIOfflineParametersWarningData.ParametersNotReadMessageLabel
        Get
            Dim parametersNotReadMsg As String = String.Empty

            If IsOnline Then
                parametersNotReadMsg = m_dictionaryTexts(Array.IndexOf(TextKeys, "GuiOfflineParametersWarningAreaParametersNotRead"))
            Else
                ' Offline, the connect-to-device text serves as a format string with the
                ' parameters-not-read text as its first argument; a {0} in that template receives
                ' the not-read message.
                parametersNotReadMsg = String.Format(m_dictionaryTexts(Array.IndexOf(TextKeys, "GuiOfflineParametersWarningAreaConnectToDevice")), m_dictionaryTexts(Array.IndexOf(TextKeys, "GuiOfflineParametersWarningAreaParametersNotRead")))
            End If

            Return parametersNotReadMsg
        End Get
    End Property

    Public ReadOnly Property ReadParametersLinkText() As String Implements IGUIOfflineParametersWarningData.ReadParametersLinkText
        Get
            Return m_dictionaryTexts(Array.IndexOf(TextKeys, "GuiOfflineParametersWarningAreaReadParametersLink"))
        End Get
    End Property

    Public ReadOnly Property CloseButtonImagePath() As String Implements IGUIOfflineParametersWarningData.CloseButtonImagePath
        Get
            Return m_CloseButtonImagePath
        End Get
    End Property

    Public ReadOnly Property ShowOfflineParametersWarningArea() As Boolean Implements IGUIOfflineParametersWarningData.ShowOfflineParametersWarningArea
        Get
            Return m_ShowOfflineParametersWarningArea
        End Get
    End Property

    Public ReadOnly Property IsOnline() As Boolean Implements IGUIOfflineParametersWarningData.IsOnline
        Get
            ' Counts as online when either the connection is established or communication is set,
            ' even if the other one says otherwise.
            Return CurrentConnectionState = ConnectionStates.ConnectionEstablished OrElse IsCommunicationSet
        End Get
    End Property

    Public Property CurrentConnectionState() As ConnectionStates Implements IGUIOfflineParametersWarningData.CurrentConnectionState
        Get
            Return m_currentConnectionState
        End Get
        Set(ByVal value As ConnectionStates)
            ' The compare-and-set runs under lockState so two callers cannot both see a change and
            ' both reset; only a change into ConnectionEstablished resets, and leaving that state
            ' keeps the current dismissal and data state.
            SyncLock lockState
                If m_currentConnectionState = value Then
                    m_ignoreConnectionChangeState = True
                    Exit Property
                End If

                m_currentConnectionState = value
                m_ignoreConnectionChangeState = False

                If CurrentConnectionState = ConnectionStates.ConnectionEstablished Then
                    ResetState()
                End If
            End SyncLock
        End Set
    End Property

    Public Property IsAreaDismissed() As Boolean Implements IGUIOfflineParametersWarningData.IsAreaDismissed
        Get
            Return m_isAreaDismissed
        End Get
        Set(ByVal value As Boolean)
            m_isAreaDismissed = value
        End Set
    End Property

    Public Property CurrentDataState() As OfflineDataStates Implements IGUIOfflineParametersWarningData.CurrentDataState
        Get
            Return m_currentDataState
        End Get
        Set(ByVal value As OfflineDataStates)
            If m_currentDataState <> value Then
                m_currentDataState = value
                ' Only an actual change into DeviceDataRead marks the area dismissed; it then
                ' stays dismissed through later data-state changes until ResetState or another
                ' caller clears it.
                If (m_currentDataState = OfflineDataStates.DeviceDataRead) Then
                    IsAreaDismissed = True
                End If
            End If
        End Set
    End Property

    Public Property IsCommunicationSet() As Boolean Implements IGUIOfflineParametersWarningData.IsCommunicationSet
        Get
            Return m_isCommunicationSet
        End Get
        Set(ByVal value As Boolean)
            If m_isCommunicationSet <> value Then
                m_isCommunicationSet = value
                ' Resets only on a change from False to True; clearing the flag leaves the state
                ' as it is.
                If m_isCommunicationSet Then
                    ResetState()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Traced: with the area enabled and state DeviceDataNotRead, the result is True unless
    ''' dismissed; with DeviceDataRead or any other state outside the listed three it is False; with
    ''' the area disabled it is always False.
    ''' </summary>
    Public Function GetVisibility() As Boolean Implements IGUIOfflineParametersWarningData.GetVisibility
        Dim isVisible As Boolean = ShowOfflineParametersWarningArea

        If ShowOfflineParametersWarningArea Then
            If CurrentDataState = OfflineDataStates.DeviceDataRead Then  ' If Device data is READ
                isVisible = False
            ElseIf CurrentDataState = OfflineDataStates.DeviceDataNone OrElse CurrentDataState = OfflineDataStates.DeviceDataNotRead OrElse CurrentDataState = OfflineDataStates.DeviceDataLoading Then
                If IsAreaDismissed Then
                    isVisible = False
                Else
                    Return isVisible
                End If
            Else
                isVisible = False
            End If
        End If

        Return isVisible
    End Function
#End Region

End Class
