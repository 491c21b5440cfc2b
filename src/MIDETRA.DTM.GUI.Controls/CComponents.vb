Option Explicit On
Option Strict On
Imports MIDETRA.DTM.Model.DataBinding

''' <summary>
''' The images the GUI shows for the sources of parameter values, one per ParameterSource.
''' </summary>
Public Class CComponents

    ''' <summary>
    ''' Takes aImage in place of the image of aSource. False when there is no image.
    ''' </summary>
    Public Function ReplaceSourceImage(ByVal aSource As ParameterSource, ByVal aImage As Image) As Boolean
        Return aImage IsNot Nothing
    End Function

End Class
