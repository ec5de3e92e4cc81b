<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Amps3Dialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Amps3InputTxtBox = New System.Windows.Forms.TextBox
        Me.NegSeqTrigLbl = New System.Windows.Forms.Label
        Me.NegseqMinDurLbl = New System.Windows.Forms.Label
        Me.ZeroSeqTrigLbl = New System.Windows.Forms.Label
        Me.ZeroSeqTrigMinDurLbl = New System.Windows.Forms.Label
        Me.OvertrigLbl = New System.Windows.Forms.Label
        Me.Amps3OverTrigMinDurLbl = New System.Windows.Forms.Label
        Me.Amps3OpLimLbl = New System.Windows.Forms.Label
        Me.Amps3MaxCalibLbl = New System.Windows.Forms.Label
        Me.Amps3NegSeqTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3NegSeqMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3ZSTrigTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3ZSTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3OverTrigTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3OverTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3opLimiterTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3MaxCalibTxtBox = New System.Windows.Forms.TextBox
        Me.Amps3CancelBtn = New System.Windows.Forms.Button
        Me.Amps3ApplyBtn = New System.Windows.Forms.Button
        Me.Amps3Edit = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'Amps3InputTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3InputTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3InputTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3InputTxtBox.Location = New System.Drawing.Point(134, 33)
        Me.Amps3InputTxtBox.MaxLength = 29
        Me.Amps3InputTxtBox.Name = "Amps3InputTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3InputTxtBox, True)
        Me.Amps3InputTxtBox.Size = New System.Drawing.Size(198, 20)
        Me.Amps3InputTxtBox.TabIndex = 0
        '
        'NegSeqTrigLbl
        '
        Me.NegSeqTrigLbl.AutoSize = True
        Me.NegSeqTrigLbl.Location = New System.Drawing.Point(43, 94)
        Me.NegSeqTrigLbl.Name = "NegSeqTrigLbl"
        Me.NegSeqTrigLbl.Size = New System.Drawing.Size(172, 13)
        Me.NegSeqTrigLbl.TabIndex = 1
        Me.NegSeqTrigLbl.Text = "Negative Sequence Trigger (amps)"
        '
        'NegseqMinDurLbl
        '
        Me.NegseqMinDurLbl.AutoSize = True
        Me.NegseqMinDurLbl.Location = New System.Drawing.Point(43, 124)
        Me.NegseqMinDurLbl.Name = "NegseqMinDurLbl"
        Me.NegseqMinDurLbl.Size = New System.Drawing.Size(211, 13)
        Me.NegseqMinDurLbl.TabIndex = 2
        Me.NegseqMinDurLbl.Text = "Negative Sequence Minimum Duration (ms)"
        '
        'ZeroSeqTrigLbl
        '
        Me.ZeroSeqTrigLbl.AutoSize = True
        Me.ZeroSeqTrigLbl.Location = New System.Drawing.Point(43, 160)
        Me.ZeroSeqTrigLbl.Name = "ZeroSeqTrigLbl"
        Me.ZeroSeqTrigLbl.Size = New System.Drawing.Size(151, 13)
        Me.ZeroSeqTrigLbl.TabIndex = 3
        Me.ZeroSeqTrigLbl.Text = "Zero Sequence Trigger (amps)"
        '
        'ZeroSeqTrigMinDurLbl
        '
        Me.ZeroSeqTrigMinDurLbl.AutoSize = True
        Me.ZeroSeqTrigMinDurLbl.Location = New System.Drawing.Point(43, 197)
        Me.ZeroSeqTrigMinDurLbl.Name = "ZeroSeqTrigMinDurLbl"
        Me.ZeroSeqTrigMinDurLbl.Size = New System.Drawing.Size(226, 13)
        Me.ZeroSeqTrigMinDurLbl.TabIndex = 4
        Me.ZeroSeqTrigMinDurLbl.Text = "Zero Sequence Trigger Minimum Duration (ms)"
        '
        'OvertrigLbl
        '
        Me.OvertrigLbl.AutoSize = True
        Me.OvertrigLbl.Location = New System.Drawing.Point(43, 232)
        Me.OvertrigLbl.Name = "OvertrigLbl"
        Me.OvertrigLbl.Size = New System.Drawing.Size(100, 13)
        Me.OvertrigLbl.TabIndex = 5
        Me.OvertrigLbl.Text = "Over Trigger (amps)"
        '
        'Amps3OverTrigMinDurLbl
        '
        Me.Amps3OverTrigMinDurLbl.AutoSize = True
        Me.Amps3OverTrigMinDurLbl.Location = New System.Drawing.Point(43, 269)
        Me.Amps3OverTrigMinDurLbl.Name = "Amps3OverTrigMinDurLbl"
        Me.Amps3OverTrigMinDurLbl.Size = New System.Drawing.Size(175, 13)
        Me.Amps3OverTrigMinDurLbl.TabIndex = 6
        Me.Amps3OverTrigMinDurLbl.Text = "Over Trigger Minimum Duration (ms)"
        '
        'Amps3OpLimLbl
        '
        Me.Amps3OpLimLbl.AutoSize = True
        Me.Amps3OpLimLbl.Location = New System.Drawing.Point(43, 304)
        Me.Amps3OpLimLbl.Name = "Amps3OpLimLbl"
        Me.Amps3OpLimLbl.Size = New System.Drawing.Size(108, 13)
        Me.Amps3OpLimLbl.TabIndex = 7
        Me.Amps3OpLimLbl.Text = "Operation Limiter (ms)"
        '
        'Amps3MaxCalibLbl
        '
        Me.Amps3MaxCalibLbl.AutoSize = True
        Me.Amps3MaxCalibLbl.Location = New System.Drawing.Point(87, 368)
        Me.Amps3MaxCalibLbl.Name = "Amps3MaxCalibLbl"
        Me.Amps3MaxCalibLbl.Size = New System.Drawing.Size(131, 13)
        Me.Amps3MaxCalibLbl.TabIndex = 8
        Me.Amps3MaxCalibLbl.Text = "Maximum Calibrated Value"
        '
        'Amps3NegSeqTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3NegSeqTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3NegSeqTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3NegSeqTxtBox.Location = New System.Drawing.Point(335, 87)
        Me.Amps3NegSeqTxtBox.MaxLength = 10
        Me.Amps3NegSeqTxtBox.Name = "Amps3NegSeqTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3NegSeqTxtBox, True)
        Me.Amps3NegSeqTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3NegSeqTxtBox.TabIndex = 9
        '
        'Amps3NegSeqMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3NegSeqMinDurTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3NegSeqMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3NegSeqMinDurTxtBox.Location = New System.Drawing.Point(335, 117)
        Me.Amps3NegSeqMinDurTxtBox.MaxLength = 10
        Me.Amps3NegSeqMinDurTxtBox.Name = "Amps3NegSeqMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3NegSeqMinDurTxtBox, True)
        Me.Amps3NegSeqMinDurTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3NegSeqMinDurTxtBox.TabIndex = 10
        '
        'Amps3ZSTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3ZSTrigTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3ZSTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3ZSTrigTxtBox.Location = New System.Drawing.Point(335, 153)
        Me.Amps3ZSTrigTxtBox.MaxLength = 10
        Me.Amps3ZSTrigTxtBox.Name = "Amps3ZSTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3ZSTrigTxtBox, True)
        Me.Amps3ZSTrigTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3ZSTrigTxtBox.TabIndex = 11
        '
        'Amps3ZSTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3ZSTrigMinDurTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3ZSTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3ZSTrigMinDurTxtBox.Location = New System.Drawing.Point(335, 190)
        Me.Amps3ZSTrigMinDurTxtBox.MaxLength = 10
        Me.Amps3ZSTrigMinDurTxtBox.Name = "Amps3ZSTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3ZSTrigMinDurTxtBox, True)
        Me.Amps3ZSTrigMinDurTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3ZSTrigMinDurTxtBox.TabIndex = 12
        '
        'Amps3OverTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3OverTrigTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3OverTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3OverTrigTxtBox.Location = New System.Drawing.Point(335, 225)
        Me.Amps3OverTrigTxtBox.MaxLength = 10
        Me.Amps3OverTrigTxtBox.Name = "Amps3OverTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3OverTrigTxtBox, True)
        Me.Amps3OverTrigTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3OverTrigTxtBox.TabIndex = 13
        '
        'Amps3OverTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3OverTrigMinDurTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3OverTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3OverTrigMinDurTxtBox.Location = New System.Drawing.Point(335, 262)
        Me.Amps3OverTrigMinDurTxtBox.MaxLength = 10
        Me.Amps3OverTrigMinDurTxtBox.Name = "Amps3OverTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3OverTrigMinDurTxtBox, True)
        Me.Amps3OverTrigMinDurTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3OverTrigMinDurTxtBox.TabIndex = 14
        '
        'Amps3opLimiterTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3opLimiterTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3opLimiterTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3opLimiterTxtBox.Location = New System.Drawing.Point(335, 297)
        Me.Amps3opLimiterTxtBox.MaxLength = 10
        Me.Amps3opLimiterTxtBox.Name = "Amps3opLimiterTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Amps3opLimiterTxtBox, True)
        Me.Amps3opLimiterTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3opLimiterTxtBox.TabIndex = 15
        '
        'Amps3MaxCalibTxtBox
        '
        Me.Amps3MaxCalibTxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3MaxCalibTxtBox, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3MaxCalibTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3MaxCalibTxtBox.Location = New System.Drawing.Point(282, 361)
        Me.Amps3MaxCalibTxtBox.Name = "Amps3MaxCalibTxtBox"
        Me.Amps3MaxCalibTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Amps3MaxCalibTxtBox, True)
        Me.Amps3MaxCalibTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Amps3MaxCalibTxtBox.TabIndex = 16
        '
        'Amps3CancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3CancelBtn, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3CancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3CancelBtn.Location = New System.Drawing.Point(268, 443)
        Me.Amps3CancelBtn.Name = "Amps3CancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.Amps3CancelBtn, True)
        Me.Amps3CancelBtn.Size = New System.Drawing.Size(84, 23)
        Me.Amps3CancelBtn.TabIndex = 18
        Me.Amps3CancelBtn.Text = "Close"
        Me.Amps3CancelBtn.UseVisualStyleBackColor = True
        '
        'Amps3ApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3ApplyBtn, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3ApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3ApplyBtn.Location = New System.Drawing.Point(376, 443)
        Me.Amps3ApplyBtn.Name = "Amps3ApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.Amps3ApplyBtn, True)
        Me.Amps3ApplyBtn.Size = New System.Drawing.Size(84, 23)
        Me.Amps3ApplyBtn.TabIndex = 19
        Me.Amps3ApplyBtn.Text = "Apply"
        Me.Amps3ApplyBtn.UseVisualStyleBackColor = True
        '
        'Amps3Edit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Amps3Edit, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Amps3Edit, System.Windows.Forms.HelpNavigator.Topic)
        Me.Amps3Edit.Location = New System.Drawing.Point(161, 443)
        Me.Amps3Edit.Name = "Amps3Edit"
        Me.HelpProvider1.SetShowHelp(Me.Amps3Edit, True)
        Me.Amps3Edit.Size = New System.Drawing.Size(84, 23)
        Me.Amps3Edit.TabIndex = 20
        Me.Amps3Edit.Text = "Edit Blocking"
        Me.Amps3Edit.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'Amps3Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 506)
        Me.Controls.Add(Me.Amps3Edit)
        Me.Controls.Add(Me.Amps3ApplyBtn)
        Me.Controls.Add(Me.Amps3CancelBtn)
        Me.Controls.Add(Me.Amps3MaxCalibTxtBox)
        Me.Controls.Add(Me.Amps3opLimiterTxtBox)
        Me.Controls.Add(Me.Amps3OverTrigMinDurTxtBox)
        Me.Controls.Add(Me.Amps3OverTrigTxtBox)
        Me.Controls.Add(Me.Amps3ZSTrigMinDurTxtBox)
        Me.Controls.Add(Me.Amps3ZSTrigTxtBox)
        Me.Controls.Add(Me.Amps3NegSeqMinDurTxtBox)
        Me.Controls.Add(Me.Amps3NegSeqTxtBox)
        Me.Controls.Add(Me.Amps3MaxCalibLbl)
        Me.Controls.Add(Me.Amps3OpLimLbl)
        Me.Controls.Add(Me.Amps3OverTrigMinDurLbl)
        Me.Controls.Add(Me.OvertrigLbl)
        Me.Controls.Add(Me.ZeroSeqTrigMinDurLbl)
        Me.Controls.Add(Me.ZeroSeqTrigLbl)
        Me.Controls.Add(Me.NegseqMinDurLbl)
        Me.Controls.Add(Me.NegSeqTrigLbl)
        Me.Controls.Add(Me.Amps3InputTxtBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Amps3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(488, 534)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(488, 534)
        Me.Name = "Amps3Dialog"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AMPS3"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Amps3InputTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents NegSeqTrigLbl As System.Windows.Forms.Label
    Friend WithEvents NegseqMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents ZeroSeqTrigLbl As System.Windows.Forms.Label
    Friend WithEvents ZeroSeqTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents OvertrigLbl As System.Windows.Forms.Label
    Friend WithEvents Amps3OverTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents Amps3OpLimLbl As System.Windows.Forms.Label
    Friend WithEvents Amps3MaxCalibLbl As System.Windows.Forms.Label
    Friend WithEvents Amps3NegSeqTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3NegSeqMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3ZSTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3ZSTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3OverTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3OverTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3opLimiterTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3MaxCalibTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Amps3CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Amps3ApplyBtn As System.Windows.Forms.Button
    Friend WithEvents Amps3Edit As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
