Imports DtmRuntime
Imports MIDETRA.DTM.DeviceDTM.Presentation.Remoting
Imports MIDETRA.DTM.GUI.Controls

''' <summary>
''' The DTM GUI control as a DTM function derives it: online, for the runtime's Parameterize
''' function, communicating under its own invoke id.
''' </summary>
Public Class CDeviceGUIControl
    Inherits CGUIControl

    Public Const GuiInvokeId As String = "DTMGUIExample"

    Protected Overrides ReadOnly Property IsOnline() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property FunctionId() As String
        Get
            Return Runtime.ParameterizeFunction
        End Get
    End Property

    Protected Overrides ReadOnly Property FunctionCall() As String
        Get
            Return Runtime.ParameterizeFunction
        End Get
    End Property

    Protected Overrides ReadOnly Property InvokeId() As String
        Get
            Return GuiInvokeId
        End Get
    End Property

End Class

''' <summary>
''' Opens the GUI of the runtime stand-in's Parameterize function: the runtime's data server on a
''' channel, a remote data server attached to it, the GUI control in a form. Once online the GUI
''' reads the device (ONLINE_AUTO_ACTION LoadOnce); the Setup node is shown.
''' </summary>
Module Program

    <STAThread()>
    Sub Main()
        Dim lTables As New Hashtable()
        lTables("eMain") = New Hashtable From {{"HOR_AREA_SPACE", "6"}}
        lTables("Main") = New Hashtable From {{"ONLINE_AUTO_ACTION", "LoadOnce"}}
        lTables("eIdent") = New Hashtable From {{"LINE1_TEXT", "TT-101 temperature transmitter"}, {"LINE2_TEXT", "HART, revision 7"}, {"LINE3_TEXT", "Example device"}}
        lTables("eToolbar") = New Hashtable From {{"CYCLIC_REFRESH_INTERVAL", "1000"}}
        For Each lName As String In {"eNavigation", "eAppl", "eActionArea", "eStatusBar"}
            lTables(lName) = New Hashtable()
        Next
        ' The texts of the runtime's two languages, English (1033) and German (1031).
        Dim lDictionaries As New Hashtable From {
            {1033, New Hashtable From {{"GuiMsgPrivateFunctionScreenshotTaken", "The view was exported"}}},
            {1031, New Hashtable From {{"GuiMsgPrivateFunctionScreenshotTaken", "Die Ansicht wurde exportiert"}}}}
        Dim lRuntime As New Runtime(lTables, lDictionaries, Application.StartupPath, System.IO.Path.GetTempPath())
        lRuntime.Mirror.UserLevel = 1
        lRuntime.StartDataServer(CDeviceGUIControl.GuiInvokeId, Runtime.ParameterizeFunction)
        Dim lDataServer As New CRemoteDataServer(CDeviceGUIControl.GuiInvokeId)
        If Not lDataServer.CreateRemote() Then Return

        Dim lGui As New CDeviceGUIControl()
        lGui.Dock = DockStyle.Fill
        Dim lForm As New Form()
        lForm.Text = "DTM GUI example"
        lForm.ClientSize = New Size(1180, 600)
        lForm.Controls.Add(lGui)
        AddHandler lForm.Shown, Sub()
                                    lRuntime.Mirror.AttachGui(CDeviceGUIControl.GuiInvokeId, lGui)
                                    If lGui.InitGUIControl(lDataServer) Then
                                        lGui.InitGUIControlCompleted()
                                        lRuntime.SetCommunication(True)
                                        lGui.SetGUICommunication(True)
                                        lGui.SetGUISelectNode("Setup")
                                    End If
                                End Sub
        Application.Run(lForm)
    End Sub

End Module
