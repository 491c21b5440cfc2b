Option Explicit On
Option Strict On

''' <summary>
''' Trace messages of the GUI controls. Each is a format string: {0} the table, {1} the key.
''' </summary>
Public Class CGUIMessages

    Public Enum Keys
        CONFIGURATION_ENTRY_UNKNOWN
        CONFIGURATION_ENTRY_INVALID
        CustomizationInvalid
        CustomizationInvalidFormat
    End Enum

    Public Shared Function Text(ByVal aKey As Keys) As String
        Select Case aKey
            Case Keys.CONFIGURATION_ENTRY_UNKNOWN, Keys.CustomizationInvalid
                Return "Table {0}: unknown entry '{1}'."
            Case Else
                Return "Table {0}: entry '{1}' has an invalid value."
        End Select
    End Function

    Public Shared Function Item(ByVal aKey As Keys) As String
        Return Text(aKey)
    End Function

End Class
