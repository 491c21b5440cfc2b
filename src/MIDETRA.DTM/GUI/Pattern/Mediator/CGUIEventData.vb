Namespace GUI.Pattern.Mediator

    ''' <summary>
    ''' An event passed between the mediator and its colleagues. EventId is an Integer, so it
    ''' holds a value of CGUIEventData.eId or of eEventCodes; derived event data classes use
    ''' the eId inherited from here and add the data of their event.
    ''' </summary>
    Public Class CGUIEventData

        ''' <summary>
        ''' Answer of a colleague (UpdateGUI, ChangedGUI) and of the mediator's DataExchange.
        ''' </summary>
        Public Enum eResult
            CanExecuted = 0
            Completed = 1
            DidNotExecute = 2
            Failed = 3
        End Enum

        ''' <summary>
        ''' Events of the GUI control and its areas. SetConfig and SetLanguage are sent with
        ''' the event data of several areas, so an area checks the event data's type as well.
        ''' </summary>
        Public Enum eId
            ' raised by the areas, handled by the GUI control
            AfterGUISelectedNode = 0
            SetVisibleNavigationArea
            SetSelectedActionButton
            PAdoParameterAction
            PAbeforeEditParameter
            PAbeforeEditGroup
            PAafterEditGroup
            PAeditParameter
            Clicked
            Toggled
            UpdateExternalControl
            GuiCommunication
            Exception
            TraceMessage
            ' sent by the GUI control to the areas
            SetConfig
            SetLanguage
            UpdateSelectedNode
            ChangeGUIUpdateNodeStates
            SetNavigationConfig
            UpdateParameterStates
            UpdateParameterActionDone
            SetApplicationData
            DoParameterAction
            SetProcessMsgBoxTrace
            SetPushedToolbarButtonState
            SetActionAreaData
            SetStatusBarData
            SetStatusBarLanguage
            SetUserLevel
            SetFDTUserRole
            SetCommunication
            SetConnectionState
            SetCommunicationInProgressState
            SetDataSourceState
            SetInstanceDataSetState
            SetDeviceDiagnosisState
            SetProcessProgress
            CanCloseGUIControl
            PrepareToRelease
            PAvalidate
            DoApplyToDataSource
            UpdateGUI
            Disable
            Enable
            LockGui
            UnLockGui
            ' the offline parameters warning area names these by its own event codes
            SetOfflineDataStateConfig = eEventCodes.OfflineParametersWarningAreaInitializeRequest
            SetOfflineDataStateLanguage = eEventCodes.OfflineParametersWarningAreaUpdateTexts
            UpdateWarningState = eEventCodes.OfflineParametersWarningAreaCloseRequest
        End Enum

        Private m_EventId As Integer

        Public Sub New(ByVal aEventId As Integer)
            m_EventId = aEventId
        End Sub

        Public ReadOnly Property EventId() As Integer
            Get
                Return m_EventId
            End Get
        End Property

        ''' <summary>
        ''' The entries of the configuration table of the area an event configures.
        ''' </summary>
        Public Property ConfigurationEntries() As Hashtable

        ''' <summary>
        ''' The DTM's folder, against which configured files (images) are found.
        ''' </summary>
        Public Property ApplicationPath() As String = String.Empty

    End Class

End Namespace
