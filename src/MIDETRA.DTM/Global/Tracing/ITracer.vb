Namespace [Global].Tracing

    ''' <summary>
    ''' Tracing of the GUI parts. Only the severity scale is shared so far; it is a class so
    ''' that a file can import its members (Imports ...ITracer).
    ''' </summary>
    Public NotInheritable Class ITracer

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Severity of a trace entry. The short names (eWarning, eError) and the long names
        ''' (Warning, ErrorLevel1) are two spellings of the same levels.
        ''' </summary>
        Public Enum RTSeverity
            Info = 0
            Warning = 1
            ErrorLevel1 = 2
            ErrorLevel2 = 3
            eWarning = Warning
            eError = ErrorLevel1
        End Enum

    End Class

End Namespace
