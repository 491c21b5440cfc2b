Imports MIDETRA.DTM.Model.DataBinding

Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' A group of the device data model, shown as a node of the navigation tree. Its node items
    ''' are its parameters and separators. The user level decides what may be seen or changed.
    ''' </summary>
    Public Interface IGUINavigationNode

        ReadOnly Property Key() As String
        ReadOnly Property Text() As String
        ReadOnly Property UiLabel() As String
        ReadOnly Property ToolTipText() As String
        ''' <summary>
        ''' These overloads return the tip of one named parameter or separator inside the group,
        ''' while the property above covers the node itself.
        ''' </summary>
        ReadOnly Property ToolTipText(ByVal aParameterName As String) As String
        ReadOnly Property SeparatorToolTipText(ByVal aSeparatorName As String) As String
        ReadOnly Property State() As ParameterState
        ReadOnly Property Environment() As IGUIAppEnvironment

        ''' <summary>
        ''' Children are reached by index through ChildNode, with ChildNodeCount as the bound; a
        ''' count of 0 marks a group without sub groups.
        ''' </summary>
        ReadOnly Property ChildNodeCount() As Integer
        ReadOnly Property ChildNode(ByVal aChildNodeIndex As Integer) As IGUINavigationNode
        ReadOnly Property NodeItemsCount() As Integer
        ''' <summary>
        ''' Parameters and separators share one untyped ArrayList, so callers must test the type of
        ''' each item before using it.
        ''' </summary>
        Function GetNodeItems() As ArrayList

        ''' <summary>
        ''' If aName is left out, GetExternalControl and IsControl use "View" and ControlViewOption
        ''' uses "ViewOption"; IsControl with the same name tells whether such a control exists.
        ''' </summary>
        Function GetExternalControl(Optional ByVal aName As String = "View") As IGUIExternalControl
        ReadOnly Property IsControl(Optional ByVal aName As String = "View") As Boolean
        ReadOnly Property ControlViewOption(Optional ByVal aName As String = "ViewOption") As String
        ReadOnly Property IsDirectMode() As Boolean

        Function GetParameterPersistentValue(ByVal aParameterName As String) As String
        ''' <summary>
        ''' Writes a named parameter as a string and passes the user level along with it, so the
        ''' node can apply that level's rights.
        ''' </summary>
        Sub SetParameter(ByVal aParameterName As String, ByVal aUserLevel As Integer, ByVal aValue As String)
        ''' <summary>
        ''' DoPreEdit and DoPostEdit take the same client string and bracket an edit made by that
        ''' client.
        ''' </summary>
        Function DoPreEdit(ByVal astrClient As String) As Boolean
        Function DoPostEdit(ByVal astrClient As String) As Boolean

        ''' <summary>
        ''' Each check takes the current user level, and the rights checks also take a
        ''' NodeChildOption that decides whether child groups count, as in the toolbar's
        ''' ReadNodeChilds and WriteNodeChilds requests.
        ''' </summary>
        ReadOnly Property HasEditableParameters(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean
        ReadOnly Property IsReadable(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean
        ReadOnly Property IsWriteable(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean
        ReadOnly Property IsPrintable(ByVal aUserLevel As Integer, ByVal aNodeChildOption As NodeChildOption) As Boolean
        ReadOnly Property IsLocked(ByVal aUserLevel As Integer) As Boolean
        Function IsExpanded(ByVal aUserLevel As Integer) As Boolean
        Function IsVisible(ByVal aUserLevel As Integer) As Boolean
        ''' <summary>
        ''' aCheckChilds extends the modified check to child groups; valid and invalid modifications
        ''' are asked for by separate calls.
        ''' </summary>
        Function IsValidModified(ByVal aCheckChilds As Boolean, ByVal aUserLevel As Integer) As Boolean
        Function IsInvalidModified(ByVal aCheckChilds As Boolean, ByVal aUserLevel As Integer) As Boolean

    End Interface

End Namespace
