Option Strict On
Option Explicit On

Namespace ApplicationArea

  ''' <summary>
  ''' Panel of the application area that lays out the items of a node in two columns: the name
  ''' and the value (a heading or a button takes both). The export view measures it through
  ''' PreferredSize and draws its controls.
  ''' </summary>
  Public Class CApplPanel
    Inherits TableLayoutPanel

    Public Sub New()
      MyBase.New()
      Me.ColumnCount = 2
      Me.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
      Me.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
      Me.RowCount = 0
      Me.AutoScroll = True
      Me.Dock = DockStyle.Fill
      Me.Name = "CApplPanel"
    End Sub

  End Class

End Namespace
