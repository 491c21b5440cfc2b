<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommunicationControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxFastDataAquire = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownIntervalTimeInMinutes = New System.Windows.Forms.NumericUpDown()
        Me.LabelMinutes = New System.Windows.Forms.Label()
        Me.GroupBoxCommunicationInterval = New System.Windows.Forms.GroupBox()
        Me.PanelFastDataAquire = New System.Windows.Forms.Panel()
        Me.NumericUpDownIntervalTimeInSeconds = New System.Windows.Forms.NumericUpDown()
        Me.LabelSeconds = New System.Windows.Forms.Label()
        Me.PanelCommunicationControl = New System.Windows.Forms.Panel()
        Me.GroupBoxCommunicationInterrupt = New System.Windows.Forms.GroupBox()
        Me.PanelCommunicationRetries = New System.Windows.Forms.Panel()
        Me.LabelCommunicationRetries = New System.Windows.Forms.Label()
        Me.PanelInfiniteRetries = New System.Windows.Forms.Panel()
        Me.CheckBoxInfiniteRetries = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownCommunicationRetries = New System.Windows.Forms.NumericUpDown()
        Me.LabelRightSpacer = New System.Windows.Forms.Label()
        CType(Me.NumericUpDownIntervalTimeInMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxCommunicationInterval.SuspendLayout()
        Me.PanelFastDataAquire.SuspendLayout()
        CType(Me.NumericUpDownIntervalTimeInSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxCommunicationInterrupt.SuspendLayout()
        Me.PanelCommunicationRetries.SuspendLayout()
        Me.PanelInfiniteRetries.SuspendLayout()
        CType(Me.NumericUpDownCommunicationRetries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBoxFastDataAquire
        '
        Me.CheckBoxFastDataAquire.AutoSize = True
        Me.CheckBoxFastDataAquire.CausesValidation = False
        Me.CheckBoxFastDataAquire.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxFastDataAquire.Location = New System.Drawing.Point(0, 0)
        Me.CheckBoxFastDataAquire.Name = "CheckBoxFastDataAquire"
        Me.CheckBoxFastDataAquire.Size = New System.Drawing.Size(234, 36)
        Me.CheckBoxFastDataAquire.TabIndex = 0
        Me.CheckBoxFastDataAquire.Text = "Aquire data as fast as possible"
        Me.CheckBoxFastDataAquire.UseVisualStyleBackColor = True
        '
        'NumericUpDownIntervalTimeInMinutes
        '
        Me.NumericUpDownIntervalTimeInMinutes.Location = New System.Drawing.Point(186, 37)
        Me.NumericUpDownIntervalTimeInMinutes.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.NumericUpDownIntervalTimeInMinutes.Name = "NumericUpDownIntervalTimeInMinutes"
        Me.NumericUpDownIntervalTimeInMinutes.Size = New System.Drawing.Size(54, 20)
        Me.NumericUpDownIntervalTimeInMinutes.TabIndex = 1
        '
        'LabelMinutes
        '
        Me.LabelMinutes.AutoSize = True
        Me.LabelMinutes.Location = New System.Drawing.Point(16, 39)
        Me.LabelMinutes.Name = "LabelMinutes"
        Me.LabelMinutes.Size = New System.Drawing.Size(47, 13)
        Me.LabelMinutes.TabIndex = 2
        Me.LabelMinutes.Text = "Minutes:"
        '
        'GroupBoxCommunicationInterval
        '
        Me.GroupBoxCommunicationInterval.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxCommunicationInterval.Controls.Add(Me.NumericUpDownIntervalTimeInSeconds)
        Me.GroupBoxCommunicationInterval.Controls.Add(Me.LabelSeconds)
        Me.GroupBoxCommunicationInterval.Controls.Add(Me.LabelMinutes)
        Me.GroupBoxCommunicationInterval.Controls.Add(Me.NumericUpDownIntervalTimeInMinutes)
        Me.GroupBoxCommunicationInterval.Controls.Add(Me.PanelFastDataAquire)
        Me.GroupBoxCommunicationInterval.Location = New System.Drawing.Point(3, 15)
        Me.GroupBoxCommunicationInterval.Name = "GroupBoxCommunicationInterval"
        Me.GroupBoxCommunicationInterval.Size = New System.Drawing.Size(246, 141)
        Me.GroupBoxCommunicationInterval.TabIndex = 3
        Me.GroupBoxCommunicationInterval.TabStop = False
        Me.GroupBoxCommunicationInterval.Text = "Communication Interval"
        '
        'PanelFastDataAquire
        '
        Me.PanelFastDataAquire.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelFastDataAquire.Controls.Add(Me.CheckBoxFastDataAquire)
        Me.PanelFastDataAquire.Location = New System.Drawing.Point(6, 98)
        Me.PanelFastDataAquire.Name = "PanelFastDataAquire"
        Me.PanelFastDataAquire.Size = New System.Drawing.Size(234, 36)
        Me.PanelFastDataAquire.TabIndex = 6
        '
        'NumericUpDownIntervalTimeInSeconds
        '
        Me.NumericUpDownIntervalTimeInSeconds.Location = New System.Drawing.Point(186, 71)
        Me.NumericUpDownIntervalTimeInSeconds.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericUpDownIntervalTimeInSeconds.Name = "NumericUpDownIntervalTimeInSeconds"
        Me.NumericUpDownIntervalTimeInSeconds.Size = New System.Drawing.Size(54, 20)
        Me.NumericUpDownIntervalTimeInSeconds.TabIndex = 5
        '
        'LabelSeconds
        '
        Me.LabelSeconds.AutoSize = True
        Me.LabelSeconds.Location = New System.Drawing.Point(16, 73)
        Me.LabelSeconds.Name = "LabelSeconds"
        Me.LabelSeconds.Size = New System.Drawing.Size(52, 13)
        Me.LabelSeconds.TabIndex = 4
        Me.LabelSeconds.Text = "Seconds:"
        '
        'PanelCommunicationControl
        '
        Me.PanelCommunicationControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelCommunicationControl.AutoSize = True
        Me.PanelCommunicationControl.Location = New System.Drawing.Point(3, 285)
        Me.PanelCommunicationControl.MinimumSize = New System.Drawing.Size(221, 0)
        Me.PanelCommunicationControl.Name = "PanelCommunicationControl"
        Me.PanelCommunicationControl.Size = New System.Drawing.Size(249, 20)
        Me.PanelCommunicationControl.TabIndex = 4
        '
        'GroupBoxCommunicationInterrupt
        '
        Me.GroupBoxCommunicationInterrupt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxCommunicationInterrupt.Controls.Add(Me.PanelCommunicationRetries)
        Me.GroupBoxCommunicationInterrupt.Controls.Add(Me.PanelInfiniteRetries)
        Me.GroupBoxCommunicationInterrupt.Controls.Add(Me.NumericUpDownCommunicationRetries)
        Me.GroupBoxCommunicationInterrupt.Controls.Add(Me.LabelRightSpacer)
        Me.GroupBoxCommunicationInterrupt.Location = New System.Drawing.Point(3, 165)
        Me.GroupBoxCommunicationInterrupt.Name = "GroupBoxCommunicationInterrupt"
        Me.GroupBoxCommunicationInterrupt.Size = New System.Drawing.Size(249, 114)
        Me.GroupBoxCommunicationInterrupt.TabIndex = 6
        Me.GroupBoxCommunicationInterrupt.TabStop = False
        Me.GroupBoxCommunicationInterrupt.Text = "Communication error handling"
        '
        'PanelCommunicationRetries
        '
        Me.PanelCommunicationRetries.Controls.Add(Me.LabelCommunicationRetries)
        Me.PanelCommunicationRetries.Location = New System.Drawing.Point(19, 27)
        Me.PanelCommunicationRetries.Name = "PanelCommunicationRetries"
        Me.PanelCommunicationRetries.Size = New System.Drawing.Size(127, 34)
        Me.PanelCommunicationRetries.TabIndex = 9
        '
        'LabelCommunicationRetries
        '
        Me.LabelCommunicationRetries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCommunicationRetries.Location = New System.Drawing.Point(0, 0)
        Me.LabelCommunicationRetries.Name = "LabelCommunicationRetries"
        Me.LabelCommunicationRetries.Size = New System.Drawing.Size(127, 34)
        Me.LabelCommunicationRetries.TabIndex = 7
        Me.LabelCommunicationRetries.Text = "Com. retries"
        Me.LabelCommunicationRetries.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelInfiniteRetries
        '
        Me.PanelInfiniteRetries.Controls.Add(Me.CheckBoxInfiniteRetries)
        Me.PanelInfiniteRetries.Location = New System.Drawing.Point(6, 70)
        Me.PanelInfiniteRetries.Name = "PanelInfiniteRetries"
        Me.PanelInfiniteRetries.Size = New System.Drawing.Size(234, 38)
        Me.PanelInfiniteRetries.TabIndex = 8
        '
        'CheckBoxInfiniteRetries
        '
        Me.CheckBoxInfiniteRetries.AutoSize = True
        Me.CheckBoxInfiniteRetries.CausesValidation = False
        Me.CheckBoxInfiniteRetries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxInfiniteRetries.Location = New System.Drawing.Point(0, 0)
        Me.CheckBoxInfiniteRetries.Name = "CheckBoxInfiniteRetries"
        Me.CheckBoxInfiniteRetries.Size = New System.Drawing.Size(234, 38)
        Me.CheckBoxInfiniteRetries.TabIndex = 0
        Me.CheckBoxInfiniteRetries.Text = "Infinite retries"
        Me.CheckBoxInfiniteRetries.UseVisualStyleBackColor = True
        '
        'NumericUpDownCommunicationRetries
        '
        Me.NumericUpDownCommunicationRetries.Location = New System.Drawing.Point(186, 36)
        Me.NumericUpDownCommunicationRetries.Maximum = New Decimal(New Integer() {150, 0, 0, 0})
        Me.NumericUpDownCommunicationRetries.Name = "NumericUpDownCommunicationRetries"
        Me.NumericUpDownCommunicationRetries.Size = New System.Drawing.Size(54, 20)
        Me.NumericUpDownCommunicationRetries.TabIndex = 6
        Me.NumericUpDownCommunicationRetries.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'LabelRightSpacer
        '
        Me.LabelRightSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelRightSpacer.Location = New System.Drawing.Point(236, 16)
        Me.LabelRightSpacer.Name = "LabelRightSpacer"
        Me.LabelRightSpacer.Size = New System.Drawing.Size(10, 95)
        Me.LabelRightSpacer.TabIndex = 2
        '
        'CommunicationControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.Controls.Add(Me.GroupBoxCommunicationInterrupt)
        Me.Controls.Add(Me.GroupBoxCommunicationInterval)
        Me.Controls.Add(Me.PanelCommunicationControl)
        Me.Name = "CommunicationControl"
        Me.Size = New System.Drawing.Size(259, 342)
        CType(Me.NumericUpDownIntervalTimeInMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxCommunicationInterval.ResumeLayout(False)
        Me.GroupBoxCommunicationInterval.PerformLayout()
        Me.PanelFastDataAquire.ResumeLayout(False)
        Me.PanelFastDataAquire.PerformLayout()
        CType(Me.NumericUpDownIntervalTimeInSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxCommunicationInterrupt.ResumeLayout(False)
        Me.PanelCommunicationRetries.ResumeLayout(False)
        Me.PanelInfiniteRetries.ResumeLayout(False)
        Me.PanelInfiniteRetries.PerformLayout()
        CType(Me.NumericUpDownCommunicationRetries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxFastDataAquire As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDownIntervalTimeInMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelMinutes As System.Windows.Forms.Label
    Friend WithEvents GroupBoxCommunicationInterval As System.Windows.Forms.GroupBox
    Friend WithEvents LabelSeconds As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownIntervalTimeInSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents PanelCommunicationControl As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxCommunicationInterrupt As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxInfiniteRetries As System.Windows.Forms.CheckBox
    Friend WithEvents LabelRightSpacer As System.Windows.Forms.Label
    Friend WithEvents PanelFastDataAquire As System.Windows.Forms.Panel
    Friend WithEvents PanelInfiniteRetries As System.Windows.Forms.Panel
    Friend WithEvents LabelCommunicationRetries As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownCommunicationRetries As System.Windows.Forms.NumericUpDown
    Friend WithEvents PanelCommunicationRetries As System.Windows.Forms.Panel


End Class
