Namespace PrivateFunctions

    ''' <summary>
    ''' The DTM application a private function runs in: the folder of its files and its language.
    ''' </summary>
    Public Interface IAppEnvironment

        ReadOnly Property AppPath() As String
        ReadOnly Property Language() As String

    End Interface

End Namespace
