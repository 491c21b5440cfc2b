' Acts as the mediator of a composite parameter screen. It registers the nested area controls
' (identification, menu, toolbar, navigation, application, action, status bar, offline warning) as
' colleagues, configures each from data-server tables in InitGUIControl, and turns colleague
' requests arriving in UpdateGUI into mirror calls for reads, writes, edits and cyclic refreshes.
' Completion callbacks from the client (SetGUIDone..., GuiCyclicRefresh) undo the disable counter,
' reset toolbar buttons and may start the configured online auto action. State shared across these
' calls includes the selected node, the cyclic refresh table, the parameters protected by edit and
' the disable/lock counters. A set of snapshot helpers renders the control into a PNG file.
Option Explicit On
Option Strict On
Imports MIDETRA.DTM.Global.Tracing
Imports MIDETRA.DTM.Global.Tracing.ITracer
Imports MIDETRA.DTM.GUI.Controls.ToolBar
Imports MIDETRA.DTM.GUI.Controls.IdentificationArea
Imports MIDETRA.DTM.GUI.Controls.NavigationArea
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator
Imports MIDETRA.DTM.PrivateFunctions
Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The Overridable members near the end (IsOnline, FunctionId, FunctionCall, InvokeId, NodeId,
''' TerminateGUI and others) return neutral defaults here. An override changes behaviour throughout
''' the class: InvokeId is the prefix of every communication id, and IsOnline gates the online auto
''' action.
''' </summary>
Public Class CGUIControl

    Implements MIDETRA.DTM.GUI.Interface.IGUIControl

    ''' <summary>
    ''' Construction order matters. InitializeComponent creates the area controls and panels, and
    ''' only afterwards can PostInitializeComponent walk Me.Controls to register them as colleagues
    ''' and size them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Runs the style, font, colleague registration and area setup steps, which all rely on the
        ' designer-created child controls already existing.
        PostInitializeComponent()
    End Sub

#Region " Event definitions "

    ''' <summary>
    ''' Raised from UpdateGUI only after a navigation selection has been applied successfully, and
    ''' it passes the tree index of that selection. Because the event is Private, only handlers
    ''' inside this class can subscribe to it.
    ''' </summary>
    Private Event NavigationAreaAfterSelected(ByVal aSelectedTreeNodeIndex As Integer)

#End Region

#Region " Private members "
    'Navigation Area
    Private Const cNavigationAreaMinHeight As Integer = 100 'in a dock layout the tree view will be visible only if height >= cNavigationAreaMinHeight

    'General Area
    Private m_AreasDisposed As Boolean = False
    ''' <summary>
    ''' Nesting counter shared by GuiDisable and GuiEnable. Colleagues receive Disable only on the
    ''' 0→1 step and Enable only on the 1→0 step. Each successful ReadWriteGroupParameter or
    ''' DoParameterAction adds one, and its completion callback removes one. Example: two reads are
    ''' started (count 2); the first completion leaves the count at 1 and the screen disabled; the
    ''' second completion broadcasts Enable.
    ''' </summary>
    Private m_nDisable As Integer
    ''' <summary>
    ''' Kept at 0 or 1 by GuiLock, which does nothing while the value is already non-zero; GuiUnLock
    ''' counts it back down. ExecOnlineAutoAction runs only when it is 0.
    ''' </summary>
    Private m_nLocked As Integer

    ''' <summary>
    ''' Root of this function's own navigation tree, taken from GetRootGroupOfFunction(FunctionId).
    ''' EnableInfoFunction and the InfoFunction button compare against it, and it is the default
    ''' selection in InitGUIControl.
    ''' </summary>
    Private m_NavigationRootNode As IGUINavigationNode = Nothing
    ''' <summary>
    ''' Root of the whole data set, taken from GetRootGroupOfFunction(Nothing). ReadAll and WriteAll
    ''' requests target it. UpdateNodeStates refuses to run while it is Nothing, and SaveBitmap
    ''' takes the user data path from its Environment.
    ''' </summary>
    Private m_DataSetRootNode As IGUINavigationNode = Nothing
    ''' <summary>
    ''' The node whose key drives toolbar commands and cyclic refresh. It stays Nothing until
    ''' AfterGUISelectedNode runs. While it is Nothing, toolbar clicks return DidNotExecute and
    ''' StopCyclicRefresh does nothing.
    ''' </summary>
    Private m_SelectedNavigationNode As IGUINavigationNode

    'Used for immediately (at the times the close command is called) 
    'closing the GUI 
    Private m_AllowFinalPrepareToRelease As Boolean

    'Cyclic Refresh
    'Hashtable(key="CyclicRefreshId", value="CyclicRefreshInfo")
    Private m_CyclicRefreshIds As New Hashtable()
    ''' <summary>
    ''' A value type. Reading it from the Hashtable yields a copy, so every change to a flag must be
    ''' stored back under the same key, as ToggleCyclicRefresh and UpdateGUI do. Otherwise the
    ''' change is lost.
    ''' </summary>
    Private Structure CyclicRefreshInfo
        Public NodeId As String ' Id of the group that is being observed for the cyclic refresh
        Public ToBeStopped As Boolean ' flag if the cycle should stop
        Public DirectoryChanged As Boolean ' flag if the directory has changed
    End Structure
    ''' <summary>
    ''' Set by KEEP_CYCLING. When True, a refresh that was stopped because another node was selected
    ''' is restarted on the new node by the restart timer. When False, the CyclicRefresh button is
    ''' released instead.
    ''' </summary>
    Private m_KeepCycling As Boolean = False

    ''' <summary>
    ''' Value of DTM_INFO_FUNCTION. When it is empty, EnableInfoFunction disables the InfoFunction
    ''' button and clicks on that button do nothing.
    ''' </summary>
    Private m_DtmInfoFunction As String = String.Empty

    ''' <summary>
    ''' Id of the single pending parameter action, built as InvokeId plus "." plus the parameter
    ''' name. SetParameterActionDone treats only a matching id as the completion that re-enables the
    ''' screen. It is empty when no action is pending.
    ''' </summary>
    Private m_ParameterActionId As String = String.Empty
    ''' <summary>
    ''' The parameter whose action is pending. On completion, its protected-by-edit mark is
    ''' released.
    ''' </summary>
    Private m_ParameterInAction As IGUIParameter

    'Parameters that are protected by the edit lock during a cyclic update
    'they should be freed at the end of the cyclic refresh e.g. 
    Private m_ParametersProtectedByEdit As New ArrayList()


    ''' <summary>
    ''' One-shot delay before a cyclic refresh is restarted after a node change.
    ''' ReStartCyclicRefresh arms it with 1000 ms, and the Tick handler stops it before acting, so
    ''' it fires once per arming.
    ''' </summary>
    Private WithEvents m_ReStartCyclicRefreshTimer As New Timer()
    ''' <summary>
    ''' Created in OnHandleCreated together with the empty clipping Region. Its single tick removes
    ''' that region so the control becomes visible.
    ''' </summary>
    Private WithEvents m_RegionTimer As Timer

    ''' <summary>
    ''' Starts as Unknown, so the first SetCommunication call passes the "already in this state"
    ''' guard and broadcasts whichever of the two values it receives.
    ''' </summary>
    Private Enum CommunicationState
        Unknown
        Inactive
        Active
    End Enum

    ''' <summary>
    ''' Read from configuration with a case-insensitive enum parse, so the value can be given as a
    ''' name or as its number, e.g. "LoadOnceCycle" or "3".
    ''' </summary>
    Private Enum OnlineAutoAction
        None = 0
        StartCycle = 1
        LoadOnce = 2
        LoadOnceCycle = 3
    End Enum

    ''' <summary>
    ''' Which automatic action to run once the screen is online, initialised and idle. It can be set
    ''' from the general table and from the main table.
    ''' </summary>
    Private m_OnlineAutoAction As OnlineAutoAction = OnlineAutoAction.None
    ''' <summary>
    ''' Progress marker for the auto action. ExecOnlineAutoAction does nothing once it equals
    ''' m_OnlineAutoAction. LoadOnce doubles as the intermediate stage of LoadOnceCycle between the
    ''' upload and the start of cycling.
    ''' </summary>
    Private m_CompletedOnlineAutoAction As OnlineAutoAction = OnlineAutoAction.None

    ''' <summary>
    ''' User level passed to IsReadable when deciding whether an auto upload or auto cycle may
    ''' start. SetUserLevel stores the value the event data holds after the broadcast.
    ''' </summary>
    Private m_UserLevel As Integer = 0

    ''' <summary>
    ''' Guards SetCommunication against repeated identical notifications, and must be Active before
    ''' ExecOnlineAutoAction may run.
    ''' </summary>
    Private m_CurrentCommunicationState As CommunicationState = CommunicationState.Unknown
    ''' <summary>
    ''' Set only in InitGUIControlCompleted. It blocks the auto action during initialisation and
    ''' decides whether OnHandleCreated starts the region timer at once.
    ''' </summary>
    Private m_bInitCompleted As Boolean = False
    ''' <summary>
    ''' Set after a successful edit and cleared by UpdateNodeStates. ValidateGUIControl recomputes
    ''' node states only when it is set.
    ''' </summary>
    Private m_bNodeStatesDirty As Boolean = False

    ''' <summary>
    ''' Holds the Char default (the null character). A TextBox whose PasswordChar differs from it
    ''' shows masked text in its mirror label.
    ''' </summary>
    Private m_EmptyChar As Char = Nothing

    Private m_AllParametersAreRead As Boolean = False

    ''' <summary>
    ''' Supplied by InitGUIControl and cleared by DeregisterAndDispose. Most methods use it without
    ''' a null check, so they must run between those two points.
    ''' </summary>
    Private m_GUIDataServer As IGUIDataServer = Nothing
    ''' <summary>
    ''' Mirror of the data server, used for all communication and group lookups. Public entry points
    ''' test it for Nothing and return early, which makes calls after disposal harmless.
    ''' </summary>
    Private m_GUIMirror As IGUIMirror = Nothing

#End Region
#Region "Constants, RessourceKeys"
    'Configuration file key names under the SECTION_NAME_STATUSBAR
    Private Const ConfigKeyStatusBarBackColor As String = "PANEL_BACKCOLOR"
    ''' <summary>
    ''' Language text key shown with the saved file path after a snapshot has been stored.
    ''' </summary>
    Private Const ResKeySnapshotTaken As String = "GuiMsgPrivateFunctionScreenshotTaken"
    Private Const ResKeySnapshotOpenFileLocation As String = "GuiMsgPrivateFunctionScreenshotOpenFileLocation"
    ''' <summary>
    ''' Language text key whose text becomes the SaveFileDialog filter string.
    ''' </summary>
    Private Const ResKeyPrintImageFormat As String = "ExportViewImageFormat"
    ''' <summary>
    ''' Timestamp pattern added to snapshot file names: year first, 24-hour time, so the names sort
    ''' by time.
    ''' </summary>
    Private Const ImageFileDateTimeFormat As String = "yyyyMMdd-HHmmss"
    ''' <summary>
    ''' Character class removed by ReplaceIllegalPathChar: backslash, slash, colon, asterisk,
    ''' question mark, double quote (written doubled in VB), angle brackets and pipe.
    ''' </summary>
    Private Const FileNameRegex As String = "[\\/:*?""<>|]"
    Private Const PngFileExtension As String = ".png"
    ''' <summary>
    ''' Back colour given to mirror labels of DropDownList combo boxes; ComboBoxDisabledColor
    ''' replaces it when the combo is disabled.
    ''' </summary>
    Private ReadOnly ComboBoxNotEditableColor As Color = Color.FromArgb(225, 225, 225)
    Private ReadOnly ComboBoxDisabledColor As Color = Color.FromArgb(204, 204, 204)
    ''' <summary>
    ''' Width taken off mirror labels of combo boxes and numeric up-downs, so the label covers the
    ''' text part but not the arrow part. Example: a 120-pixel combo gets a 104-pixel label.
    ''' </summary>
    Private Const ControlArrowWidth As Integer = 16
#End Region
#Region " CGUIControl - The mediator: Member functions "
    'The sequence of initialization of encapsulated areas cruial for resizing
    Private Sub InitializeMenuBar()
        ' The menu bar exists as a colleague but is kept hidden; DisposeAreas still disposes it.
        Dim lMenuBar As MIDETRA.DTM.GUI.Controls.MenuBar.CMenuBar = MenuBar
        If lMenuBar IsNot Nothing Then
            lMenuBar.Visible = False
        End If
    End Sub


    Private Sub InitializeToolBar()
        'Toolbar already initialized
    End Sub


    Private Sub InitializeSplitter()
    End Sub


    Private Sub InitializeIdentArea()
        ' These placeholder labels are written before any client data arrives.
        ' SetIdentificationData later sends the ident table, which can overwrite or extend them.
        Dim ident As MIDETRA.DTM.GUI.Controls.IdentificationArea.CIdentArea = IdentificationArea
        If ident IsNot Nothing Then
            'Device and Description must be initialized at this position (before calling CIdentArea.AddCompProvided)
            'because the Client can add additional information to the labels.
            ident.DeviceInformation.Line1.Label = "Device:"
            ident.DeviceInformation.Line1.Text = "Hart-Transmitter"
            ident.DeviceInformation.Line1.ToolTipText = "ToolTipText of Device"

            ident.DeviceInformation.Line2.Label = "Description:"
            ident.DeviceInformation.Line2.Text = "Hart Device"
            ident.DeviceInformation.Line2.ToolTipText = "ToolTipText of Description"

            ident.DeviceInformation.Line3.Label = "Device specific:"
            ident.DeviceInformation.Line3.Text = ""
            ident.DeviceInformation.Line3.ToolTipText = "ToolTipText of device specific"
        End If

    End Sub

    Private Sub InitializeOfflineParametersWarningArea()
    End Sub

    Private Sub InitializeNavigationArea()
        Dim navArea As MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationArea = NavigationArea
        If navArea IsNot Nothing Then
            ' Gives the navigation area one fifth of the current width, using integer division.
            ' Example: Width 750 gives 150, and Width 99 gives 19. At this point the width is
            ' whatever InitializeComponent left.
            navArea.Width = Me.Width * 20 \ 100
        End If
    End Sub

    Private Sub InitializeStatusBar()
        'Do Nothing
    End Sub


    ''' <summary>
    ''' Runs once from PostInitializeComponent. Several steps are empty placeholders, but the order
    ''' follows the comment above.
    ''' </summary>
    Private Sub InitializeAreas()
        InitializeIdentArea()
        InitializeMenuBar()
        InitializeToolBar()
        InitializeOfflineParametersWarningArea()
        InitializeNavigationArea()
        InitializeStatusBar()
        InitializeSplitter()
    End Sub

    ''' <summary>
    ''' Walks the whole control tree depth-first and sets Mediator = Me on every control whose type
    ''' derives from CGUIColleague. IsSubclassOf is strict, so a control whose exact type is
    ''' CGUIColleague is skipped. Recursion into HasChildren controls lets colleagues nested inside
    ''' panels receive the mediator as well.
    ''' </summary>
    Private Sub RegisterColleagues(ByVal aControls As System.Windows.Forms.Control.ControlCollection)
        Dim lColleague As MIDETRA.DTM.GUI.Pattern.Mediator.CGUIColleague
        Dim lControl As System.Windows.Forms.Control

        For Each lControl In aControls
            If lControl.GetType().IsSubclassOf(GetType(MIDETRA.DTM.GUI.Pattern.Mediator.CGUIColleague)) Then
                lColleague = CType(lControl, MIDETRA.DTM.GUI.Pattern.Mediator.CGUIColleague)
                If lColleague IsNot Nothing Then
                    lColleague.Mediator = Me
                End If
            End If
            If lControl.HasChildren Then
                Me.RegisterColleagues(lControl.Controls)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Mirror of RegisterColleagues, using the same strict subclass test and recursion. It calls
    ''' the inherited Deregister for each colleague, so that later broadcasts no longer reach
    ''' controls that are about to be disposed.
    ''' </summary>
    Private Sub DeregisterColleagues(ByVal aControls As System.Windows.Forms.Control.ControlCollection)
        Dim lColleague As MIDETRA.DTM.GUI.Pattern.Mediator.CGUIColleague
        Dim lControl As System.Windows.Forms.Control
        For Each lControl In aControls
            If lControl.GetType().IsSubclassOf(GetType(MIDETRA.DTM.GUI.Pattern.Mediator.CGUIColleague)) Then
                lColleague = CType(lControl, MIDETRA.DTM.GUI.Pattern.Mediator.CGUIColleague)
                If lColleague IsNot Nothing Then
                    Me.Deregister(lColleague)
                End If
            End If
            If lControl.HasChildren Then
                Me.DeregisterColleagues(lControl.Controls)
            End If
        Next

    End Sub

    Private Sub InitializePattern()
        Me.RegisterColleagues(Me.Controls)
    End Sub


    Private Sub PostInitializeComponent()


        'Must be done to support transparent back color
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        ' The font is set before InitializeAreas, so the areas are sized with it. A FONT entry in
        ' configuration can replace it later.
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F)

        ' Colleague registration precedes InitializeAreas, so every area already has this control
        ' as its mediator when the area setup runs.
        Me.InitializePattern()

        Me.InitializeAreas()

    End Sub

    ''' <summary>
    ''' Disposes the areas and border panels individually. m_AreasDisposed is set first so that a
    ''' re-entrant call returns at once. Any control that still reports IsDisposed = False
    ''' afterwards resets the flag to False, so a later call tries again. Controls that are Nothing
    ''' or already disposed are skipped.
    ''' </summary>
    Private Sub DisposeAreas()
        If m_AreasDisposed Then Exit Sub
        m_AreasDisposed = True

        ' Dispose of Controls on Form
        Dim ident As MIDETRA.DTM.GUI.Controls.IdentificationArea.CIdentArea = IdentificationArea
        If ident IsNot Nothing AndAlso ident.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            ident.Dispose()
            ' Test to see if Dispose worked
            If ident.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim mnu As MIDETRA.DTM.GUI.Controls.MenuBar.CMenuBar = MenuBar
        If mnu IsNot Nothing AndAlso mnu.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            mnu.Dispose()
            ' Test to see if Dispose worked
            If mnu.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim lToolBar As MIDETRA.DTM.GUI.Controls.ToolBar.CToolBar = ToolBar
        If lToolBar IsNot Nothing AndAlso lToolBar.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            lToolBar.Dispose()
            ' Test to see if Dispose worked
            If lToolBar.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim navigation As MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationArea = NavigationArea
        If navigation IsNot Nothing AndAlso navigation.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            navigation.Dispose()
            ' Test to see if Dispose worked
            If navigation.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim appl As MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplicationArea = ApplicationArea
        If appl IsNot Nothing AndAlso appl.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            appl.Dispose()
            ' Test to see if Dispose worked
            If appl.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim action As MIDETRA.DTM.GUI.Controls.ActionArea.CActionArea = ActionArea
        If action IsNot Nothing AndAlso action.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            action.Dispose()
            ' Test to see if Dispose worked
            If action.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim status As MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBar = StatusBar
        If status IsNot Nothing AndAlso status.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            status.Dispose()
            ' Test to see if Dispose worked
            If status.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim lSplitter As System.Windows.Forms.Splitter = Me.Splitter
        If lSplitter IsNot Nothing AndAlso lSplitter.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            lSplitter.Dispose()
            ' Test to see if Dispose worked
            If lSplitter.IsDisposed = False Then m_AreasDisposed = False
        End If

        Dim lPanel As Panel = Me.ActionAreaTopBorder()
        If lPanel IsNot Nothing AndAlso lPanel.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            lPanel.Dispose()
            ' Test to see if Dispose worked
            If lPanel.IsDisposed = False Then m_AreasDisposed = False
        End If

        lPanel = Me.IdentificationAreaBottomBorder()
        If lPanel IsNot Nothing AndAlso lPanel.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            lPanel.Dispose()
            ' Test to see if Dispose worked
            If lPanel.IsDisposed = False Then m_AreasDisposed = False
        End If

        ' MiddleAreasPanel and PanelMiddle return the same panel, so this one disposal covers both
        ' properties.
        lPanel = Me.MiddleAreasPanel()
        If lPanel IsNot Nothing AndAlso lPanel.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            lPanel.Dispose()
            ' Test to see if Dispose worked
            If lPanel.IsDisposed = False Then m_AreasDisposed = False
        End If

        lPanel = Me.GuiControlPanel()
        If lPanel IsNot Nothing AndAlso lPanel.IsDisposed = False Then
            ' Call Dispose to free unmanaged resources
            lPanel.Dispose()
            ' Test to see if Dispose worked
            If lPanel.IsDisposed = False Then m_AreasDisposed = False
        End If
    End Sub


    ''' <summary>
    ''' Deregistration comes first so that no broadcast reaches a colleague during or after its
    ''' disposal. The fields cleared at the end make later public calls see m_GUIMirror = Nothing
    ''' and return early.
    ''' </summary>
    Private Sub DeregisterAndDispose()
        ' Remove sub components from pattern 
        DeregisterColleagues(Controls)

        ' Dispose of sub components (controls which are not children of Controls - collection)
        DisposeAreas()

        'Dispose and reset the timer for restarting a KeepCycle
        If Me.m_ReStartCyclicRefreshTimer IsNot Nothing Then
            Me.m_ReStartCyclicRefreshTimer.Dispose()
        End If
        ' Because the field is declared WithEvents, assigning Nothing also detaches the Tick
        ' handler, so a tick already queued cannot reach m_ReStartCyclicRefreshTimer_Tick.
        Me.m_ReStartCyclicRefreshTimer = Nothing

        m_GUIMirror = Nothing
        m_GUIDataServer = Nothing
        m_NavigationRootNode = Nothing
        m_DataSetRootNode = Nothing
        m_SelectedNavigationNode = Nothing
        Me.m_ParameterActionId = String.Empty
        Me.m_ParameterInAction = Nothing
        ' Only the list is cleared here. Releasing the protection on the parameters themselves is
        ' done by ResetParametersProtectedByEdit, which CanCloseGUIControl calls just before this
        ' method.
        Me.m_ParametersProtectedByEdit.Clear()
    End Sub

    'Trace information
    Private Function GetAssemblyTitle(ByVal aAssembly As System.Reflection.Assembly) As String
        ' When the assembly has no AssemblyTitleAttribute, GetCustomAttribute returns Nothing and
        ' reading .Title throws. The catch then falls back to the assembly's short name, so the
        ' result is never Nothing for a valid assembly.
        Dim lRetValue As String
        Try
            lRetValue = CType(System.Attribute.GetCustomAttribute(aAssembly, GetType(System.Reflection.AssemblyTitleAttribute)), System.Reflection.AssemblyTitleAttribute).Title
        Catch
            'default: name of the assembly
            lRetValue = aAssembly.GetName().Name
        End Try
        Return lRetValue
    End Function

    ''' <summary>
    ''' Same fallback as GetAssemblyTitle, applied to the assembly this class is compiled into.
    ''' </summary>
    Private Function GetMyAssemblyTitle() As String
        Dim lRetValue As String
        Try
            lRetValue = CType(System.Attribute.GetCustomAttribute _
                (System.Reflection.Assembly.GetExecutingAssembly(), GetType(System.Reflection.AssemblyTitleAttribute)) _
                , System.Reflection.AssemblyTitleAttribute).Title
        Catch ex As Exception
            'default: name of the assembly
            lRetValue = Me.GetType().Assembly.GetName().Name
        End Try
        Return lRetValue

    End Function

    ''' <summary>
    ''' Applies each entry of the general table. Every key is either applied, rejected as an invalid
    ''' value or reported as unknown. Values are trimmed before parsing. Enumeration order is that
    ''' of the Hashtable, so the order in which keys are applied is not defined.
    ''' </summary>
    Private Sub SetConfiguration(ByVal aConfEntries As Hashtable, ByVal applPath As String)
        For Each lKey As String In aConfEntries.Keys
            Dim lConfEntry As String = aConfEntries.Item(lKey).ToString().Trim()
            Dim lConfEntryApplied As Boolean = False
            Dim bUnknown As Boolean = False
            Select Case lKey
                Case "BACKCOLOR"
                    Dim lColor As Color = CGUIHelpers.ColorFromConfiguration(lConfEntry)
                    ' An empty colour means the text was not understood. The entry then stays
                    ' unapplied and is traced as invalid.
                    If Not lColor.IsEmpty Then
                        Me.BackColor = lColor
                        lConfEntryApplied = True

                    End If
                Case "FONT"
                    Dim lFont As System.Drawing.Font = CGUIHelpers.FontFromConfiguration(lConfEntry)
                    If lFont IsNot Nothing Then
                        Me.Font = lFont
                        ' Mono scales the docked panels to the new font without laying them out again.
                        Me.PerformLayout()
                        lConfEntryApplied = True
                    End If
                Case "FRAME_WIDTH"
                    Try
                        ' One integer becomes the padding on all four sides. Example: "4" gives 4
                        ' pixels everywhere. Non-numeric text throws and is traced as invalid.
                        Me.DockPadding.All = Integer.Parse(lConfEntry)
                        lConfEntryApplied = True
                    Catch ex As Exception
                        'lConfEntry has wrong format
                    End Try
                Case "HOR_AREA_SPACE"

                    ' Up to four comma-separated integers: ident border height, middle top
                    ' padding, action border height, middle bottom padding. Example: "8" sets all
                    ' four to 8. "8,4" gives height 8 and top 4, with bottom and bottom padding 0.
                    ' "8,4,2,6" sets each one separately.
                    Dim lArr As String() = lConfEntry.Split(New Char() {","c})
                    Dim lCount As Integer = lArr.Length
                    Dim lHeight, lTop, lBottom, lBottomPadding As Integer
                    If lCount >= 1 Then
                        Try
                            lHeight = Integer.Parse(lArr(0))
                            If lCount = 1 Then
                                lTop = lHeight
                                lBottom = lHeight
                                lBottomPadding = lHeight
                            Else
                                If lCount > 1 Then
                                    lTop = Integer.Parse(lArr(1))
                                End If
                                If lCount > 2 Then
                                    lBottom = Integer.Parse(lArr(2))
                                End If
                                If lCount > 3 Then
                                    lBottomPadding = Integer.Parse(lArr(3))
                                End If
                            End If
                            lConfEntryApplied = True
                        Catch ex As Exception
                            'lConfEntry has wrong format
                        End Try
                    End If
                    ' These assignments run even when parsing threw, using the values parsed
                    ' before the failure and zero for the rest. A zero height also hides the
                    ' corresponding border panel.
                    pnlIdentBottomBorder.Height = lHeight
                    pnlIdentBottomBorder.Visible = (lHeight > 0)

                    pnlActionTopBorder.Height = lBottom
                    pnlActionTopBorder.Visible = (lBottom > 0)

                    pnlMiddle.DockPadding.Top = lTop
                    pnlMiddle.DockPadding.Bottom = lBottomPadding

                Case "SPLITTER_WIDTH"
                    Try
                        Me.Splitter1.Width = Integer.Parse(lConfEntry)
                        lConfEntryApplied = True
                    Catch ex As Exception
                        'lConfEntry has wrong format
                    End Try
                Case "OLD_CYCLIC_REFRESH"
                    Try
                        ' Any valid boolean counts as applied. Only True produces the warning; the
                        ' setting has no other effect.
                        If Boolean.Parse(lConfEntry) Then
                            Me.TraceMessage("Setting OLD_CYCLIC_REFRESH is no longer supported. Setting is ignored.", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Warning)

                        End If
                        lConfEntryApplied = True
                    Catch ex As Exception
                        'lConfEntry has wrong format
                    End Try
                Case "ONLINE_AUTO_ACTION"
                    Try
                        ' Enum.Parse is reached through the enum type with ignoreCase = True.
                        ' SetMainConfiguration runs after this method in InitGUIControl, so a
                        ' value in the main table replaces the one set here.
                        m_OnlineAutoAction = CType(OnlineAutoAction.Parse(GetType(OnlineAutoAction), lConfEntry, True), OnlineAutoAction)
                        lConfEntryApplied = True
                    Catch ex As Exception
                        'lConfEntry has wrong format
                    End Try
                Case Else
                    bUnknown = True
            End Select

            ' The table name traced in the message comes from the eMain enum member. Unknown keys
            ' are traced at ErrorLevel1, and known keys with bad values at ErrorLevel2.
            If Not lConfEntryApplied Then
                Dim lColumnName As String = System.Enum.GetName(GetType(TableNames), TableNames.eMain)
                If bUnknown Then
                    Me.TraceMessage(String.Format(CGUIMessages.Item(CGUIMessages.Keys.CONFIGURATION_ENTRY_UNKNOWN), lColumnName, lKey), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.ErrorLevel1)
                Else
                    Me.TraceMessage(String.Format(CGUIMessages.Item(CGUIMessages.Keys.CONFIGURATION_ENTRY_INVALID), lColumnName, lKey), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.ErrorLevel2)
                End If
            End If
        Next lKey
    End Sub

    Private Sub SetGUIConfiguration(ByVal aDataServer As IGUIDataServer)
        ' An empty or missing table leaves every default in place.
        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eMain), False)
        If lConfEntries IsNot Nothing AndAlso lConfEntries.Count > 0 Then
            'Set errors
            Me.SetConfiguration(lConfEntries, aDataServer.Mirror.Environment.ApplicationPath)
        End If

    End Sub

    Private Sub SetMainConfiguration(ByVal aDataServer As IGUIDataServer)
        ' Reads three optional keys. Each is applied only when present, and bad values leave the
        ' previous setting unchanged.
        Dim lConfEntries As Hashtable = aDataServer.GetMainTableEntries()
        If lConfEntries IsNot Nothing Then
            If lConfEntries.ContainsKey("KEEP_CYCLING") Then
                Dim lKeepCyclNode As Object = lConfEntries("KEEP_CYCLING")
                Dim lValue As String = lKeepCyclNode.ToString()
                ' Case-insensitive comparison with "True"/"False". Any other text, such as "yes",
                ' leaves m_KeepCycling unchanged.
                If String.Compare(lValue, Boolean.FalseString, True) = 0 Then
                    Me.m_KeepCycling = False
                ElseIf String.Compare(lValue, Boolean.TrueString, True) = 0 Then
                    Me.m_KeepCycling = True
                End If
            End If
            If lConfEntries.ContainsKey("ONLINE_AUTO_ACTION") Then
                Dim lOnlineAutoActionNode As Object = lConfEntries("ONLINE_AUTO_ACTION")
                Dim Value As String = lOnlineAutoActionNode.ToString()
                Try
                    ' A value that cannot be parsed is ignored silently, unlike the same key in
                    ' the general table, where it is traced.
                    m_OnlineAutoAction = CType(OnlineAutoAction.Parse(GetType(OnlineAutoAction), Value, True), OnlineAutoAction)
                Catch ex As Exception
                    'lConfEntry has wrong format
                End Try
            End If
            If lConfEntries.ContainsKey("DTM_INFO_FUNCTION") Then
                Dim lDtmInfoFunctionNode As Object = lConfEntries("DTM_INFO_FUNCTION")
                Me.m_DtmInfoFunction = lDtmInfoFunctionNode.ToString()
            End If
        End If
    End Sub

    Private Sub EnableInfoFunction()
        If ToolBar IsNot Nothing Then
            ' Enabled when an info function is configured and either it names another function, or
            ' it names this function and the selection is not the navigation root. Example: with
            ' m_DtmInfoFunction equal to FunctionId and the root selected, the button is disabled,
            ' because the click handler would open that same root node.
            ToolBar.Buttons(ToolBarButtons.InfoFunction.ToString()).Enabled = (m_DtmInfoFunction <> "" AndAlso
                                                                                 (m_DtmInfoFunction <> FunctionId OrElse
                                                                                 (m_NavigationRootNode IsNot Nothing AndAlso m_SelectedNavigationNode IsNot Nothing AndAlso
                                                                                 m_NavigationRootNode.Key <> m_SelectedNavigationNode.Key)))
        End If
    End Sub

    ''' <summary>
    ''' Resolves the key through the mirror and stores the group as the new selection before
    ''' broadcasting. The info button state and the event data therefore both refer to the new node.
    ''' A key the mirror does not know stores whatever GetGroup returns.
    ''' </summary>
    Private Function AfterGUISelectedNode(ByVal aSelectedNodeKey As String) As Boolean
        Dim lEventData As New CNavigationAreaEventData( _
            CNavigationAreaEventData.eId.AfterGUISelectedNode, Me.m_GUIDataServer)
        Me.m_SelectedNavigationNode = Me.m_GUIMirror.GetGroup(aSelectedNodeKey)
        Me.EnableInfoFunction()
        lEventData.NavigationNode = Me.m_SelectedNavigationNode
        If (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Asks the navigation area to show this node as selected. Success means the broadcast returned
    ''' CanExecuted.
    ''' </summary>
    Private Function SelectNode(ByVal aSelectedNode As IGUINavigationNode) As Boolean
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationAreaEventData( _
            MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationAreaEventData.eId.UpdateSelectedNode, Me.m_GUIDataServer)
        lEventData.NavigationNode = aSelectedNode
        If (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted) Then
            Return True
        Else
            Return False
        End If

    End Function


    Private Function ChangedGUIUpdateNodeStates() As Boolean
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationAreaEventData( _
            MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationAreaEventData.eId.ChangeGUIUpdateNodeStates)
        If (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns False without broadcasting while no data set root exists. The dirty flag is cleared
    ''' before the broadcast, so an edit made during the broadcast marks the states dirty again.
    ''' </summary>
    Private Function UpdateNodeStates() As Boolean
        'n.b. Perhaps the navigation graph must be created
        If Me.m_DataSetRootNode Is Nothing Then
            Return False
        End If
        Me.m_bNodeStatesDirty = False
        Return Me.ChangedGUIUpdateNodeStates()

    End Function

    ''' <summary>
    ''' aCyclicUpdate travels in the event data so that painters can tell a cyclic update apart from
    ''' a final refresh after a cycle has stopped.
    ''' </summary>
    Private Function UpdateParameterStates(ByVal aCyclicUpdate As Boolean) As Boolean
        Dim lEventData As New CGUIControlEventData(MIDETRA.DTM.GUI.Pattern.Mediator.CGUIEventData.eId.UpdateParameterStates)
        lEventData.CyclicUpdate = aCyclicUpdate
        If (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function UpdateParameterActionDone() As Boolean
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData(MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData.eId.UpdateParameterActionDone)
        Return (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)
    End Function

    ''' <summary>
    ''' SetIdentificationLanguage sends the same ident table with the SetLanguage id. The result of
    ''' this broadcast is ignored.
    ''' </summary>
    Private Sub SetIdentificationData(ByVal aDataServer As IGUIDataServer)
        Dim lEventData As New CIdentEventData( _
            CIdentEventData.eId.SetConfig, aDataServer)
        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eIdent), False)

        lEventData.ConfigurationEntries = lConfEntries
        Me.DataExchange(lEventData, Nothing)
    End Sub

    Private Sub SetIdentificationLanguage(ByVal aDataServer As IGUIDataServer)
        Dim lEventData As New CIdentEventData( _
            CIdentEventData.eId.SetLanguage, aDataServer)
        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eIdent), False)

        lEventData.ConfigurationEntries = lConfEntries
        Me.DataExchange(lEventData, Nothing)
    End Sub

    ''' <summary>
    ''' This table is requested with the second argument True, unlike the other area tables, and the
    ''' application path is added to the event data.
    ''' </summary>
    Private Sub SetOfflineParametersWarningData(ByVal aDataServer As IGUIDataServer)
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
            MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.SetOfflineDataStateConfig, aDataServer)
        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eOfflineParameters), True)

        lEventData.ConfigurationEntries = lConfEntries
        lEventData.ApplicationPath = aDataServer.Mirror.Environment.ApplicationPath()
        Me.DataExchange(lEventData, Nothing)
    End Sub

    Private Sub SetOfflineParametersWarningLanguage(ByVal aDataServer As IGUIDataServer)
        ' The offline data refreshes its own language texts before the warning area is told to
        ' reload them.
        aDataServer.OfflineParameters_Data.UpdateLanguage()
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
            MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.SetOfflineDataStateLanguage, aDataServer)
        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eOfflineParameters), True)

        lEventData.ConfigurationEntries = lConfEntries
        Me.DataExchange(lEventData, Nothing)
    End Sub

    Private Sub SetToolbarData(ByVal aDataServer As IGUIDataServer)
        ' Whether printing is allowed for this function call is decided before the toolbar is
        ' configured, and it is passed into the event data together with IsOnline.
        Dim bIsFunctionPrintable As Boolean = aDataServer.Mirror.IsFunctionPrintable(Me.FunctionCall)

        Dim lEventData As New CToolBarEventData( _
            CToolBarEventData.eId.SetConfig, aDataServer, bIsFunctionPrintable, IsOnline)

        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eToolbar), False)

        lEventData.ConfigurationEntries = lConfEntries
        Me.DataExchange(lEventData, Nothing)

    End Sub

    Private Sub SetNavigationData(ByVal aDataServer As IGUIDataServer, ByVal aNavigationRootNode As IGUINavigationNode)
        ' Without a root node the navigation area stays unconfigured, but InitGUIControl carries
        ' on and then tries SelectNode with the same Nothing root.
        If aNavigationRootNode Is Nothing Then
            aDataServer.Mirror.Environment.LogErrorMessage("No navigation nodes!")
            TraceMessage("No navigation nodes!", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Warning)
            Exit Sub
        End If

        Dim lEventData As New MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationAreaEventData(
            MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationAreaEventData.eId.SetNavigationConfig, aDataServer, IsOnline)

        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eNavigation), False)

        lEventData.ConfigurationEntries = lConfEntries
        lEventData.NavigationNode = aNavigationRootNode
        Me.DataExchange(lEventData, Nothing)
    End Sub

    Private Sub SetApplicationData(ByVal aDataServer As IGUIDataServer)
        ' The application area receives the data server's ApplicationData object rather than the
        ' data server itself, plus the online flag, the appl table and the application path.
        Dim lAppMirror As IGUIApplicationArea = aDataServer.ApplicationData
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData(
            MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData.eId.SetApplicationData, lAppMirror, IsOnline)
        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eAppl), False)

        lEventData.ConfigurationEntries = lConfEntries
        lEventData.ApplicationPath = aDataServer.Mirror.Environment.ApplicationPath
        Me.DataExchange(lEventData, Nothing)

    End Sub


    Private Sub SetActionAreaData(ByVal aDataServer As IGUIDataServer)
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.ActionArea.CActionAreaEventData(
            MIDETRA.DTM.GUI.Controls.ActionArea.CActionAreaEventData.eId.SetActionAreaData, aDataServer, Me.IsOnline)

        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
            (System.Enum.GetName(GetType(TableNames), TableNames.eActionArea), False)

        lEventData.ConfigurationEntries = lConfEntries
        Me.DataExchange(lEventData, Nothing)
    End Sub


    Private Sub SetStatusBarData(ByVal aDataServer As IGUIDataServer)
        ' Without a status bar there is nothing to configure. GetStatusBarData fills the event
        ' data with the status bar panels before the table is attached.
        If StatusBar Is Nothing Then
            Exit Sub
        End If
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBarEventData(
            MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBarEventData.eId.SetStatusBarData, StatusBar.Panels)

        Me.GetStatusBarData(lEventData)

        Dim lConfEntries As Hashtable = aDataServer.GetTableEntries _
                    (System.Enum.GetName(GetType(TableNames), TableNames.eStatusBar), False)

        lEventData.ConfigurationEntries = lConfEntries
        lEventData.ApplicationPath = aDataServer.Mirror.Environment.ApplicationPath
        Me.DataExchange(lEventData, Nothing)
    End Sub


    ''' <summary>
    ''' When there is no status bar, Exit Function returns the Boolean default, False. Otherwise the
    ''' panel texts are refreshed through GetStatusBarData and the outcome of the broadcast is
    ''' returned.
    ''' </summary>
    Private Function SetStatusBarLanguage(ByVal aDataServer As IGUIDataServer) As Boolean
        If StatusBar Is Nothing Then
            Exit Function
        End If
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBarEventData(
            MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBarEventData.eId.SetStatusBarLanguage, StatusBar.Panels)

        Me.GetStatusBarData(lEventData)
        Return (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)
    End Function


    Private Function SetCommonLanguage(ByVal aDataServer As IGUIDataServer, ByVal aLanguageId As Integer) As Boolean
        Dim lEventData As New CGUIControlEventData(
            CGUIControlEventData.eId.SetLanguage, aDataServer)

        lEventData.LanguageId = aLanguageId
        Return (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)


    End Function

    ''' <summary>
    ''' The level stored in m_UserLevel is the one in the event data after the broadcast, not
    ''' necessarily aUserLevel.
    ''' </summary>
    Private Function SetUserLevel(ByVal aUserLevel As Integer) As Boolean
        Dim lEventData As New CGUIControlEventData(
            CGUIControlEventData.eId.SetUserLevel, aUserLevel)

        Dim bOk As Boolean = (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)
        Me.m_UserLevel = lEventData.UserLevel

        Return bOk

    End Function

    Private Function SetFDTUserRole(ByVal aFDTUserRole As UserRoleStates) As Boolean
        Dim lEventData As New CGUIControlEventData(
            CGUIControlEventData.eId.SetFDTUserRole, aFDTUserRole)


        Return (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function

    ''' <summary>
    ''' Repeated calls with the same value return True and broadcast nothing. On a switch to
    ''' inactive, the state is set before the cleanup, so that the ExecOnlineAutoAction reached
    ''' through SetReadWriteActionDone sees Inactive and does nothing. Pending reads or writes are
    ''' then closed as failed, cyclic refresh is stopped and progress is cleared with -1. The auto
    ''' action at the end can run only after a switch to Active.
    ''' </summary>
    Private Function SetCommunication(ByVal aSetCommunication As Boolean) As Boolean
        If aSetCommunication Then
            If Me.m_CurrentCommunicationState = CommunicationState.Active Then
                Return True
            Else
                Me.m_CurrentCommunicationState = CommunicationState.Active
            End If
        Else
            If Me.m_CurrentCommunicationState = CommunicationState.Inactive Then
                Return True
            Else
                Me.m_CurrentCommunicationState = CommunicationState.Inactive
            End If

            If Me.m_SelectedNavigationNode IsNot Nothing Then
                ' With InvokeId passed (no token part), SetReadWriteActionDone re-enables the
                ' screen and resets the pressed button without any message-box trace.
                If Me.ToolBar.Buttons(ToolBarButtons.ReadParameter.ToString()).Pushed Then
                    Me.SetReadWriteActionDone(True, Me.InvokeId, False)
                End If
                If Me.ToolBar.Buttons(ToolBarButtons.WriteParameter.ToString()).Pushed Then
                    Me.SetReadWriteActionDone(False, Me.InvokeId, False)
                End If
            End If
            If Me.m_CyclicRefreshIds.Count > 0 Then
                Me.StopCyclicRefresh()
            End If
            Me.SetProcessProgress(-1)
        End If
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetCommunication, aSetCommunication)

        Dim bResult As Boolean = _
            (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)
        ' The offline warning state is refreshed after every real change of communication,
        ' regardless of bResult.
        Dim lOwlEventData As New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
            MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.UpdateWarningState)

        Me.DataExchange(lOwlEventData, Nothing)

        Me.ExecOnlineAutoAction()

        Return bResult

    End Function

    ''' <summary>
    ''' The warning area is refreshed before the connection state is broadcast, and only the second
    ''' broadcast decides the result.
    ''' </summary>
    Private Function SetConnectionState(ByVal aConnectionState As ConnectionStates) As Boolean
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetConnectionState, aConnectionState)

        Dim lOwlEventData As New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
            MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.UpdateWarningState)
        Me.DataExchange(lOwlEventData, Nothing)

        Return _
            (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function

    Private Function SetCommunicationInProgressState(ByVal aCommunicationInProgressState As CommunicationInProgressStates) As Boolean
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetCommunicationInProgressState, aCommunicationInProgressState)

        Return _
            (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function

    Private Function SetDataSourceState(ByVal aDataSourceState As DataSourceStates) As Boolean
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetDataSourceState, aDataSourceState)

        ' Only an explicit DidNotExecute counts as failure here; any other result continues to the
        ' lock step.
        If Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.DidNotExecute Then Return False

        'Lock the GUI if a source data change starts
        Select Case aDataSourceState
            Case DataSourceStates.eGuiSourceChangeStared, _
                 DataSourceStates.eDeviceSourceChangeStared, _
                 DataSourceStates.eDataSourceChangeFailed, _
                 DataSourceStates.eDataSourceChangeInterrupted
                ' Starting, failing or interrupting a data source change locks the screen once.
                ' Other states, including a finished change, neither lock nor unlock here;
                ' unlocking is left to GuiUnLock calls.
                If Me.m_nLocked = 0 Then Me.GuiLock()
        End Select

        Return True
    End Function

    Private Function SetInstanceDataSetState(ByVal aInstanceDataSetState As InstanceDataSetStates) As Boolean
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetInstanceDataSetState, aInstanceDataSetState)


        Return _
            (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function

    Private Function SetDeviceDiagnosisState(ByVal aDeviceDiagnosisState As DeviceDiagnosisStates) As Boolean
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetDeviceDiagnosisState, aDeviceDiagnosisState)

        Return _
            (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function


    ''' <summary>
    ''' SetCommunication passes -1 to clear the progress display when communication stops.
    ''' </summary>
    Private Function SetProcessProgress(ByVal aPercent As Short) As Boolean
        Dim lEventData As New CGUIControlEventData( _
        CGUIControlEventData.eId.SetProcessProgress, aPercent)

        Return _
            (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function

    Private Function CyclicUpdateParameterAndNodeStates(ByVal aCyclicUpdate As Boolean) As Boolean


        ' Both updates run even if the first fails, and the result is True only when both
        ' succeeded.
        Dim lResultParameters As Boolean = Me.UpdateParameterStates(aCyclicUpdate)
        Dim lResultNodes As Boolean = Me.UpdateNodeStates()
        Return lResultParameters And lResultNodes

    End Function


    ''' <summary>
    ''' Builds the communication id of a parameter action. Example: InvokeId "F1" and parameter
    ''' "Temp" give "F1.Temp". Without a parameter the plain InvokeId is returned.
    ''' </summary>
    Private Function GetGuiNodeParameterId(ByVal aGuiId As String, _
        ByVal aNode As IGUINavigationNode, _
        ByVal aParameter As IGUIParameter) As String

        If aParameter IsNot Nothing Then
            Return aGuiId + "." + aParameter.Name()
        Else
            Return aGuiId
        End If
    End Function


    ''' <summary>
    ''' The screen is disabled and the action remembered only after the mirror accepted the request.
    ''' A rejected request leaves the state untouched and returns False. Only one action is tracked,
    ''' so starting a second one overwrites the stored id.
    ''' </summary>
    Private Function DoParameterAction(ByVal aParameter As IGUIParameter) As Boolean
        'The communication context
        Dim lParameterActionId As String = Me.GetGuiNodeParameterId(Me.InvokeId, m_SelectedNavigationNode, aParameter)
        If Not Me.m_GUIMirror.DoParameterAction(lParameterActionId, aParameter) Then
            Return False
        End If
        Me.GuiDisable()
        Me.m_ParameterActionId = lParameterActionId
        Me.m_ParameterInAction = aParameter
        Return True

    End Function


    Private Function SetParameterActionDone(ByVal astrParameterActionId As String) As Boolean
        ' An empty or foreign id does not end the pending action. It only refreshes the
        ' application area, and the disable counter stays as it is.
        If (astrParameterActionId = String.Empty) _
            OrElse (Me.m_ParameterActionId <> astrParameterActionId) Then

            Return Me.UpdateParameterActionDone()
        End If
        ' Releases the edit protection of the finished parameter before enabling the screen,
        ' balancing the GuiDisable in DoParameterAction.
        Me.ResetParametersProtectedByEdit(Me.m_ParameterInAction)

        Me.GuiEnable()

        Me.m_ParameterActionId = String.Empty
        Me.m_ParameterInAction = Nothing

        Dim bResult As Boolean = True

        If (Not Me.UpdateParameterActionDone()) Then
            bResult = False
        End If

        ' CheckExitGUIControlsAfterCommFinished returns False, so the auto action check runs after
        ' every matching completion.
        If Not CheckExitGUIControlsAfterCommFinished() Then
            Me.ExecOnlineAutoAction()
        End If

        Return bResult

    End Function

    Private Function SetDoParameterAction() As Boolean
        Dim lEventData As New MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData(
            MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData.eId.DoParameterAction)
        Return (Me.DataExchange(lEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

    End Function

    ''' <summary>
    ''' Returns False without side effects when there is no node or the mirror rejects the request.
    ''' On success the screen is disabled until SetReadWriteActionDone. A read first releases all
    ''' edit protections so that the values read can overwrite every field.
    ''' </summary>
    Private Function ReadWriteGroupParameter(ByVal aReadRequest As Boolean, _
        ByVal aNode As IGUINavigationNode, _
        ByVal astrAspect As String, _
        ByVal aWithChilds As Boolean, _
        Optional ByVal aToken As String = Nothing) As Boolean

        If aNode Is Nothing Then Return False

        Dim lNodeId As String = aNode.Key

        Dim id As String = Me.InvokeId


        ' In VB a Nothing string compares equal to "", so an omitted token leaves the id
        ' unchanged. Example: InvokeId "F1" with token "T7" gives "F1.T7".
        If aToken <> "" Then
            id = id + "." + aToken
        End If


        If aReadRequest Then
            If Not Me.m_GUIMirror.ReadGroupParameter(id, lNodeId, astrAspect, aWithChilds) Then
                Return False
            End If
            Me.ResetParametersProtectedByEdit()
        Else
            If Not Me.m_GUIMirror.WriteGroupParameter(id, lNodeId, astrAspect, aWithChilds) Then
                Return False
            End If

        End If

        Me.GuiDisable()

        Return True
    End Function

    Private Function SetReadWriteActionDone(ByVal aReadRequest As Boolean, ByVal astrCommRequestedByGuiId As String, ByVal abSuccess As Boolean) As Boolean

        ' Splits at the first dot. Example: "F1.T7" gives token "T7" and id "F1", and the
        ' application area is told to trace the result for T7 with abSuccess. An id without a dot
        ' skips the trace.
        Dim iFirstPointIndex As Integer = astrCommRequestedByGuiId.IndexOf("."c)
        If iFirstPointIndex >= 0 Then
            Dim strToken As String = astrCommRequestedByGuiId.Substring(iFirstPointIndex + 1)
            astrCommRequestedByGuiId = astrCommRequestedByGuiId.Substring(0, iFirstPointIndex)
            Dim lApplEventData As New MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData(
                MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplAreaEventData.eId.SetProcessMsgBoxTrace, strToken, abSuccess)
            Me.DataExchange(lApplEventData, Nothing)
        End If


        Dim lButton As CToolBarButton
        If aReadRequest Then
            lButton = Me.ToolBar.Buttons(ToolBarButtons.ReadParameter.ToString())
        Else
            lButton = Me.ToolBar.Buttons(ToolBarButtons.WriteParameter.ToString())
            ' A finished write releases every edit protection; for reads this already happened
            ' when the read started.
            Me.ResetParametersProtectedByEdit()
        End If


        Dim lToolBarEventData As New MIDETRA.DTM.GUI.Controls.ToolBar.CToolBarEventData(
            MIDETRA.DTM.GUI.Controls.ToolBar.CToolBarEventData.eId.SetPushedToolbarButtonState, lButton)

        ' The screen is enabled before the toolbar button is reset, so that the counter is
        ' released even if that broadcast fails.
        Me.GuiEnable()

        Dim bOk As Boolean = (Me.DataExchange(lToolBarEventData, Nothing) = CGUIEventData.eResult.CanExecuted)

        ' As in SetParameterActionDone, the auto action check runs after every completion, which
        ' is how LoadOnceCycle moves from the upload stage to cycling.
        If Not CheckExitGUIControlsAfterCommFinished() Then
            Me.ExecOnlineAutoAction()
        End If

        Return bOk

    End Function

    '''<summary>Returns the CyclicRefreshId running on a dir
    '''</summary>
    Private Function GetCyclicRefreshIdOfDir(ByVal aNodeId As String) As String

        ' Linear search over the active refreshes. It returns the first id watching aNodeId, or an
        ' empty string when none does, which callers treat as "no refresh on this node".
        If Me.m_CyclicRefreshIds.Count > 0 Then

            For Each lId As String In Me.m_CyclicRefreshIds.Keys

                Dim lCyclicRefreshInfo As CyclicRefreshInfo = CType(Me.m_CyclicRefreshIds(lId), CyclicRefreshInfo)
                If lCyclicRefreshInfo.NodeId = aNodeId Then
                    Return lId

                End If

            Next

        End If

        Return String.Empty

    End Function
    'Toggle cyclic refresh
    '
    Private Function ToggleCyclicRefresh(ByVal nMilliseconds As Integer, _
        ByVal astrGroupId As String, _
        ByVal astrAspect As String, _
        ByVal aReadChilds As Boolean) As Boolean

        ' The caller's aReadChilds is replaced by False here, so the mirror is always asked to
        ' refresh the group without its children. A positive interval starts or continues a
        ' refresh; 0 requests a stop.
        aReadChilds = False

        Dim lCyclicRefreshId As String = Me.GetCyclicRefreshIdOfDir(astrGroupId)
        ' An existing refresh on the same group is reused rather than duplicated, so starting
        ' twice on one node keeps one table entry.
        Dim blGenerateId As Boolean = (lCyclicRefreshId = String.Empty)
        'Another cyclic refresh continue

        If blGenerateId Then
            If nMilliseconds > 0 Then
                lCyclicRefreshId = Guid.NewGuid.ToString()
                Dim lCyclicRefreshInfo As New CyclicRefreshInfo
                lCyclicRefreshInfo.NodeId = astrGroupId
                Me.m_CyclicRefreshIds.Add(lCyclicRefreshId, lCyclicRefreshInfo)
            Else
                ' A stop request for a group with no active refresh has nothing to do and counts
                ' as success.
                Return True
            End If

        End If

        If Not Me.m_GUIMirror.CyclicRefreshGroupParameter(nMilliseconds, lCyclicRefreshId, _
            astrGroupId, astrAspect, aReadChilds) Then

            ' On a rejected start, only an id created by this call is removed; an id reused from
            ' an earlier start is left in place.
            If nMilliseconds > 0 Then
                If blGenerateId Then
                    If Me.m_CyclicRefreshIds.ContainsKey(lCyclicRefreshId) Then
                        Me.m_CyclicRefreshIds.Remove(lCyclicRefreshId)
                        TraceMessage("Cyclic Refresh was rejected to start; generated CyclicRefreshId removed: " + lCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)

                    End If
                End If
                Return False

            Else 'Stop cyclic refresh
                ' The mirror refused the stop, so no stop callback will come. The entry is
                ' therefore closed here at once.
                Me.SetCyclicRefreshStopped(lCyclicRefreshId)
                Return True

            End If

        Else
            If nMilliseconds = 0 Then
                'GUI cannot stop the Toolbar button is blocked busy
                Dim lCyclicRefreshInfo As CyclicRefreshInfo = CType(Me.m_CyclicRefreshIds(lCyclicRefreshId), CyclicRefreshInfo)
                lCyclicRefreshInfo.ToBeStopped = True
                Me.m_CyclicRefreshIds(lCyclicRefreshId) = lCyclicRefreshInfo
                TraceMessage("Cyclic Refresh requested to stop; CyclicRefreshId = " + lCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
            Else
                TraceMessage("Cyclic Refresh started; CyclicRefreshId = " + lCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
                'Cyclic refresh push state is set by ToolBar
            End If

        End If

        Return True
    End Function


    Private Sub StopCyclicRefresh()
        If Me.m_SelectedNavigationNode IsNot Nothing Then
            ' Stops the refresh on whatever node is selected at the time of the call. UpdateGUI
            ' therefore calls this before AfterGUISelectedNode changes the selection.
            Me.ToggleCyclicRefresh(0, Me.m_SelectedNavigationNode.Key, "", False)
        End If

    End Sub

    Private Sub ReStartCyclicRefresh()
        ' Restarting waits one second on the timer. The tick handler decides, from m_KeepCycling,
        ' between restarting and releasing the button.
        Me.m_ReStartCyclicRefreshTimer.Interval = 1000
        Me.m_ReStartCyclicRefreshTimer.Start()

    End Sub


    'Toggle cyclic refresh
    '
    Private Sub SetCyclicRefreshStopped(ByVal aCyclicRefreshId As String)

        ' Closes a refresh entry that will receive no further callback. An id that is not in the
        ' table is ignored.
        If Me.m_CyclicRefreshIds.ContainsKey(aCyclicRefreshId) Then
            Dim lCyclicRefreshInfo As CyclicRefreshInfo = CType(Me.m_CyclicRefreshIds(aCyclicRefreshId), CyclicRefreshInfo)
            If lCyclicRefreshInfo.DirectoryChanged Then

                ' A refresh stopped by a node change is removed at once. With m_KeepCycling set,
                ' the method returns here, leaving the button pressed and the edit protections in
                ' place for the restart timer.
                Me.m_CyclicRefreshIds.Remove(aCyclicRefreshId)
                TraceMessage("Cyclic Refresh stopped immediately: / directory changed ; aCyclicRefreshId = " + aCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
                If Not Me.m_KeepCycling Then

                    Me.ToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Pushed = False

                Else
                    Return

                End If

            Else
                TraceMessage("Cyclic Refresh stopped immediately: / NO directory changed ; aCyclicRefreshId = " + aCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
                Me.ToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Pushed = False

            End If

            ' Common cleanup for the remaining paths. The entry may already be gone after the
            ' directory-change branch, which Hashtable.Remove tolerates.
            Me.ResetParametersProtectedByEdit()
            Me.m_CyclicRefreshIds.Remove(aCyclicRefreshId)
            Me.CyclicUpdateParameterAndNodeStates(False)

        End If

    End Sub


    'Toggle cyclic refresh
    '
    Private Function SetCyclicRefreshDone(ByVal aCyclicRefreshContinued As Boolean, ByVal aCyclicRefreshId As String) As Boolean
        ' Called through GuiCyclicRefresh for every cycle. An id that is empty or not in the table
        ' is rejected with False before any state changes.
        If Not Me.IsValidCyclicRefreshId(aCyclicRefreshId) Then
            Return False
        End If

        ' Only the final callback of a cycle (continued = False) removes the entry. The
        ' ToBeStopped flag separates a stop this screen asked for from a stop ended by the data
        ' side.
        If Not aCyclicRefreshContinued Then
            If Me.m_CyclicRefreshIds.ContainsKey(aCyclicRefreshId) Then
                Dim lCyclicRefreshInfo As CyclicRefreshInfo = CType(Me.m_CyclicRefreshIds(aCyclicRefreshId), CyclicRefreshInfo)

                'Stopped by GUI
                If lCyclicRefreshInfo.ToBeStopped Then
                    ' With m_KeepCycling, a stop requested by the screen leaves the button pressed
                    ' and the protections in place, so the pending restart can continue without a
                    ' visible toggle.
                    If Not Me.m_KeepCycling Then
                        Me.ToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Pushed = False
                        Me.ResetParametersProtectedByEdit()
                    End If
                    Me.m_CyclicRefreshIds.Remove(aCyclicRefreshId)
                    TraceMessage("Cyclic Refresh stopped by GUI; aCyclicRefreshId = " + aCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)

                    'Stop by DataModel
                Else
                    Me.ToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Pushed = False
                    Me.ResetParametersProtectedByEdit()
                    Me.m_CyclicRefreshIds.Remove(aCyclicRefreshId)
                    TraceMessage("Cyclic Refresh stopped by DataModel; aCyclicRefreshId = " + aCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
                End If
            Else
                TraceMessage("Cyclic Refresh unknown CyclicRefreshId = " + aCyclicRefreshId + "; CyclicRefreshIds.Count = " + CStr(Me.m_CyclicRefreshIds.Count), System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.ErrorLevel1)

            End If
        End If

        ' Every valid callback refreshes parameter and node states. The cyclic flag is True for an
        ' intermediate cycle and False for the last one.
        Return Me.CyclicUpdateParameterAndNodeStates(aCyclicRefreshContinued)

    End Function

    ''' <summary>
    ''' Clears the protection flag on every parameter collected during cyclic refresh and empties
    ''' the list, so later refreshes may overwrite those values again.
    ''' </summary>
    Private Sub ResetParametersProtectedByEdit()
        For Each lParameter As IGUIParameter In Me.m_ParametersProtectedByEdit
            lParameter.SetProtectedByEdit(False)
        Next lParameter
        Me.m_ParametersProtectedByEdit.Clear()

    End Sub

    Private Sub ResetParametersProtectedByEdit(ByVal aParameterInAction As IGUIParameter)
        ' Releases only the given parameter. The others stay protected until a read, a write
        ' completion or the end of a cycle releases them all.
        If aParameterInAction.ProtectedByEdit Then
            aParameterInAction.SetProtectedByEdit(False)
        End If
        If Me.m_ParametersProtectedByEdit.Contains(aParameterInAction) Then
            Me.m_ParametersProtectedByEdit.Remove(aParameterInAction)
        End If

    End Sub

    ''' <summary>
    ''' Returns False, so every caller goes on to ExecOnlineAutoAction.
    ''' </summary>
    Private Function CheckExitGUIControlsAfterCommFinished() As Boolean
        Return False ' For the moment
    End Function

    Private Function ReadOrWriteOrActionIsActive() As Boolean
        ' Or evaluates all three operands. A pressed Read or Write button, or a pending parameter
        ' action, each count as active communication.
        If Me.ToolBar.Buttons(ToolBarButtons.ReadParameter.ToString()).Pushed Or _
                        Me.ToolBar.Buttons(ToolBarButtons.WriteParameter.ToString()).Pushed Or _
                        Me.m_ParameterActionId <> String.Empty Then

            Return True
        End If
        Return False

    End Function

    Private Function IsCanceledActiveCommunication() As Boolean
        ' Returning True allows closing. Locally the user is asked, with Cancel as the default
        ' button. Cancel keeps the screen open; OK cancels the communication, and a failed cancel
        ' is reported and keeps the screen open. Remotely the cancel is requested without asking
        ' and its result is ignored.
        If Not Me.m_GUIDataServer.IsRemote() Then
            If Me.m_GUIMirror.Environment.DisplayMessage(
            Me.m_GUIDataServer.GetLanguageText("GuiMsgCancelCommAtClose"), Nothing,
            MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button2, Nothing, Nothing) = DialogResult.Cancel Then

                Return False
            ElseIf Not Me.m_GUIMirror.CancelReadWriteParameter(Me.InvokeId) Then
                Me.m_GUIMirror.Environment.DisplayMessage(
                Me.m_GUIDataServer.GetLanguageText("GuiMsgCancelCommAtCloseFailed"), Nothing,
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button1, Nothing, Nothing)
                Return False
            End If
        Else
            Me.m_GUIMirror.CancelReadWriteParameter(Me.InvokeId)
        End If
        Return True

    End Function

    ''' <summary>
    ''' A refusal by any colleague blocks closing, unless AllowFinalPrepareToRelease has been
    ''' called. StopCyclicRefresh must run before DeregisterAndDispose, because it needs the mirror
    ''' and the selected node that the disposal clears.
    ''' </summary>
    Private Function CanCloseGUIControl() As Boolean
        'Let it just work
        If Me.ReadOrWriteOrActionIsActive() Then
            If Not Me.IsCanceledActiveCommunication() Then
                Return False
            End If

        End If

        Dim lEventData As New CGUIControlEventData(
            CGUIControlEventData.eId.CanCloseGUIControl)

        If Me.DataExchange(lEventData, Nothing) <> CGUIEventData.eResult.CanExecuted AndAlso Not Me.m_AllowFinalPrepareToRelease Then
            'Refused by some executant
            Return False
        End If


        ' From here on the close is committed. Colleagues are told to prepare for release, and the
        ' result of that broadcast is not checked.
        lEventData = New CGUIControlEventData(CGUIControlEventData.eId.PrepareToRelease)
        Me.DataExchange(lEventData, Nothing)
        Me.StopCyclicRefresh()
        Me.ResetParametersProtectedByEdit()

        Me.DeregisterAndDispose()

        Return True

    End Function

    Private Function TriggerUpload() As Boolean
        Dim lSelectedNode As IGUINavigationNode = Me.m_SelectedNavigationNode
        Dim lToolBar As CToolBar = Me.ToolBar
        ' Needs a selected node readable at the current user level, including its children.
        ' Otherwise no upload is attempted.
        If lSelectedNode Is Nothing OrElse Not lSelectedNode.IsReadable(Me.m_UserLevel, NodeChildOption.children) Then Return False


        Dim lButton As CToolBarButton = lToolBar.Buttons(ToolBarButtons.ReadParameter.ToString())
        ' Only a visible Read button that is not already pressed is used, so an upload in progress
        ' is not started twice. Success presses the button to mirror what a manual click would
        ' show.
        If lButton IsNot Nothing AndAlso lButton.Visible AndAlso (Not lButton.Pushed) Then
            Dim lAspect As String = ""
            If Me.ReadWriteGroupParameter(True, lSelectedNode, lAspect, True) Then
                lButton.Pushed = True
                Return True
            Else
                TraceMessage("Couldn't trigger data upload.", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.ErrorLevel1)
            End If

        End If
        Return False
    End Function

    Private Function StartCycle() As Boolean
        Dim lSelectedNode As IGUINavigationNode = Me.m_SelectedNavigationNode
        Dim lToolBar As CToolBar = Me.ToolBar
        ' Same preconditions as TriggerUpload. The interval is the one currently chosen on the
        ' toolbar.
        If lSelectedNode Is Nothing OrElse Not lSelectedNode.IsReadable(Me.m_UserLevel, NodeChildOption.children) Then Return False


        Dim lButton As CToolBarButton = lToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString())
        If lButton IsNot Nothing AndAlso lButton.Visible AndAlso (Not lButton.Pushed) Then

            Dim lAspect As String = ""
            If Me.ToggleCyclicRefresh(lToolBar.GetCyclicRefreshInterval(), lSelectedNode.Key, lAspect, False) Then
                lButton.Pushed = True
                Return True
            Else
                TraceMessage("Couldn't trigger cyclic update.", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.ErrorLevel1)
            End If

        End If
        Return False

    End Function

    Private Sub ExecOnlineAutoAction()
        ' All conditions must hold: online, an action configured and not yet completed,
        ' initialisation finished, communication active, screen unlocked and no read, write or
        ' action running. Callers can therefore invoke this freely after any state change.
        If Me.IsOnline AndAlso Me.m_OnlineAutoAction <> OnlineAutoAction.None AndAlso
        Me.m_OnlineAutoAction <> Me.m_CompletedOnlineAutoAction AndAlso
        Me.m_bInitCompleted AndAlso
        Me.m_CurrentCommunicationState = CommunicationState.Active AndAlso
        Me.m_nLocked = 0 AndAlso
        Not Me.ReadOrWriteOrActionIsActive Then

            Select Case Me.m_OnlineAutoAction
                Case OnlineAutoAction.StartCycle
                    ' The completion mark is set before StartCycle, so a failed start is not
                    ' retried on later calls.
                    Me.m_CompletedOnlineAutoAction = Me.m_OnlineAutoAction
                    Me.StartCycle()
                Case OnlineAutoAction.LoadOnce, OnlineAutoAction.LoadOnceCycle
                    ' For LoadOnceCycle the first call uploads and marks LoadOnce. After the read
                    ' completes, the next call finds LoadOnce and starts cycling. For plain
                    ' LoadOnce the mark equals the configured action after the first call, so
                    ' nothing follows.
                    If Me.m_CompletedOnlineAutoAction = OnlineAutoAction.LoadOnce Then
                        'The upload button for the root node is already pushed
                        Me.m_CompletedOnlineAutoAction = Me.m_OnlineAutoAction
                        Me.StartCycle()
                    Else
                        'The upload button for the root node will be pushed
                        Me.m_CompletedOnlineAutoAction = OnlineAutoAction.LoadOnce
                        If Not Me.TriggerUpload() Then
                            ' A failed upload marks the whole action complete, so LoadOnceCycle
                            ' then never starts cycling either.
                            Me.m_CompletedOnlineAutoAction = Me.m_OnlineAutoAction
                            Exit Sub
                        End If

                        'The upload button is set to be checked when the job was started.
                        'So the next time this sub is called
                        'm_OnlineAutoAction.LoadOnceCycle will be launched the
                        'sub must be left earlier by the if statement  'Me.m_CompletedOnlineAutoAction = OnlineAutoAction.LoadOnce'
                        ' Me.m_CompletedOnlineAutoAction <> OnlineAutoAction.LoadOnce

                    End If

            End Select
        End If

    End Sub
#End Region



#Region " CGUIControl - The mediator: UpdateGUI"

    ''' <summary>
    ''' Broadcast to all colleagues
    ''' </summary>
    ''' <param name="aEventData">Reference to a CGUIEventData object || Nothing in Visual Basic.</param>
    ''' <returns>eResult.DidExecute: when one colleague execute the command, eResult.DidNotExecute: when no colleague execute the command, eResult.CanExecute: when colleague can execute the command</returns>
    ''' <remarks>OVERRIDDING Function in CGUIMediator</remarks>
    Public Overrides Function UpdateGUI(ByVal aEventData As MIDETRA.DTM.GUI.Pattern.Mediator.CGUIEventData) As MIDETRA.DTM.GUI.Pattern.Mediator.CGUIEventData.eResult
        'Override Me for all colleagues not removed from GUI
        Dim lResult As CGUIEventData.eResult = CGUIEventData.eResult.CanExecuted
        ' Handles the requests colleagues send to the mediator. The result starts as CanExecuted
        ' and is lowered to DidNotExecute by cases that fail; ids not listed here return
        ' CanExecuted unchanged.
        Select Case aEventData.EventId
            Case CGUIEventData.eId.AfterGUISelectedNode 'from dtmNavigationArea
                Dim lData As Controls.NavigationArea.CNavigationAreaEventData = DirectCast(aEventData, Controls.NavigationArea.CNavigationAreaEventData)
                ' The button state is captured before stopping, because stopping may release the
                ' button. The captured value decides whether a restart is scheduled after the
                ' selection change.
                Dim lWasCyclicRefreshButtonPressed As Boolean = Me.ToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Pushed
                If lWasCyclicRefreshButtonPressed Then
                    'The directory is displayed in a different state
                    Dim lCyclicRefreshId As String = Me.GetCyclicRefreshIdOfDir(Me.m_SelectedNavigationNode.Key)
                    If Me.m_CyclicRefreshIds.ContainsKey(lCyclicRefreshId) Then
                        Dim lCyclicRefreshInfo As CyclicRefreshInfo = CType(Me.m_CyclicRefreshIds(lCyclicRefreshId), CyclicRefreshInfo)
                        lCyclicRefreshInfo.DirectoryChanged = True
                        Me.m_CyclicRefreshIds(lCyclicRefreshId) = lCyclicRefreshInfo
                    End If
                    Me.StopCyclicRefresh()
                End If
                If Not Me.AfterGUISelectedNode(lData.SelectedNodeKey()) Then
                    lResult = CGUIEventData.eResult.DidNotExecute
                Else
                    ' The event is raised only after the new selection is stored, so handlers see
                    ' the new node.
                    RaiseEvent NavigationAreaAfterSelected(lData.SelectedNodeIndex())
                    If lWasCyclicRefreshButtonPressed Then
                        Me.ReStartCyclicRefresh()
                    End If
                    If Not Me.UpdateNodeStates() Then
                        lResult = CGUIEventData.eResult.DidNotExecute
                    End If
                End If
            Case CGUIEventData.eId.SetVisibleNavigationArea
                ' Hiding the navigation area hides only the splitter here; the area itself is
                ' handled by its own colleague.
                If DirectCast(aEventData, Controls.NavigationArea.CNavigationAreaEventData).Hidden Then
                    Me.Splitter1.Visible() = False
                Else
                    Me.Splitter1.Visible() = True
                End If
            Case CGUIEventData.eId.SetSelectedActionButton
                Dim lData As Controls.ActionArea.CActionAreaEventData = DirectCast(aEventData, Controls.ActionArea.CActionAreaEventData)
                Me.ActionUpdateGUI(lData.Button)
            Case CToolBarEventData.eId.UpdateExternalControl
                Dim lData As CGUIControlEventData = DirectCast(aEventData, CGUIControlEventData)
                ' The derived control's CreateExternalControl result is returned through the event
                ' data. The base implementation gives Nothing.
                lData.IGUIDataControl = Me.CreateExternalControl(lData.IExternalControl)
            Case CToolBarEventData.eId.Clicked, CToolBarEventData.eId.Toggled
                'Button on the toolbar clicked
                If Me.m_SelectedNavigationNode Is Nothing Then
                    Return CGUIEventData.eResult.DidNotExecute
                End If
                Dim lNodeId As String = Me.m_SelectedNavigationNode.Key
                Dim lAspect As String = ""
                Dim lToolBarEventData As CToolBarEventData = DirectCast(aEventData, Controls.ToolBar.CToolBarEventData)
                Dim lButton As CToolBarButton = lToolBarEventData.Button
                Dim lMenuItem As MenuItem = lToolBarEventData.MenuItem
                Dim bReadWriteChilds As Boolean = False
                ' The second entry of a button's drop-down menu (Index 1) selects the variant that
                ' includes child groups. Only printing uses this flag in the cases below.
                If lMenuItem IsNot Nothing AndAlso lMenuItem.Index = 1 Then
                    bReadWriteChilds = True
                End If

                Dim bDone As Boolean

                Select Case lButton.Key
                    Case ToolBarButtons.CyclicRefresh.ToString()
                        ' Starts as DidNotExecute, so a rejected toggle tells the toolbar that the
                        ' button state did not take effect.
                        lResult = CGUIEventData.eResult.DidNotExecute

                        'Maybe some parameters (protected by edit ) are now unprotected
                        Me.ValidateGUIControl()

                        Dim nMilliseconds As Integer = 0
                        ' The toolbar has already changed the button state: pressed now means
                        ' start with the toolbar interval, released means stop (interval 0).
                        If lButton.Pushed Then
                            nMilliseconds = Me.ToolBar.GetCyclicRefreshInterval()
                        End If

                        bDone = Me.ToggleCyclicRefresh(nMilliseconds, lNodeId, lAspect, False)
                        If bDone Then

                            lResult = CGUIEventData.eResult.CanExecuted
                        End If

                    Case ToolBarButtons.PrintParameter.ToString()
                        'n.b. Perhaps some parameters (protected by edit ) are now unprotected
                        Me.ValidateGUIControl()

                        bDone = Me.m_GUIMirror.PrintGroupParameter(FunctionCall, lNodeId, bReadWriteChilds)
                        If Not bDone Then
                            lResult = CGUIEventData.eResult.DidNotExecute
                        End If
                    Case ToolBarButtons.ChangeLanguage.ToString()
                        'Maybe some parameters (protected by edit ) are now unprotected
                        Me.ValidateGUIControl()
                        ' The menu item index is used directly as the index into the mirror's
                        ' language id list. DidNotExecute is returned in every case.
                        Me.m_GUIMirror.SetCurrentLanguageId(Me.m_GUIMirror.LanguageIds()(lMenuItem.Index))
                        lResult = CGUIEventData.eResult.DidNotExecute

                    Case ToolBarButtons.ShowNavigationArea.ToString()
                        ' A pressed ShowNavigationArea button hides the splitter, and a released
                        ' one shows it again.
                        If lButton.Pushed Then
                            Me.Splitter1.Visible = False
                        Else
                            Me.Splitter1.Visible = True
                        End If

                    Case ToolBarButtons.ShowIdentArea.ToString()
                        If lButton.Pushed Then
                            Me.pnlIdentBottomBorder.Visible = False
                        Else
                            Me.pnlIdentBottomBorder.Visible = True
                        End If

                    Case ToolBarButtons.InfoFunction.ToString()
                        'Start the function defined in the INI file
                        If Me.m_DtmInfoFunction <> "" Then
                            ' When the info function is this same function, the navigation root is
                            ' opened instead of a function id; otherwise the other function is
                            ' opened with no node.
                            If Me.m_DtmInfoFunction <> Me.FunctionId Then
                                Me.OpenDTMFunctionNode(Me.m_DtmInfoFunction, String.Empty)
                            Else
                                Me.OpenDTMFunctionNode(String.Empty, Me.m_NavigationRootNode.Key)
                            End If
                        End If

                    Case ToolBarButtons.ExportView.ToString()
                        TakeSnapshot()
                End Select
            Case CGUIEventData.eId.PAdoParameterAction
                Dim lData As Controls.ApplicationArea.CApplAreaEventData = DirectCast(aEventData, Controls.ApplicationArea.CApplAreaEventData)
                If Not Me.DoParameterAction(lData.Parameter) Then
                    lResult = CGUIEventData.eResult.DidNotExecute
                End If

            Case CGUIEventData.eId.PAbeforeEditParameter
                ' The parameter or node performs its own pre-edit step under this screen's
                ' InvokeId. A refusal returns DidNotExecute to the application area.
                If Not DirectCast(aEventData, Controls.ApplicationArea.CApplAreaEventData).Parameter().DoPreEdit(Me.InvokeId) Then
                    lResult = CGUIEventData.eResult.DidNotExecute
                End If

            Case CGUIEventData.eId.PAbeforeEditGroup
                If Not DirectCast(aEventData, Controls.ApplicationArea.CApplAreaEventData).Node().DoPreEdit(Me.InvokeId) Then
                    lResult = CGUIEventData.eResult.DidNotExecute
                End If

            Case CGUIEventData.eId.PAafterEditGroup
                If Not DirectCast(aEventData, Controls.ApplicationArea.CApplAreaEventData).Node().DoPostEdit(Me.InvokeId) Then
                    lResult = CGUIEventData.eResult.DidNotExecute
                End If

            Case CGUIEventData.eId.PAeditParameter
                Dim applEvent As Controls.ApplicationArea.CApplAreaEventData = DirectCast(aEventData, Controls.ApplicationArea.CApplAreaEventData)

                'Protect Parameter Value being edited for not overriding the information 
                If m_CyclicRefreshIds.Count > 0 Then
                    applEvent.Parameter.SetProtectedByEdit(True)
                    If Not m_ParametersProtectedByEdit.Contains(applEvent.Parameter) Then
                        m_ParametersProtectedByEdit.Add(applEvent.Parameter)
                    End If
                End If

                If Not Me.m_GUIMirror.EditParameter(Me.InvokeId, applEvent.Parameter, applEvent.NewValue) Then
                    lResult = CGUIEventData.eResult.DidNotExecute
                Else
                    ' A successful edit can change node states, so they are marked for
                    ' recomputation at the next ValidateGUIControl.
                    Me.m_bNodeStatesDirty = True
                End If
            Case CGUIControlEventData.eId.Exception
                Dim lData As CGUIControlEventData = DirectCast(aEventData, CGUIControlEventData)
                Me.TraceException(lData.Exception, lData.Method)
            Case CGUIControlEventData.eId.TraceMessage
                Dim lData As CGUIControlEventData = DirectCast(aEventData, CGUIControlEventData)
                Me.TraceMessage(lData.Message, lData.Method, lData.Severity)
            Case CGUIControlEventData.eId.GuiCommunication
                lResult = CGUIEventData.eResult.DidNotExecute
                Dim lData As CGUICommEventData = DirectCast(aEventData, CGUICommEventData)
                Dim lGuiCommunicationRequest As GuiCommunicationRequest = lData.GuiCommunicationRequest
                Dim lNode As IGUINavigationNode = lData.IGUINavigationNode
                Dim bWithChilds As Boolean = False
                Dim bRead As Boolean = False
                ' ReadAll and WriteAll replace the node from the event with the data set root. The
                ' NodeChilds variants include children, and the NodeOnly variants do not. A
                ' request value not listed keeps the defaults, which behave like WriteNodeOnly.
                Select Case lGuiCommunicationRequest
                    Case GuiCommunicationRequest.ReadAll
                        bRead = True
                        bWithChilds = True
                        lNode = Me.m_DataSetRootNode
                    Case GuiCommunicationRequest.ReadNodeChilds
                        bRead = True
                        bWithChilds = True
                    Case GuiCommunicationRequest.ReadNodeOnly
                        bRead = True
                    Case GuiCommunicationRequest.WriteAll
                        bRead = False
                        bWithChilds = True
                        lNode = Me.m_DataSetRootNode
                    Case GuiCommunicationRequest.WriteNodeChilds
                        bRead = False
                        bWithChilds = True
                    Case GuiCommunicationRequest.WriteNodeOnly
                        bRead = False
                End Select

                Dim lAspect As String = ""

                'Maybe some parameters (protected by edit ) are now unprotected
                Me.ValidateGUIControl()
                'Read Or Write group parameters
                If Me.ReadWriteGroupParameter(bRead, lNode, lAspect, bWithChilds, lData.Token) Then
                    lResult = CGUIEventData.eResult.CanExecuted
                    Dim lButton As CToolBarButton
                    If bRead Then
                        lButton = Me.ToolBar.Buttons(ToolBarButtons.ReadParameter.ToString())
                        If lGuiCommunicationRequest = GuiCommunicationRequest.ReadAll Then
                            'The Dataset state cannot set until communication
                        End If

                    Else
                        lButton = Me.ToolBar.Buttons(ToolBarButtons.WriteParameter.ToString())
                    End If
                    If lButton IsNot Nothing Then
                        ' Pressing the button records that communication is running, which
                        ' ReadOrWriteOrActionIsActive and ExecOnlineAutoAction check.
                        lButton.Pushed = True
                    End If
                End If

        End Select
        Return lResult
    End Function

#End Region

#Region " CGUIControl interface methods of the mediator implemented by the client: IGUIControl"

#Region "--> load/unload the dtmGui through the client"
    ''' <summary>
    ''' Order matters: the general and main tables come first so that appearance and behaviour flags
    ''' are in place, then the user level, then each area. Both roots are fetched before navigation
    ''' and selection need them. The result is False when the mirror is missing or the initial
    ''' selection fails; the data server reference is kept even then.
    ''' </summary>
    Public Overridable Function InitGUIControl(ByVal aGUIDataServer As IGUIDataServer) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.InitGUIControl
        Me.TraceMessage("", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
        Me.m_GUIDataServer = aGUIDataServer
        Me.m_GUIMirror = aGUIDataServer.Mirror
        If m_GUIMirror Is Nothing Then Return False

        Me.SetGUIConfiguration(Me.m_GUIDataServer)
        Me.SetMainConfiguration(Me.m_GUIDataServer)
        ' Uses the mirror's user level so that the later readability checks have a value before
        ' any user level notification arrives.
        Me.SetUserLevel(Me.m_GUIMirror.UserLevel)


        Me.SetIdentificationData(Me.m_GUIDataServer)

        Me.SetToolbarData(Me.m_GUIDataServer)

        Me.m_DataSetRootNode = Me.m_GUIMirror.GetRootGroupOfFunction(Nothing)

        Me.m_NavigationRootNode = Me.m_GUIMirror.GetRootGroupOfFunction(Me.FunctionId)

        Me.SetNavigationData(Me.m_GUIDataServer, Me.m_NavigationRootNode)
        Me.SetApplicationData(Me.m_GUIDataServer)
        Me.SetOfflineParametersWarningData(Me.m_GUIDataServer)
        Me.SetActionAreaData(Me.m_GUIDataServer)
        Me.SetStatusBarData(Me.m_GUIDataServer)

        If Me.NodeId <> String.Empty Then 'to be overridden in derivered GUICOntrols
            If Not Me.SetGUISelectNode(Me.NodeId) Then
                Return False
            End If

        Else

            ' Without a NodeId override, the function's navigation root becomes the initial
            ' selection.
            If Not Me.SelectNode(Me.m_NavigationRootNode) Then
                Return False

            End If

        End If

        Return True

    End Function


    Public Overridable Sub InitGUIControlCompleted() _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.InitGUIControlCompleted
        ' From here on ExecOnlineAutoAction may run, and OnHandleCreated starts the region timer
        ' by itself if the handle is created later.
        Me.m_bInitCompleted = True
        If Me.OfflineParametersWarningArea IsNot Nothing Then
            Me.OfflineParametersWarningArea.SetIsOnlineDialog(Me.IsOnline)
        End If
        Me.ExecOnlineAutoAction()
        'The RegionTimer is created at the handle created event.
        '
        If m_RegionTimer IsNot Nothing Then
            ' The timer exists only if the handle was created before this call; in that case the
            ' hidden region is removed on its first tick.
            m_RegionTimer.Start()
        End If

    End Sub

    'Try to close gui
    '
    Public Overridable Function ExitGUIControl() As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.ExitGUIControl
        ' On refusal the screen stays fully usable and False is returned; only the trace text
        ' differs between local and remote use.
        If Not Me.CanCloseGUIControl() Then
            If Not Me.m_GUIDataServer.IsRemote Then
                TraceMessage("GUI will not be closed", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Warning)
            Else
                TraceMessage("GUI will not be closed yet, but with delay", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Warning)
            End If

            Return False
        End If
        TraceMessage("GUI will be closed; call TerminateGUI", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
        ' The close was accepted and the areas are already disposed; TerminateGUI is a hook for
        ' derived controls and does nothing here.
        Me.TerminateGUI()

        Return True
    End Function
#End Region

#Region "--> Set language of the control"

    Public Function SetGUILanguage(ByVal LanguageId As Integer) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUILanguage

        ' Before InitGUIControl, or after disposal, there is nothing to translate, and True is
        ' returned.
        If Me.m_GUIMirror Is Nothing Then Return True
        Me.SetIdentificationLanguage(Me.m_GUIDataServer)

        Me.SetOfflineParametersWarningLanguage(Me.m_GUIDataServer)

        Me.SetStatusBarLanguage(Me.m_GUIDataServer)

        ' Only the common broadcast receives LanguageId. The area-specific steps take their texts
        ' from the data server's current language.
        Me.SetCommonLanguage(Me.m_GUIDataServer, LanguageId)
        Return True

    End Function

#End Region

#Region "--> validation of user inputs"
    Public Sub ValidateGUIControl() _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.ValidateGUIControl
        ' Colleagues first commit pending input, which may mark node states dirty; the node states
        ' are then recomputed only when needed.
        Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.PAvalidate), Nothing) 'eval dirty of leased array
        'n.b. Perhaps the navigation graph must be created
        If Me.m_bNodeStatesDirty Then

            Me.UpdateNodeStates()
        End If

    End Sub
#End Region

#Region "--> Lock functions"

    Public Sub DoApplyToDataSource() _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.DoApplyToDataSource

        Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.DoApplyToDataSource), Nothing)

    End Sub


    ''' <summary>
    ''' When bUpdateState is set, the derived UpdateGUIStates hook runs before the broadcast. Node
    ''' states are recomputed after every call, whether or not they were dirty.
    ''' </summary>
    Public Sub UpdateGUIControl(ByVal bUpdateState As Boolean) _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.UpdateGUIControl

        If bUpdateState Then
            Me.UpdateGUIStates()
        End If
        Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.UpdateGUI), Nothing)
        Me.UpdateNodeStates()


    End Sub

    Public Function GuiDisable() As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.GuiDisable
        ' Only the first disable broadcasts. If the colleagues do not answer CanExecuted, the
        ' counter stays 0 and the result is False, so the matching GuiEnable then does nothing.
        If Me.m_nDisable = 0 Then
            If Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.Disable), Nothing) = CGUIEventData.eResult.CanExecuted Then
                Me.m_nDisable += 1
            End If
        Else
            Me.m_nDisable += 1
        End If
        Return m_nDisable > 0
    End Function

    Public Function GuiEnable() As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.GuiEnable
        ' Calls beyond the matching count are ignored while the counter is 0, so it never goes
        ' negative.
        If Me.m_nDisable > 0 Then
            If Me.m_nDisable = 1 Then
                Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.Enable), Nothing)
            End If
            Me.m_nDisable -= 1
        End If
        Return Me.m_nDisable = 0
    End Function


    Public Function GuiLock() As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.GuiLock
        ' Locks only from the unlocked state, and only when the colleagues accept. The counter
        ' therefore never exceeds 1, and the states are refreshed right after a successful lock.
        If Me.m_nLocked = 0 Then
            'Lock all painters
            If Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.LockGui), Nothing) = CGUIEventData.eResult.CanExecuted Then
                Me.m_nLocked += 1
                Me.UpdateGUIControl(True)
            End If
        End If
        Return m_nLocked > 0
    End Function

    Public Function GuiUnLock() As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.GuiUnLock
        If Me.m_nLocked > 0 Then
            ' The counter drops even when the UnLockGui broadcast is refused. In that case the
            ' screen refresh is skipped.
            If Me.m_nLocked = 1 AndAlso Me.DataExchange(New CGUIControlEventData(CGUIControlEventData.eId.UnLockGui), Nothing) = CGUIEventData.eResult.CanExecuted Then
                Me.UpdateGUIControl(True)
            End If
            Me.m_nLocked -= 1
            If Me.m_nLocked = 0 Then
                ' Unlocking is one of the triggers that can start a pending auto action.
                Me.ExecOnlineAutoAction()
            End If
        End If
        Return m_nLocked = 0
    End Function
