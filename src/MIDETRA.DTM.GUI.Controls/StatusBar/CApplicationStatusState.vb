' Holds the application status as one ApplicationStatusStates value and exposes it through the
' base class's integer State property. Integers are validated against the enum before being
' stored, while StateByEnum stores the typed value directly. Create copies a state by passing its
' integer through that validating setter.
Option Strict On
Option Explicit On
Imports MIDETRA.DTM.GUI.Interface

Namespace StatusBar


  Public Class CApplicationStatusState
    Inherits MIDETRA.DTM.GUI.Interface.CState

#Region "Members"
    ''' <summary>
    ''' Holds the enum's zero value until it is first set.
    ''' </summary>
    Private m_State As MIDETRA.DTM.GUI.Interface.ApplicationStatusStates
#End Region

#Region "Constructors"
    Public Sub New()
      MyBase.New()
    End Sub
#End Region

#Region "Interface"
    Public Overrides Property State() As Integer
      Get
        Return CType(Me.StateByEnum, Integer)
      End Get
      Set(ByVal newState As Integer)
        ' IsDefined accepts only exact member values. For example, if no member equals 7, setting
        ' 7 throws InvalidEnumArgumentException and leaves the state unchanged.
        If (System.Enum.IsDefined(GetType(MIDETRA.DTM.GUI.Interface.ApplicationStatusStates), newState) = False) Then
          Throw New System.ComponentModel.InvalidEnumArgumentException("Value", newState, GetType(MIDETRA.DTM.GUI.Interface.ApplicationStatusStates))
        Else
          ' The validated integer goes through StateByEnum, which itself performs no range check.
          Me.StateByEnum = CType(newState, MIDETRA.DTM.GUI.Interface.ApplicationStatusStates)
        End If
      End Set
    End Property

#End Region

#Region "Helpers"

    ''' <summary> Get or set the GUI state assigned as fast convenience to achieve readability. </summary> 
    Public Property StateByEnum() As MIDETRA.DTM.GUI.Interface.ApplicationStatusStates
      Get
        Return Me.m_State
      End Get
      Set(ByVal newState As MIDETRA.DTM.GUI.Interface.ApplicationStatusStates)
        ' Assigns only when the value differs; nothing else happens on a change.
        If (Me.m_State <> newState) Then
          Me.m_State = newState
        End If
      End Set
    End Property
#End Region

#Region "Create"
    Protected Overrides Function Create(ByVal aState As CState) As CState ' Needed in case customized states need this behavior
      Dim lReturnValue As New CApplicationStatusState()
      ' Copying through the integer setter means a source holding an undefined value makes Create
      ' throw.
      lReturnValue.State = aState.State
      Return lReturnValue
    End Function
#End Region

  End Class

End Namespace
