Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' Data of the application area: its image lists and whether invisible parameters are shown.
    ''' </summary>
    Public Interface IGUIApplicationArea

        ReadOnly Property ParameterImageList() As Hashtable
        ReadOnly Property ValueImageList() As Hashtable
        ReadOnly Property ShowInvisibleParameter() As Boolean

    End Interface

End Namespace
