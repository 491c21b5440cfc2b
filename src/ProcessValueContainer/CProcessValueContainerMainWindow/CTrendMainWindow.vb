Namespace CProcessValueContainerMainWindow

    ''' <summary>
    ''' Main window of the trend recorder: shows the communication control made with itself and
    ''' owns the recording timer that the control sets.
    ''' </summary>
    Public Class CTrendMainWindow
        Inherits System.Windows.Forms.Form

        ' Created before the communication control, whose construction already sends its settings.
        Friend WithEvents RecordingTimer As New System.Windows.Forms.Timer()
        Friend CommunicationControl As CommunicationControl

        ''' <summary>
        ''' Largest number of communication retries; -1 means no limit.
        ''' </summary>
        Friend m_MaxCommunicationRetries As Integer

        Public Sub New()
            CommunicationControl = New CommunicationControl(Me)
            CommunicationControl.Dock = DockStyle.Fill
            Me.Text = CommunicationControl.ControlName
            Me.ClientSize = CommunicationControl.Size
            Me.Controls.Add(CommunicationControl)
        End Sub

        ''' <summary>
        ''' Sets the recording interval in milliseconds.
        ''' </summary>
        Public Sub SetRecordingTimerInterval(ByVal intervalInMilliseconds As Integer)
            RecordingTimer.Interval = intervalInMilliseconds
        End Sub

        Public Sub SetMaxCommunicationRetries(ByVal maxRetries As Integer)
            m_MaxCommunicationRetries = maxRetries
        End Sub

        <STAThread()>
        Public Shared Sub Main()
            Application.EnableVisualStyles()
            Application.Run(New CTrendMainWindow())
        End Sub

    End Class

End Namespace
