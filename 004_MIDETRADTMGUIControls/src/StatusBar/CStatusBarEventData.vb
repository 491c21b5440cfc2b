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

        Private m_Panels As System.Windows.Forms.StatusBar.StatusBarPanelCollection
        Private m_ConfigurationEntries As Hashtable = Nothing
        Private m_ApplicationPath As String = String.Empty

        Public Sub New(ByVal aEventId As Integer, ByVal aPanels As System.Windows.Forms.StatusBar.StatusBarPanelCollection)
            MyBase.New(aEventId)
            m_Panels = aPanels
        End Sub

        Public ReadOnly Property Panels() As System.Windows.Forms.StatusBar.StatusBarPanelCollection Implements IGUIStatusBar.Panels
            Get
                Return m_Panels
            End Get
        End Property

        Public Property ConfigurationEntries() As Hashtable
            Get
                Return m_ConfigurationEntries
            End Get
            Set(ByVal Value As Hashtable)
                m_ConfigurationEntries = Value
            End Set
        End Property

        Public Property ApplicationPath() As String
            Get
                Return m_ApplicationPath
            End Get
            Set(ByVal Value As String)
                m_ApplicationPath = Value
            End Set
        End Property

    End Class

End Namespace
