Imports System.ComponentModel
Imports MIDETRA.DTM.GUI.Controls.StatusBar
Imports MIDETRA.DTM.GUI.Interface

Public Class CApplicationStatusStateTests

    <Fact>
    Public Sub UndefinedStateIsRefused()
        Dim lState As New CApplicationStatusState()
        lState.State = ApplicationStatusStates.Online
        ' Assigning the undefined value 7 through State throws and leaves the earlier Online state
        ' in place.
        Assert.Throws(Of InvalidEnumArgumentException)(Sub() lState.State = 7)
        Assert.Equal(ApplicationStatusStates.Online, lState.StateByEnum)

        ' a copy goes through the same check
        lState.StateByEnum = CType(7, ApplicationStatusStates)
        Assert.Throws(Of InvalidEnumArgumentException)(Function() lState.Clone())
    End Sub

End Class
