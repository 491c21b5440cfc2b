Option Explicit On
Option Strict On
Imports MIDETRA.DTM.Global.Tracing
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

''' <summary>
''' Event data of the GUI control's own events: the states it broadcasts to all areas, and the
''' trace messages, exceptions and external controls the areas report to it.
''' </summary>
Public Class CGUIControlEventData
    Inherits CGUIEventData

    ''' <summary>
    ''' Filled only by the data server constructor; every other event leaves it Nothing.
    ''' </summary>
    Private m_GUIDataServer As IGUIDataServer = Nothing
    ''' <summary>
    ''' No constructor sets it; senders fill it through the property setter after construction.
    ''' </summary>
    Private m_LanguageId As Integer
    Private m_UserLevel As Integer
    ''' <summary>
    ''' Set only by the Boolean constructor.
    ''' </summary>
    Private m_Communication As Boolean
    Private m_ConnectionState As ConnectionStates
    Private m_CommunicationInProgressState As CommunicationInProgressStates
    Private m_DataSourceState As DataSourceStates
    Private m_InstanceDataSetState As InstanceDataSetStates
    Private m_DeviceDiagnosisState As DeviceDiagnosisStates
    Private m_ProcessProgress As Short
    ''' <summary>
    ''' Like LanguageId, it is filled only through its setter.
    ''' </summary>
    Private m_CyclicUpdate As Boolean
    ''' <summary>
    ''' Together with m_IGUIDataControl this forms a request and its answer in one object: the area
    ''' sets the external control and sends the event, the receiver writes the control it made, and
    ''' the area reads it from the same instance after ChangedGUI returns.
    ''' </summary>
    Private m_IExternalControl As IGUIExternalControl = Nothing
    Private m_IGUIDataControl As IGUIDataControl = Nothing
    ''' <summary>
    ''' Starts empty rather than Nothing, so events other than TraceMessage still give a usable
    ''' string.
    ''' </summary>
    Private m_Message As String = String.Empty
    Private m_Method As System.Reflection.MethodBase = Nothing
    ''' <summary>
    ''' Set only by the trace message constructor.
    ''' </summary>
    Private m_Severity As ITracer.RTSeverity
    Private m_Exception As Exception = Nothing

