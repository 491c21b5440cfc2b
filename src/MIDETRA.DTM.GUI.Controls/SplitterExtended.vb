Option Explicit On
Option Strict On

''' <summary>
''' Splitter whose neighbour (the next control docked on the same side, i.e. the area it
''' resizes) is hidden and shown with it.
''' </summary>
Public Class SplitterExtended
    Inherits System.Windows.Forms.Splitter

    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        MyBase.SetVisibleCore(value)
        If Me.Parent Is Nothing Then Return
        Dim lControls As Control.ControlCollection = Me.Parent.Controls
        ' Docking runs from the end of the collection, so the area this splitter sits beside
        ' is the next one after it with the same Dock.
        For lIndex As Integer = lControls.GetChildIndex(Me) + 1 To lControls.Count - 1
            If lControls(lIndex).Dock = Me.Dock Then
                lControls(lIndex).Visible = value
                Exit For
            End If
        Next
    End Sub

End Class
