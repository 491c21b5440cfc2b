Namespace Model.DataBinding

    ''' <summary>
    ''' State of a parameter or of a group of parameters in the device data model.
    ''' </summary>
    Public Enum ParameterState
        NotYetCreated = 0
    End Enum

    ''' <summary>
    ''' Where a parameter value comes from; the GUI keeps one image per source.
    ''' </summary>
    Public Enum ParameterSource
        EEM = 0
    End Enum

End Namespace
