Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' Data of the identification area: three lines of text and the company and device images.
    ''' </summary>
    Public Interface IGUIIdentificationData

        ReadOnly Property Line1Text() As String
        ReadOnly Property Line2Text() As String
        ReadOnly Property Line3Text() As String
        ReadOnly Property CompanyImagePath() As String
        ReadOnly Property DeviceImagePath() As String
        ReadOnly Property CompanyImageUrlPath() As String
        ReadOnly Property DeviceImageUrlPath() As String

    End Interface

End Namespace