#End Region

#Region "--> --> Call back client for all painters"

    Public Function SetGUICommunication(ByVal aSetCommunication As Boolean) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUICommunication

        ' All state notifications below return False before InitGUIControl or after disposal, when
        ' there is no mirror.
        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetCommunication(aSetCommunication)

    End Function

    Public Function SetGUIConnenctionState(ByVal aConnectionState As ConnectionStates) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIConnenctionState

        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetConnectionState(aConnectionState)
    End Function

    Public Function SetGUICommunicationInProgressState(ByVal aCommunicationInProgressState As CommunicationInProgressStates) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUICommunicationInProgressState

        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetCommunicationInProgressState(aCommunicationInProgressState)
    End Function

    Public Function SetGUIDataSourceState(ByVal aDataSourceState As DataSourceStates) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIDataSourceState

        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetDataSourceState(aDataSourceState)

    End Function

    Public Function SetGUIInstanceDataSetState(ByVal aInstanceDataSetState As InstanceDataSetStates) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIInstanceDataSetState
        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetInstanceDataSetState(aInstanceDataSetState)

    End Function

    Public Function SetGUIDeviceDiagnosisState(ByVal aDeviceDiagnosisState As DeviceDiagnosisStates) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIDeviceDiagnosisState

        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetDeviceDiagnosisState(aDeviceDiagnosisState)

    End Function

    Public Function SetGUIUserLevel(ByVal aFDTUserRole As UserRoleStates, ByVal aUserLevel As Integer) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIUserLevel


        If Me.m_GUIMirror Is Nothing Then Return False

        'call all painters
        Return Me.SetUserLevel(aUserLevel) And Me.SetFDTUserRole(aFDTUserRole)
    End Function

    Public Function SetGUIProcessProgress(ByVal aClientInvokeId As String, ByVal aPercent As Short, ByVal aIsCyclic As Boolean, ByVal abIsPrivateFunc As Boolean) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIProcessProgress

        If Me.m_GUIMirror Is Nothing Then Return False

        ' Cyclic progress is not shown. Progress for other invokers is ignored unless it comes
        ' from a private function. Example: InvokeId "F1" accepts "f1.T7" (case-insensitive
        ' prefix) and ignores "F2"; ignored reports still return True.
        If aIsCyclic Then Return True

        'By private function the communication is started without Gui knowledge, no trace progress bar
        If (Not abIsPrivateFunc) AndAlso (Not aClientInvokeId.StartsWith(Me.InvokeId, StringComparison.OrdinalIgnoreCase)) Then Return True

        'call all painters
        Return Me.SetProcessProgress(aPercent)

    End Function
    Public Function SetGUIDoneReadNodeParameter(ByVal astrCommRequestedByGuiId As String, ByVal abSuccess As Boolean) As Boolean _
     Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIDoneReadNodeParameter
        ' A read completion from the client; the id may carry a token after a dot.
        Return Me.SetReadWriteActionDone(True, astrCommRequestedByGuiId, abSuccess)
    End Function
    Public Function SetGUIDoneWriteNodeParameter(ByVal astrCommRequestedByGuiId As String, ByVal abSuccess As Boolean) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIDoneWriteNodeParameter
        Return Me.SetReadWriteActionDone(False, astrCommRequestedByGuiId, abSuccess)
    End Function

    Public Function SetGUIDoneWriteParameter(ByVal astrParameterActionId As String, ByVal abSuccess As Boolean) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIDoneWriteParameter
        ' abSuccess is not used; only the id decides whether the pending action ends.
        Return Me.SetParameterActionDone(astrParameterActionId)
    End Function

    Public Function SetGUIDoWriteParameter() As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUIDoWriteParameter
        Return Me.SetDoParameterAction()
    End Function


    Public Function SetGUISelectNode(ByVal aNodeId As String) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.SetGUISelectNode

        ' The node is searched only inside this function's navigation tree. A node outside it is
        ' logged and yields False, without any message box.
        Dim lNavigationNode As IGUINavigationNode = MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationArea.FindNavigationNode(aNodeId, Me.m_NavigationRootNode)
        If lNavigationNode Is Nothing Then
            Me.m_GUIDataServer.Mirror.Environment.LogErrorMessage(String.Format("No navigation node found with NodeId = '{0,1}'!", aNodeId))
            'Do not show message if triggerd by start application
            Return False
        Else
            Return Me.SelectNode(lNavigationNode)

        End If
    End Function


    Public Sub GuiCyclicRefresh(ByVal aCyclicRefreshContinued As Boolean, ByVal aCyclicRefreshId As String) _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.GuiCyclicRefresh

        Me.SetCyclicRefreshDone(aCyclicRefreshContinued, aCyclicRefreshId)

    End Sub

    'call back data mirror
    'The close of the GUI control stops the current communication if it is not a remote situation
    'In this case the close of the GUI ( => no data model call back after CancelReadWriteParameter )
    'Otherwise the close is something complicated just impossible  ( AllowFinalPrepareToRelease )
    Public Sub AllowFinalPrepareToRelease() _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.AllowFinalPrepareToRelease
        ' Lets CanCloseGUIControl ignore a refusal from the colleagues on the next close attempt.
        ' The flag is never reset.
        Me.m_AllowFinalPrepareToRelease = True
    End Sub


    Public Function IsValidCyclicRefreshId(ByVal aCyclicRefreshId As String) As Boolean _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.IsValidCyclicRefreshId

        ' An empty id is never valid, even if a key of that value were present.
        If aCyclicRefreshId = "" Then
            Return False
        Else
            Return Me.m_CyclicRefreshIds.ContainsKey(aCyclicRefreshId)
        End If
    End Function

    Public Sub NotifyUpdateOfflineWarningState() _
    Implements MIDETRA.DTM.GUI.Interface.IGUIControl.NotifyUpdateOfflineWarningState

        Me.DataExchange(New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
            MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.UpdateWarningState), Nothing)
    End Sub

    Public Sub NotifyLoadFromDeviceStarted() _
        Implements IGUIControl.NotifyLoadFromDeviceStarted


        ' Marks the offline data as uploading and refreshes the warning area.
        Me.SetStartLoadFromDevice()

    End Sub

    Public Sub NotifyLoadFromDeviceEnded(success As Boolean) _
        Implements IGUIControl.NotifyLoadFromDeviceEnded
        Me.SetEndLoadFromDevice(success)

    End Sub

