Imports System.IO
Imports MIDETRA.DTM.GUI.Controls.ToolBar
Imports MIDETRA.DTM.GUI.Interface

''' <summary>
''' CGUIControl over the runtime stand-in as the example joins it: disabling and locking,
''' communication ended, language change, the offline warning area and its read link, the status bar's states,
''' closing and export view.
''' </summary>
Public Class CGUIControlStateTests

    <Fact>
    Public Sub OnlyTheLastGuiEnableEnablesAndOneUnlockLiftsALock()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")
            Dim lArea As Control = lHost.Gui.ApplicationArea

            Assert.True(lHost.Gui.GuiDisable())
            Assert.True(lHost.Gui.GuiDisable())
            Assert.False(lHost.Gui.GuiEnable())
            Assert.False(lArea.Enabled)
            Assert.True(lHost.Gui.GuiEnable())
            Assert.True(lArea.Enabled)
            ' an enable too many is not counted: the next disable disables again
            Assert.True(lHost.Gui.GuiEnable())
            lHost.Gui.GuiDisable()
            Assert.False(lArea.Enabled)
            lHost.Gui.GuiEnable()

            Assert.True(lHost.Gui.GuiLock())
            Assert.True(lHost.Gui.GuiLock())
            Assert.False(lArea.Enabled)
            TestRuntime.Parameter(lHost.Runtime, "Setup", "Damping").Value = "9"
            Assert.True(lHost.Gui.GuiUnLock())
            Assert.True(lArea.Enabled)
            Assert.Equal("9", lHost.ValueBox("Damping").Text)
        End Using
    End Sub

    <Fact>
    Public Sub CommunicationEndedClosesThePendingRead()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Click(ToolBarButtons.ReadParameter)
            Assert.False(lHost.Gui.ApplicationArea.Enabled)

            Assert.True(lHost.Gui.SetGUICommunication(False))
            Assert.False(lHost.Button(ToolBarButtons.ReadParameter).Pushed)
            Assert.True(lHost.Gui.ApplicationArea.Enabled)
            ' the runtime's own answer, arriving later, leaves the GUI enabled
            Assert.True(GuiTestHost.WaitFor(Function() lHost.Gui.DoneReads = 1))
            Assert.True(lHost.Gui.ApplicationArea.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LanguageChosenInTheToolbarRenewsTheTexts()
        Using lHost As New GuiTestHost()
            lHost.Runtime.Tables("eActionArea") = New Hashtable From {{"Close", "GuiAcBtnCloseTxt"}}
            Assert.True(lHost.Open())
            Dim lActionButton As Button = GuiTestHost.Find(Of Button)(lHost.Gui.ActionArea).Single()
            Dim lCloseButton As Control = lHost.Gui.OfflineParametersWarningArea.Controls.Find("CloseAreaButton", True).Single()
            Assert.Equal("Close", lActionButton.Text)

            lHost.Runtime.Dictionaries(1031) = New Hashtable From {{"GuiAcBtnCloseTxt", "Schließen"}}
            lHost.ChooseMenuEntry(ToolBarButtons.ChangeLanguage, 1)
            Assert.True(GuiTestHost.WaitFor(Function() lActionButton.Text = "Schließen"))
            Assert.Equal(1031, lHost.Runtime.Mirror.CurrentLanguageId)
            Assert.Equal("Schließen", lCloseButton.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineWarningAreaShowsOfflineUntilClosed()
        Using lOnline As New GuiTestHost()
            Assert.True(lOnline.Open())
            Assert.False(lOnline.Gui.OfflineParametersWarningArea.Visible)
        End Using
        Using lHost As New GuiTestHost(abOnline:=False)
            Assert.True(lHost.Open())
            Dim lArea As Control = lHost.Gui.OfflineParametersWarningArea
            Assert.True(lArea.Visible)
            Assert.Equal("Connect to the device. Parameters not read.", lArea.Controls.Find("ParametersNotReadMessageLabel", True).Single().Text)
            Assert.False(lArea.Controls.Find("ReadParametersLinkLabel", True).Single().Visible)

            DirectCast(lArea.Controls.Find("CloseAreaButton", True).Single(), Button).PerformClick()
            Assert.False(lArea.Visible)
            lHost.Gui.NotifyUpdateOfflineWarningState()
            Assert.False(lArea.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineWarningAreaReadsTheConnectedDeviceByItsLink()
        Using lHost As New GuiTestHost(abOnline:=False)
            lHost.Runtime.SetCommunication(True)
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Identification")
            Dim lArea As Control = lHost.Gui.OfflineParametersWarningArea
            Dim lLink As LinkLabel = DirectCast(lArea.Controls.Find("ReadParametersLinkLabel", True).Single(), LinkLabel)
            Assert.True(lArea.Visible)
            Assert.True(lLink.Visible)

            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(lLink, New Object() {New LinkLabelLinkClickedEventArgs(lLink.Links(0))})
            Assert.Equal("TT-101", TestRuntime.Parameter(lHost.Runtime, "Identification", "Tag").Value)
            Assert.True(GuiTestHost.WaitFor(Function() Not lArea.Visible))
            ' every GUI shows the values read
            Assert.True(GuiTestHost.WaitFor(Function() lHost.ValueBox("Tag").Text = "TT-101"))
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarShowsTheStatesTheRuntimeSets()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            Assert.True(lHost.Gui.SetGUIInstanceDataSetState(InstanceDataSetStates.None))
            Assert.True(lHost.Gui.SetGUIDeviceDiagnosisState(DeviceDiagnosisStates.None))
            Assert.Equal("None", lHost.Gui.StatusBar.Panels("InstanceDataSet").Text)
            Assert.Equal("None", lHost.Gui.StatusBar.Panels("DeviceDiagnosis").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitWithAPendingReadCancelsItAndCloses()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Click(ToolBarButtons.ReadParameter)
            Assert.True(lHost.Button(ToolBarButtons.ReadParameter).Pushed)

            Assert.True(lHost.Gui.ExitGUIControl())
            Assert.True(lHost.Gui.ApplicationArea.IsDisposed)
            GuiTestHost.Pump(200)
            Assert.Equal(0, lHost.Gui.DoneReads)
        End Using
    End Sub

    <Fact>
    Public Sub ExportViewWritesAPngIntoTheUserDataPath()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            Dim lPath As String = lHost.Runtime.Environment.UserDataPath
            Dim lBefore As String() = Directory.GetFiles(lPath, "Device-*.png")
            Dim lSize As Size = lHost.Gui.Size
            ' the user confirms the message naming the file
            Dim lCloser As New Timer() With {.Interval = 50}
            AddHandler lCloser.Tick, Sub()
                                         For Each lForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                             If lForm IsNot lHost.Form Then lForm.Close()
                                         Next
                                     End Sub
            lCloser.Start()
            lHost.Click(ToolBarButtons.ExportView)
            lCloser.Dispose()

            Dim lFile As String = Directory.GetFiles(lPath, "Device-*.png").Except(lBefore).Single()
            Try
                Using lImage As Image = Image.FromFile(lFile)
                    Assert.Equal(Imaging.ImageFormat.Png.Guid, lImage.RawFormat.Guid)
                End Using
            Finally
                File.Delete(lFile)
            End Try
            Assert.Equal(DockStyle.Fill, lHost.Gui.Dock)
            Assert.Equal(lSize, lHost.Gui.Size)
        End Using
    End Sub

End Class
