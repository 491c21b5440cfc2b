' Holds the image table and the show-invisible flag handed to its constructor and exposes them
' read-only to the GUI through IGUIApplicationArea, as a remote stub object. Nothing in the class
' changes either value after construction.
Imports System.Collections
Imports System.Runtime.InteropServices
Imports MIDETRA.DTM.GUI.Interface.Remoting


<ComVisible(False)> _
Friend Class CGUIApplicationData
    Inherits MIDETRA.DTM.Remoting.CRemoteStub
    Implements MIDETRA.DTM.GUI.Interface.Remoting.IGUIApplicationArea

#Region "Class Variables"
    '---------------------------------------------------------------------------
    Private m_ValueImageList As Hashtable = Nothing
    ''' <summary>
    ''' Decides whether the GUI should also list parameters marked invisible; fixed at construction.
    ''' </summary>
    Private m_bShowInvisibleParameter As Boolean = False

#End Region

#Region "Class Constructor"
    '---------------------------------------------------------------------------
    Public Sub New(ByVal aValueImageList As Hashtable, ByVal abShowInvisibleParameter As Boolean)
        m_ValueImageList = aValueImageList
        m_bShowInvisibleParameter = abShowInvisibleParameter
    End Sub
#End Region

#Region "IGUIApplicationArea Interface"

    ''' <summary>
    ''' ParameterImageList and ValueImageList both return the same table passed to the constructor,
    ''' so a change made through one is seen through the other.
    ''' </summary>
    Public ReadOnly Property ParameterImageList() As System.Collections.Hashtable Implements MIDETRA.DTM.GUI.Interface.Remoting.IGUIApplicationArea.ParameterImageList
        Get
            Return m_ValueImageList
        End Get
    End Property

    Public ReadOnly Property ShowInvisibleParameter() As Boolean Implements MIDETRA.DTM.GUI.Interface.Remoting.IGUIApplicationArea.ShowInvisibleParameter
        Get
            Return m_bShowInvisibleParameter
        End Get
    End Property

    Public ReadOnly Property ValueImageList() As System.Collections.Hashtable Implements MIDETRA.DTM.GUI.Interface.Remoting.IGUIApplicationArea.ValueImageList
        Get
            Return m_ValueImageList
        End Get
    End Property
#End Region

End Class
