' Shows a warning strip telling the user that parameters have not been read, and takes part in the
' GUI mediator as a colleague. Its texts and state come from an IGUIOfflineParametersWarningData
' object, which is only obtained when the initialize event reaches UpdateGUI. Until then
' m_parametersData is Nothing, so the other events, the button and link handlers, and
' SetIsOnlineDialog all need initialization to have run first. Whether the strip shows depends on
' two things together: the data object's own visibility, and whether the parent is an online
' dialog. Optional configuration entries can recolour the strip and replace the close icon, and
' bad entries are reported back through ChangedGUI.
Option Strict On
Option Explicit On
Imports System
Imports System.Windows.Forms
Imports System.Reflection
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Pattern
Imports MIDETRA.DTM.Global.Tracing
Imports MIDETRA.DTM.Model.DataBinding
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.PrivateFunctions
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace OfflineParametersWarningArea
Public Class COfflineParametersWarningArea
  Inherits CCommonGUIColleague
#Region "Privates"
  ''' <summary>
  ''' Receives the configured close icon through ReplaceSourceImage, and its result decides whether
  ''' that entry counts as set.
  ''' </summary>
  Private m_ImageListComps As New CComponents
  ''' <summary>
  ''' Starts as True, so the strip stays hidden until the host calls SetIsOnlineDialog(False).
  ''' </summary>
  Private m_isParentOnlineDialog As Boolean = True
  Private m_parametersData As IGUIOfflineParametersWarningData = Nothing
  ''' <summary>
  ''' Colour of the one-pixel separator that PaintControl draws along the top edge.
  ''' </summary>
  Private BorderColor As System.Drawing.Color = Color.FromArgb(255, 206, 200, 200)

