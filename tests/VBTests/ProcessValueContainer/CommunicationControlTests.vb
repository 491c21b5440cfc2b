Imports ProcessValueContainer.CProcessValueContainerMainWindow

Public Class CommunicationControlTests

    <Fact>
    Public Sub SettingsReachTheMainWindow()
        Using window As New CTrendMainWindow()
            Dim control As ProcessValueContainer.CommunicationControl = window.CommunicationControl
            control.setNumericUpDownIntervalTimeMinutes(2)
            control.setNumericUpDownIntervalTimeSeconds(30)
            ' Two minutes and thirty seconds are 150 seconds, so the recording timer runs at
            ' 150000 ms.
            Assert.Equal(150000, window.RecordingTimer.Interval)

            control.setCheckBoxFastDataAquire(True)
            ' Fast acquisition drops the interval to 1 ms, and clearing it brings back the
            ' interval set from minutes and seconds.
            Assert.Equal(1, window.RecordingTimer.Interval)
            control.setCheckBoxFastDataAquire(False)
            Assert.Equal(150000, window.RecordingTimer.Interval)

            ' The window starts with five retries; infinite retries are stored as -1.
            Assert.Equal(5, window.m_MaxCommunicationRetries)
            control.CheckBoxInfiniteRetries.Checked = True
            Assert.Equal(-1, window.m_MaxCommunicationRetries)
        End Using
    End Sub

    <Fact>
    Public Sub MinutesAndSecondsCannotBothBeZero()
        Using window As New CTrendMainWindow()
            Dim control As ProcessValueContainer.CommunicationControl = window.CommunicationControl
            ' Minutes back to 0 while seconds are 0: seconds become 59.
            control.setNumericUpDownIntervalTimeMinutes(1)
            control.setNumericUpDownIntervalTimeMinutes(0)
            ' The interval follows the adjusted value: 0 minutes and 59 seconds give 59000 ms.
            Assert.Equal(59000, window.RecordingTimer.Interval)
            ' Seconds back to 0 while minutes are 0: minutes become 1.
            control.setNumericUpDownIntervalTimeSeconds(0)
            ' 1 minute and 0 seconds give 60000 ms.
            Assert.Equal(60000, window.RecordingTimer.Interval)
        End Using
    End Sub

End Class
