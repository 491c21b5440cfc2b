Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' One item of a navigation node: a parameter or a separator.
    ''' </summary>
    Public Interface IGUINodeItem

        ReadOnly Property Name() As String
        ''' <summary>
        ''' IsParameter and IsSeparator tell which of GetParameter and GetSeparator holds the item's
        ''' content, so read the one that matches.
        ''' </summary>
        ReadOnly Property IsParameter() As Boolean
        ReadOnly Property IsSeparator() As Boolean
        ReadOnly Property GetParameter() As IGUIParameter
        ReadOnly Property GetSeparator() As IGUISeparator
        ''' <summary>
        ''' These access questions each take the user level, so the same item can answer differently
        ''' for different logged-in users.
        ''' </summary>
        Function IsVisible(ByVal anUserLevel As Integer) As Boolean
        Function IsReadable(ByVal anUserLevel As Integer) As Boolean
        Function IsEditable(ByVal anUserLevel As Integer) As Boolean
        Function IsExecutable(ByVal anUserLevel As Integer) As Boolean
        Function IsLocked(ByVal anUserLevel As Integer) As Boolean

    End Interface

End Namespace
