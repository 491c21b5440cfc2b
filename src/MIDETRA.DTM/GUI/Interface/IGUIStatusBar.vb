Namespace GUI.Interface

    ''' <summary>
    ''' The panels of a status bar as the GUI control fills them (see GetStatusBarData).
    ''' </summary>
    Public Interface IGUIStatusBar

        ReadOnly Property Panels() As System.Windows.Forms.StatusBar.StatusBarPanelCollection

    End Interface

End Namespace
