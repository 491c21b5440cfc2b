Imports System.Collections
Imports DtmRuntime

''' <summary>
''' The DTM runtime stand-in as a host sets it up: configuration tables and language texts.
''' </summary>
Public Module TestRuntime

    ''' <summary>
    ''' Builds a runtime from in-memory configuration tables and language dictionaries; passing
    ''' False leaves out eOfflineParameters, which hides the offline warning area.
    ''' </summary>
    Public Function Create(Optional ByVal abWithOfflineParametersTable As Boolean = True) As Runtime
        Dim lTables As New Hashtable()
        lTables("eIdent") = New Hashtable From {{"LINE1_TEXT", "Transmitter"}, {"LINE2_TEXT", "Temperature"}, {"LINE3_TEXT", "HART"},
                                               {"COMPANY_IMAGE", "images/company.png"}, {"DEVICE_IMAGE", "images/device.png"},
                                               {"COMPANY_IMAGE_URL", "http://localhost/company"}, {"DEVICE_IMAGE_URL", "http://localhost/device"}}
        ' " true " keeps its surrounding spaces on purpose, so SHOW_INVISIBLE_PARAMETER is read
        ' correctly only when trimmed.
        lTables("eAppl") = New Hashtable From {{"SHOW_INVISIBLE_PARAMETER", " true "}, {"VALUE_IMAGE_Alarm", "images/alarm.png"}, {"BACKCOLOR", "White"}}
        If abWithOfflineParametersTable Then
            lTables("eOfflineParameters") = New Hashtable From {{"BACKCOLOR", "Yellow"}}
        End If
        ' The ConnectToDevice text has a {0} placeholder that receives the not-read text when
        ' communication is not set.
        Dim lEnglish As New Hashtable From {{"GuiAcBtnCloseTxt", "Close"},
                                               {"GuiOfflineParametersWarningAreaParametersNotRead", "Parameters not read."},
                                               {"GuiOfflineParametersWarningAreaReadParametersLink", "Read now"},
                                               {"GuiOfflineParametersWarningAreaConnectToDevice", "Connect to the device. {0}"}}
        ' Language 1033 maps to the texts above and 1031 starts empty, so tests can fill 1031
        ' later with their own texts.
        Return New Runtime(lTables, New Hashtable From {{1033, lEnglish}, {1031, New Hashtable()}}, "/opt/dtm", System.IO.Path.GetTempPath())
    End Function

    Public Function Parameter(ByVal aRuntime As Runtime, ByVal astrGroup As String, ByVal astrName As String) As DtmParameter
        ' Looks a parameter up first by group name in the data set root, then by parameter name
        ' within that group.
        Return aRuntime.DataSetRoot.Find(astrGroup).FindParameter(astrName)
    End Function

End Module
