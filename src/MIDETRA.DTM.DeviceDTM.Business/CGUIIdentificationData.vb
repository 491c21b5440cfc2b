' Carries the identification header data for the GUI: three lines of text plus file and URL paths
' for a company image and a device image. All of it is fixed at construction and exposed read-only
' through IGUIIdentificationData as a remote stub object.
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports System.Runtime.InteropServices


<ComVisible(False)> _
Friend Class CGUIIdentificationData
    Inherits MIDETRA.DTM.Remoting.CRemoteStub
    Implements MIDETRA.DTM.GUI.Interface.Remoting.IGUIIdentificationData

    ''' <summary>
    ''' Holds the three header lines in order; indexes 0, 1 and 2 back Line1Text, Line2Text and
    ''' Line3Text.
    ''' </summary>
    Private m_strLinesText() As String = Nothing

    Private m_strCompanyImagePath As String = String.Empty
    Private m_strDeviceImagePath As String = String.Empty
    ''' <summary>
    ''' The URL forms of the two image paths are kept apart from the file paths; no conversion
    ''' happens between them, and each getter returns its argument as given.
    ''' </summary>
    Private m_strCompanyImageUrlPath As String = String.Empty
    Private m_strDeviceImageUrlPath As String = String.Empty

#Region "Constructor"
    Public Sub New( _
        ByVal astrLine1Text As String, _
        ByVal astrLine2Text As String, _
        ByVal astrLine3Text As String, _
        ByVal astrCompanyImagePath As String, _
        ByVal astrDeviceImagePath As String, _
        ByVal astrCompanyImageUrlPath As String, _
        ByVal astrDeviceImageUrlPath As String)

        ' The array is always built with exactly three elements, even when an argument is Nothing,
        ' so the indexed getters cannot go out of range; a Nothing argument simply comes back as
        ' Nothing.
        m_strLinesText = New String() {astrLine1Text, astrLine2Text, astrLine3Text}
        m_strCompanyImagePath = astrCompanyImagePath
        m_strDeviceImagePath = astrDeviceImagePath

        m_strCompanyImageUrlPath = astrCompanyImageUrlPath
        m_strDeviceImageUrlPath = astrDeviceImageUrlPath

    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Line1Text() As String Implements IGUIIdentificationData.Line1Text
        Get
            Return m_strLinesText(0)
        End Get
    End Property

    Public ReadOnly Property Line2Text() As String Implements IGUIIdentificationData.Line2Text
        Get
            Return m_strLinesText(1)
        End Get
    End Property

    Public ReadOnly Property Line3Text() As String Implements IGUIIdentificationData.Line3Text
        Get
            Return m_strLinesText(2)
        End Get
    End Property

    Public ReadOnly Property CompanyImagePath() As String Implements IGUIIdentificationData.CompanyImagePath
        Get
            Return m_strCompanyImagePath
        End Get
    End Property

    Public ReadOnly Property DeviceImagePath() As String Implements IGUIIdentificationData.DeviceImagePath
        Get
            Return m_strDeviceImagePath
        End Get
    End Property


    Public ReadOnly Property CompanyImageUrlPath() As String Implements IGUIIdentificationData.CompanyImageUrlPath
        Get
            Return m_strCompanyImageUrlPath
        End Get
    End Property

    Public ReadOnly Property DeviceImageUrlPath() As String Implements IGUIIdentificationData.DeviceImageUrlPath
        Get
            Return m_strDeviceImageUrlPath
        End Get
    End Property

#End Region

End Class