#End Region

#Region "--> Support functions"

    'for the moment no event log
    Public Overridable Sub TraceMessage(ByVal aMessage As String, ByVal aMethod As System.Reflection.MethodBase, Optional ByVal aSeverity As ITracer.RTSeverity = ITracer.RTSeverity.Warning) _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.TraceMessage


        ' Writes "Title Method:Message" to System.Diagnostics.Trace. Example: a message from
        ' SetConfiguration in an assembly titled "Gui" becomes "Gui SetConfiguration:text". When
        ' there is no declaring type, the title is empty and the line starts with a space.
        Dim lDeclaringType As Type = aMethod.DeclaringType
        Dim lTitle As String = ""
        If lDeclaringType IsNot Nothing Then
            lTitle = Me.GetAssemblyTitle(lDeclaringType.Assembly)
        End If
        System.Diagnostics.Trace.WriteLine(lTitle + " " + aMethod.Name() + ":" + aMessage)

    End Sub

    Public Overridable Sub TraceException(ByVal aEx As Exception, ByVal aMethod As System.Reflection.MethodBase) _
        Implements MIDETRA.DTM.GUI.Interface.IGUIControl.TraceException

        ' Same title lookup as TraceMessage. The full ToString of the exception, including its
        ' stack trace, follows the title; the method name is not written.
        Dim lDeclaringType As Type = aMethod.DeclaringType
        Dim lTitle As String = ""
        If lDeclaringType IsNot Nothing Then
            lTitle = Me.GetAssemblyTitle(lDeclaringType.Assembly)
        End If
        System.Diagnostics.Trace.WriteLine(lTitle + " " + aEx.ToString())

    End Sub
