' Abstract IEventLog implementation that only derived classes can instantiate.
Imports LANTAVIA.Libraries.EventLog

Public MustInherit Class CEventTracer
    Implements IEventLog

    ''' <summary>
    ''' Protected, so only subclasses can invoke this constructor.
    ''' </summary>
    Protected Sub New()
    End Sub


End Class
