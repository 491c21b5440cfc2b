Option Explicit On
Option Strict On

''' <summary>
''' Turns entries of the configuration tables into colours, fonts and images.
''' </summary>
Public Class CGUIHelpers

    ''' <summary>
    ''' "R,G,B", "A,R,G,B" or a known colour name such as "Window". Anything else, or Nothing,
    ''' gives Color.Empty.
    ''' </summary>
    Public Shared Function ColorFromConfiguration(ByVal aConfEntry As String) As Color
        If aConfEntry Is Nothing Then Return Color.Empty
        Dim lParts As String() = aConfEntry.Split(","c)
        Try
            Select Case lParts.Length
                Case 3
                    Return Color.FromArgb(Integer.Parse(lParts(0)), Integer.Parse(lParts(1)), Integer.Parse(lParts(2)))
                Case 4
                    Return Color.FromArgb(Integer.Parse(lParts(0)), Integer.Parse(lParts(1)), Integer.Parse(lParts(2)), Integer.Parse(lParts(3)))
                Case 1
                    Dim lColor As Color = Color.FromName(aConfEntry.Trim())
                    If lColor.IsKnownColor Then Return lColor
            End Select
        Catch ex As Exception
            'aConfEntry has wrong format
        End Try
        Return Color.Empty
    End Function

    ''' <summary>
    ''' A font in the invariant form of the font converter, e.g. "Arial, 9pt" or
    ''' "Arial, 9pt, style=Bold". Nothing when the entry is not one.
    ''' </summary>
    Public Shared Function FontFromConfiguration(ByVal aConfEntry As String) As Font
        If String.IsNullOrEmpty(aConfEntry) Then Return Nothing
        Try
            Return DirectCast(New FontConverter().ConvertFromInvariantString(aConfEntry), Font)
        Catch ex As Exception
            'aConfEntry has wrong format
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The image in the file aConfEntry, taken relative to the application path. Nothing when
    ''' there is no such file or it holds no image.
    ''' </summary>
    Public Shared Function GetConfiguredImage(ByVal aConfEntry As String, ByVal aApplicationPath As String) As Image
        If String.IsNullOrEmpty(aConfEntry) Then Return Nothing
        Try
            Dim lPath As String = IO.Path.Combine(If(aApplicationPath, String.Empty), aConfEntry)
            If Not IO.File.Exists(lPath) Then Return Nothing
            ' Read into memory so the file is not kept open.
            Return Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(lPath)))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
