Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator
Imports MIDETRA.DTM.GUI.Controls.NavigationArea

Namespace ApplicationArea

  ''' <summary>
  ''' Application colleague: shows the items of the selected node in a CApplPanel, a separator
  ''' as a heading, a parameter as its name and value (read-only where it is not editable at
  ''' the user level), an executable parameter as a button. A node that is an external control
  ''' shows the control CGUIControl makes for it instead.
  ''' </summary>
  Public Class CApplicationArea
    Inherits CGUIColleague

#Region "Privates"
    Private Const ValueBoxWidth As Integer = 200
    Private Const TraceSucceededText As String = "OK"
    Private Const TraceFailedText As String = "Failed"

    Private WithEvents m_Panel As New CApplPanel()
    Private m_TraceLabel As New Label()
    Private m_ExternalControl As Control = Nothing
    Private m_ApplicationData As IGUIApplicationArea = Nothing
    Private m_Node As IGUINavigationNode = Nothing
    Private m_UserLevel As Integer = 0
    ''' <summary>
    ''' The value box changed by the user and not yet reported as PAeditParameter.
    ''' </summary>
    Private m_PendingEdit As TextBox = Nothing
    ''' <summary>
    ''' True while values are put into the boxes by code; TextChanged then marks no edit.
    ''' </summary>
    Private m_bFilling As Boolean = False
    Private m_bDisabled As Boolean = False
    Private m_bLocked As Boolean = False
    ''' <summary>
    ''' The edit of the node's group was refused when the panel was entered last.
    ''' </summary>
    Private m_bGroupRefused As Boolean = False
    Private m_SplitterBackcolor As Color = SystemColors.Control
    Private m_SplitterWidth As Integer = 3
#End Region

    Public Sub New()
      MyBase.New()
      m_TraceLabel.Dock = DockStyle.Bottom
      m_TraceLabel.AutoSize = True
      m_TraceLabel.Visible = False
      Me.Controls.Add(m_Panel)
      Me.Controls.Add(m_TraceLabel)
    End Sub

    Public Property SplitterBackcolor() As Color
      Get
        Return m_SplitterBackcolor
      End Get
      Set(ByVal Value As Color)
        m_SplitterBackcolor = Value
      End Set
    End Property

    Public Property SplitterWidth() As Integer
      Get
        Return m_SplitterWidth
      End Get
      Set(ByVal Value As Integer)
        m_SplitterWidth = Value
      End Set
    End Property

    Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
      UpdateGUI = CGUIEventData.eResult.Completed
      Select Case aEventData.EventId
        Case CApplAreaEventData.eId.SetApplicationData
          m_ApplicationData = DirectCast(aEventData, CApplAreaEventData).ApplicationData
        Case CNavigationAreaEventData.eId.AfterGUISelectedNode
          m_Node = DirectCast(aEventData, CNavigationAreaEventData).NavigationNode
          Me.ShowNode()
        Case CGUIControlEventData.eId.SetUserLevel
          m_UserLevel = DirectCast(aEventData, CGUIControlEventData).UserLevel
          Me.ShowNode()
        Case CGUIControlEventData.eId.SetLanguage
          Me.ShowNode()
        Case CGUIControlEventData.eId.UpdateParameterStates, CApplAreaEventData.eId.UpdateParameterActionDone, CGUIControlEventData.eId.UpdateGUI
          Me.RefreshValues()
        Case CGUIControlEventData.eId.PAvalidate, CApplAreaEventData.eId.DoParameterAction
          Me.CommitPendingEdit()
        Case CGUIControlEventData.eId.Disable
          m_bDisabled = True
          Me.Enabled = False
        Case CGUIControlEventData.eId.Enable
          m_bDisabled = False
          Me.Enabled = Not m_bLocked
        Case CGUIControlEventData.eId.LockGui
          m_bLocked = True
          Me.Enabled = False
        Case CGUIControlEventData.eId.UnLockGui
          m_bLocked = False
          Me.Enabled = Not m_bDisabled
        Case CApplAreaEventData.eId.SetProcessMsgBoxTrace
          Dim lData As CApplAreaEventData = DirectCast(aEventData, CApplAreaEventData)
          If lData.Success Then
            m_TraceLabel.Text = lData.Token + ": " + TraceSucceededText
          Else
            m_TraceLabel.Text = lData.Token + ": " + TraceFailedText
          End If
          m_TraceLabel.Visible = True
      End Select
    End Function

#Region "Showing a node"
    Private Sub ShowNode()
      m_PendingEdit = Nothing
      m_Panel.SuspendLayout()
      While m_Panel.Controls.Count > 0
        m_Panel.Controls(0).Dispose()
      End While
      m_Panel.RowStyles.Clear()
      m_Panel.RowCount = 0
      If m_ExternalControl IsNot Nothing Then
        Me.Controls.Remove(m_ExternalControl)
        m_ExternalControl = Nothing
      End If
      m_Panel.Visible = True

      If m_Node IsNot Nothing Then
        If m_Node.IsControl() Then
          Me.ShowExternalControl()
        End If
        If m_ExternalControl Is Nothing Then
          Me.ShowNodeItems()
        End If
      End If
      m_Panel.ResumeLayout()
    End Sub

    ''' <summary>
    ''' CGUIControl makes the control for the node's external control; a control that comes
    ''' back takes the place of the panel.
    ''' </summary>
    Private Sub ShowExternalControl()
      Dim lEventData As New CGUIControlEventData(CGUIControlEventData.eId.UpdateExternalControl)
      lEventData.IExternalControl = m_Node.GetExternalControl()
      Me.ChangedGUI(lEventData, Me)
      If TypeOf lEventData.IGUIDataControl Is Control Then
        m_ExternalControl = DirectCast(lEventData.IGUIDataControl, Control)
        m_ExternalControl.Dock = DockStyle.Fill
        Me.Controls.Add(m_ExternalControl)
        m_ExternalControl.BringToFront()
        m_Panel.Visible = False
      End If
    End Sub

    Private Sub ShowNodeItems()
      Dim bShowInvisible As Boolean = m_ApplicationData IsNot Nothing AndAlso m_ApplicationData.ShowInvisibleParameter
      For Each lItem As IGUINodeItem In m_Node.GetNodeItems()
        ' The remote node leaves Nothing where an item could not be made.
        If lItem Is Nothing OrElse Not (bShowInvisible OrElse lItem.IsVisible(m_UserLevel)) Then Continue For
        If lItem.IsSeparator Then
          Dim lHeading As New Label()
          lHeading.Text = lItem.Name
          lHeading.AutoSize = True
          lHeading.Font = New Font(Me.Font, FontStyle.Bold)
          Me.AddRow(lHeading, Nothing)
        ElseIf lItem.IsParameter Then
          If lItem.IsExecutable(m_UserLevel) Then
            Dim lButton As New Button()
            lButton.Text = lItem.Name
            lButton.AutoSize = True
            lButton.Tag = lItem
            AddHandler lButton.Click, AddressOf ActionButton_Click
            Me.AddRow(lButton, Nothing)
          Else
            Dim lLabel As New Label()
            lLabel.Text = lItem.Name
            lLabel.AutoSize = True
            lLabel.Anchor = AnchorStyles.Left
            Dim lBox As New TextBox()
            lBox.Name = lItem.Name
            lBox.Width = ValueBoxWidth
            lBox.Tag = lItem
            Me.SetBoxValue(lBox)
            AddHandler lBox.Enter, AddressOf ValueBox_Enter
            AddHandler lBox.TextChanged, AddressOf ValueBox_TextChanged
            AddHandler lBox.KeyDown, AddressOf ValueBox_KeyDown
            AddHandler lBox.Leave, AddressOf ValueBox_Leave
            Me.AddRow(lLabel, lBox)
          End If
        End If
      Next
      ' An empty last row takes the rest of the area, so every row keeps its height.
      m_Panel.RowCount += 1
      m_Panel.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
    End Sub

    ''' <summary>
    ''' A row with a name and a value control, or with one control over both columns.
    ''' </summary>
    Private Sub AddRow(ByVal aFirst As Control, ByVal aSecond As Control)
      Dim lRow As Integer = m_Panel.RowCount
      m_Panel.RowCount = lRow + 1
      m_Panel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
      m_Panel.Controls.Add(aFirst, 0, lRow)
      If aSecond Is Nothing Then
        m_Panel.SetColumnSpan(aFirst, 2)
      Else
        m_Panel.Controls.Add(aSecond, 1, lRow)
      End If
    End Sub

    Private Sub SetBoxValue(ByVal aBox As TextBox)
      Dim lItem As IGUINodeItem = DirectCast(aBox.Tag, IGUINodeItem)
      m_bFilling = True
      aBox.Text = m_Node.GetParameterPersistentValue(lItem.Name)
      aBox.ReadOnly = m_bGroupRefused OrElse Not lItem.IsEditable(m_UserLevel)
      m_bFilling = False
    End Sub

    ''' <summary>
    ''' Values of all boxes but the one being edited, from the node's parameters.
    ''' </summary>
    Private Sub RefreshValues()
      If m_Node Is Nothing Then Exit Sub
      For Each lControl As Control In m_Panel.Controls
        If TypeOf lControl Is TextBox AndAlso lControl IsNot m_PendingEdit Then
          Me.SetBoxValue(DirectCast(lControl, TextBox))
        End If
      Next
    End Sub
#End Region

#Region "Editing"
    ''' <summary>
    ''' Reports the pending value as PAeditParameter; a value CGUIControl refuses gives way to
    ''' the parameter's value again.
    ''' </summary>
    Private Sub CommitPendingEdit()
      If m_PendingEdit Is Nothing Then Exit Sub
      Dim lBox As TextBox = m_PendingEdit
      m_PendingEdit = Nothing
      Dim lEventData As New CApplAreaEventData(CApplAreaEventData.eId.PAeditParameter)
      lEventData.Parameter = DirectCast(lBox.Tag, IGUINodeItem).GetParameter
      lEventData.NewValue = lBox.Text
      If Me.ChangedGUI(lEventData, Me) = CGUIEventData.eResult.DidNotExecute Then
        Me.SetBoxValue(lBox)
      End If
    End Sub

    Private Sub ValueBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
      Dim lBox As TextBox = DirectCast(sender, TextBox)
      If lBox.ReadOnly Then Exit Sub
      Dim lEventData As New CApplAreaEventData(CApplAreaEventData.eId.PAbeforeEditParameter)
      lEventData.Parameter = DirectCast(lBox.Tag, IGUINodeItem).GetParameter
      ' A parameter that may not be edited now stays read-only until its value is refreshed.
      If Me.ChangedGUI(lEventData, Me) = CGUIEventData.eResult.DidNotExecute Then
        lBox.ReadOnly = True
      End If
    End Sub

    Private Sub ValueBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
      If Not m_bFilling Then
        m_PendingEdit = DirectCast(sender, TextBox)
      End If
    End Sub

    Private Sub ValueBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
      If e.KeyCode = Keys.Enter Then
        Me.CommitPendingEdit()
        e.SuppressKeyPress = True
      End If
    End Sub

    Private Sub ValueBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
      Me.CommitPendingEdit()
    End Sub

    Private Sub ActionButton_Click(ByVal sender As Object, ByVal e As EventArgs)
      Me.CommitPendingEdit()
      Dim lEventData As New CApplAreaEventData(CApplAreaEventData.eId.PAdoParameterAction)
      lEventData.Parameter = DirectCast(DirectCast(sender, Button).Tag, IGUINodeItem).GetParameter
      Me.ChangedGUI(lEventData, Me)
    End Sub

    ''' <summary>
    ''' Entering the panel begins an edit of the node's group, leaving it ends it.
    ''' </summary>
    Private Sub m_Panel_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles m_Panel.Enter
      If m_Node Is Nothing Then Exit Sub
      Dim lEventData As New CApplAreaEventData(CApplAreaEventData.eId.PAbeforeEditGroup)
      lEventData.Node = m_Node
      ' A group that may not be edited now stays read-only until it is entered again and accepted.
      m_bGroupRefused = (Me.ChangedGUI(lEventData, Me) = CGUIEventData.eResult.DidNotExecute)
      Me.RefreshValues()
    End Sub

    Private Sub m_Panel_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles m_Panel.Leave
      If m_Node Is Nothing Then Exit Sub
      Dim lEventData As New CApplAreaEventData(CApplAreaEventData.eId.PAafterEditGroup)
      lEventData.Node = m_Node
      Me.ChangedGUI(lEventData, Me)
    End Sub
#End Region

  End Class

End Namespace
