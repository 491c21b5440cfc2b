Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace ActionArea

    ''' <summary>
    ''' Row of buttons at the bottom of the GUI. Each entry of the eActionArea table is a button:
    ''' the key is the button's Key, the value the dictionary key of its caption. A click reports
    ''' SetSelectedActionButton with the button.
    ''' </summary>
    Public Class CActionArea
        Inherits CGUIColleague

        ''' <summary>
        ''' Flows right to left, so the first button added (the lowest sorted key) sits at the right
        ''' edge and later keys line up to its left.
        ''' </summary>
        Private m_ButtonPanel As New FlowLayoutPanel()
        ''' <summary>
        ''' Holds the eActionArea table: each key becomes a button's Key and Name, and each value is
        ''' read with ToString().Trim() as the dictionary key of that button's caption; it is
        ''' Nothing until SetActionAreaData arrives.
        ''' </summary>
        Private m_ConfEntries As Hashtable = Nothing
        Private m_GUIDataServer As IGUIDataServer = Nothing

        Public Sub New()
            MyBase.New()
            m_ButtonPanel.Dock = DockStyle.Fill
            m_ButtonPanel.FlowDirection = FlowDirection.RightToLeft
            Me.Controls.Add(m_ButtonPanel)
        End Sub

        ''' <summary>
        ''' Answers Completed for every event id, including ids it does not handle.
        ''' </summary>
        Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
            Select Case aEventData.EventId
                Case CActionAreaEventData.eId.SetActionAreaData
                    Dim lData As CActionAreaEventData = DirectCast(aEventData, CActionAreaEventData)
                    m_GUIDataServer = lData.GUIDataServer
                    m_ConfEntries = lData.ConfigurationEntries
                    ' Rebuilds the whole row from the new table, so a second SetActionAreaData
                    ' replaces the buttons instead of adding to them.
                    Me.SetButtons()
                Case CGUIControlEventData.eId.SetLanguage
                    Me.SetButtonTexts()
                Case CGUIControlEventData.eId.Disable
                    m_ButtonPanel.Enabled = False
                Case CGUIControlEventData.eId.Enable
                    m_ButtonPanel.Enabled = True
            End Select
            Return CGUIEventData.eResult.Completed
        End Function

        Private Sub SetButtons()
            m_ButtonPanel.Controls.Clear()
            ' With no table the row stays empty after the clear.
            If m_ConfEntries Is Nothing Then Return
            ' Sorted by key, so the buttons keep one order whatever the table's.
            Dim lKeys As New List(Of String)
            For Each lKey As String In m_ConfEntries.Keys
                lKeys.Add(lKey)
            Next
            ' Keys "B" and "A" become "A", "B"; with the right-to-left flow, "A" is then the
            ' rightmost button.
            lKeys.Sort()
            For Each lKey As String In lKeys
                Dim lButton As New ActionAreaButton(lKey)
                AddHandler lButton.Click, AddressOf ActionAreaButton_Click
                m_ButtonPanel.Controls.Add(lButton)
            Next
            Me.SetButtonTexts()
        End Sub

        Private Sub SetButtonTexts()
            ' Both the data server and the table come with SetActionAreaData, so a SetLanguage
            ' that arrives earlier changes no caption.
            If m_GUIDataServer Is Nothing OrElse m_ConfEntries Is Nothing Then Return
            For Each lButton As ActionAreaButton In m_ButtonPanel.Controls
                ' Every button's Key was taken from this table's keys, so the lookup finds an
                ' entry as long as the table is not swapped without rebuilding the buttons.
                lButton.Text = m_GUIDataServer.GetLanguageText(m_ConfEntries(lButton.Key).ToString().Trim())
            Next
        End Sub

        Private Sub ActionAreaButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Only ActionAreaButtons get this handler, so the cast holds, and the clicked button
            ' travels to the mediator inside the event data.
            Me.ChangedGUI(New CActionAreaEventData(CGUIEventData.eId.SetSelectedActionButton, DirectCast(sender, ActionAreaButton)), Me)
        End Sub

    End Class

End Namespace
