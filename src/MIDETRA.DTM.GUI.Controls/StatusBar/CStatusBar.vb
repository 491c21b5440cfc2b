Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace StatusBar

    ''' <summary>
    ''' Status bar of the GUI. Its panels (see GetStatusBarData) show the application status and
    ''' the communication, connection, data source, user level, instance data set, device
    ''' diagnosis and progress states the GUI control broadcasts.
    ''' </summary>
    Public Class CStatusBar
        Inherits CGUIColleague

        ''' <summary>
        ''' The standard panels in their order; a panel's Name is the member's name.
        ''' </summary>
        Private Enum StatusPanels
            ApplicationStatus
            CommunicationInProgress
            Connection
            DataSource
            UserLevel
            InstanceDataSet
            DeviceDiagnosis
            Progress
        End Enum

        Private Const ConfigKeyPanelBackColor As String = "PANEL_BACKCOLOR"

        Private m_StatusBar As New System.Windows.Forms.StatusBar()
        Private m_ApplicationStatus As New CApplicationStatusState()
        Private m_Communication As Boolean = False
        Private m_Connected As Boolean = False
        ''' <summary>
        ''' Text of each state received so far, by panel name, kept for panels filled later.
        ''' </summary>
        Private m_StateTexts As New Hashtable()

        Public Sub New()
            MyBase.New()
            m_StatusBar.ShowPanels = True
            m_StatusBar.SizingGrip = False
            m_StatusBar.Dock = DockStyle.Fill
            Me.Controls.Add(m_StatusBar)
            Me.SetApplicationStatus()
        End Sub

        Public ReadOnly Property Panels() As System.Windows.Forms.StatusBar.StatusBarPanelCollection
            Get
                Return m_StatusBar.Panels
            End Get
        End Property

        ''' <summary>
        ''' Fills the status bar data with the standard panels, once. The data server is for GUI
        ''' controls that fill other panels; the standard ones take their texts from the states.
        ''' </summary>
        Public Shared Sub GetStatusBarData(ByVal aDataServer As IGUIDataServer, ByVal aStatusBar As IGUIStatusBar)
            If aStatusBar.Panels.Count > 0 Then Return
            For Each lName As String In System.Enum.GetNames(GetType(StatusPanels))
                Dim lPanel As New StatusBarPanel()
                lPanel.Name = lName
                lPanel.AutoSize = StatusBarPanelAutoSize.Contents
                aStatusBar.Panels.Add(lPanel)
            Next
        End Sub

        Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
            Select Case aEventData.EventId
                Case CStatusBarEventData.eId.SetStatusBarData
                    Me.SetConfiguration(DirectCast(aEventData, CStatusBarEventData).ConfigurationEntries)
                Case CGUIControlEventData.eId.SetCommunication
                    m_Communication = DirectCast(aEventData, CGUIControlEventData).Communication
                    Me.SetApplicationStatus()
                Case CGUIControlEventData.eId.SetConnectionState
                    Dim lState As ConnectionStates = DirectCast(aEventData, CGUIControlEventData).ConnectionState
                    m_Connected = (lState = ConnectionStates.ConnectionEstablished)
                    m_StateTexts(StatusPanels.Connection.ToString()) = lState.ToString()
                    Me.SetApplicationStatus()
                Case CGUIControlEventData.eId.SetCommunicationInProgressState
                    m_StateTexts(StatusPanels.CommunicationInProgress.ToString()) = DirectCast(aEventData, CGUIControlEventData).CommunicationInProgressState.ToString()
                Case CGUIControlEventData.eId.SetDataSourceState
                    m_StateTexts(StatusPanels.DataSource.ToString()) = DirectCast(aEventData, CGUIControlEventData).DataSourceState.ToString()
                Case CGUIControlEventData.eId.SetUserLevel
                    m_StateTexts(StatusPanels.UserLevel.ToString()) = DirectCast(aEventData, CGUIControlEventData).UserLevel.ToString()
                Case CGUIControlEventData.eId.SetInstanceDataSetState
                    m_StateTexts(StatusPanels.InstanceDataSet.ToString()) = DirectCast(aEventData, CGUIControlEventData).InstanceDataSetState.ToString()
                Case CGUIControlEventData.eId.SetDeviceDiagnosisState
                    m_StateTexts(StatusPanels.DeviceDiagnosis.ToString()) = DirectCast(aEventData, CGUIControlEventData).DeviceDiagnosisState.ToString()
                Case CGUIControlEventData.eId.SetProcessProgress
                    ' A negative percentage ends the progress display.
                    Dim lPercent As Short = DirectCast(aEventData, CGUIControlEventData).ProcessProgress
                    m_StateTexts(StatusPanels.Progress.ToString()) = If(lPercent < 0, String.Empty, lPercent.ToString() & " %")
                Case Else
                    Return CGUIEventData.eResult.Completed
            End Select
            Me.ShowStates()
            Return CGUIEventData.eResult.Completed
        End Function

        ''' <summary>
        ''' Online while communication is set or the device is connected.
        ''' </summary>
        Private Sub SetApplicationStatus()
            If m_Communication OrElse m_Connected Then
                m_ApplicationStatus.StateByEnum = ApplicationStatusStates.Online
            Else
                m_ApplicationStatus.StateByEnum = ApplicationStatusStates.None
            End If
            m_StateTexts(StatusPanels.ApplicationStatus.ToString()) = m_ApplicationStatus.StateByEnum.ToString()
        End Sub

        Private Sub ShowStates()
            For Each lPanel As StatusBarPanel In m_StatusBar.Panels
                If m_StateTexts.ContainsKey(lPanel.Name) Then
                    lPanel.Text = CStr(m_StateTexts(lPanel.Name))
                End If
            Next
        End Sub

        Private Sub SetConfiguration(ByVal aConfEntries As Hashtable)
            If aConfEntries Is Nothing OrElse Not aConfEntries.ContainsKey(ConfigKeyPanelBackColor) Then Return
            Dim lColor As Color = CGUIHelpers.ColorFromConfiguration(aConfEntries(ConfigKeyPanelBackColor).ToString().Trim())
            If Not lColor.IsEmpty Then
                m_StatusBar.BackColor = lColor
            End If
        End Sub

        ''' <summary>
        ''' Draws the panels side by side, their top left corner at aLocation (for the export view).
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal aLocation As Point)
            Dim lX As Integer = aLocation.X
            For Each lPanel As StatusBarPanel In m_StatusBar.Panels
                Dim lBounds As New Rectangle(lX, aLocation.Y, lPanel.Width, Me.Height)
                ControlPaint.DrawBorder3D(g, lBounds, Border3DStyle.SunkenOuter)
                TextRenderer.DrawText(g, lPanel.Text, Me.Font, lBounds, Me.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
                lX += lPanel.Width
            Next
        End Sub

    End Class

End Namespace
