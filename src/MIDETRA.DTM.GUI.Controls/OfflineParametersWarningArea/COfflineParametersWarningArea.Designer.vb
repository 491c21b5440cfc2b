Namespace OfflineParametersWarningArea
Partial Class COfflineParametersWarningArea

  Private Sub InitializeComponent()
    Me.WarningLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
    Me.ReadParametersLinkLabel = New System.Windows.Forms.LinkLabel()
    Me.CloseAreaButton = New System.Windows.Forms.Button()
    Me.ParametersNotReadMessageLabel = New System.Windows.Forms.Label()
    Me.WarningLayoutPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    'WarningLayoutPanel
    '
    Me.WarningLayoutPanel.AutoSize = True
    Me.WarningLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.WarningLayoutPanel.BackColor = System.Drawing.Color.Transparent
    Me.WarningLayoutPanel.ColumnCount = 3
    Me.WarningLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.WarningLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.WarningLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.WarningLayoutPanel.Controls.Add(Me.ReadParametersLinkLabel, 1, 0)
    Me.WarningLayoutPanel.Controls.Add(Me.CloseAreaButton, 2, 0)
    Me.WarningLayoutPanel.Controls.Add(Me.ParametersNotReadMessageLabel, 0, 0)
    Me.WarningLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.WarningLayoutPanel.Location = New System.Drawing.Point(12, 6)
    Me.WarningLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
    Me.WarningLayoutPanel.Name = "WarningLayoutPanel"
    Me.WarningLayoutPanel.RowCount = 1
    Me.WarningLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.WarningLayoutPanel.Size = New System.Drawing.Size(526, 23)
    Me.WarningLayoutPanel.TabIndex = 4
    '
    'ReadParametersLinkLabel
    '
    Me.ReadParametersLinkLabel.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.ReadParametersLinkLabel.AutoSize = True
    Me.ReadParametersLinkLabel.LinkColor = System.Drawing.Color.Black
    Me.ReadParametersLinkLabel.Location = New System.Drawing.Point(201, 6)
    Me.ReadParametersLinkLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
    Me.ReadParametersLinkLabel.Name = "ReadParametersLinkLabel"
    Me.ReadParametersLinkLabel.Size = New System.Drawing.Size(282, 13)
    Me.ReadParametersLinkLabel.TabIndex = 1
    Me.ReadParametersLinkLabel.TabStop = True
    Me.ReadParametersLinkLabel.Text = "Click here to connect and read all parameters from device."
    Me.ReadParametersLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'CloseAreaButton
    '
    Me.CloseAreaButton.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.CloseAreaButton.AutoSize = True
    Me.CloseAreaButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.CloseAreaButton.Location = New System.Drawing.Point(483, 0)
    Me.CloseAreaButton.Margin = New System.Windows.Forms.Padding(0)
    Me.CloseAreaButton.Name = "CloseAreaButton"
    Me.CloseAreaButton.Size = New System.Drawing.Size(43, 23)
    Me.CloseAreaButton.TabIndex = 3
    Me.CloseAreaButton.Text = "Close"
    Me.CloseAreaButton.UseVisualStyleBackColor = True
    '
    'ParametersNotReadMessageLabel
    '
    Me.ParametersNotReadMessageLabel.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.ParametersNotReadMessageLabel.AutoSize = True
    Me.ParametersNotReadMessageLabel.Location = New System.Drawing.Point(0, 5)
    Me.ParametersNotReadMessageLabel.Margin = New System.Windows.Forms.Padding(0)
    Me.ParametersNotReadMessageLabel.Name = "ParametersNotReadMessageLabel"
    Me.ParametersNotReadMessageLabel.Size = New System.Drawing.Size(201, 13)
    Me.ParametersNotReadMessageLabel.TabIndex = 2
    Me.ParametersNotReadMessageLabel.Text = "One or more parameter values are offline."
    Me.ParametersNotReadMessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'COfflineParametersWarningArea
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(213, Byte), Integer))
    Me.Controls.Add(Me.WarningLayoutPanel)
    Me.Margin = New System.Windows.Forms.Padding(0)
    Me.Name = "COfflineParametersWarningArea"
    Me.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
    Me.Size = New System.Drawing.Size(550, 35)
    Me.WarningLayoutPanel.ResumeLayout(False)
    Me.WarningLayoutPanel.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents WarningLayoutPanel As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ReadParametersLinkLabel As System.Windows.Forms.LinkLabel
  Friend WithEvents ParametersNotReadMessageLabel As System.Windows.Forms.Label
  Friend WithEvents CloseAreaButton As System.Windows.Forms.Button

End Class
End Namespace
