''' <summary>
''' Declares an assembly-internal class whose body is empty, so it adds no members of its own.
''' </summary>
Friend Class COfflineParametersWarningArea

End Class
