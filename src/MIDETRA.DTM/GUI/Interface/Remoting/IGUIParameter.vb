Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' A parameter of the device data model. While it is protected by edit, a cyclic refresh
    ''' does not overwrite the value being edited.
    ''' </summary>
    Public Interface IGUIParameter

        ReadOnly Property Name() As String
        ReadOnly Property ProtectedByEdit() As Boolean
        Sub SetProtectedByEdit(ByVal abProtected As Boolean)
        Function DoPreEdit(ByVal astrClient As String) As Boolean

    End Interface

End Namespace
