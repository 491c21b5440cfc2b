Imports System.Runtime.InteropServices
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.Remoting

''' <summary>
''' The server side of the GUI data: made by the DTM runtime with the device data model's
''' mirror, the configuration tables (a Hashtable per table name, e.g. "eMain", "eIdent") and
''' the language texts (a Hashtable of texts by key per language id). It creates the data
''' objects of the GUI areas and reaches the GUIs registered as observers. What only the
''' runtime knows (sub servers, function calls, the data source, the device state, saving) the
''' runtime's own data server answers.
''' </summary>
<ComVisible(False)> _
Public MustInherit Class CGUIDataServer
    Inherits CRemoteStub
    Implements IGUIDataServer

#Region "Constants"
    ' Tables that are not GUI area tables: the DTM's main settings and the help menu.
    Public Const MainTableName As String = "Main"
    Public Const HelpMenuTableName As String = "HelpMenu"

    ' Keys of the eIdent table
    Public Const IdentLine1Key As String = "LINE1_TEXT"
    Public Const IdentLine2Key As String = "LINE2_TEXT"
    Public Const IdentLine3Key As String = "LINE3_TEXT"
    Public Const IdentCompanyImageKey As String = "COMPANY_IMAGE"
    Public Const IdentDeviceImageKey As String = "DEVICE_IMAGE"
    Public Const IdentCompanyImageUrlKey As String = "COMPANY_IMAGE_URL"
    Public Const IdentDeviceImageUrlKey As String = "DEVICE_IMAGE_URL"

    ' Keys of the eAppl table: the flag, and the value images as VALUE_IMAGE_<value> = <path>
    Public Const ApplShowInvisibleParameterKey As String = "SHOW_INVISIBLE_PARAMETER"
    Public Const ApplValueImageKeyPrefix As String = "VALUE_IMAGE_"

    ''' <summary>
    ''' Invoke id of the read that LoadAllFromDevice starts.
    ''' </summary>
    Public Const LoadAllFromDeviceInvokeId As String = "LoadAllFromDevice"
#End Region

#Region "Class Variables"
    Private m_Mirror As IGUIMirror = Nothing
    Private m_Tables As Hashtable = Nothing
    Private m_Dictionaries As Hashtable = Nothing
    Private m_OfflineParametersWarningData As CGUIOfflineParametersWarningData = Nothing
    ''' <summary>
    ''' The registered observers, each as DictionaryEntry(context, observer).
    ''' </summary>
    Private m_Observers As New ArrayList()
#End Region

#Region "Constructor"
    Protected Sub New(ByVal aMirror As IGUIMirror, ByVal aTables As Hashtable, ByVal aDictionaries As Hashtable)
        MyBase.New()
        m_Mirror = aMirror
        m_Tables = aTables
        m_Dictionaries = aDictionaries
    End Sub
#End Region

#Region "IGUIDataServer - answered by the runtime"
    Public MustOverride Function StartSubServer(ByVal astrFunction As String) As IGUIDataServer Implements IGUIDataServer.StartSubServer
    Public MustOverride Function OpenActiveXControlRequest(ByVal aFunctionId As String, ByVal aNodeId As String) As Boolean Implements IGUIDataServer.OpenActiveXControlRequest
    Public MustOverride Function CloseActiveXControlRequest(ByVal astrInvokeId As String) As Boolean Implements IGUIDataServer.CloseActiveXControlRequest
    Public MustOverride Function OnTerminateGUI(ByVal abIsDeviceDataSource As Boolean, ByVal astrInvokeId As String) As Boolean Implements IGUIDataServer.OnTerminateGUI
    Public MustOverride Function DoSaveRequest() As Boolean Implements IGUIDataServer.DoSaveRequest
    Public MustOverride Function IsDeviceDataSource() As Boolean Implements IGUIDataServer.IsDeviceDataSource
    Public MustOverride Function GetFunctionCall(ByVal astrFunctionCall As String) As IGUIFunctionCall Implements IGUIDataServer.GetFunctionCall
    Public MustOverride ReadOnly Property Communicator() As IGUICommunicator Implements IGUIDataServer.Communicator
    Public MustOverride ReadOnly Property DataState() As IGUIDataState Implements IGUIDataServer.DataState
    Public MustOverride ReadOnly Property DeviceState() As Integer Implements IGUIDataServer.DeviceState
