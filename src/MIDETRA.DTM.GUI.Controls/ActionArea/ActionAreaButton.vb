Option Explicit On
Option Strict On

''' <summary>
''' A button of the action area; Key is its entry in the eActionArea table.
''' </summary>
Public Class ActionAreaButton
    Inherits System.Windows.Forms.Button

    Private m_Key As String

    Public Sub New(ByVal aKey As String)
        MyBase.New()
        m_Key = aKey
        Me.Name = aKey
        Me.AutoSize = True
    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return m_Key
        End Get
    End Property

End Class
