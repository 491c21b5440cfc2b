Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports MIDETRA.DTM.GUI.Interface.Remoting
Imports MIDETRA.DTM.GUI.Pattern.Mediator

Namespace IdentificationArea

    ''' <summary>
    ''' Header of the GUI: company image, three labelled device lines, device image. On SetConfig
    ''' and SetLanguage it shows the data server's identification data.
    ''' </summary>
    Public Class CIdentArea
        Inherits CGUIColleague

        Private m_CompanyImage As New PictureBox()
        Private m_DeviceImage As New PictureBox()
        Private m_DeviceInformation As New CDeviceInformation()

        Public Sub New()
            MyBase.New()
            ' Zoom scales each image to fit its box while keeping its proportions, so images of
            ' any size fit the header height.
            m_CompanyImage.Dock = DockStyle.Left
            m_CompanyImage.SizeMode = PictureBoxSizeMode.Zoom
            m_DeviceImage.Dock = DockStyle.Right
            m_DeviceImage.SizeMode = PictureBoxSizeMode.Zoom
            m_DeviceInformation.Dock = DockStyle.Fill
            ' Added last docks first, so the images take their sides before the lines fill the rest.
            Me.Controls.Add(m_DeviceInformation)
            Me.Controls.Add(m_DeviceImage)
            Me.Controls.Add(m_CompanyImage)
        End Sub

        ''' <summary>
        ''' Content makes the designer write the settings of the existing picture box instead of
        ''' replacing it, which this read-only property could not accept; the same holds for the
        ''' other two properties.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property CompanyImage() As PictureBox
            Get
                Return m_CompanyImage
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property DeviceImage() As PictureBox
            Get
                Return m_DeviceImage
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property DeviceInformation() As CDeviceInformation
            Get
                Return m_DeviceInformation
            End Get
        End Property

        ''' <summary>
        ''' Returns Completed for every event, including ignored ids and events whose data holds no
        ''' identification data.
        ''' </summary>
        Public Overrides Function UpdateGUI(ByVal aEventData As CGUIEventData) As CGUIEventData.eResult
            Select Case aEventData.EventId
                Case CIdentEventData.eId.SetConfig, CIdentEventData.eId.SetLanguage
                    ' Other areas' event data carry these ids too.
                    If TypeOf aEventData Is CIdentEventData Then
                        ' The TypeOf check above is what lets this DirectCast succeed; other event
                        ' data with the same id is skipped.
                        Me.ShowIdentificationData(DirectCast(aEventData, CIdentEventData).GUIDataServer)
                    End If
            End Select
            Return CGUIEventData.eResult.Completed
        End Function

        ''' <summary>
        ''' aDataServer must not be Nothing. When IdentificationData is Nothing, all texts and
        ''' images stay as they were. Only the Text of each line is set here; the captions in Label
        ''' are never changed by this method.
        ''' </summary>
        Private Sub ShowIdentificationData(ByVal aDataServer As IGUIDataServer)
            Dim lData As IGUIIdentificationData = aDataServer.IdentificationData
            If lData Is Nothing Then Return
            m_DeviceInformation.Line1.Text = lData.Line1Text
            m_DeviceInformation.Line2.Text = lData.Line2Text
            m_DeviceInformation.Line3.Text = lData.Line3Text

            ' An image that cannot be loaded leaves the one shown.
            Dim lApplicationPath As String = aDataServer.Mirror.Environment.ApplicationPath
            ' Path.Combine places a relative entry under the application path, e.g. "Images\a.png"
            ' with "C:\App" gives "C:\App\Images\a.png"; an absolute entry is used as it stands.
            Dim lImage As Image = CGUIHelpers.GetConfiguredImage(lData.CompanyImagePath, lApplicationPath)
            If lImage IsNot Nothing Then m_CompanyImage.Image = lImage
            lImage = CGUIHelpers.GetConfiguredImage(lData.DeviceImagePath, lApplicationPath)
            If lImage IsNot Nothing Then m_DeviceImage.Image = lImage
        End Sub

    End Class

    ''' <summary>
    ''' Two columns, label and text, for the three lines of the identification area.
    ''' </summary>
    Public Class CDeviceInformation
        Inherits TableLayoutPanel

        ''' <summary>
        ''' One ToolTip is shared by the three lines; each line registers its own text label with
        ''' it.
        ''' </summary>
        Private m_ToolTip As New ToolTip()
        Private m_Lines As CIdentLine()

        Public Sub New()
            MyBase.New()
            ' Column 0 holds the captions at a fixed 104 pixels, and column 1 takes all the
            ' remaining width for the texts.
            Me.ColumnCount = 2
            Me.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 104))
            Me.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Me.RowCount = 3
            ' Each line adds its controls to the row it is given when it is built. Array position,
            ' row and LineN therefore match: Line1 is row 0, Line2 row 1, Line3 row 2.
            m_Lines = New CIdentLine() {New CIdentLine(Me, 0, m_ToolTip), New CIdentLine(Me, 1, m_ToolTip), New CIdentLine(Me, 2, m_ToolTip)}
        End Sub

        ''' <summary>
        ''' Exposes the caption column's style so its width of 104 can be changed in the designer.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Column1() As ColumnStyle
            Get
                Return Me.ColumnStyles(0)
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Line1() As CIdentLine
            Get
                Return m_Lines(0)
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Line2() As CIdentLine
            Get
                Return m_Lines(1)
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Line3() As CIdentLine
            Get
                Return m_Lines(2)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One line of the identification area: its label, its text and the text's tool tip.
    ''' </summary>
    Public Class CIdentLine
        Private m_Label As New System.Windows.Forms.Label()
        Private m_Text As New System.Windows.Forms.Label()
        Private m_ToolTip As ToolTip

        ''' <summary>
        ''' Only code in this assembly creates lines. AutoSize lets both labels grow to their text
        ''' within their cells.
        ''' </summary>
        Friend Sub New(ByVal aTable As TableLayoutPanel, ByVal aRow As Integer, ByVal aToolTip As ToolTip)
            m_ToolTip = aToolTip
            m_Label.AutoSize = True
            m_Text.AutoSize = True
            ' The caption goes into column 0 and the text into column 1 of aRow; the two labels
            ' stay owned by aTable's control collection.
            aTable.Controls.Add(m_Label, 0, aRow)
            aTable.Controls.Add(m_Text, 1, aRow)
        End Sub

        Public Property Label() As String
            Get
                Return m_Label.Text
            End Get
            Set(ByVal Value As String)
                m_Label.Text = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_Text.Text
            End Get
            Set(ByVal Value As String)
                m_Text.Text = Value
            End Set
        End Property

        ''' <summary>
        ''' The tip is attached to the text label, not the caption, so it appears when hovering over
        ''' the text; reading it gives an empty string until one is set.
        ''' </summary>
        Public Property ToolTipText() As String
            Get
                Return m_ToolTip.GetToolTip(m_Text)
            End Get
            Set(ByVal Value As String)
                m_ToolTip.SetToolTip(m_Text, Value)
            End Set
        End Property
    End Class

End Namespace
