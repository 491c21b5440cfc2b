Namespace GUI.Interface.Remoting

    ''' <summary>
    ''' The device data model as the GUI sees it: groups (navigation nodes), parameters, and
    ''' the read, write and edit requests that end in the device.
    ''' </summary>
    Public Interface IGUIMirror

        ReadOnly Property Environment() As IGUIAppEnvironment
        ReadOnly Property UserLevel() As Integer
        ''' <summary>
        ''' The toolbar passes each id to a CultureInfo constructor, which throws for an id it does
        ''' not know, and the array order becomes the menu order that the chosen index maps back to.
        ''' </summary>
        Function LanguageIds() As Integer()
        ReadOnly Property CurrentLanguageId() As Integer
        Sub SetCurrentLanguageId(ByVal aLanguageId As Integer)

        Function GetRootGroupOfFunction(ByVal aFunctionId As String) As IGUINavigationNode
        Function GetGroup(ByVal aGroupId As String) As IGUINavigationNode
        ''' <summary>
        ''' aWithChilds chooses between printing the group alone and printing it with its sub
        ''' groups, the two choices the toolbar's print menu offers.
        ''' </summary>
        Function IsFunctionPrintable(ByVal aFunctionCall As String) As Boolean
        Function PrintGroupParameter(ByVal aFunctionCall As String, ByVal aGroupId As String, ByVal aWithChilds As Boolean) As Boolean

        ''' <summary>
        ''' The invoke id passed to a read or write is the id CancelReadWriteParameter takes to stop
        ''' it; aWithChilds widens the request to child groups.
        ''' </summary>
        Function ReadGroupParameter(ByVal aInvokeId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aWithChilds As Boolean) As Boolean
        Function WriteGroupParameter(ByVal aInvokeId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aWithChilds As Boolean) As Boolean
        ''' <summary>
        ''' nMilliseconds is the refresh period; the toolbar holds its interval in milliseconds,
        ''' 1000 unless CYCLIC_REFRESH_INTERVAL holds a positive integer.
        ''' </summary>
        Function CyclicRefreshGroupParameter(ByVal nMilliseconds As Integer, ByVal aCyclicRefreshId As String, ByVal aGroupId As String, ByVal aAspect As String, ByVal aReadChilds As Boolean) As Boolean
        Function CancelReadWriteParameter(ByVal aInvokeId As String) As Boolean
        ''' <summary>
        ''' aNewValue is passed as Object, leaving its conversion to the implementation; the invoke
        ''' id identifies the request, as it does for read and write.
        ''' </summary>
        Function EditParameter(ByVal aInvokeId As String, ByVal aParameter As IGUIParameter, ByVal aNewValue As Object) As Boolean
        Function DoParameterAction(ByVal aParameterActionId As String, ByVal aParameter As IGUIParameter) As Boolean

    End Interface

End Namespace
