Imports MIDETRA.DTM.GUI.Controls
Imports MIDETRA.DTM.GUI.Pattern.Mediator
Imports MIDETRA.DTM.PrivateFunctions

''' <summary>
''' The services colleague a host registers with the GUI control.
''' </summary>
Public Class ServicesUpdateGUIColleagueTests

    ''' <summary>
    ''' The host's service manager: records why the services were updated.
    ''' </summary>
    Private Class CRecordingServiceManager
        Implements IServiceManager
        Public ReadOnly Calls As New List(Of CallContextAction)
        Public Sub UpdateServices(ByVal aAction As CallContextAction) Implements IServiceManager.UpdateServices
            Calls.Add(aAction)
        End Sub
    End Class

    <Fact>
    Public Sub ModeConfigurationAndUserEventsUpdateTheServices()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            Dim lManager As New CRecordingServiceManager()
            lHost.Gui.Register(New ServicesUpdateGUIColleague(lManager))

            ' the GUI's own events leave the services alone
            lHost.Gui.SetGUISelectNode("Setup")
            lHost.Gui.SetGUICommunication(False)
            Assert.Empty(lManager.Calls)

            For Each lCode As eEventCodes In {eEventCodes.ModeChanged, eEventCodes.NewConfiguration, eEventCodes.UserLoggedIn, eEventCodes.UserLoggedOut}
                Assert.Equal(CGUIEventData.eResult.CanExecuted, lHost.Gui.DataExchange(New CGUIEventData(lCode), Nothing))
            Next
            Assert.Equal("Accepted Accepted UserLoggedIn UserLoggedOut", String.Join(" ", lManager.Calls))

            ' without a service manager the colleague fails every event
            lHost.Gui.Register(New ServicesUpdateGUIColleague(Nothing))
            Assert.Equal(CGUIEventData.eResult.Failed, lHost.Gui.DataExchange(New CGUIEventData(eEventCodes.ModeChanged), Nothing))
        End Using
    End Sub

End Class
