Partial Class CGUIControl
    Inherits MIDETRA.DTM.GUI.Pattern.Mediator.CGUIMediator

#Region " Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            Me.DeregisterAndDispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlGUIControl As System.Windows.Forms.Panel
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents CNavigationArea1 As MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationArea
    Friend WithEvents CActionArea1 As MIDETRA.DTM.GUI.Controls.ActionArea.CActionArea
    Friend WithEvents Splitter1 As SplitterExtended
    Friend WithEvents CApplicationArea1 As MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplicationArea
    Friend WithEvents CStatusBar1 As MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBar
    Friend WithEvents CIdentArea1 As MIDETRA.DTM.GUI.Controls.IdentificationArea.CIdentArea
    Friend WithEvents CMenuBar1 As MIDETRA.DTM.GUI.Controls.MenuBar.CMenuBar
    Friend WithEvents CToolBar1 As MIDETRA.DTM.GUI.Controls.ToolBar.CToolBar
    Friend WithEvents pnlActionTopBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlContainerTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents COfflineParametersWarningArea1 As MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningArea
    Friend WithEvents pnlIdentBottomBorder As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  

    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CGUIControl))
        Me.pnlGUIControl = New System.Windows.Forms.Panel()
        Me.pnlMiddle = New System.Windows.Forms.Panel()
        Me.pnlContainerTable = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlActionTopBorder = New System.Windows.Forms.Panel()
        Me.pnlIdentBottomBorder = New System.Windows.Forms.Panel()
        Me.CApplicationArea1 = New MIDETRA.DTM.GUI.Controls.ApplicationArea.CApplicationArea()
        Me.COfflineParametersWarningArea1 = New MIDETRA.DTM.GUI.Controls.OfflineParametersWarningArea.COfflineParametersWarningArea()
        Me.Splitter1 = New MIDETRA.DTM.GUI.Controls.SplitterExtended()
        Me.CNavigationArea1 = New MIDETRA.DTM.GUI.Controls.NavigationArea.CNavigationArea()
        Me.CActionArea1 = New MIDETRA.DTM.GUI.Controls.ActionArea.CActionArea()
        Me.CStatusBar1 = New MIDETRA.DTM.GUI.Controls.StatusBar.CStatusBar()
        Me.CToolBar1 = New MIDETRA.DTM.GUI.Controls.ToolBar.CToolBar()
        Me.CMenuBar1 = New MIDETRA.DTM.GUI.Controls.MenuBar.CMenuBar()
        Me.CIdentArea1 = New MIDETRA.DTM.GUI.Controls.IdentificationArea.CIdentArea()
        Me.pnlGUIControl.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        Me.pnlContainerTable.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlGUIControl
        '
        Me.pnlGUIControl.Controls.Add(Me.pnlMiddle)
        Me.pnlGUIControl.Controls.Add(Me.CToolBar1)
        Me.pnlGUIControl.Controls.Add(Me.CMenuBar1)
        Me.pnlGUIControl.Controls.Add(Me.pnlIdentBottomBorder)
        Me.pnlGUIControl.Controls.Add(Me.CIdentArea1)
        Me.pnlGUIControl.Controls.Add(Me.CStatusBar1)
        Me.pnlGUIControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGUIControl.Location = New System.Drawing.Point(0, 0)
        Me.pnlGUIControl.Name = "pnlGUIControl"
        Me.pnlGUIControl.Size = New System.Drawing.Size(952, 472)
        Me.pnlGUIControl.TabIndex = 9
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.pnlContainerTable)
        Me.pnlMiddle.Controls.Add(Me.Splitter1)
        Me.pnlMiddle.Controls.Add(Me.CNavigationArea1)
        Me.pnlMiddle.Controls.Add(Me.pnlActionTopBorder)
        Me.pnlMiddle.Controls.Add(Me.CActionArea1)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 126)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(952, 324)
        Me.pnlMiddle.TabIndex = 8
        '
        'pnlContainerTable
        '
        Me.pnlContainerTable.ColumnCount = 1
        Me.pnlContainerTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlContainerTable.Controls.Add(Me.CApplicationArea1, 0, 1)
        Me.pnlContainerTable.Controls.Add(Me.COfflineParametersWarningArea1, 0, 0)
        Me.pnlContainerTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainerTable.Location = New System.Drawing.Point(123, 0)
        Me.pnlContainerTable.Name = "pnlContainerTable"
        Me.pnlContainerTable.RowCount = 2
        Me.pnlContainerTable.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlContainerTable.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlContainerTable.Size = New System.Drawing.Size(829, 282)
        Me.pnlContainerTable.TabIndex = 16
        '
        'pnlActionTopBorder
        '
        Me.pnlActionTopBorder.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlActionTopBorder.Location = New System.Drawing.Point(0, 282)
        Me.pnlActionTopBorder.Name = "pnlActionTopBorder"
        Me.pnlActionTopBorder.Size = New System.Drawing.Size(952, 6)
        Me.pnlActionTopBorder.TabIndex = 15
        Me.pnlActionTopBorder.Visible = False
        '
        'pnlIdentBottomBorder
        '
        Me.pnlIdentBottomBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIdentBottomBorder.Location = New System.Drawing.Point(0, 64)
        Me.pnlIdentBottomBorder.Name = "pnlIdentBottomBorder"
        Me.pnlIdentBottomBorder.Size = New System.Drawing.Size(952, 6)
        Me.pnlIdentBottomBorder.TabIndex = 9
        Me.pnlIdentBottomBorder.Visible = False
        '
        'CApplicationArea1
        '
        Me.CApplicationArea1.BackColor = System.Drawing.SystemColors.Control
        Me.CApplicationArea1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CApplicationArea1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CApplicationArea1.Location = New System.Drawing.Point(3, 47)
        Me.CApplicationArea1.Name = "CApplicationArea1"
        Me.CApplicationArea1.Size = New System.Drawing.Size(823, 232)
        Me.CApplicationArea1.SplitterBackcolor = System.Drawing.SystemColors.Control
        Me.CApplicationArea1.SplitterWidth = 3
        Me.CApplicationArea1.TabIndex = 3
        '
        'COfflineParametersWarningArea1
        '
        Me.COfflineParametersWarningArea1.AutoScroll = True
        Me.COfflineParametersWarningArea1.BackColor = System.Drawing.SystemColors.Info
        Me.COfflineParametersWarningArea1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COfflineParametersWarningArea1.Location = New System.Drawing.Point(0, 0)
        Me.COfflineParametersWarningArea1.Margin = New System.Windows.Forms.Padding(0)
        Me.COfflineParametersWarningArea1.Name = "COfflineParametersWarningArea1"
        Me.COfflineParametersWarningArea1.Size = New System.Drawing.Size(829, 44)
        Me.COfflineParametersWarningArea1.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter1.Location = New System.Drawing.Point(120, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 282)
        Me.Splitter1.TabIndex = 14
        Me.Splitter1.TabStop = False
        '
        'CNavigationArea1
        '
        Me.CNavigationArea1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CNavigationArea1.Location = New System.Drawing.Point(0, 0)
        Me.CNavigationArea1.Name = "CNavigationArea1"
        Me.CNavigationArea1.Size = New System.Drawing.Size(120, 282)
        Me.CNavigationArea1.TabIndex = 2
        '
        'CActionArea1
        '
        Me.CActionArea1.BackColor = System.Drawing.SystemColors.Control
        Me.CActionArea1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CActionArea1.Location = New System.Drawing.Point(0, 288)
        Me.CActionArea1.Name = "CActionArea1"
        Me.CActionArea1.Size = New System.Drawing.Size(952, 36)
        Me.CActionArea1.TabIndex = 4
        '
        'CStatusBar1
        '
        Me.CStatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CStatusBar1.Location = New System.Drawing.Point(0, 450)
        Me.CStatusBar1.Name = "CStatusBar1"
        Me.CStatusBar1.Size = New System.Drawing.Size(952, 22)
        Me.CStatusBar1.TabIndex = 5
        Me.CStatusBar1.TabStop = False
        '
        'CToolBar1
        '
        Me.CToolBar1.BackColor = System.Drawing.SystemColors.Control
        Me.CToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CToolBar1.Location = New System.Drawing.Point(0, 98)
        Me.CToolBar1.Name = "CToolBar1"
        Me.CToolBar1.Size = New System.Drawing.Size(952, 28)
        Me.CToolBar1.TabIndex = 1
        '
        'CMenuBar1
        '
        Me.CMenuBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CMenuBar1.Location = New System.Drawing.Point(0, 70)
        Me.CMenuBar1.Name = "CMenuBar1"
        Me.CMenuBar1.Size = New System.Drawing.Size(952, 28)
        Me.CMenuBar1.TabIndex = 7
        Me.CMenuBar1.TabStop = False
        '
        'CIdentArea1
        '
        Me.CIdentArea1.BackColor = System.Drawing.Color.White
        Me.CIdentArea1.CompanyImage.Image = CType(resources.GetObject("CIdentArea1.CompanyImage.Image"), System.Drawing.Image)
        Me.CIdentArea1.DeviceImage.Image = CType(resources.GetObject("CIdentArea1.DeviceImage.Image"), System.Drawing.Image)
        Me.CIdentArea1.DeviceInformation.Column1.Width = 104
        Me.CIdentArea1.DeviceInformation.Line1.Label = "Line1 Label"
        Me.CIdentArea1.DeviceInformation.Line1.Text = "Line1 Text"
        Me.CIdentArea1.DeviceInformation.Line2.Label = "Line2 Label"
        Me.CIdentArea1.DeviceInformation.Line2.Text = "Line2 Text"
        Me.CIdentArea1.DeviceInformation.Line3.Label = "Line3 Label"
        Me.CIdentArea1.DeviceInformation.Line3.Text = "Line3 Text"
        Me.CIdentArea1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CIdentArea1.Location = New System.Drawing.Point(0, 0)
        Me.CIdentArea1.Name = "CIdentArea1"
        Me.CIdentArea1.Size = New System.Drawing.Size(952, 64)
        Me.CIdentArea1.TabIndex = 0
        Me.CIdentArea1.TabStop = False
        '
        'CGUIControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlGUIControl)
        Me.Name = "CGUIControl"
        Me.Size = New System.Drawing.Size(952, 472)
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGUIControl.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        Me.pnlContainerTable.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
