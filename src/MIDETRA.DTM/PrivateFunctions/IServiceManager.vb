Namespace PrivateFunctions

    ''' <summary>
    ''' Why the services are updated.
    ''' </summary>
    Public Enum CallContextAction
        Accepted = 0
        UserLoggedIn = 1
        UserLoggedOut = 2
    End Enum

    ''' <summary>
    ''' Keeps the services of the private functions up to date with the GUI.
    ''' </summary>
    Public Interface IServiceManager

        Sub UpdateServices(ByVal aAction As CallContextAction)

    End Interface

End Namespace
