Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace StatusBar

    ''' <summary>
    ''' SetStatusBarData and SetStatusBarLanguage: the status bar's panels as GetStatusBarData
    ''' fills them, and the eStatusBar table.
    ''' </summary>
    Public Class CStatusBarEventData
        Inherits CGUIEventData
        Implements IGUIStatusBar

        ''' <summary>
        ''' Holds the reference given to the constructor without copying it, so panels added or
        ''' changed through Panels land in the collection the caller owns.
        ''' </summary>
        Private m_Panels As System.Windows.Forms.StatusBar.StatusBarPanelCollection

        ''' <summary>
        ''' The event id goes to CGUIEventData; aPanels is stored unchecked, so Nothing is accepted
        ''' and Panels then returns Nothing.
        ''' </summary>
        Public Sub New(ByVal aEventId As Integer, ByVal aPanels As System.Windows.Forms.StatusBar.StatusBarPanelCollection)
            MyBase.New(aEventId)
            m_Panels = aPanels
        End Sub

        Public ReadOnly Property Panels() As System.Windows.Forms.StatusBar.StatusBarPanelCollection Implements IGUIStatusBar.Panels
            Get
                Return m_Panels
            End Get
        End Property

    End Class

End Namespace
