Imports DtmRuntime
Imports MIDETRA.DTM.GUI.Controls
Imports MIDETRA.DTM.GUI.Controls.ToolBar
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Pattern.Mediator

''' <summary>
''' CGUIControl over the runtime stand-in as the example joins it: initialisation, selection,
''' communication with the device, cyclic refresh, edits and parameter actions.
''' </summary>
Public Class CGUIControlTests

    ''' <summary>
    ''' True if any visible label in the application area shows exactly this text, which is how the
    ''' trace lines for token requests are found.
    ''' </summary>
    Private Shared Function TraceShown(ByVal aHost As GuiTestHost, ByVal astrText As String) As Boolean
        Return GuiTestHost.Find(Of Label)(aHost.Gui.ApplicationArea).Any(Function(l) l.Visible AndAlso l.Text = astrText)
    End Function

    <Fact>
    Public Sub InitialisationShowsTheDeviceAsConfigured()
        Using lHost As New GuiTestHost()
            ' BACKCOLOR is given as comma-separated red, green and blue, and FRAME_WIDTH becomes
            ' the padding on every side, as the asserts below check.
            lHost.Runtime.Tables("eMain") = New Hashtable From {{"BACKCOLOR", "0,128,255"}, {"FRAME_WIDTH", "4"}}
            Assert.True(lHost.Open())

            Assert.Equal(Color.FromArgb(0, 128, 255), lHost.Gui.BackColor)
            Assert.Equal(4, lHost.Gui.DockPadding.All)
            Dim lInfo As IdentificationArea.CDeviceInformation = lHost.Gui.IdentificationArea.DeviceInformation
            Assert.Equal({"Transmitter", "Temperature", "HART"}, {lInfo.Line1.Text, lInfo.Line2.Text, lInfo.Line3.Text})
            ' One root node, Device, with the two groups under it, and the root is selected after
            ' Open.
            Assert.Equal(1, lHost.Tree.Nodes.Count)
            Dim lRoot As TreeNode = lHost.Tree.Nodes(0)
            Assert.Equal({"Device", "Identification", "Setup"}, {lRoot.Text, lRoot.Nodes(0).Text, lRoot.Nodes(1).Text})
            ' the Service group is seen from user level 2 on
            Assert.Empty(lHost.Tree.Nodes.Find("Service", True))
            Assert.Same(lRoot, lHost.Tree.SelectedNode)
        End Using
    End Sub

    <Fact>
    Public Sub ConfiguredFontKeepsTheStatusBarInsideTheControl()
        Using lHost As New GuiTestHost()
            lHost.Runtime.Tables("eMain") = New Hashtable From {{"FONT", "DejaVu Sans, 10pt"}}
            Assert.True(lHost.Open())
            Dim lStatusBar As Control = lHost.Gui.StatusBar
            ' Maps the status bar's client rectangle to screen and back into the control's
            ' coordinates; its bottom must lie between 1 and the client height, so the larger font
            ' does not push it out.
            Assert.InRange(lHost.Gui.RectangleToClient(lStatusBar.RectangleToScreen(lStatusBar.ClientRectangle)).Bottom, 1, lHost.Gui.ClientSize.Height)
        End Using
    End Sub

    <Fact>
    Public Sub SelectedNodeShowsItsParameters()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            ' Selecting by name returns True, and the box shows the stored value "TAG", not the
            ' device value.
            Assert.True(lHost.Gui.SetGUISelectNode("Identification"))
            Assert.Equal("Identification", lHost.Tree.SelectedNode.Name)
            Assert.Equal("TAG", lHost.ValueBox("Tag").Text)

            lHost.SelectInTree("Setup")
            Assert.Equal("1", lHost.ValueBox("Damping").Text)

            ' An unknown node returns False, keeps the current selection and logs an error naming
            ' the node.
            Assert.False(lHost.Gui.SetGUISelectNode("NoSuchNode"))
            Assert.Equal("Setup", lHost.Tree.SelectedNode.Name)
            Assert.Contains(lHost.Runtime.Environment.ErrorLog, Function(m) m.Contains("NoSuchNode"))
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarReadAndWriteWaitForTheDevice()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Identification")

            ' The read is asynchronous: the button stays pushed and the area disabled until the
            ' device answers, then both are released.
            lHost.Click(ToolBarButtons.ReadParameter)
            Assert.True(lHost.Button(ToolBarButtons.ReadParameter).Pushed)
            Assert.False(lHost.Gui.ApplicationArea.Enabled)
            Assert.True(GuiTestHost.WaitFor(Function() Not lHost.Button(ToolBarButtons.ReadParameter).Pushed))
            Assert.True(lHost.Gui.ApplicationArea.Enabled)
            Assert.Equal("TT-101", lHost.ValueBox("Tag").Text)

            ' Text typed into the box before the click is what Write sends to the device.
            lHost.ValueBox("Tag").Text = "TT-102"
            lHost.Click(ToolBarButtons.WriteParameter)
            Assert.True(lHost.Button(ToolBarButtons.WriteParameter).Pushed)
            Assert.True(GuiTestHost.WaitFor(Function() Not lHost.Button(ToolBarButtons.WriteParameter).Pushed))
            Assert.Equal("TT-102", lHost.Runtime.Device("Tag"))

            ' Entry 0 of the PrintParameter menu prints the selected group: its name, then a "name
            ' = value" line for each parameter shown in the expected printout.
            lHost.ChooseMenuEntry(ToolBarButtons.PrintParameter, 0)
            Assert.Equal({"Identification", "Tag = TT-102", "SerialNumber = 4711"}, lHost.Runtime.Mirror.Printout)
        End Using
    End Sub

    <Fact>
    Public Sub GuiCommunicationReportsItsTokenWithTheAnswer()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")
            ' The node comes from the data server's mirror, so the request names the group as the
            ' runtime sees it.
            Dim lNode As Remoting.IGUINavigationNode = lHost.DataServer.Mirror.GetGroup("Setup")

            lHost.Runtime.Device("Damping") = "5"
            ' UpdateGUI only starts the request and returns CanExecuted; the token T7 and the
            ' outcome appear later as the trace label "T7: OK".
            Assert.Equal(CGUIEventData.eResult.CanExecuted, lHost.Gui.UpdateGUI(New CGUICommEventData(GuiCommunicationRequest.ReadNodeOnly, lNode, "T7")))
            Assert.True(lHost.Button(ToolBarButtons.ReadParameter).Pushed)
            Assert.True(GuiTestHost.WaitFor(Function() TraceShown(lHost, "T7: OK")))
            Assert.False(lHost.Button(ToolBarButtons.ReadParameter).Pushed)
            Assert.Equal("5", lHost.ValueBox("Damping").Text)

            ' Disconnecting makes the write fail; the trace shows "T8: Failed" and both button and
            ' area are released anyway.
            lHost.Runtime.Device.Connected = False
            Assert.Equal(CGUIEventData.eResult.CanExecuted, lHost.Gui.UpdateGUI(New CGUICommEventData(GuiCommunicationRequest.WriteNodeOnly, lNode, "T8")))
            Assert.True(lHost.Button(ToolBarButtons.WriteParameter).Pushed)
            Assert.True(GuiTestHost.WaitFor(Function() TraceShown(lHost, "T8: Failed")))
            Assert.False(lHost.Button(ToolBarButtons.WriteParameter).Pushed)
            Assert.True(lHost.Gui.ApplicationArea.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LoadOnceCycleUploadsThenCycles()
        Using lHost As New GuiTestHost()
            ' ONLINE_AUTO_ACTION in table "Main" set to LoadOnceCycle makes Open read once and
            ' then switch to cyclic refresh when the read ends.
            lHost.Runtime.Tables("Main") = New Hashtable From {{"ONLINE_AUTO_ACTION", "LoadOnceCycle"}}
            ' A 50 ms refresh interval keeps the cyclic tests short.
            lHost.Runtime.Tables("eToolbar") = New Hashtable From {{"CYCLIC_REFRESH_INTERVAL", "50"}}
            Assert.True(lHost.Open())

            ' Just after Open the one-time read is pending and cyclic refresh is not yet on.
            Assert.True(lHost.Button(ToolBarButtons.ReadParameter).Pushed)
            Assert.False(lHost.Button(ToolBarButtons.CyclicRefresh).Pushed)
            Assert.True(GuiTestHost.WaitFor(Function() lHost.Button(ToolBarButtons.CyclicRefresh).Pushed))
            Assert.False(lHost.Button(ToolBarButtons.ReadParameter).Pushed)
            Assert.Equal("TT-101", TestRuntime.Parameter(lHost.Runtime, "Identification", "Tag").Value)
        End Using
    End Sub

    <Fact>
    Public Sub CyclicRefreshRunsUntilStopped()
        Using lHost As New GuiTestHost()
            lHost.Runtime.Tables("eToolbar") = New Hashtable From {{"CYCLIC_REFRESH_INTERVAL", "50"}}
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")

            lHost.Click(ToolBarButtons.CyclicRefresh)
            Assert.True(lHost.Button(ToolBarButtons.CyclicRefresh).Pushed)
            ' A device value changed during cycling reaches the box without a further click.
            lHost.Runtime.Device("PrimaryValue") = "30.5"
            Assert.True(GuiTestHost.WaitFor(Function() lHost.ValueBox("PrimaryValue").Text = "30.5"))

            lHost.Click(ToolBarButtons.CyclicRefresh)
            Assert.False(lHost.Button(ToolBarButtons.CyclicRefresh).Pushed)
            ' Pump lets a last pending refresh finish before the device value changes, so the box
            ' keeps 30.5 once the cycle is off.
            GuiTestHost.Pump()
            lHost.Runtime.Device("PrimaryValue") = "31"
            GuiTestHost.Pump(200)
            Assert.Equal("30.5", lHost.ValueBox("PrimaryValue").Text)

            ' a device that falls silent ends the cycle
            lHost.Click(ToolBarButtons.CyclicRefresh)
            lHost.Runtime.Device.Connected = False
            Assert.True(GuiTestHost.WaitFor(Function() Not lHost.Button(ToolBarButtons.CyclicRefresh).Pushed))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeOfNodeEndsTheCycleUnlessKeepCycling()
        ' Runs the same scenario with KEEP_CYCLING False, then True.
        For Each lbKeepCycling As Boolean In {False, True}
            Using lHost As New GuiTestHost()
                lHost.Runtime.Tables("Main") = New Hashtable From {{"KEEP_CYCLING", lbKeepCycling.ToString()}}
                lHost.Runtime.Tables("eToolbar") = New Hashtable From {{"CYCLIC_REFRESH_INTERVAL", "50"}}
                Assert.True(lHost.Open())
                lHost.Gui.SetGUISelectNode("Setup")
                lHost.Click(ToolBarButtons.CyclicRefresh)

                ' Changing node while cycling; the device Tag then changes, showing whether the
                ' new node gets refreshed.
                lHost.SelectInTree("Identification")
                lHost.Runtime.Device("Tag") = "TT-200"
                If lbKeepCycling Then
                    ' restarted on the new node a second later
                    Assert.True(GuiTestHost.WaitFor(Function() lHost.ValueBox("Tag").Text = "TT-200"))
                    Assert.True(lHost.Button(ToolBarButtons.CyclicRefresh).Pushed)
                Else
                    Assert.True(GuiTestHost.WaitFor(Function() Not lHost.Button(ToolBarButtons.CyclicRefresh).Pushed))
                    ' 1200 ms is longer than the restart delay seen in the True case, so "TAG"
                    ' still shown proves no refresh happened.
                    GuiTestHost.Pump(1200)
                    Assert.Equal("TAG", lHost.ValueBox("Tag").Text)
                End If
            End Using
        Next
    End Sub

    <Fact>
    Public Sub EditDuringACycleIsProtectedUntilTheCycleEnds()
        Using lHost As New GuiTestHost()
            lHost.Runtime.Tables("eToolbar") = New Hashtable From {{"CYCLIC_REFRESH_INTERVAL", "50"}}
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")
            Dim lDamping As DtmParameter = TestRuntime.Parameter(lHost.Runtime, "Setup", "Damping")

            ' without a cycle an edit is not protected
            lHost.ValueBox("Damping").Text = "6"
            ' ValidateGUIControl commits the typed text into the parameter.
            lHost.Gui.ValidateGUIControl()
            Assert.Equal("6", lDamping.Value)
            Assert.False(lDamping.ProtectedByEdit)

            lHost.Click(ToolBarButtons.CyclicRefresh)
            lHost.ValueBox("Damping").Text = "7"
            ' During a cycle the committed edit sets ProtectedByEdit, so the PrimaryValue refresh
            ' below does not replace Damping's 7 with the device value.
            lHost.Gui.ValidateGUIControl()
            Assert.True(lDamping.ProtectedByEdit)
            lHost.Runtime.Device("PrimaryValue") = "40"
            Assert.True(GuiTestHost.WaitFor(Function() lHost.ValueBox("PrimaryValue").Text = "40"))
            Assert.Equal("7", lHost.ValueBox("Damping").Text)
            Assert.Equal("7", lDamping.Value)

            ' Stopping the cycle lifts the protection, but not at once, hence WaitFor.
            lHost.Click(ToolBarButtons.CyclicRefresh)
            Assert.True(GuiTestHost.WaitFor(Function() Not lDamping.ProtectedByEdit))
        End Using
    End Sub

    <Fact>
    Public Sub GroupHeldByAnotherClientStaysReadOnlyUntilEnteredAndAccepted()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")
            Dim lSetup As DtmGroup = lHost.Runtime.DataSetRoot.Find("Setup")
            ' DoPreEdit under the client name GUI-2 claims the Setup group for that client.
            Assert.True(lSetup.DoPreEdit("GUI-2"))

            ' Focusing the box makes the GUI try to enter the group; the box stays read-only while
            ' GUI-2 holds it, and an update does not change that.
            lHost.ValueBox("Damping").Focus()
            Assert.True(lHost.ValueBox("Damping").ReadOnly)
            lHost.Gui.UpdateGUIControl(False)
            Assert.True(lHost.ValueBox("Damping").ReadOnly)

            ' Moving focus away and releasing GUI-2's claim with DoPostEdit lets the next focus
            ' enter the group and make the box editable.
            lHost.Tree.Focus()
            Assert.True(lSetup.DoPostEdit("GUI-2"))
            lHost.ValueBox("Damping").Focus()
            Assert.False(lHost.ValueBox("Damping").ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub ParameterActionDisablesTheGuiUntilItsAnswer()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")

            ' The Reset action writes "1" to the device and disables the area until the answer for
            ' its own invoke id arrives.
            lHost.ActionButton("Reset").PerformClick()
            Assert.Equal("1", lHost.Runtime.Device("Reset"))
            Assert.False(lHost.Gui.ApplicationArea.Enabled)
            ' the answer of another action leaves the GUI disabled
            Assert.True(lHost.Gui.SetGUIDoneWriteParameter(CTestGUIControl.GuiInvokeId + ".Other", True))
            Assert.False(lHost.Gui.ApplicationArea.Enabled)
            Assert.True(GuiTestHost.WaitFor(Function() lHost.Gui.ApplicationArea.Enabled))
        End Using
    End Sub

End Class