#End Region

#Region "IGUIDataServer"
    ''' <summary>
    ''' This object is the server itself; only a proxy is remote.
    ''' </summary>
    Public ReadOnly Property IsRemote() As Boolean Implements IGUIDataServer.IsRemote
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Mirror() As IGUIMirror Implements IGUIDataServer.Mirror
        Get
            Return m_Mirror
        End Get
    End Property

    Public ReadOnly Property RegisteredGuiCount() As Integer Implements IGUIDataServer.RegisteredGuiCount
        Get
            SyncLock m_Observers
                Return m_Observers.Count
            End SyncLock
        End Get
    End Property

    Public Function RegisterGuiObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean Implements IGUIDataServer.RegisterGuiObserver
        SyncLock m_Observers
            If IndexOfObserver(anContext, aGuiObserver) >= 0 Then
                Return False
            End If
            m_Observers.Add(New DictionaryEntry(anContext, aGuiObserver))
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' A remote GUI registers and deregisters through a new wrapper each time, so an observer
    ''' is found by its context and its InvokeId.
    ''' </summary>
    Public Function DeregisterGuiObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Boolean Implements IGUIDataServer.DeregisterGuiObserver
        SyncLock m_Observers
            Dim lIndex As Integer = IndexOfObserver(anContext, aGuiObserver)
            If lIndex < 0 Then
                Return False
            End If
            m_Observers.RemoveAt(lIndex)
        End SyncLock
        Return True
    End Function

    Private Function IndexOfObserver(ByVal anContext As IGUIObserver.eControlingContext, ByVal aGuiObserver As IGUIObserver) As Integer
        For lIndex As Integer = 0 To m_Observers.Count - 1
            Dim lEntry As DictionaryEntry = CType(m_Observers(lIndex), DictionaryEntry)
            Dim lObserver As IGUIObserver = CType(lEntry.Value, IGUIObserver)
            If CType(lEntry.Key, IGUIObserver.eControlingContext) = anContext AndAlso _
               (lObserver Is aGuiObserver OrElse lObserver.InvokeId = aGuiObserver.InvokeId) Then
                Return lIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' One text per key, in the order of the keys; a key the dictionary lacks gives an empty
    ''' text. The server holds one dictionary per language, whatever its name.
    ''' </summary>
    Public Function GetDictionaryTexts(ByVal astrDictionary As String, ByVal astrKeys() As String) As String() Implements IGUIDataServer.GetDictionaryTexts
        Dim lTexts(astrKeys.Length - 1) As String
        For lIndex As Integer = 0 To astrKeys.Length - 1
            lTexts(lIndex) = GetLanguageText(astrKeys(lIndex))
        Next
        Return lTexts
    End Function

    ''' <summary>
    ''' The text in the mirror's current language.
    ''' </summary>
    Public Function GetLanguageText(ByVal astrKey As String) As String Implements IGUIDataServer.GetLanguageText
        Dim lDictionary As Hashtable = Nothing
        If m_Dictionaries IsNot Nothing Then lDictionary = CType(m_Dictionaries(m_Mirror.CurrentLanguageId), Hashtable)
        If lDictionary Is Nothing OrElse Not lDictionary.ContainsKey(astrKey) Then
            Return String.Empty
        End If
        Return CStr(lDictionary(astrKey))
    End Function

    ''' <summary>
    ''' The entries of the table; an empty table when there is none, which is logged unless
    ''' isSilentError is set (the table is optional for that caller).
    ''' </summary>
    Public Function GetTableEntries(ByVal astrTableName As String, Optional ByVal isSilentError As Boolean = False) As Hashtable Implements IGUIDataServer.GetTableEntries
        If m_Tables IsNot Nothing AndAlso m_Tables.ContainsKey(astrTableName) Then
            Return CType(m_Tables(astrTableName), Hashtable)
        End If
        If Not isSilentError Then
            m_Mirror.Environment.LogErrorMessage(String.Format("Configuration table '{0}' not found.", astrTableName))
        End If
        Return New Hashtable()
    End Function

    Public Function GetMainTableEntries() As Hashtable Implements IGUIDataServer.GetMainTableEntries
        Return GetTableEntries(MainTableName)
    End Function

    Public Function GetHelpMenuEntries() As Hashtable Implements IGUIDataServer.GetHelpMenuEntries
        Return GetTableEntries(HelpMenuTableName)
    End Function

    ''' <summary>
    ''' Reads the whole data set (the root group with all its children) from the device.
    ''' </summary>
    Public Function LoadAllFromDevice() As Boolean Implements IGUIDataServer.LoadAllFromDevice
        Dim lDataSetRoot As IGUINavigationNode = m_Mirror.GetRootGroupOfFunction(Nothing)
        If lDataSetRoot Is Nothing Then
            Return False
        End If
        Return m_Mirror.ReadGroupParameter(LoadAllFromDeviceInvokeId, lDataSetRoot.Key, String.Empty, True)
    End Function

    ''' <summary>
    ''' Tells every registered GUI to evaluate its offline parameters warning again.
    ''' </summary>
    Public Sub UpdateOfflineWarningArea() Implements IGUIDataServer.UpdateOfflineWarningArea
        Dim lEntries() As Object
        SyncLock m_Observers
            lEntries = m_Observers.ToArray()
        End SyncLock
        For Each lEntry As DictionaryEntry In lEntries
            CType(lEntry.Value, IGUIObserver).GUIEvent(IGUIObserver.GuiManEventType.UpdateOfflineWarningState)
        Next
    End Sub

    Public ReadOnly Property ApplicationData() As IGUIApplicationArea Implements IGUIDataServer.ApplicationData
        Get
            Dim lTable As Hashtable = GetTableEntries(TableName(TableNames.eAppl))
            Dim lValueImageList As New Hashtable()
            For Each lKey As String In lTable.Keys
                If lKey.StartsWith(ApplValueImageKeyPrefix) Then
                    lValueImageList(lKey.Substring(ApplValueImageKeyPrefix.Length)) = CStr(lTable(lKey)).Trim()
                End If
            Next
            Dim lbShowInvisibleParameter As Boolean = False
            If lTable.ContainsKey(ApplShowInvisibleParameterKey) Then
                Boolean.TryParse(CStr(lTable(ApplShowInvisibleParameterKey)).Trim(), lbShowInvisibleParameter)
            End If
            Return New CGUIApplicationData(lValueImageList, lbShowInvisibleParameter)
        End Get
    End Property

    Public ReadOnly Property IdentificationData() As IGUIIdentificationData Implements IGUIDataServer.IdentificationData
        Get
            Dim lTable As Hashtable = GetTableEntries(TableName(TableNames.eIdent))
            Return New CGUIIdentificationData(CStr(lTable(IdentLine1Key)), CStr(lTable(IdentLine2Key)), CStr(lTable(IdentLine3Key)), _
                                              CStr(lTable(IdentCompanyImageKey)), CStr(lTable(IdentDeviceImageKey)), _
                                              CStr(lTable(IdentCompanyImageUrlKey)), CStr(lTable(IdentDeviceImageUrlKey)))
        End Get
    End Property

    ''' <summary>
    ''' Made once and kept for the server's life; the area is shown when the runtime has an
    ''' eOfflineParameters table.
    ''' </summary>
    Public ReadOnly Property OfflineParameters_Data() As IGUIOfflineParametersWarningData Implements IGUIDataServer.OfflineParameters_Data
        Get
            If m_OfflineParametersWarningData Is Nothing Then
                Dim lName As String = TableName(TableNames.eOfflineParameters)
                Dim lbShow As Boolean = (m_Tables IsNot Nothing AndAlso m_Tables.ContainsKey(lName))
                m_OfflineParametersWarningData = New CGUIOfflineParametersWarningData(lbShow, Me)
            End If
            Return m_OfflineParametersWarningData
        End Get
    End Property
#End Region

    Private Shared Function TableName(ByVal aTable As TableNames) As String
        Return System.Enum.GetName(GetType(TableNames), aTable)
    End Function

End Class