#Region "----> common for both Offline and Online situation"

    Protected Overridable Sub GuiUpdateAll(ByVal aDoGlobalValidate As Boolean)

    End Sub

    Protected Overridable Sub UpdateGUIStates()
    End Sub

    Protected Overridable Sub TerminateGUI()
    End Sub

    Protected Overridable Sub ActionUpdateGUI(ByVal aActionAreaButton As ActionAreaButton)

    End Sub

    Protected Overridable Sub OpenDTMFunctionNode(ByVal aFunctionId As String, ByVal aNodeId As String)

    End Sub

    Protected Overridable Function CreateExternalControl(aIExternalControl As IGUIExternalControl) As IGUIDataControl
        Return Nothing
    End Function


    Protected Overridable ReadOnly Property NodeId() As String
        Get
            Return String.Empty
        End Get
    End Property
#End Region

#End Region

#Region "--> Communication functions which are not calling or called by the DataModel"

    ''' <summary>
    ''' Success marks the offline data as not violating the device state, failure as a communication
    ''' failure; the warning area is then refreshed. It is Private but reachable through the
    ''' IGUIControl interface.
    ''' </summary>
    Private Function SetEndLoadFromDevice(ByVal success As Boolean) As Boolean Implements IGUIControl.SetEndLoadFromDevice
        If Me.m_GUIMirror Is Nothing Then Return False
        If success Then
            Me.m_GUIDataServer.OfflineParameters_Data.CurrentDataState = OfflineDataStates.DeviceDoesNotViolateOffline
        Else
            Me.m_GUIDataServer.OfflineParameters_Data.CurrentDataState = OfflineDataStates.CommunicationFailure
        End If

        Me.DataExchange(
            New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
             MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.UpdateWarningState), Nothing)
        Return True

    End Function

    Private Function SetStartLoadFromDevice() As Boolean Implements IGUIControl.SetStartLoadFromDevice

        If Me.m_GUIMirror Is Nothing Then Return False
        Me.m_GUIDataServer.OfflineParameters_Data.CurrentDataState = OfflineDataStates.UploadListStarted

        Me.DataExchange(
          New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData(
           MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningAreaEventData.eId.UpdateWarningState), Nothing)
        Return True

    End Function

    ''' <summary>
    ''' False here, which keeps ExecOnlineAutoAction idle and passes offline mode to every area
    ''' during setup.
    ''' </summary>
    Protected Overridable ReadOnly Property IsOnline() As Boolean
        Get
            Return False
        End Get

    End Property
    Protected Overridable ReadOnly Property FunctionCall() As String
        Get
            Return String.Empty
        End Get

    End Property

    Protected Overridable ReadOnly Property FunctionId() As String
        Get
            Return String.Empty
        End Get
    End Property


    ''' <summary>
    ''' With the default empty value, communication ids start with the token part alone, e.g. ".T7",
    ''' and SetGUIProcessProgress accepts every client id because any string starts with the empty
    ''' string.
    ''' </summary>
    Protected Overridable ReadOnly Property InvokeId() As String
        Get
            'The client function instance ID used for firing comm.
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' The accessors are empty: the getter returns False and the setter discards the value unless a
    ''' derived class overrides them.
    ''' </summary>
    Protected Overridable Property CloseRequestedByActionArea() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

