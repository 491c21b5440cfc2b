Option Strict On
Option Explicit On
Imports System.Reflection
Imports MIDETRA.DTM.Global.Tracing
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator
Imports MIDETRA.DTM.GUI.Controls.NavigationArea

Namespace ToolBar

  ''' <summary>
  ''' Toolbar colleague with one button per ToolBarButtons name. Read and write report a
  ''' GuiCommunication request for the node last selected; CyclicRefresh, ShowNavigationArea and
  ''' ShowIdentArea stay pushed and report Toggled; the others report Clicked, ChangeLanguage
  ''' and PrintParameter with the entry chosen from their menus.
  ''' </summary>
  Public Class CToolBar
    Inherits CGUIColleague

#Region "Privates"
    ''' <summary>
    ''' Interval of a cyclic refresh when the eToolbar table names none.
    ''' </summary>
    Private Const cDefaultCyclicRefreshInterval As Integer = 1000
    Private Const ConfigKeyCyclicRefreshInterval As String = "CYCLIC_REFRESH_INTERVAL"
    Private Const PrintNodeText As String = "Print this node"
    Private Const PrintNodeWithChildsText As String = "Print with sub nodes"

    Private WithEvents m_ToolBar As New System.Windows.Forms.ToolBar()
    ''' <summary>
    ''' Hashtable(key = ToolBarButtons name, value = CToolBarButton)
    ''' </summary>
    Private m_Buttons As New Hashtable()
    Private m_LanguageMenu As New ContextMenu()
    Private m_PrintMenu As New ContextMenu()
    Private m_CyclicRefreshInterval As Integer = cDefaultCyclicRefreshInterval
    Private m_SelectedNode As IGUINavigationNode = Nothing