#Region "Constructors"
    ''' <summary>
    ''' Carries only the event id; all payload fields keep their defaults unless a setter fills
    ''' them.
    ''' </summary>
    Public Sub New(ByVal aEventId As Integer)
        MyBase.New(aEventId)
    End Sub

    ''' <summary>
    ''' The overloads below differ only in the type of the second argument, so that type alone
    ''' decides which field is filled.
    ''' </summary>
    Public Sub New(ByVal aEventId As Integer, ByVal aGUIDataServer As IGUIDataServer)
        MyBase.New(aEventId)
        m_GUIDataServer = aGUIDataServer
    End Sub

    ''' <summary>
    ''' Under Option Strict an Integer never narrows to Short, so New(id, 50) lands here and sets
    ''' the user level, while New(id, 50S) picks the progress overload.
    ''' </summary>
    Public Sub New(ByVal aEventId As Integer, ByVal aUserLevel As Integer)
        MyBase.New(aEventId)
        m_UserLevel = aUserLevel
    End Sub

    Public Sub New(ByVal aEventId As Integer, ByVal aFDTUserRole As UserRoleStates)
        MyBase.New(aEventId)
    End Sub

    ''' <summary>
    ''' A Boolean argument picks this overload and sets Communication only.
    ''' </summary>
    Public Sub New(ByVal aEventId As Integer, ByVal aCommunication As Boolean)
        MyBase.New(aEventId)
        m_Communication = aCommunication
    End Sub

    ''' <summary>
    ''' Each state enum has its own overload, so passing the enum value sets just that state's
    ''' field.
    ''' </summary>
    Public Sub New(ByVal aEventId As Integer, ByVal aConnectionState As ConnectionStates)
        MyBase.New(aEventId)
        m_ConnectionState = aConnectionState
    End Sub

    Public Sub New(ByVal aEventId As Integer, ByVal aCommunicationInProgressState As CommunicationInProgressStates)
        MyBase.New(aEventId)
        m_CommunicationInProgressState = aCommunicationInProgressState
    End Sub

    Public Sub New(ByVal aEventId As Integer, ByVal aDataSourceState As DataSourceStates)
        MyBase.New(aEventId)
        m_DataSourceState = aDataSourceState
    End Sub

    Public Sub New(ByVal aEventId As Integer, ByVal aInstanceDataSetState As InstanceDataSetStates)
        MyBase.New(aEventId)
        m_InstanceDataSetState = aInstanceDataSetState
    End Sub

    Public Sub New(ByVal aEventId As Integer, ByVal aDeviceDiagnosisState As DeviceDiagnosisStates)
        MyBase.New(aEventId)
        m_DeviceDiagnosisState = aDeviceDiagnosisState
    End Sub

    ''' <summary>
    ''' Progress in percent; -1 ends the progress display.
    ''' </summary>
    Public Sub New(ByVal aEventId As Integer, ByVal aPercent As Short)
        MyBase.New(aEventId)
        ' Stored as given, without a range check.
        m_ProcessProgress = aPercent
    End Sub

    ''' <summary>
    ''' A message for the GUI control's trace (eId.TraceMessage).
    ''' </summary>
    Public Sub New(ByVal aMessage As String, ByVal aMethod As System.Reflection.MethodBase, ByVal aSeverity As ITracer.RTSeverity)
        ' The event id is fixed, so a caller cannot give one.
        MyBase.New(eId.TraceMessage)
        m_Message = aMessage
        m_Method = aMethod
        m_Severity = aSeverity
    End Sub

    ''' <summary>
    ''' An exception for the GUI control's trace (eId.Exception).
    ''' </summary>
    Public Sub New(ByVal aException As Exception, ByVal aMethod As System.Reflection.MethodBase)
        ' Fixed to eId.Exception; Message stays empty and Severity is not set.
        MyBase.New(eId.Exception)
        m_Exception = aException
        m_Method = aMethod
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property GUIDataServer() As IGUIDataServer
        Get
            Return m_GUIDataServer
        End Get
    End Property

    ''' <summary>
    ''' Writable so that a sender can fill the language after building the event.
    ''' </summary>
    Public Property LanguageId() As Integer
        Get
            Return m_LanguageId
        End Get
        Set(ByVal Value As Integer)
            m_LanguageId = Value
        End Set
    End Property

    ''' <summary>
    ''' Writable as well as settable through the Integer constructor.
    ''' </summary>
    Public Property UserLevel() As Integer
        Get
            Return m_UserLevel
        End Get
        Set(ByVal Value As Integer)
            m_UserLevel = Value
        End Set
    End Property

    ''' <summary>
    ''' The read-only properties below are fixed when the event is constructed.
    ''' </summary>
    Public ReadOnly Property Communication() As Boolean
        Get
            Return m_Communication
        End Get
    End Property

    Public ReadOnly Property ConnectionState() As ConnectionStates
        Get
            Return m_ConnectionState
        End Get
    End Property

    Public ReadOnly Property CommunicationInProgressState() As CommunicationInProgressStates
        Get
            Return m_CommunicationInProgressState
        End Get
    End Property

    Public ReadOnly Property DataSourceState() As DataSourceStates
        Get
            Return m_DataSourceState
        End Get
    End Property

    Public ReadOnly Property InstanceDataSetState() As InstanceDataSetStates
        Get
            Return m_InstanceDataSetState
        End Get
    End Property

    Public ReadOnly Property DeviceDiagnosisState() As DeviceDiagnosisStates
        Get
            Return m_DeviceDiagnosisState
        End Get
    End Property

    Public ReadOnly Property ProcessProgress() As Short
        Get
            Return m_ProcessProgress
        End Get
    End Property

    Public Property CyclicUpdate() As Boolean
        Get
            Return m_CyclicUpdate
        End Get
        Set(ByVal Value As Boolean)
            m_CyclicUpdate = Value
        End Set
    End Property

    ''' <summary>
    ''' With eId.UpdateExternalControl: the external control of the node (set by the area) ...
    ''' </summary>
    Public Property IExternalControl() As IGUIExternalControl
        Get
            ' Nothing unless the sender set it for eId.UpdateExternalControl.
            Return m_IExternalControl
        End Get
        Set(ByVal Value As IGUIExternalControl)
            m_IExternalControl = Value
        End Set
    End Property

    ''' <summary>
    ''' ... and the control the GUI control made for it (Nothing when none).
    ''' </summary>
    Public Property IGUIDataControl() As IGUIDataControl
        Get
            Return m_IGUIDataControl
        End Get
        Set(ByVal Value As IGUIDataControl)
            ' The receiver of UpdateExternalControl writes its answer here.
            m_IGUIDataControl = Value
        End Set
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get
    End Property

    Public ReadOnly Property Method() As System.Reflection.MethodBase
        Get
            Return m_Method
        End Get
    End Property

    Public ReadOnly Property Severity() As ITracer.RTSeverity
        Get
            Return m_Severity
        End Get
    End Property

    Public ReadOnly Property Exception() As Exception
        Get
            Return m_Exception
        End Get
    End Property
#End Region

End Class
