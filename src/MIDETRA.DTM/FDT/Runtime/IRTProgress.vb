Namespace FDT.Runtime

    ''' <summary>
    ''' The client of a runtime transaction that is told of its progress (see CClientTransaction).
    ''' </summary>
    Public Interface IRTProgress
    End Interface

End Namespace