#End Region

    Public Sub New()
      MyBase.New()
      m_ToolBar.Appearance = ToolBarAppearance.Flat
      m_ToolBar.TextAlign = ToolBarTextAlign.Right
      m_ToolBar.Divider = False
      For Each lName As String In System.Enum.GetNames(GetType(ToolBarButtons))
        Dim lButton As New CToolBarButton(lName)
        m_ToolBar.Buttons.Add(lButton)
        m_Buttons.Add(lName, lButton)
      Next
      Me.Buttons(ToolBarButtons.ChangeLanguage.ToString()).Style = ToolBarButtonStyle.DropDownButton
      Me.Buttons(ToolBarButtons.ChangeLanguage.ToString()).DropDownMenu = m_LanguageMenu
      Me.Buttons(ToolBarButtons.PrintParameter.ToString()).Style = ToolBarButtonStyle.DropDownButton
      Me.Buttons(ToolBarButtons.PrintParameter.ToString()).DropDownMenu = m_PrintMenu
      ' Index 0 prints the node, index 1 the node with its children.
      m_PrintMenu.MenuItems.Add(PrintNodeText, AddressOf PrintMenuItem_Click)
      m_PrintMenu.MenuItems.Add(PrintNodeWithChildsText, AddressOf PrintMenuItem_Click)
      Me.Controls.Add(m_ToolBar)
    End Sub

    ''' <summary>
    ''' The button with the given ToolBarButtons name, Nothing for any other key.
    ''' </summary>
    Public ReadOnly Property Buttons(ByVal aKey As String) As CToolBarButton
      Get
        Return CType(m_Buttons(aKey), CToolBarButton)
      End Get
    End Property

    ''' <summary>
    ''' Interval in milliseconds from CYCLIC_REFRESH_INTERVAL of the eToolbar table.
    ''' </summary>
    Public Function GetCyclicRefreshInterval() As Integer
      Return m_CyclicRefreshInterval
    End Function

    Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
      UpdateGUI = CGUIEventData.eResult.Completed
      Select Case aEventData.EventId
        Case CToolBarEventData.eId.SetConfig
          ' The identification area's configuration shares the id.
          If TypeOf aEventData Is CToolBarEventData Then
            Me.SetConfig(DirectCast(aEventData, CToolBarEventData))
          End If
        Case CToolBarEventData.eId.SetPushedToolbarButtonState
          Dim lButton As CToolBarButton = DirectCast(aEventData, CToolBarEventData).Button
          If lButton IsNot Nothing Then
            lButton.Pushed = False
          End If
        Case CNavigationAreaEventData.eId.AfterGUISelectedNode
          ' Broadcast by CGUIControl with the node now selected; read and write act on it.
          m_SelectedNode = DirectCast(aEventData, CNavigationAreaEventData).NavigationNode
      End Select
    End Function

    ''' <summary>
    ''' Offline the communication buttons are hidden, and PrintParameter is hidden when the
    ''' function is not printable.
    ''' </summary>
    Private Sub SetConfig(ByVal aEventData As CToolBarEventData)
      For Each lButton As CToolBarButton In m_Buttons.Values
        lButton.Visible = True
      Next
      Me.Buttons(ToolBarButtons.ReadParameter.ToString()).Visible = aEventData.IsOnline
      Me.Buttons(ToolBarButtons.WriteParameter.ToString()).Visible = aEventData.IsOnline
      Me.Buttons(ToolBarButtons.CyclicRefresh.ToString()).Visible = aEventData.IsOnline
      Me.Buttons(ToolBarButtons.PrintParameter.ToString()).Visible = aEventData.IsFunctionPrintable

      If aEventData.ConfigurationEntries IsNot Nothing Then
        Me.SetConfiguration(aEventData.ConfigurationEntries)
      End If

      ' The menu index selects the language id in CGUIControl, so the entries follow the
      ' order of LanguageIds.
      m_LanguageMenu.MenuItems.Clear()
      For Each lLanguageId As Integer In aEventData.GUIDataServer.Mirror.LanguageIds()
        m_LanguageMenu.MenuItems.Add(New System.Globalization.CultureInfo(lLanguageId).NativeName, AddressOf LanguageMenuItem_Click)
      Next
    End Sub

    Private Sub SetConfiguration(ByVal aConfEntries As Hashtable)
      For Each lKey As String In aConfEntries.Keys
        Dim lConfEntry As String = aConfEntries.Item(lKey).ToString().Trim()
        Dim lConfEntryApplied As Boolean = False
        Dim bUnknown As Boolean = False
        Select Case lKey
          Case ConfigKeyCyclicRefreshInterval
            Dim nMilliseconds As Integer
            If Integer.TryParse(lConfEntry, nMilliseconds) AndAlso nMilliseconds > 0 Then
              m_CyclicRefreshInterval = nMilliseconds
              lConfEntryApplied = True
            End If
          Case Else
            bUnknown = True
        End Select

        If Not lConfEntryApplied Then
          Dim lTableName As String = System.Enum.GetName(GetType(TableNames), TableNames.eToolbar)
          If bUnknown Then
            Me.ChangedGUI(New CGUIControlEventData(String.Format(CGUIMessages.Item(CGUIMessages.Keys.CONFIGURATION_ENTRY_UNKNOWN), lTableName, lKey), MethodBase.GetCurrentMethod(), ITracer.RTSeverity.ErrorLevel1), Me)
          Else
            Me.ChangedGUI(New CGUIControlEventData(String.Format(CGUIMessages.Item(CGUIMessages.Keys.CONFIGURATION_ENTRY_INVALID), lTableName, lKey), MethodBase.GetCurrentMethod(), ITracer.RTSeverity.ErrorLevel2), Me)
          End If
        End If
      Next lKey
    End Sub

    Private Sub m_ToolBar_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles m_ToolBar.ButtonClick
      Dim lButton As CToolBarButton = DirectCast(e.Button, CToolBarButton)
      Select Case lButton.Key
        Case ToolBarButtons.ReadParameter.ToString()
          Me.ChangedGUI(New CGUICommEventData(GuiCommunicationRequest.ReadNodeChilds, m_SelectedNode), Me)
        Case ToolBarButtons.WriteParameter.ToString()
          Me.ChangedGUI(New CGUICommEventData(GuiCommunicationRequest.WriteNodeChilds, m_SelectedNode), Me)
        Case ToolBarButtons.ChangeLanguage.ToString(), ToolBarButtons.PrintParameter.ToString()
          ' The entries of the drop-down menu report the click.
          DirectCast(lButton.DropDownMenu, ContextMenu).Show(m_ToolBar, New Point(lButton.Rectangle.Left, lButton.Rectangle.Bottom))
        Case ToolBarButtons.CyclicRefresh.ToString(), ToolBarButtons.ShowNavigationArea.ToString(), ToolBarButtons.ShowIdentArea.ToString()
          lButton.Pushed = Not lButton.Pushed
          ' A toggle that CGUIControl could not carry out is taken back.
          If Me.ChangedGUI(New CToolBarEventData(CToolBarEventData.eId.Toggled, lButton), Me) = CGUIEventData.eResult.DidNotExecute Then
            lButton.Pushed = Not lButton.Pushed
          End If
        Case Else
          Me.ChangedGUI(New CToolBarEventData(CToolBarEventData.eId.Clicked, lButton), Me)
      End Select
    End Sub

    Private Sub LanguageMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
      Me.ReportMenuItemClicked(Me.Buttons(ToolBarButtons.ChangeLanguage.ToString()), DirectCast(sender, MenuItem))
    End Sub

    Private Sub PrintMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
      Me.ReportMenuItemClicked(Me.Buttons(ToolBarButtons.PrintParameter.ToString()), DirectCast(sender, MenuItem))
    End Sub

    Private Sub ReportMenuItemClicked(ByVal aButton As CToolBarButton, ByVal aMenuItem As MenuItem)
      Dim lEventData As New CToolBarEventData(CToolBarEventData.eId.Clicked, aButton)
      lEventData.MenuItem = aMenuItem
      Me.ChangedGUI(lEventData, Me)
    End Sub

  End Class

End Namespace
