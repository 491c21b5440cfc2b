Public Class CommunicationControl
    Inherits System.Windows.Forms.UserControl

    Private m_MainWindow As CProcessValueContainerMainWindow.CTrendMainWindow


    Public Sub New(ByVal myMainWindow As CProcessValueContainerMainWindow.CTrendMainWindow)
        ' Set before InitializeComponent so that any event raised while the controls are built
        ' finds the main window already set.
        m_MainWindow = myMainWindow

        InitializeComponent()
    End Sub


    Public ReadOnly Property ControlName As String
        Get
            Return "Communication Control"
        End Get
    End Property

    ''' <summary>
    ''' Raises ValueChanged and so pushes the interval to the main window. Values outside 0 to 1440
    ''' throw.
    ''' </summary>
    Public Sub setNumericUpDownIntervalTimeMinutes(ByVal value As Integer)
        Me.NumericUpDownIntervalTimeInMinutes.Value = value
    End Sub

    ''' <summary>
    ''' Values outside 0 to 59 throw.
    ''' </summary>
    Public Sub setNumericUpDownIntervalTimeSeconds(ByVal value As Integer)
        Me.NumericUpDownIntervalTimeInSeconds.Value = value
    End Sub

    Public Sub setCheckBoxFastDataAquire(ByVal value As Boolean)
        Me.CheckBoxFastDataAquire.Checked = value
    End Sub

    Private Sub NumericUpDownIntervalTimeInMinutes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownIntervalTimeInMinutes.ValueChanged
        'If minutes and seconds are both zero, the system would be in a loop, updating every milisecond
        'We prevent that by setting seconds to 59 in that case
        If Me.NumericUpDownIntervalTimeInMinutes.Value = 0 AndAlso Me.NumericUpDownIntervalTimeInSeconds.Value = 0 Then
            ' Setting seconds here raises the seconds handler, which sends the interval as well.
            ' Seconds is then 59, so that handler does not change minutes.
            Me.NumericUpDownIntervalTimeInSeconds.Value = 59
        End If

        ' While fast mode is on, the spinners do not change the 1 ms interval.
        If CheckBoxFastDataAquire.Checked Then
            m_MainWindow.SetRecordingTimerInterval(1)
        Else
            ' Converts the interval to milliseconds, so 2 minutes 30 seconds gives 2*60000 +
            ' 30*1000 = 150000. The largest value, 1440 minutes 59 seconds, gives 86459000.
            m_MainWindow.SetRecordingTimerInterval(Me.NumericUpDownIntervalTimeInMinutes.Value * 60000 + Me.NumericUpDownIntervalTimeInSeconds.Value * 1000)
        End If
    End Sub

    Private Sub NumericUpDownIntervalTimeInSeconds_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownIntervalTimeInSeconds.ValueChanged
        'If minutes and seconds are both zero, the system would be in a loop, updating every milisecond
        'We prevent that by setting minutes to 1 in that case
        If Me.NumericUpDownIntervalTimeInSeconds.Value = 0 AndAlso Me.NumericUpDownIntervalTimeInMinutes.Value = 0 Then
            ' Setting minutes here raises the minutes handler, which finds minutes at 1 and only
            ' resends the interval.
            Me.NumericUpDownIntervalTimeInMinutes.Value = 1
        End If

        If CheckBoxFastDataAquire.Checked Then
            m_MainWindow.SetRecordingTimerInterval(1)
        Else
            m_MainWindow.SetRecordingTimerInterval(Me.NumericUpDownIntervalTimeInMinutes.Value * 60000 + Me.NumericUpDownIntervalTimeInSeconds.Value * 1000)
        End If
    End Sub

    Private Sub CheckBoxFastDataAquire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFastDataAquire.CheckedChanged
        If CheckBoxFastDataAquire.Checked Then
            'Fast Data Aquire selected, set interval to one millisecond
            m_MainWindow.SetRecordingTimerInterval(1)
            Me.NumericUpDownIntervalTimeInMinutes.Enabled = False
            Me.NumericUpDownIntervalTimeInSeconds.Enabled = False
        Else
            'Fast Data Aquire is not selected, use the real values for the time step in milliseconds and re-enable the
            'interval control inputs
            m_MainWindow.SetRecordingTimerInterval(Me.NumericUpDownIntervalTimeInMinutes.Value * 60000 + Me.NumericUpDownIntervalTimeInSeconds.Value * 1000)
            Me.NumericUpDownIntervalTimeInMinutes.Enabled = True
            Me.NumericUpDownIntervalTimeInSeconds.Enabled = True
        End If
    End Sub


    Private Sub NumericUpDownCommunicationRetries_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownCommunicationRetries.ValueChanged
        ' The checkbox wins over the spinner, so a spinner change cannot end unlimited retries.
        If Me.CheckBoxInfiniteRetries.Checked Then
            'There will be no maximum value specified
            m_MainWindow.SetMaxCommunicationRetries(-1)
        Else
            'Maximum value will be limited by the NumericUpDownCommunicationRetries.Value
            m_MainWindow.SetMaxCommunicationRetries(Me.NumericUpDownCommunicationRetries.Value)
        End If
    End Sub

    Private Sub CheckBoxInfiniteRetries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxInfiniteRetries.CheckedChanged
        If Me.CheckBoxInfiniteRetries.Checked Then
            'There will be no maximum value specified
            m_MainWindow.SetMaxCommunicationRetries(-1)
        Else
            'Maximum value will be limited by the NumericUpDownCommunicationRetries.Value
            m_MainWindow.SetMaxCommunicationRetries(Me.NumericUpDownCommunicationRetries.Value)
        End If
    End Sub

End Class
