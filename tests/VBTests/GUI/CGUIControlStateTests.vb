Imports System.IO
Imports MIDETRA.DTM.GUI.Controls.ToolBar
Imports MIDETRA.DTM.GUI.Interface

''' <summary>
''' CGUIControl over the runtime stand-in as the example joins it: disabling and locking,
''' communication ended, language change, the offline warning area and its read link, the status bar's states,
''' closing and export view.
''' </summary>
Public Class CGUIControlStateTests

    ''' <summary>
    ''' Disables are counted: two GuiDisable calls need two GuiEnable calls, and only the last one
    ''' returns True and enables the application area.
    ''' </summary>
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

            ' Locks are not counted like disables: after two GuiLock calls one GuiUnLock enables
            ' the area.
            Assert.True(lHost.Gui.GuiLock())
            Assert.True(lHost.Gui.GuiLock())
            Assert.False(lArea.Enabled)
            ' The value changes while locked, so the check after unlocking shows that the unlock
            ' also refreshes the shown values.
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
            ' Clicking ReadParameter starts a device read and disables the application area while
            ' the read is pending.
            lHost.Click(ToolBarButtons.ReadParameter)
            Assert.False(lHost.Gui.ApplicationArea.Enabled)

            ' Ending communication releases the pushed button and enables the area without waiting
            ' for the read's answer.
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
            ' The action area table maps a button to a language key, which lets its text be
            ' replaced when the language changes.
            lHost.Runtime.Tables("eActionArea") = New Hashtable From {{"Close", "GuiAcBtnCloseTxt"}}
            Assert.True(lHost.Open())
            ' Both buttons are taken before the change, so the later asserts show that the
            ' existing controls get the new text.
            Dim lActionButton As Button = GuiTestHost.Find(Of Button)(lHost.Gui.ActionArea).Single()
            Dim lCloseButton As Control = lHost.Gui.OfflineParametersWarningArea.Controls.Find("CloseAreaButton", True).Single()
            Assert.Equal("Close", lActionButton.Text)

            ' Language 1031 gets its text only after Open, so the text is read from the dictionary
            ' when the language is switched.
            lHost.Runtime.Dictionaries(1031) = New Hashtable From {{"GuiAcBtnCloseTxt", "Schließen"}}
            lHost.ChooseMenuEntry(ToolBarButtons.ChangeLanguage, 1)
            ' The new text arrives asynchronously, hence WaitFor; the mirror then reports 1031 as
            ' the current language.
            Assert.True(GuiTestHost.WaitFor(Function() lActionButton.Text = "Schließen"))
            Assert.Equal(1031, lHost.Runtime.Mirror.CurrentLanguageId)
            Assert.Equal("Schließen", lCloseButton.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineWarningAreaShowsOfflineUntilClosed()
        Using lOnline As New GuiTestHost()
            Assert.True(lOnline.Open())
            ' With the device online the warning area is hidden from the start.
            Assert.False(lOnline.Gui.OfflineParametersWarningArea.Visible)
        End Using
        Using lHost As New GuiTestHost(abOnline:=False)
            Assert.True(lHost.Open())
            Dim lArea As Control = lHost.Gui.OfflineParametersWarningArea
            ' Offline without communication, the area shows the connect message and hides the read
            ' link.
            Assert.True(lArea.Visible)
            Assert.Equal("Connect to the device. Parameters not read.", lArea.Controls.Find("ParametersNotReadMessageLabel", True).Single().Text)
            Assert.False(lArea.Controls.Find("ReadParametersLinkLabel", True).Single().Visible)

            DirectCast(lArea.Controls.Find("CloseAreaButton", True).Single(), Button).PerformClick()
            Assert.False(lArea.Visible)
            ' After the close button, a renewed offline-state notification does not bring the area
            ' back.
            lHost.Gui.NotifyUpdateOfflineWarningState()
            Assert.False(lArea.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineWarningAreaReadsTheConnectedDeviceByItsLink()
        Using lHost As New GuiTestHost(abOnline:=False)
            ' Communication is set before Open, so the offline area shows its read link.
            lHost.Runtime.SetCommunication(True)
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Identification")
            Dim lArea As Control = lHost.Gui.OfflineParametersWarningArea
            Dim lLink As LinkLabel = DirectCast(lArea.Controls.Find("ReadParametersLinkLabel", True).Single(), LinkLabel)
            Assert.True(lArea.Visible)
            Assert.True(lLink.Visible)

            ' OnLinkClicked is not public, so reflection raises the click on the label's first
            ' link as a user click would.
            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(lLink, New Object() {New LinkLabelLinkClickedEventArgs(lLink.Links(0))})
            ' The runtime value is checked without waiting, so the read is done before Invoke
            ' returns; hiding the area and refreshing the box follow later.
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
            ' Each state setter returns True, and the status bar panel found by its key shows the
            ' state's enum name.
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

            ' Exiting while the read is pending returns True and disposes the application area at
            ' once.
            Assert.True(lHost.Gui.ExitGUIControl())
            Assert.True(lHost.Gui.ApplicationArea.IsDisposed)
            ' Messages are pumped for 200 ms to give any late answer time to arrive; DoneReads
            ' staying at 0 shows the read was cancelled, not answered.
            GuiTestHost.Pump(200)
            Assert.Equal(0, lHost.Gui.DoneReads)
        End Using
    End Sub

    <Fact>
    Public Sub ExportViewWritesAPngIntoTheUserDataPath()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            lHost.Gui.SetGUISelectNode("Setup")
            Dim lSize As Size = lHost.Gui.Size
            ' Counts every control under the application area before export, so the count
            ' afterwards shows the temporary labels were removed.
            Dim lControls As Integer = GuiTestHost.Find(Of Control)(lHost.Gui.ApplicationArea).Count()

            Dim lFile As String = ExportView(lHost, "Setup")
            Try
                Using lImage As Image = Image.FromFile(lFile)
                    ' Compares the raw format GUID with PNG's, checking the file content and not
                    ' only its extension.
                    Assert.Equal(Imaging.ImageFormat.Png.Guid, lImage.RawFormat.Guid)
                End Using
            Finally
                ' Deleting in Finally keeps a failed assert from leaving files in the user data
                ' path.
                File.Delete(lFile)
            End Try
            ' The export may change dock and size while drawing; both must be back as before.
            Assert.Equal(DockStyle.Fill, lHost.Gui.Dock)
            Assert.Equal(lSize, lHost.Gui.Size)
            ' the labels laid over the value boxes for drawing are gone again
            Assert.Equal(lControls, GuiTestHost.Find(Of Control)(lHost.Gui.ApplicationArea).Count())
        End Using
    End Sub

    <Fact>
    Public Sub ExportViewDrawsTheSnapshotOfAResizableExternalView()
        Using lHost As New GuiTestHost()
            Assert.True(lHost.Open())
            ' The view fills the application area and is brought to the front, so it covers what
            ' would otherwise be drawn there.
            Dim lView As New CSnapshotView()
            lHost.Gui.ApplicationArea.Controls.Add(lView)
            lView.BringToFront()

            Dim lFile As String = ExportView(lHost, "Device")
            Try
                ' One snapshot call: the export asks the view for its bitmap once.
                Assert.Equal(1, lView.Snapshots)
                Using lImage As New Bitmap(lFile)
                    ' The y offset adds the identification area and toolbar heights plus 2 pixels;
                    ' the pixel sampled 5 to the right of the area's left edge and 3 below that
                    ' offset must be magenta, inside the 40 by 30 snapshot.
                    Dim lY As Integer = lHost.Gui.IdentificationArea.Height + lHost.Gui.ToolBar.Height + 2
                    Assert.Equal(Color.Magenta.ToArgb(), lImage.GetPixel(lHost.Gui.ApplicationArea.Left + 5, lY + 3).ToArgb())
                End Using
            Finally
                File.Delete(lFile)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A private function's view that draws itself into a bitmap for the export.
    ''' </summary>
    Private Class CSnapshotView
        Inherits UserControl
        Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl

        ''' <summary>
        ''' Counts GetSnapshotBitmap calls; the test reads it after the export.
        ''' </summary>
        Public Snapshots As Integer

        Public Sub New()
            Me.Dock = DockStyle.Fill
            ' A child label gives the view content of its own, which differs from the magenta
            ' snapshot.
            Me.Controls.Add(New Label() With {.Text = "View"})
        End Sub

        Public ReadOnly Property PerformResize() As Boolean Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.PerformResize
            Get
                ' Always True, the resizable case this test covers.
                Return True
            End Get
        End Property

        Public Function GetSnapshotBitmap() As Bitmap Implements MIDETRA.DTM.PrivateFunctions.IExternGUIControl.GetSnapshotBitmap
            Snapshots += 1
            ' A new 40 by 30 bitmap on every call, filled with magenta so its pixels can be found
            ' in the exported image.
            Dim lBitmap As New Bitmap(40, 30)
            Using g As Graphics = Graphics.FromImage(lBitmap)
                g.Clear(Color.Magenta)
            End Using
            Return lBitmap
        End Function
    End Class

    ''' <summary>
    ''' A click on ExportView, the message naming the file confirmed; gives the node's new file.
    ''' </summary>
    Private Shared Function ExportView(ByVal aHost As GuiTestHost, ByVal astrNode As String) As String
        ' The new file is found by comparing the node's PNG files before and after the click, so
        ' older exports in the folder do not disturb the result.
        Dim lPath As String = aHost.Runtime.Environment.UserDataPath
        Dim lBefore As String() = Directory.GetFiles(lPath, astrNode & "-*.png")
        ' The click does not return while the message naming the file is open, so this timer
        ' closes every form except the host's every 50 ms.
        Dim lCloser As New Timer() With {.Interval = 50}
        AddHandler lCloser.Tick, Sub()
                                     ' ToArray copies the list first, because closing a form
                                     ' changes Application.OpenForms during the loop.
                                     For Each lForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                         If lForm IsNot aHost.Form Then lForm.Close()
                                     Next
                                 End Sub
        lCloser.Start()
        aHost.Click(ToolBarButtons.ExportView)
        ' Disposing stops the timer, so it closes no forms in later steps.
        lCloser.Dispose()
        ' Single fails the test unless exactly one new file matching the node name followed by
        ' "-*.png" appeared.
        Return Directory.GetFiles(lPath, astrNode & "-*.png").Except(lBefore).Single()
    End Function

End Class
