Namespace PrivateFunctions

    ''' <summary>
    ''' One argument of a private function: a DTM variable or a device parameter bound to the function
    ''' by the DTM's function script. Value holds the text form; IntValue and DoubleValue read it as
    ''' numbers, and IntValue writes it.
    ''' </summary>
    Public Interface IFunctionArgument

        ReadOnly Property Name() As String
        Property Value() As String
        Property IntValue() As Integer
        ReadOnly Property DoubleValue() As Double
        ReadOnly Property Unit() As String

    End Interface

End Namespace