#End Region

  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Always returns Completed; event ids not listed below are ignored.
  ''' </summary>
  Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
    UpdateGUI = CGUIEventData.eResult.Completed
    Select Case aEventData.EventId
      Case eEventCodes.OfflineParametersWarningAreaCloseRequest
        ' The link is enabled for HasConnection or Offline and disabled for NoConnection; any
        ' other state leaves Enabled as it was.
        If m_parametersData.CurrentDataState = OfflineDataStates.NoConnection Then
          ReadParametersLinkLabel.Enabled = False
        ElseIf m_parametersData.CurrentDataState = OfflineDataStates.HasConnection OrElse m_parametersData.CurrentDataState = OfflineDataStates.Offline Then
          ReadParametersLinkLabel.Enabled = True
        End If
        Me.SetVisibility()
        Me.UpdateTextsAndVisibility()
      Case eEventCodes.OfflineParametersWarningAreaUpdateTexts
        Me.UpdateTextsAndVisibility()
      Case eEventCodes.OfflineParametersWarningAreaInitializeRequest
        ' The cast throws InvalidCastException if the initialize event carries data of another
        ' type.
        Dim lEventData As COfflineParametersWarningAreaEventData = CType(aEventData, COfflineParametersWarningAreaEventData)
        m_parametersData = lEventData.GUIDataServer.OfflineParameters_Data
        m_parametersData.UpdateLanguage()
        ' Configuration is applied only when entries exist, and before texts and visibility are
        ' set.
        If (lEventData.ConfigurationEntries IsNot Nothing) AndAlso (lEventData.ConfigurationEntries.Count > 0) Then
          SetConfiguration(lEventData.ConfigurationEntries, m_parametersData.GetApplicationPath())
        End If
        Me.UpdateTextsAndVisibility()
        Me.SetVisibility()
    End Select
  End Function

  Private Sub SetVisibility()
    ' Example: GetVisibility returns True but the parent is an online dialog, so the strip stays
    ' hidden.
    MyBase.Visible = m_parametersData.GetVisibility() AndAlso (Not m_isParentOnlineDialog)
  End Sub
  Private Sub UpdateTextsAndVisibility()
    ParametersNotReadMessageLabel.Text = m_parametersData.ParametersNotReadMessageLabel
    ReadParametersLinkLabel.Text = m_parametersData.ReadParametersLinkText
    CloseAreaButton.Text = m_parametersData.CloseButtonText
    ' The link is shown only while the data object reports online; the Enabled state set elsewhere
    ' is independent of this.
    If m_parametersData.IsOnline = False Then
      ReadParametersLinkLabel.Visible = False
    Else
      ReadParametersLinkLabel.Visible = True
    End If
  End Sub

  ''' <summary>
  ''' Each key is handled on its own, so a bad entry is reported and the loop goes on to the next
  ''' one.
  ''' </summary>
  Private Sub SetConfiguration(ByVal configurationEntries As Hashtable, ByVal applicationPath As String)
    For Each strKey As String In configurationEntries.Keys
      ' Keys are matched case-sensitively against the upper-case names below; a Nothing value
      ' would throw here.
      Dim confEntry As String = configurationEntries.Item(strKey).ToString().Trim()
      Dim propertyCorrectlySet As Boolean = False
      Dim unknownProperty As Boolean = False

      Select Case strKey
        Case "BACKCOLOR"
          Dim Color As Color = CGUIHelpers.ColorFromConfiguration(confEntry)
          ' An empty colour jumps past the error report at the end of the loop, so such an entry
          ' is skipped without a message.
          If Color.IsEmpty Then
            Continue For
          End If
          Me.BackColor = Color
          propertyCorrectlySet = True

        Case "FORECOLOR"
          Dim Color As Color = CGUIHelpers.ColorFromConfiguration(confEntry)
          If Color.IsEmpty Then
            Continue For
          End If
          Me.ForeColor = Color
          propertyCorrectlySet = True

        Case "ICON_GENERAL_CLOSE"
          Dim img As System.Drawing.Image = CGUIHelpers.GetConfiguredImage(confEntry, applicationPath)
          If (img Is Nothing) Then
            Continue For
          End If
          ' The button is restyled with the image even if ReplaceSourceImage returns False; in
          ' that case the entry is also reported as an invalid value.
          propertyCorrectlySet = m_ImageListComps.ReplaceSourceImage(ParameterSource.EEM, img)
          CloseAreaButton.FlatStyle = FlatStyle.Flat
          CloseAreaButton.FlatAppearance.BorderSize = 0
          CloseAreaButton.BackColor = System.Drawing.Color.Transparent
          CloseAreaButton.Image = img
          CloseAreaButton.TextImageRelation = TextImageRelation.ImageBeforeText

        Case Else
          unknownProperty = True
      End Select

      ' Known keys that failed produce an error for an invalid format; unknown keys produce a
      ' warning for an invalid property.
      If propertyCorrectlySet = False Then
        ' The name of the CustomizationFiles enum member is used as the table name in both
        ' messages.
        Dim tableName As String = System.Enum.GetName(GetType(TableNames), TableNames.CustomizationFiles)
        If unknownProperty Then
          ChangedGUI(New CGUIControlEventData(String.Format(CGUIMessages.Text(CGUIMessages.Keys.CustomizationInvalid), tableName, strKey), MethodBase.GetCurrentMethod, ITracer.RTSeverity.eWarning), Me) ' invalid property
        Else
          ChangedGUI(New CGUIControlEventData(String.Format(CGUIMessages.Text(CGUIMessages.Keys.CustomizationInvalidFormat), tableName, strKey), MethodBase.GetCurrentMethod, ITracer.RTSeverity.eError), Me) 'Invalid value
        End If
      End If
    Next
  End Sub

  Private Sub CloseAreaButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAreaButton.Click
    ' The data object is told first, then the mediator, and visibility is recomputed last so it
    ' reflects what GetVisibility reports after closing.
    m_parametersData.OnCloseWarningArea()
    ChangedGUI(New COfflineParametersWarningAreaEventData(eEventCodes.OfflineParametersWarningAreaCloseRequest), Me)
    SetVisibility()
  End Sub

  Private Sub ReadParametersLinkLabel_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ReadParametersLinkLabel.LinkClicked
    ' Reading is delegated entirely to the data object.
    m_parametersData.LoadAllFromDevice()
  End Sub

  Private Sub PaintControl(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    Using myPen As New Pen(BorderColor, 1)
      ' Draws one horizontal line across the full width at y = 0 as a top border.
      e.Graphics.DrawLine(myPen, New Point(0, 0), New Point(MyBase.Width, 0))
    End Using
  End Sub

  ''' <summary>
  ''' Lets the host say whether the strip sits in an online dialog, and applies the change at once.
  ''' </summary>
  Public Sub SetIsOnlineDialog(ByVal iOnline As Boolean)
    m_isParentOnlineDialog = iOnline
    SetVisibility()
  End Sub

End Class
End Namespace
