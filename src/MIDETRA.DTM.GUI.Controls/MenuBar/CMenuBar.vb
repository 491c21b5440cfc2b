Option Explicit On
Option Strict On
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace MenuBar

    ''' <summary>
    ''' Menu bar area. CGUIControl keeps it hidden, so it holds no menu and ignores every event.
    ''' </summary>
    Public Class CMenuBar
        Inherits CGUIColleague

    End Class

End Namespace
