Imports MIDETRA.DTM.Remoting
Imports MIDETRA.DTM.GUI.Interface.Remoting

''' <summary>
''' Client proxy for a function call that the data server hands out by name.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteFunctionCall
    Inherits CRemoteProxy
    Implements IGUIFunctionCall

    ''' <summary>
    ''' The function call stub set by Attach; Nothing until Attach accepts an IGUIFunctionCall.
    ''' </summary>
    Private m_FunctionCall As IGUIFunctionCall = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    ''' <summary>
    ''' Any stub not implementing IGUIFunctionCall is refused with False, so the base is never
    ''' attached to it.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIFunctionCall Then
            m_FunctionCall = CType(aStub, IGUIFunctionCall)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the stub, so code that unwraps proxies through DispatchInterface reaches the server
    ''' object.
    ''' </summary>
    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_FunctionCall
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIFunctionCall)
        End Get
    End Property

End Class

''' <summary>
''' Client proxy for the data server's communicator.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteCommunicator
    Inherits CRemoteProxy
    Implements IGUICommunicator

    ''' <summary>
    ''' The communicator stub. This class adds only attachment, DispatchInterface and RemoteType.
    ''' </summary>
    Private m_Communicator As IGUICommunicator = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    ''' <summary>
    ''' Refuses any stub that is not an IGUICommunicator and leaves m_Communicator Nothing.
    ''' </summary>
    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUICommunicator Then
            m_Communicator = CType(aStub, IGUICommunicator)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_Communicator
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUICommunicator)
        End Get
    End Property

End Class

''' <summary>
''' Client proxy for the state of the data set behind the data server.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteDataState
    Inherits CRemoteProxy
    Implements IGUIDataState

    ''' <summary>
    ''' The data state stub. Like the communicator proxy, the class provides only attachment,
    ''' DispatchInterface and RemoteType.
    ''' </summary>
    Private m_DataState As IGUIDataState = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIDataState Then
            m_DataState = CType(aStub, IGUIDataState)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_DataState
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIDataState)
        End Get
    End Property

End Class

''' <summary>
''' Client proxy for the application area's data; every member calls the stub directly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteApplicationArea
    Inherits CRemoteProxy
    Implements IGUIApplicationArea

    ''' <summary>
    ''' The application area stub, which all three properties below read on each access.
    ''' </summary>
    Private m_ApplicationArea As IGUIApplicationArea = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIApplicationArea Then
            m_ApplicationArea = CType(aStub, IGUIApplicationArea)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_ApplicationArea
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIApplicationArea)
        End Get
    End Property

    ''' <summary>
    ''' The stub's table is returned as it comes from the stub, with no check here.
    ''' </summary>
    Public ReadOnly Property ParameterImageList() As Hashtable Implements IGUIApplicationArea.ParameterImageList
        Get
            Return m_ApplicationArea.ParameterImageList
        End Get
    End Property

    ''' <summary>
    ''' When the stub is the CGUIApplicationData that CGUIDataServer.ApplicationData builds, each
    ''' key is an eAppl key with the VALUE_IMAGE_ prefix removed, and each path is trimmed. For
    ''' example, VALUE_IMAGE_On = " on.png " becomes On mapped to "on.png".
    ''' </summary>
    Public ReadOnly Property ValueImageList() As Hashtable Implements IGUIApplicationArea.ValueImageList
        Get
            Return m_ApplicationArea.ValueImageList
        End Get
    End Property

    ''' <summary>
    ''' From that same data server, this is False unless SHOW_INVISIBLE_PARAMETER parses with
    ''' Boolean.TryParse, as "True" does.
    ''' </summary>
    Public ReadOnly Property ShowInvisibleParameter() As Boolean Implements IGUIApplicationArea.ShowInvisibleParameter
        Get
            Return m_ApplicationArea.ShowInvisibleParameter
        End Get
    End Property

End Class

''' <summary>
''' Client proxy for the identification area's data; every member calls the stub directly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CRemoteIdentificationData
    Inherits CRemoteProxy
    Implements IGUIIdentificationData

    ''' <summary>
    ''' The identification stub, read directly by every line and image property.
    ''' </summary>
    Private m_IdentificationData As IGUIIdentificationData = Nothing

    Sub New(ByVal aCreator As CRemoteProxy)
        MyBase.New(aCreator)
    End Sub

    Protected Overrides Function Attach(ByVal aStub As CRemoteStub) As Boolean
        If TypeOf aStub Is IGUIIdentificationData Then
            m_IdentificationData = CType(aStub, IGUIIdentificationData)
            Return MyBase.Attach(aStub)
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property DispatchInterface() As Object
        Get
            Return m_IdentificationData
        End Get
    End Property

    Public Overrides ReadOnly Property RemoteType() As System.Type
        Get
            Return GetType(IGUIIdentificationData)
        End Get
    End Property

    ''' <summary>
    ''' When CGUIDataServer.IdentificationData built the stub, each text is the eIdent entry passed
    ''' through CStr. A missing key therefore gives Nothing rather than an empty string.
    ''' </summary>
    Public ReadOnly Property Line1Text() As String Implements IGUIIdentificationData.Line1Text
        Get
            Return m_IdentificationData.Line1Text
        End Get
    End Property

    Public ReadOnly Property Line2Text() As String Implements IGUIIdentificationData.Line2Text
        Get
            Return m_IdentificationData.Line2Text
        End Get
    End Property

    Public ReadOnly Property Line3Text() As String Implements IGUIIdentificationData.Line3Text
        Get
            Return m_IdentificationData.Line3Text
        End Get
    End Property

    ''' <summary>
    ''' The image paths and URLs come from the COMPANY_IMAGE, DEVICE_IMAGE, COMPANY_IMAGE_URL and
    ''' DEVICE_IMAGE_URL entries in the same way.
    ''' </summary>
    Public ReadOnly Property CompanyImagePath() As String Implements IGUIIdentificationData.CompanyImagePath
        Get
            Return m_IdentificationData.CompanyImagePath
        End Get
    End Property

    Public ReadOnly Property DeviceImagePath() As String Implements IGUIIdentificationData.DeviceImagePath
        Get
            Return m_IdentificationData.DeviceImagePath
        End Get
    End Property

    Public ReadOnly Property CompanyImageUrlPath() As String Implements IGUIIdentificationData.CompanyImageUrlPath
        Get
            Return m_IdentificationData.CompanyImageUrlPath
        End Get
    End Property

    Public ReadOnly Property DeviceImageUrlPath() As String Implements IGUIIdentificationData.DeviceImageUrlPath
        Get
            Return m_IdentificationData.DeviceImageUrlPath
        End Get
    End Property

End Class