#End Region

#Region "--> Support"

    Protected Overridable ReadOnly Property GetGUIDataSetState() As MIDETRA.DTM.Model.DataBinding.ParameterState
        Get
            ' A missing navigation root is reported as NotYetCreated instead of throwing.
            If Me.m_NavigationRootNode Is Nothing Then
                Return MIDETRA.DTM.Model.DataBinding.ParameterState.NotYetCreated
            Else
                Return Me.m_NavigationRootNode.State
            End If
        End Get

    End Property

#End Region

#End Region

#Region "Visualisation of the share of the areas and in mediator sense the CGUIColleague objects"
    ''' <summary>
    ''' Content serialization makes the designer store the settings of the area itself rather than a
    ''' reference, so area properties edited in the designer are kept.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property IdentificationArea() As MIDETRA.DTM.GUI.Controls.IdentificationArea.CIdentArea
        Get
            Return CIdentArea1
        End Get
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property MenuBar() As MIDETRA.DTM.GUI.Controls.MenuBar.CMenuBar
        Get
            Return CMenuBar1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ToolBar() As MIDETRA.DTM.GUI.Controls.ToolBar.CToolBar
        Get
            Return CToolBar1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property NavigationArea() As MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationArea
        Get
            Return CNavigationArea1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ApplicationArea() As MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplicationArea
        Get
            Return CApplicationArea1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property OfflineParametersWarningArea() As MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningArea
        Get
            Return COfflineParametersWarningArea1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ActionArea() As MIDETRA.DTM.GUI.Controls.ActionArea.CActionArea
        Get
            Return CActionArea1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property StatusBar() As MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBar
        Get
            Return CStatusBar1
        End Get
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Splitter() As System.Windows.Forms.Splitter
        Get
            Return Me.Splitter1
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PanelMiddle() As System.Windows.Forms.Panel
        Get
            Return pnlMiddle
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ActionAreaTopBorder() As System.Windows.Forms.Panel
        Get
            Return pnlActionTopBorder
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property IdentificationAreaBottomBorder() As System.Windows.Forms.Panel
        Get
            Return pnlIdentBottomBorder
        End Get
    End Property

    ''' <summary>
    ''' Returns the same panel as PanelMiddle; DisposeAreas reaches it through this property.
    ''' </summary>
    Public ReadOnly Property MiddleAreasPanel() As System.Windows.Forms.Panel
        Get
            Return pnlMiddle
        End Get
    End Property

    Public ReadOnly Property GuiControlPanel() As System.Windows.Forms.Panel
        Get
            Return pnlGUIControl
        End Get
    End Property

