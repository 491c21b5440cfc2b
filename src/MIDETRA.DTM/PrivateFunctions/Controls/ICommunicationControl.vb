Namespace PrivateFunctions.Controls

    ''' <summary>
    ''' A private function's control as its host sees it. The control asks through the events; the
    ''' host answers by calling back: ReadFinished or ReadFailed after a read request, UpdateData after
    ''' each update of the host's data, whether forced by the control or not.
    ''' </summary>
    Public Interface ICommunicationControl

        ''' <summary>Write a_writeArgs to the device, then read a_readArgs from it (a_writeArgs may be Nothing).</summary>
        Event ReadRequested(ByVal a_writeArgs As IFunctionArgument(), ByVal a_readArgs As IFunctionArgument())
        ''' <summary>Refresh the host's data now.</summary>
        Event ForceUpdateDataRequested()
        ''' <summary>The control changed values of its function arguments.</summary>
        Event UpdateDataRaised()
        ''' <summary>Open the DTM function a_functionId on the navigation node a_nodeId.</summary>
        Event OpenDtmFunctionWindowRequested(ByVal a_functionId As String, ByVal a_nodeId As String)

        Sub UpdateData()
        Sub ReadFinished()
        Sub ReadFailed(ByVal a_args As ICommunicationItemEventArgs)

    End Interface

End Namespace
