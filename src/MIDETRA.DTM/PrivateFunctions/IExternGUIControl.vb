Namespace PrivateFunctions

    ''' <summary>
    ''' A control of a private function shown inside the GUI control's application area.
    ''' </summary>
    Public Interface IExternGUIControl

        ''' <summary>
        ''' False when the control cannot be resized to take a snapshot of it.
        ''' </summary>
        ReadOnly Property PerformResize() As Boolean

        ''' <summary>
        ''' The whole content of the control drawn into a bitmap.
        ''' </summary>
        Function GetSnapshotBitmap() As System.Drawing.Bitmap

    End Interface

End Namespace