#End Region

#Region "Hide inherited properties not needed"

    ''' <summary>
    ''' Browsable(False) hides the member from the property grid only; code can still read and set
    ''' it, and SetConfiguration and TakeSnapshot do.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get

        Set(ByVal Value As Color)
            MyBase.BackColor = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property BackgroundImage() As Image
        Get
            Return MyBase.BackgroundImage
        End Get

        Set(ByVal Value As Image)
            MyBase.BackgroundImage = Value
        End Set
    End Property

    'The developper (public)
    <Browsable(False)> _
    Public Overrides Property ContextMenu() As System.Windows.Forms.ContextMenu
        Get
            Return MyBase.ContextMenu
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenu)
            MyBase.ContextMenu = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Cursor() As System.Windows.Forms.Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            MyBase.Cursor = Value
        End Set
    End Property
    ''' <summary>
    ''' Declared Shadows instead of Overrides, so a call through a Control reference reaches the
    ''' base member directly and skips this wrapper.
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return MyBase.ImeMode
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)
            MyBase.ImeMode = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Shadows Property Tag() As Object
        Get
            Return MyBase.Tag
        End Get
        Set(ByVal Value As Object)
            MyBase.Tag = Value
        End Set
    End Property

#End Region

#Region "CGUIControl Eventhandler"

    Private Sub CGUIControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Traces with an empty message, so the line contains only the assembly title and the
        ' handler name.
        Me.TraceMessage("", System.Reflection.MethodBase.GetCurrentMethod(), RTSeverity.Info)
    End Sub

    Private Sub CGUIControl_BackColorChanged(sender As Object, e As EventArgs) Handles Me.BackColorChanged

        ' The border panels and the splitter follow the control's back colour, so a BACKCOLOR
        ' entry recolours the gaps between the areas too.
        Me.pnlActionTopBorder.BackColor = Me.BackColor
        Me.pnlIdentBottomBorder.BackColor = Me.BackColor

        Me.Splitter1.BackColor = Me.BackColor

    End Sub

    Private Sub m_ReStartCyclicRefreshTimer_Tick(sender As Object, e As System.EventArgs) Handles m_ReStartCyclicRefreshTimer.Tick

        ' Stopped first, so the tick fires once per ReStartCyclicRefresh.
        m_ReStartCyclicRefreshTimer.Stop()


        ' With m_KeepCycling, a refresh resumes on the node selected by now, using the toolbar
        ' interval. Without it, the button that was left pressed is released.
        If Me.m_KeepCycling Then

            Dim nMilliseconds As Integer = Me.ToolBar.GetCyclicRefreshInterval()
            Me.ToggleCyclicRefresh(nMilliseconds, Me.m_SelectedNavigationNode.Key, "", False)

        Else

            Me.ToolBar.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Pushed = False

        End If


    End Sub

    Private Sub m_RegionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RegionTimer.Tick
        ' Runs once: the timer disposes itself and the clipping region is removed, so the whole
        ' control paints from now on.
        If m_RegionTimer IsNot Nothing Then
            m_RegionTimer.Dispose()
            m_RegionTimer = Nothing
            If Region IsNot Nothing Then
                Region.Dispose()
                Region = Nothing
            End If

        End If
    End Sub

    'If you need another statusbar then override this method!
    Protected Overridable Sub GetStatusBarData(ByVal aStatusBar As IGUIStatusBar)

        ' Fills the event data with the standard status bar content taken from the data server.
        ' Derived controls override it to supply a different set.
        MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBar.GetStatusBarData(Me.m_GUIDataServer, aStatusBar)
    End Sub

    'This Function is called at the very end of the Handle Creation process 
    'therefore Me.HandleCreated is True. 
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        ' When the handle is created, the control gets a zero-size region, so nothing of it is
        ' drawn until the region timer removes it. The timer starts here only if initialisation
        ' has already completed; otherwise InitGUIControlCompleted starts it.
        MyBase.OnHandleCreated(e)

        If Region Is Nothing Then
            'n.b. The opaque setting of the .Net painting the container flag is set to false by the control.
            'By the initialization the flag in OnPaint method the graphics rendering is set false causing overrendering.

            'Note: The setting .ContainerControl.AutoScaleMode = AutoScaleMode.None must be done just before
            'Me.ResumeLayout. Otherwise the Form would be fitted to the controls 


            'The flag must be reinitialized. 
            'The value is initialized with true but the bit value is first reset.
            Region = New Region(New Rectangle(0, 0, 0, 0))

            m_RegionTimer = New System.Windows.Forms.Timer()

            ' One millisecond, so the region is removed on the first timer message after the
            ' start.
            m_RegionTimer.Interval = 1
            If m_bInitCompleted Then
                m_RegionTimer.Start()
            End If
        End If
    End Sub

