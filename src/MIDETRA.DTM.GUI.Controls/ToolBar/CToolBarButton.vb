Option Strict On
Option Explicit On

Namespace ToolBar

  ''' <summary>
  ''' Names of the toolbar buttons; a button's Key is its name.
  ''' </summary>
  Public Enum ToolBarButtons
    ReadParameter
    WriteParameter
    CyclicRefresh
    PrintParameter
    ChangeLanguage
    ShowNavigationArea
    ShowIdentArea
    InfoFunction
    ExportView
  End Enum

  ''' <summary>
  ''' A toolbar button known by its Key, one of the ToolBarButtons names.
  ''' </summary>
  Public Class CToolBarButton
    Inherits System.Windows.Forms.ToolBarButton

    Private m_Key As String

    Public Sub New(ByVal aKey As String)
      MyBase.New(aKey)
      m_Key = aKey
    End Sub

    Public ReadOnly Property Key() As String
      Get
        Return m_Key
      End Get
    End Property

  End Class

End Namespace
