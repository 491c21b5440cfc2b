Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' The application the DTM runs in: its paths, its log and its message boxes.
    ''' </summary>
    Public Interface IGUIAppEnvironment

        ReadOnly Property ApplicationPath() As String
        ReadOnly Property UserDataPath() As String
        ReadOnly Property PrivateDialogEnabled() As Boolean
        Sub LogErrorMessage(ByVal aMessage As String)
        Function DisplayMessage(ByVal aText As String, ByVal aCaption As String, ByVal aButtons As MessageBoxButtons, ByVal aIcon As MessageBoxIcon, ByVal aDefaultButton As MessageBoxDefaultButton, ByVal aOptions As MessageBoxOptions, ByVal aHelpFilePath As String) As DialogResult

    End Interface

End Namespace
