Option Strict On

Imports MIDETRA.DTM.FDT.Runtime

''' <summary>
''' Temporary class, used to store the client transaction info.
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class CClientTransaction

    Public ClientInvokeId As String = String.Empty
    Public Client As IRTProgress = Nothing
    Public AuditTrailText As String = String.Empty
    ''' <summary>
    ''' AuditTrailText and ServerInvokeId are not set by the constructor; they stay empty
    ''' strings until a caller assigns them.
    ''' </summary>
    Public ServerInvokeId As String = String.Empty

    Public Sub New(ByVal aClientInvokeId As String, ByVal aClient As IRTProgress)
        ClientInvokeId = aClientInvokeId
        Client = aClient
    End Sub

End Class
