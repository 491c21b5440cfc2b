Namespace GUI.Pattern.Mediator

    ''' <summary>
    ''' Event ids of colleagues outside the GUI control's own areas. They lie apart from the
    ''' values of CGUIEventData.eId, except where an eId member names the same event.
    ''' </summary>
    Public Enum eEventCodes
        ModeChanged = 1000
        NewConfiguration = 1001
        UserLoggedIn = 1002
        UserLoggedOut = 1003
        OfflineParametersWarningAreaInitializeRequest = 1004
        OfflineParametersWarningAreaUpdateTexts = 1005
        OfflineParametersWarningAreaCloseRequest = 1006
    End Enum

End Namespace
