Imports System.Reflection
Imports DtmRuntime
Imports MIDETRA.DTM.DeviceDTM.Presentation.Remoting
Imports MIDETRA.DTM.GUI.Controls
Imports MIDETRA.DTM.GUI.Controls.ToolBar
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.Remoting

' Windows Forms tests run one at a time, on one thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The DTM GUI control as a DTM function derives it (as examples/DTMGUIExample does).
''' </summary>
Public Class CTestGUIControl
    Inherits CGUIControl
    Implements IGUIControl

    Public Const GuiInvokeId As String = "GUI-1"
    Private m_bOnline As Boolean
    ''' <summary>
    ''' The read answers the runtime gave this GUI.
    ''' </summary>
    Public DoneReads As Integer

    Public Sub New(ByVal abOnline As Boolean)
        MyBase.New()
        m_bOnline = abOnline
    End Sub

    Protected Overrides ReadOnly Property IsOnline() As Boolean
        Get
            Return m_bOnline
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

    Private Function CountDoneRead(ByVal astrId As String, ByVal abSuccess As Boolean) As Boolean Implements IGUIControl.SetGUIDoneReadNodeParameter
        DoneReads += 1
        Return SetGUIDoneReadNodeParameter(astrId, abSuccess)
    End Function

End Class

''' <summary>
''' The whole GUI chain as the example joins it: the runtime stand-in (TestRuntime, user level 1)
''' with its data server on a channel of its own, a CRemoteDataServer attached to it, the GUI
''' control shown in a form and attached to the runtime under its invoke id. Change
''' Runtime.Tables before Open, which does what the host does.
''' </summary>
Public NotInheritable Class GuiTestHost
    Implements IDisposable

    Public ReadOnly Runtime As Runtime = TestRuntime.Create()
    Public ReadOnly DataServer As CRemoteDataServer
    Public ReadOnly Gui As CTestGUIControl
    Public ReadOnly Form As New Form()
    Private ReadOnly m_Channel As String = Guid.NewGuid().ToString()

    Public Sub New(Optional ByVal abOnline As Boolean = True)
        Runtime.Mirror.UserLevel = 1
        Runtime.StartDataServer(m_Channel, Runtime.ParameterizeFunction)
        DataServer = New CRemoteDataServer(m_Channel)
        Assert.True(DataServer.CreateRemote())
        Gui = New CTestGUIControl(abOnline)
        Gui.Dock = DockStyle.Fill
        Form.ClientSize = New Size(952, 560)
        Form.Controls.Add(Gui)
        Form.Show()
        Runtime.Mirror.AttachGui(CTestGUIControl.GuiInvokeId, Gui)
    End Sub

    ''' <summary>
    ''' InitGUIControl with the remote data server, InitGUIControlCompleted, SetGUICommunication(True).
    ''' </summary>
    Public Function Open() As Boolean
        If Not Gui.InitGUIControl(DataServer) Then Return False
        Gui.InitGUIControlCompleted()
        Return Gui.SetGUICommunication(True)
    End Function

    ''' <summary>
    ''' Runs the message loop, which brings the runtime's answers and timer ticks, until the
    ''' condition holds or aTimeout milliseconds have passed; gives the condition then.
    ''' </summary>
    Public Shared Function WaitFor(ByVal aCondition As Func(Of Boolean), Optional ByVal aTimeout As Integer = 3000) As Boolean
        Dim lWatch As Stopwatch = Stopwatch.StartNew()
        While lWatch.ElapsedMilliseconds < aTimeout
            Application.DoEvents()
            If aCondition() Then Return True
            System.Threading.Thread.Sleep(5)
        End While
        Return aCondition()
    End Function

    ''' <summary>
    ''' Runs the message loop for a while, e.g. to see that no answer comes.
    ''' </summary>
    Public Shared Sub Pump(Optional ByVal aMilliseconds As Integer = 100)
        WaitFor(Function() False, aMilliseconds)
    End Sub

    Public Function Button(ByVal aButton As ToolBarButtons) As CToolBarButton
        Return Gui.ToolBar.Buttons(aButton.ToString())
    End Function

    ''' <summary>
    ''' A click on a toolbar button as the Windows Forms toolbar reports it.
    ''' </summary>
    Public Sub Click(ByVal aButton As ToolBarButtons)
        Dim lBar As System.Windows.Forms.ToolBar = Find(Of System.Windows.Forms.ToolBar)(Gui.ToolBar).Single()
        GetType(System.Windows.Forms.ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(lBar, New Object() {New ToolBarButtonClickEventArgs(Button(aButton))})
    End Sub

    ''' <summary>
    ''' An entry of a drop-down button's menu: ChangeLanguage by the index in LanguageIds,
    ''' PrintParameter 0 for the node, 1 with its children.
    ''' </summary>
    Public Sub ChooseMenuEntry(ByVal aButton As ToolBarButtons, ByVal aIndex As Integer)
        DirectCast(Button(aButton).DropDownMenu, ContextMenu).MenuItems(aIndex).PerformClick()
    End Sub

    Public ReadOnly Property Tree() As TreeView
        Get
            Return Find(Of TreeView)(Gui.NavigationArea).Single()
        End Get
    End Property

    ''' <summary>
    ''' The user selects the node in the navigation tree.
    ''' </summary>
    Public Sub SelectInTree(ByVal aNodeKey As String)
        Tree.SelectedNode = Tree.Nodes.Find(aNodeKey, True).Single()
    End Sub

    ''' <summary>
    ''' The value box of a parameter of the node the application area shows.
    ''' </summary>
    Public Function ValueBox(ByVal aParameterName As String) As TextBox
        Return Find(Of TextBox)(Gui.ApplicationArea).Single(Function(b) b.Name = aParameterName)
    End Function

    ''' <summary>
    ''' The button of an action parameter of the node the application area shows.
    ''' </summary>
    Public Function ActionButton(ByVal aParameterName As String) As System.Windows.Forms.Button
        Return Find(Of System.Windows.Forms.Button)(Gui.ApplicationArea).Single(Function(b) b.Text = aParameterName)
    End Function

    ''' <summary>
    ''' The controls of type T below aRoot.
    ''' </summary>
    Public Shared Function Find(Of T As Control)(ByVal aRoot As Control) As IEnumerable(Of T)
        Dim lFound As New List(Of T)
        For Each lControl As Control In aRoot.Controls
            If TypeOf lControl Is T Then lFound.Add(DirectCast(lControl, T))
            lFound.AddRange(Find(Of T)(lControl))
        Next
        Return lFound
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Runtime.Mirror.DetachGui(Gui)
        Form.Dispose()
        CRemoteChannel.UnregisterStub(m_Channel)
    End Sub

End Class