#End Region

#Region " IDtmGuiControl options helper functions"
    ' Support snapshot and Printing and export view
    ''' <summary>
    ''' Method to retrieve RichTextBox control for view zooming options
    ''' </summary>
    ''' <param name="currentCtrl">root to start tree navigation</param>
    ''' <returns>RichTextBox control</returns>
    Public Function GetRichTextBox(currentCtrl As Control) As RichTextBox
        ' Depth-first: the children of a child are searched before the child itself, so the
        ' deepest visible RichTextBox found first in control order wins. Visibility is checked
        ' only on the RichTextBox, not on its parents.
        For Each Ctrl As Control In currentCtrl.Controls
            Dim textRichText = GetRichTextBox(Ctrl)

            If textRichText IsNot Nothing Then Return textRichText

            If Ctrl.Visible AndAlso TypeOf Ctrl Is RichTextBox Then Return DirectCast(Ctrl, RichTextBox)
        Next

        Return Nothing
    End Function


    ' Support snapshot and Printing and export view
    ''' <summary>
    ''' Methode is suitable to examine is the DTM contend not resizable GUI of private function or included RichTextBox control
    ''' </summary>
    ''' <param name="currentCtrl">root to start tree navigation</param>
    ''' <returns>Boolean indicated that view can not be resized</returns>
    Private Shared Function ContainsNotResizableGUI(currentCtrl As Control) As Boolean
        ' True when the tree shows a visible RichTextBox or a visible external control that
        ' refuses to be resized. The external-control test uses currentCtrl inside the loop, so it
        ' takes effect only when currentCtrl has at least one child.
        For Each Ctrl As Control In currentCtrl.Controls
            If Ctrl.Visible AndAlso ContainsNotResizableGUI(Ctrl) Then Return True
            If currentCtrl.Visible AndAlso TypeOf currentCtrl Is IExternGUIControl AndAlso Not DirectCast(currentCtrl, IExternGUIControl).PerformResize Then Return True

            If Ctrl.Visible AndAlso TypeOf Ctrl Is RichTextBox Then Return True
        Next

        Return False
    End Function

    ' Support snapshot and Printing and export view
    ''' <summary>
    ''' Get handle of Resizable private function bitmap view or Nothing if no resize allowed 
    ''' </summary>
    ''' <param name="currentCtrl">rot to start traverse</param>
    ''' <returns>Bitmap if presents</returns>
    Private Function GetSnapshot(currentCtrl As Control) As Bitmap
        ' Depth-first like GetRichTextBox. It returns the bitmap of the first visible external
        ' control that allows resizing, or Nothing. As in ContainsNotResizableGUI, currentCtrl is
        ' examined only from within the loop over its children.
        For Each Ctrl As Control In currentCtrl.Controls
            Dim snapshot = GetSnapshot(Ctrl)

            If Ctrl.Visible AndAlso snapshot IsNot Nothing Then
                Return snapshot
            End If

            If currentCtrl.Visible AndAlso TypeOf currentCtrl Is IExternGUIControl AndAlso DirectCast(currentCtrl, IExternGUIControl).PerformResize Then
                Return DirectCast(currentCtrl, IExternGUIControl).GetSnapshotBitmap()
            End If
        Next

        Return Nothing
    End Function

    ' Support snapshot and Printing and export view
    ''' <summary>
    ''' Take snapshot(print and save to file) of current Function Instance contend
    ''' </summary>
    Private Sub TakeSnapshot()
        'Check if view has bee resized - currently DTM does not allow resize of the control 
        'If DTM works using Expandable Panel - programatical resize is not POSSIBLE 
        'So IExternGUIControl exchange FD Control when user want to resize it 
        If ContainsNotResizableGUI(ApplicationArea) Then
            ' Views that cannot be enlarged are captured as they appear on screen, without
            ' resizing or label replacement.
            TakeSimpleSnapshot()
            Return
        End If

        ' The full capture undocks the control, moves it to the origin, enlarges it to its
        ' content, draws it into a bitmap, adds the status bar and an external bitmap if one
        ' exists, and then restores the original dock, position and size before saving.
        Dim snapshot As Bitmap = Nothing

        Try
            ' An external control that does not implement GetSnapshotBitmap throws
            ' NotImplementedException, which is swallowed; the capture then proceeds as if there
            ' were no bitmap.
            snapshot = GetSnapshot(ApplicationArea)
        Catch notImpl As NotImplementedException
        End Try

        Dim bHasSnapshot As Boolean = snapshot IsNot Nothing
        Dim startPointX = Me.Location.X
        Dim startPointY = Me.Location.Y
        Dim parentDock As DockStyle = Me.Dock
        Dim startHeight As Integer = Me.Height
        Dim startWidth As Integer = Me.Width

        'Check if non-bitmap decorators exists and resize container accordingly 
        Dim decorators As New Dictionary(Of String, Label)()

        ' Without an external bitmap, input controls are covered by mirror labels so that their
        ' values show up in the drawn image. They are restored after drawing with the same
        ' dictionary.
        If Not bHasSnapshot Then
            For Each cont As Control In ApplicationArea.Controls
                If TypeOf cont Is ApplicationArea.CApplPanel Then ReorderContent(cont, True, decorators)
            Next
            ReorderContent(IdentificationArea, True, decorators)
        End If

        Dock = DockStyle.None
        ' At the origin, Me.Bounds can be used as the target rectangle of DrawToBitmap and starts
        ' at the bitmap's top-left corner.
        Location = New Point(0, 0)

        'n.b. Perhaps Presize the Must be expanded 
        ' if the actual minused size ( equals the auto scroll min size ) is bigger than the BoundsSpecified.Height
        ' It is case if the title text is wrapped in the header of a group
        '
        Dim actMinusedSize As Size = Me.AutoScrollMinSize
        If actMinusedSize.Height > Me.Height Then
            actMinusedSize = Me.AutoScrollMinSize
            Me.Height = actMinusedSize.Height
        End If

        actMinusedSize = Me.AutoScrollMinSize
        If actMinusedSize.Width > Me.Width Then
            actMinusedSize = Me.AutoScrollMinSize
            Me.Width = actMinusedSize.Width
        End If


        Dim communaltableLayoutPanel As ApplicationArea.CApplPanel = Nothing
        Dim parameterPanelSize As Size

        For Each cont As Control In ApplicationArea.Controls
            If TypeOf cont Is ApplicationArea.CApplPanel Then
                communaltableLayoutPanel = CType(cont, ApplicationArea.CApplPanel)
                parameterPanelSize = communaltableLayoutPanel.PreferredSize
                If bHasSnapshot Then parameterPanelSize = New Size(snapshot.Width, snapshot.Height)

                ' Each application panel is widened to its preferred size, and the control grows
                ' by the same amount. Example: panel width 400 and preferred width 520 make the
                ' control 120 pixels wider and the panel 520. With an external bitmap, the
                ' bitmap's size is used instead of the preferred size.
                If parameterPanelSize.Width > communaltableLayoutPanel.Bounds.Width Then
                    ' resize the application area panel to the actual width of the subcomponents
                    Me.Width = Me.Width + (parameterPanelSize.Width - communaltableLayoutPanel.Bounds.Width)
                    communaltableLayoutPanel.Width = parameterPanelSize.Width
                End If

                parameterPanelSize = communaltableLayoutPanel.PreferredSize
                If bHasSnapshot Then parameterPanelSize = New Size(snapshot.Width, snapshot.Height)
                If parameterPanelSize.Height > communaltableLayoutPanel.Bounds.Height Then
                    ' resize the application area panel to the actual height of the subcomponents
                    Me.Height = Me.Height + (parameterPanelSize.Height - communaltableLayoutPanel.Bounds.Height)
                    communaltableLayoutPanel.Height = parameterPanelSize.Height
                End If

            End If
        Next cont
        Me.Visible = False

        ' The bitmap is never smaller than the original size, even if the content needs less
        ' space.
        Dim maxWidth = Math.Max(Me.Bounds.Width, startWidth)
        Dim maxHeight = Math.Max(Me.Bounds.Height, startHeight)

        ' If navigation are has scrollbars it hight should set to maxim possible to show tree follow all items 
        actMinusedSize = Me.NavigationArea.PreferredSize
        ' A navigation tree taller than the application panel adds the difference to the height,
        ' so the whole tree fits in the image. Only the last panel found in the loop above is
        ' compared.
        If communaltableLayoutPanel IsNot Nothing AndAlso actMinusedSize.Height > communaltableLayoutPanel.Height Then
            maxHeight += (Me.NavigationArea.PreferredSize.Height - communaltableLayoutPanel.Height)
            communaltableLayoutPanel.Height = Me.NavigationArea.PreferredSize.Height
        End If

        ' Each sub-control update bounses and location should be applied
        Me.Height = maxHeight

        'For floating windows BringToFront call is necessary 
        If communaltableLayoutPanel IsNot Nothing Then communaltableLayoutPanel.BringToFront()

        ' maxWidth and maxHeight define the output image, so the restored size does not affect the
        ' saved file.
        Dim background As New Bitmap(maxWidth, maxHeight)

        DrawToBitmap(background, Me.Bounds)

        'For floating windows SendToBack call is necessary
        If communaltableLayoutPanel IsNot Nothing Then communaltableLayoutPanel.SendToBack()
        Me.Visible = True

        If Not bHasSnapshot Then
            For Each cont As Control In ApplicationArea.Controls
                If TypeOf cont Is ApplicationArea.CApplPanel Then
                    ReorderContent(cont, False, decorators)
                End If
            Next cont

            ReorderContent(IdentificationArea, False, decorators)
        End If

        ' Dock, position and size are restored before the status bar is painted, because the
        ' status bar is drawn from the bitmap, not from the screen.
        Me.Dock = parentDock
        Me.Location = New Point(startPointX, startPointY)
        Me.Height = startHeight
        Me.Width = startWidth

        If parentDock = DockStyle.Fill Then
            ' A control docked Fill is zeroed here and given its start size again after drawing,
            ' followed by Refresh, so it receives a size change and a repaint after the capture.
            Me.Height = 0
            Me.Width = 0
        End If

        Dim accentPanelStatusBarBackColor As Color

        ' The status bar background comes from the PANEL_BACKCOLOR entry of the status bar table;
        ' an empty colour falls back to SystemColors.Control.
        accentPanelStatusBarBackColor = CGUIHelpers.ColorFromConfiguration _
             (DirectCast(Me.m_GUIDataServer.GetTableEntries _
                         (System.Enum.GetName(GetType(TableNames), TableNames.eStatusBar), False)(ConfigKeyStatusBarBackColor), String))

        Dim effectiveStatusBarBackColor As Color = SystemColors.Control 'Default color

        If Not accentPanelStatusBarBackColor.IsEmpty Then
            effectiveStatusBarBackColor = accentPanelStatusBarBackColor
        End If

        Dim backBrush As Brush = New SolidBrush(effectiveStatusBarBackColor)

        Dim statusBarRect As Rectangle = StatusBar.Bounds
        'Graphic coordidate system starts from top to bottom
        'So point(0,0) point out the top-right corner of the rectangle next points expands it to right and bottom side
        Using g As Graphics = Graphics.FromImage(background)

            ' Fills the bottom strip below a 2-pixel offset. Example: maxHeight 600 and a 24-pixel
            ' status bar fill from y 578 with height 22 across the whole width.
            g.FillRectangle(backBrush, New Rectangle(New Point(0, maxHeight - statusBarRect.Height + 2), New Size(maxWidth, statusBarRect.Height - 2)))

            StatusBar.Draw(g, New Point(0, maxHeight - statusBarRect.Height))
        End Using
        backBrush.Dispose()

        If bHasSnapshot Then
            Dim appAreaRect As Rectangle = ApplicationArea.Bounds()
            Dim identAreaRect As Rectangle = IdentificationArea.Bounds()

            ' If snapshoot is fulfil expectation to take same view to snapshot just draw to background
            Using g As Graphics = Graphics.FromImage(background)
                g.CompositingMode = Drawing2D.CompositingMode.SourceOver

                ' The external bitmap is placed 2 pixels inside the application area, below the
                ' identification area and the toolbar. Example: ident height 60 and toolbar height
                ' 25 give y 87.
                Dim parameterAreaX = appAreaRect.X + 2 'for board
                Dim parameterAreaY = identAreaRect.Height + ToolBar.Bounds.Height + 2 'for ident and toolbar area offsets and boarder
                g.DrawImage(snapshot, New Point(parameterAreaX, parameterAreaY)) ' draw application area to background - app area scroll panel 
            End Using
            snapshot.Dispose()
        End If


        If parentDock = DockStyle.Fill Then
            Me.Height = startHeight
            Me.Width = startWidth
            Refresh()
        End If

        ' The file name comes from the selected node, so a selection must exist when a snapshot is
        ' taken.
        SaveBitmap(background)
        background.Dispose()
    End Sub


    ' Support snapshot and Printing and export view
    ''' <summary>
    ''' Method is able to save bitmap to file after defined default path 
    ''' </summary>
    ''' <param name="bitmap">drawing bitmap</param>
    Private Sub SaveBitmap(bitmap As Bitmap)
        ' Builds "<node text without illegal chars>-<timestamp>.png" in the user data path of the
        ' data set root. Example: node "Setup/Basic" becomes "SetupBasic-" followed by the
        ' timestamp and ".png". When private dialogs are enabled, the user chooses the path;
        ' cancelling yields Nothing, and then no message is shown.
        Dim filePath As String

        'Take snapshot handling code 
        Dim nodeName As String = ReplaceIllegalPathChar(Me.m_SelectedNavigationNode.Text)
        filePath = IO.Path.Combine(Me.m_DataSetRootNode.Environment.UserDataPath, nodeName & "-" & Date.Now().ToString(ImageFileDateTimeFormat) & PngFileExtension)

        If Not Me.m_GUIDataServer.Mirror.Environment.PrivateDialogEnabled Then
            bitmap.Save(filePath, System.Drawing.Imaging.ImageFormat.Png)
        Else
            filePath = SaveBitmap(bitmap, filePath)
        End If
        If filePath IsNot Nothing Then
            Me.m_GUIDataServer.Mirror.Environment.DisplayMessage(
                   Me.m_GUIDataServer.GetLanguageText(ResKeySnapshotTaken) + ": " + filePath, Nothing,
                   MessageBoxButtons.OK, MessageBoxIcon.Information,
                   MessageBoxDefaultButton.Button1, Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Allow user selection of image file name and path
    ''' </summary>
    ''' <param name="bitmap">Drawing bitmap to be saved</param>
    ''' <param name="defaultFileName">String to create image file name before user selection</param>
    ''' <returns>Image full path file name if user press Ok, Nothing otherwise</returns>
    Private Function SaveBitmap(bitmap As Bitmap, defaultFileName As String) As String
        ' Starts in the folder and with the name of the proposed default path. The bitmap is
        ' always written as PNG, whatever filter the user picked. Any result other than OK returns
        ' Nothing and writes nothing.
        Using saveFileDialog1 As New SaveFileDialog()

            saveFileDialog1.Filter = Me.m_GUIDataServer.GetLanguageText(ResKeyPrintImageFormat)
            saveFileDialog1.RestoreDirectory = True

            saveFileDialog1.InitialDirectory = IO.Path.GetDirectoryName(defaultFileName)
            saveFileDialog1.FileName = IO.Path.GetFileName(defaultFileName)

            If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                bitmap.Save(saveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                Return saveFileDialog1.FileName
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Reorder panel controls and replace updown/comboBox/textBox controls with label to 
    ''' provide screenshout taking capability or draw BackBox to snapshot to protect
    ''' snapshot taking fail subcontrol content 
    ''' </summary>
    ''' <param name="container">Control(panel) to undergone controls reordered and replace process</param>
    ''' <param name="beforePrinting">flag - point that reordering and replase should be revert to basic container state before print to buffer </param>
    ''' <param name="mirrorControls">Collection of mirror labels for replacement controls </param>
    Private Sub ReorderContent(container As Control, beforePrinting As Boolean, mirrorControls As Dictionary(Of String, Label))

        ' Runs twice per snapshot: before drawing (beforePrinting True), to bring controls that
        ' contain others to the front and add mirror labels, and after drawing, to send them back
        ' and remove the labels. The collection is copied first because the z-order changes and
        ' the label insertions modify it during the loop.
        If container Is Nothing Or container.Controls Is Nothing Then Return

        'When interating a collection it must not be modified during the for each statement.
        'At new iteration the collection will be automaticly recheck for modifications.

        'Copy containers collection 
        Dim containerControlList As Control() = New Control(container.Controls.Count - 1) {}
        Dim bottomMostControl As Control = Nothing

        container.Controls.CopyTo(containerControlList, 0)

        Dim processedList As New List(Of Control)()

        'Proccess each container control
        For Each topMostControl As Control In containerControlList
            'It is ok because every control appear at the and of  the collection. Means at the top of the form.
            Dim idx As Integer = container.Controls.GetChildIndex(topMostControl, False)

            'Check if control exist 
            If idx <> -1 Then
                ' GetChildIndex returned the position of topMostControl, so this is the same
                ' control looked up in the live collection. A control already removed (-1) is
                ' skipped.
                bottomMostControl = container.Controls(idx)

                ' Iteret childs and  in case of overlap to top control reorder and reoder content in top positive case  
                For Each overlappedControl As Control In containerControlList
                    'Check if topMostControl is not bigger then bottomMostControl, and an other control is bigger the topMostControl 
                    If TypeOf topMostControl Is Form And TypeOf overlappedControl Is Form And Not overlappedControl.Equals(topMostControl) And topMostControl.Bounds.IntersectsWith(overlappedControl.Bounds) And topMostControl.Visible And overlappedControl.Visible Then
                        ' Overlapping visible forms are brought to the front once each;
                        ' processedList prevents a second reordering of the same form.
                        If Not processedList.Contains(topMostControl) Then
                            processedList.Add(bottomMostControl)
                            bottomMostControl.BringToFront()
                        End If
                        Continue For
                    End If

                    ' Move down (z-index) all overlapped controls that are defined as part of the top-most control, 
                    ' but without popup windows:
                    If Not (TypeOf topMostControl Is Form And TypeOf overlappedControl Is Form) And Not overlappedControl.Equals(topMostControl) And topMostControl.Bounds.Contains(overlappedControl.Bounds) And topMostControl.Visible And overlappedControl.Visible Then

                        ' A control whose bounds fully contain another visible sibling is moved to
                        ' the front before drawing and to the back afterwards. Forms overlapping
                        ' forms are excluded from this step.
                        If beforePrinting Then
                            bottomMostControl.BringToFront()
                        Else
                            bottomMostControl.SendToBack()
                        End If
                    End If
                Next overlappedControl

                ' Recursion applies the same reordering and label replacement to every nested
                ' container.
                If bottomMostControl.HasChildren Then
                    ReorderContent(bottomMostControl, beforePrinting, mirrorControls)
                End If

                ' This part handle FD parameterPanel.UpdownControlTextBox(updown) controls which have visible child component the parameter name.
                ' It is usually ContainerBox with or w/o FlatLabel. In this case comboBox/updown/TextBox is replaced with equivalent (appropriate background color)  
                ' label for image snapshot procced and restored after  
                If TypeOf bottomMostControl Is System.Windows.Forms.ComboBox Or
                   TypeOf bottomMostControl Is System.Windows.Forms.NumericUpDown Or
                   TypeOf bottomMostControl Is System.Windows.Forms.TextBox Then

                    ' Only visible inputs get a label before drawing. After drawing, removal is
                    ' attempted for every input, and RemoveLabelAsMirror ignores inputs that never
                    ' got one.
                    If bottomMostControl.Visible AndAlso beforePrinting Then
                        AddLabelAsControlMirror(container, bottomMostControl, mirrorControls)
                    ElseIf Not beforePrinting Then
                        RemoveLabelAsMirror(container, bottomMostControl, mirrorControls)
                    End If

                End If
            End If

        Next topMostControl
    End Sub

    ''' <summary>
    ''' Copies the pixels currently on screen, so overlapping windows or parts off screen end up in
    ''' the image as they appear.
    ''' </summary>
    Private Sub TakeSimpleSnapshot()
        Dim snapshotRect As Rectangle = Me.Bounds
        ' Bounds.Location is in parent coordinates; converting it and then subtracting Location
        ' gives the screen position of the client origin. Example: Location (10,20) with the
        ' client origin at screen (300,400): PointToScreen gives (310,420), and the source point
        ' is (300,400).
        Dim screenPoint As Point = PointToScreen(snapshotRect.Location)

        Dim background As New Bitmap(snapshotRect.Width, snapshotRect.Height)

        Using g As Graphics = Graphics.FromImage(background)
            g.CopyFromScreen((New Point(screenPoint.X - Me.Location.X, screenPoint.Y - Me.Location.Y)), Point.Empty, snapshotRect.Size)
        End Using

        SaveBitmap(background)
        background.Dispose()
    End Sub

    ' Support snapshot and Printing and export view
    ''' <summary>
    ''' Replace illegal path chars from value
    ''' </summary>
    ''' <param name="value">input value</param>
    ''' <returns>value without illegal path chars</returns>
    Private Function ReplaceIllegalPathChar(value As String) As String
        ' Removes every character matched by FileNameRegex instead of replacing it. Example:
        ' "A:B?" becomes "AB".
        Dim rgx As New Regex(FileNameRegex)
        Return rgx.Replace(value, "")
    End Function

    ''' <summary>
    ''' Create and add mirror label form textBox/updown/comboBox control for screenshot generation. 
    ''' Label size follow processed control except for combo or numeric up/down which add arrow 
    ''' icon with width = 16 pixels 
    ''' Label background follow color of disable textBox/updown/comboBox control. 
    ''' text follow processed conrol text information. Limited to control windows in "visible" condition  
    ''' Control and mirror label is compared by control hashCode and control name.. Process control is added to the list for future remove processing after screenshot 
    ''' </summary>
    ''' <param name="processedControl">control to be replaced</param>
    ''' <param name="container">panel holding contro to be process</param>
    ''' <param name="mirrorControls">collection of control replacement mirror label</param>
    Private Sub AddLabelAsControlMirror(container As Control, processedControl As Control, mirrorControls As Dictionary(Of String, Label))
        'Generate an unique mirror control key
        Dim mirrorKey As String = String.Format("{0}_{1}_{2}", container.Name, processedControl.Name, processedControl.GetHashCode())

        ' The key joins container name, control name and hash code, so each input gets at most one
        ' label per snapshot, and RemoveLabelAsMirror can find it again with the same formula.
        If Not mirrorControls.ContainsKey(mirrorKey) Then
            Dim backValueLabel As New Label()

            mirrorControls.Add(mirrorKey, backValueLabel)
            backValueLabel.AutoEllipsis = True
            backValueLabel.AutoSize = False

            backValueLabel.Font = processedControl.Font

            backValueLabel.ForeColor = processedControl.ForeColor

            backValueLabel.TextAlign = ContentAlignment.MiddleLeft
            backValueLabel.BorderStyle = BorderStyle.FixedSingle

            backValueLabel.Text = processedControl.Text
            backValueLabel.Location = processedControl.Location
            backValueLabel.Visible = True

            ' Non-editable combos use fixed greys. Up-downs use the window colour without
            ' ellipsis. Other enabled inputs copy their own back colour, and disabled inputs that
            ' are not combos keep the label default.
            If TypeOf processedControl Is System.Windows.Forms.ComboBox AndAlso DirectCast(processedControl, System.Windows.Forms.ComboBox).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList Then
                backValueLabel.BackColor = ComboBoxNotEditableColor
                If Not processedControl.Enabled Then backValueLabel.BackColor = ComboBoxDisabledColor

            ElseIf TypeOf processedControl Is System.Windows.Forms.NumericUpDown Then
                backValueLabel.BackColor = SystemColors.Window
                backValueLabel.AutoEllipsis = False
            ElseIf processedControl.Enabled Then
                backValueLabel.BackColor = processedControl.BackColor
            End If

            If Not processedControl.Enabled Then
                backValueLabel.ForeColor = SystemColors.GrayText
            End If

            If TypeOf processedControl Is System.Windows.Forms.TextBox Then
                ' Single-line text boxes keep their horizontal alignment, vertically centred.
                ' Multi-line boxes align to the top-left so the first lines stay visible.
                If Not DirectCast(processedControl, System.Windows.Forms.TextBox).Multiline Then
                    SetMirrorLabelAlignment(backValueLabel, processedControl)
                Else
                    backValueLabel.TextAlign = ContentAlignment.TopLeft
                End If
            End If

            If TypeOf processedControl Is System.Windows.Forms.TextBox AndAlso Not DirectCast(processedControl, System.Windows.Forms.TextBox).Multiline Then
                ' Password fields show one mask character per typed character, so the image never
                ' contains the clear text.
                If DirectCast(processedControl, System.Windows.Forms.TextBox).PasswordChar <> m_EmptyChar Then
                    backValueLabel.Text = MaskedPasswordText(DirectCast(processedControl, System.Windows.Forms.TextBox).Text, DirectCast(processedControl, System.Windows.Forms.TextBox).PasswordChar)
                End If
            End If
            backValueLabel.Size = processedControl.Size

            If TypeOf processedControl Is System.Windows.Forms.ComboBox Or TypeOf processedControl Is System.Windows.Forms.NumericUpDown Then


                ' The label drops the arrow width, and up-down text is cut so it does not run into
                ' the arrow area. Example: a 120-pixel up-down gives a 104-pixel label.
                backValueLabel.Size = New Size(processedControl.Size.Width - ControlArrowWidth, processedControl.Size.Height)
                If TypeOf processedControl Is System.Windows.Forms.NumericUpDown Then
                    backValueLabel.Text = ShrinkTextToFit(backValueLabel.Font, processedControl.Text, backValueLabel.Size)
                End If
            End If

            backValueLabel.SendToBack()
            container.Controls.Add(backValueLabel)
        End If
    End Sub

    ''' <summary>
    ''' Remove mirror label form mirror labels collection ( requered for collections of bitmap )
    ''' Labeled is found using control(hashCode + Name) and container(Name) combination, 
    ''' assuming that it is still bound to control according beforePrinting condition  
    ''' </summary>
    ''' <param name="processedControl">control to be replaced</param>
    ''' <param name="container">panel holding contro to be process</param>
    ''' <param name="mirrorControls">collection of control replacement mirror label</param>
    Private Sub RemoveLabelAsMirror(container As Control, processedControl As Control, mirrorControls As Dictionary(Of String, Label))

        ' Looks up the label with the same key formula as AddLabelAsControlMirror. It removes the
        ' label from the container and from the dictionary, so a second call for the same control
        ' does nothing.
        If mirrorControls IsNot Nothing Then
            Dim label As Label = Nothing

            'Generate an unique mirror control key
            Dim mirrorKey As String = String.Format("{0}_{1}_{2}", container.Name, processedControl.Name, processedControl.GetHashCode())

            mirrorControls.TryGetValue(mirrorKey, label)

            If label IsNot Nothing Then
                container.Controls.Remove(label)
                mirrorControls.Remove(mirrorKey)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Provided setting of mirror label aligment correct for compared from controls TextBox 
    ''' </summary>
    ''' <param name="backValueLabel">mirror label</param>
    ''' <param name="processedControl">checked  control to mark control type</param>
    Private Sub SetMirrorLabelAlignment(backValueLabel As Label, processedControl As Control)
        ' Maps Left, Center and Right to the middle-row ContentAlignment values. Any other value
        ' keeps the MiddleLeft set earlier.
        If DirectCast(processedControl, System.Windows.Forms.TextBox).TextAlign = System.Windows.Forms.HorizontalAlignment.Left Then
            backValueLabel.TextAlign = ContentAlignment.MiddleLeft
        Else
            If DirectCast(processedControl, System.Windows.Forms.TextBox).TextAlign = System.Windows.Forms.HorizontalAlignment.Center Then
                backValueLabel.TextAlign = ContentAlignment.MiddleCenter
            Else
                If DirectCast(processedControl, System.Windows.Forms.TextBox).TextAlign = System.Windows.Forms.HorizontalAlignment.Right Then
                    backValueLabel.TextAlign = ContentAlignment.MiddleRight
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Provide provision that password test will be visible in mirror label as password char
    ''' </summary>
    ''' <param name="normalTextValue">Original text</param>
    ''' <param name="passwordChar">password char ( '' mean that text will be clear text)</param>
    ''' <returns>Masked or clear text</returns>
    Private Function MaskedPasswordText(normalTextValue As String, passwordChar As Char) As String
        ' Returns one passwordChar per character of the input. Example: "abc" with '*' gives
        ' "***", and an empty input gives an empty string.
        Dim passwordStr As New StringBuilder()

        If normalTextValue.Length > 0 Then
            passwordStr.Append(passwordChar, normalTextValue.Length)
        End If

        Return passwordStr.ToString()
    End Function

    ''' <summary>
    ''' Shrink user test that didn/t fulfil fix required size of displey space, 
    ''' so it will be truncated and doesn't extend destination surface 
    ''' </summary>
    ''' <param name="actualFont">label font to be able to gues of the displayed char amount</param>
    ''' <param name="text">text to be truncated </param>
    ''' <param name="requiredSize">rectangle that will contain reqiored text</param>
    ''' <returns>Truncated text</returns>
    Public Function ShrinkTextToFit(actualFont As Font, text As String, requiredSize As SizeF) As String

        ' Estimates how many characters fit, using the font size minus one as the average
        ' character width, and keeps that many from the start. Example: width 104 with font size
        ' 8.25 gives 104 / 7.25 ≈ 14.3, rounded to 14 characters. Text that measures narrower than
        ' the width is returned unchanged.
        Dim actualSize As SizeF = TextRenderer.MeasureText(text, actualFont)
        Dim result As String = text

        'Test if truncate is required

        If actualSize.Width > requiredSize.Width Then
            'Some text not visible
            Dim displayableWidth As Integer = CInt(requiredSize.Width / (actualFont.Size - 1.0F))

            If text.Length >= displayableWidth Then
                result = text.Substring(0, displayableWidth)
            End If
        End If

        Return result
    End Function

#End Region

End Class
