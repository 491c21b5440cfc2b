Namespace GUI.Interface

    ''' <summary>
    ''' A GUI state held as an Integer. The derived class checks the values its State accepts,
    ''' and Create makes a new state of its own kind holding the value of the state given.
    ''' </summary>
    Public MustInherit Class CState
        Implements ICloneable

        Public Sub New()
        End Sub

        Public MustOverride Property State() As Integer

        Protected MustOverride Function Create(ByVal aState As CState) As CState

        ''' <summary>
        ''' A copy of this state, made by the derived class's Create.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.Create(Me)
        End Function

    End Class

End Namespace
