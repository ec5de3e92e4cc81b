<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VOLTS3Dialog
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
        Me.Volts3Cancel = New System.Windows.Forms.Button
        Me.Volts3Apply = New System.Windows.Forms.Button
        Me.MaximumCalibrTxtBox = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.UnderTrigMinDurLbl = New System.Windows.Forms.Label
        Me.UnderTrigLbl = New System.Windows.Forms.Label
        Me.ROCTrigLbl = New System.Windows.Forms.Label
        Me.DeadBandUpperLimLbl = New System.Windows.Forms.Label
        Me.TimeConstVoltSmoothlbl = New System.Windows.Forms.Label
        Me.ZeroSeqTrigMinDurLbl = New System.Windows.Forms.Label
        Me.ZeroSeqTrig = New System.Windows.Forms.Label
        Me.NegSeqTrigMinDurLbl = New System.Windows.Forms.Label
        Me.NegSeqTrigLbl = New System.Windows.Forms.Label
        Me.OverTriggerTxtBox = New System.Windows.Forms.TextBox
        Me.UnderTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.UnderTrigTxtBox = New System.Windows.Forms.TextBox
        Me.RateOfChangeTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.RateOfChangeTrigTxtBox = New System.Windows.Forms.TextBox
        Me.DeadBanUpperLimitTxtBox = New System.Windows.Forms.TextBox
        Me.TimeConstVoltageSmoothingTxtBox = New System.Windows.Forms.TextBox
        Me.ZeroSeqTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.ZeroseqTrigTxtBox = New System.Windows.Forms.TextBox
        Me.NegSeqTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.NegativeSeqTrigTxtbox = New System.Windows.Forms.TextBox
        Me.Volts3inputDescrTxtBox = New System.Windows.Forms.TextBox
        Me.RecloseHoldTxtBox = New System.Windows.Forms.TextBox
        Me.HysteresisTxtBox = New System.Windows.Forms.TextBox
        Me.RecloseHoldOffLbl = New System.Windows.Forms.Label
        Me.HysteresisLbl = New System.Windows.Forms.Label
        Me.ROCTrigMinLbl = New System.Windows.Forms.Label
        Me.OverTrigLbl = New System.Windows.Forms.Label
        Me.OperationLimiterTxtBox = New System.Windows.Forms.TextBox
        Me.OpLimLbl = New System.Windows.Forms.Label
        Me.Volts3xEdit = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'Volts3Cancel
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3Cancel, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3Cancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3Cancel.Location = New System.Drawing.Point(532, 458)
        Me.Volts3Cancel.Name = "Volts3Cancel"
        Me.HelpProvider1.SetShowHelp(Me.Volts3Cancel, True)
        Me.Volts3Cancel.Size = New System.Drawing.Size(84, 23)
        Me.Volts3Cancel.TabIndex = 51
        Me.Volts3Cancel.Text = "Close"
        Me.Volts3Cancel.UseVisualStyleBackColor = True
        '
        'Volts3Apply
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3Apply, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3Apply, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3Apply.Location = New System.Drawing.Point(645, 458)
        Me.Volts3Apply.Name = "Volts3Apply"
        Me.HelpProvider1.SetShowHelp(Me.Volts3Apply, True)
        Me.Volts3Apply.Size = New System.Drawing.Size(84, 23)
        Me.Volts3Apply.TabIndex = 50
        Me.Volts3Apply.Text = "Apply"
        Me.Volts3Apply.UseVisualStyleBackColor = True
        '
        'MaximumCalibrTxtBox
        '
        Me.MaximumCalibrTxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.MaximumCalibrTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MaximumCalibrTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximumCalibrTxtBox.Location = New System.Drawing.Point(414, 398)
        Me.MaximumCalibrTxtBox.Name = "MaximumCalibrTxtBox"
        Me.MaximumCalibrTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.MaximumCalibrTxtBox, True)
        Me.MaximumCalibrTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.MaximumCalibrTxtBox.TabIndex = 49
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(251, 405)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(131, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Maximum Calibrated Value"
        '
        'UnderTrigMinDurLbl
        '
        Me.UnderTrigMinDurLbl.AutoSize = True
        Me.UnderTrigMinDurLbl.Location = New System.Drawing.Point(434, 174)
        Me.UnderTrigMinDurLbl.Name = "UnderTrigMinDurLbl"
        Me.UnderTrigMinDurLbl.Size = New System.Drawing.Size(157, 13)
        Me.UnderTrigMinDurLbl.TabIndex = 47
        Me.UnderTrigMinDurLbl.Text = "Under Trigger Min Duration (ms)"
        '
        'UnderTrigLbl
        '
        Me.UnderTrigLbl.AutoSize = True
        Me.UnderTrigLbl.Location = New System.Drawing.Point(434, 133)
        Me.UnderTrigLbl.Name = "UnderTrigLbl"
        Me.UnderTrigLbl.Size = New System.Drawing.Size(103, 13)
        Me.UnderTrigLbl.TabIndex = 46
        Me.UnderTrigLbl.Text = "Under Trigger (volts)"
        '
        'ROCTrigLbl
        '
        Me.ROCTrigLbl.AutoSize = True
        Me.ROCTrigLbl.Location = New System.Drawing.Point(434, 51)
        Me.ROCTrigLbl.Name = "ROCTrigLbl"
        Me.ROCTrigLbl.Size = New System.Drawing.Size(195, 13)
        Me.ROCTrigLbl.TabIndex = 45
        Me.ROCTrigLbl.Text = "Rate of Change Trigger (Percent/Cycle)"
        '
        'DeadBandUpperLimLbl
        '
        Me.DeadBandUpperLimLbl.AutoSize = True
        Me.DeadBandUpperLimLbl.Location = New System.Drawing.Point(56, 260)
        Me.DeadBandUpperLimLbl.Name = "DeadBandUpperLimLbl"
        Me.DeadBandUpperLimLbl.Size = New System.Drawing.Size(148, 13)
        Me.DeadBandUpperLimLbl.TabIndex = 44
        Me.DeadBandUpperLimLbl.Text = "Dead Band Upper Limit (volts)"
        '
        'TimeConstVoltSmoothlbl
        '
        Me.TimeConstVoltSmoothlbl.AutoSize = True
        Me.TimeConstVoltSmoothlbl.Location = New System.Drawing.Point(56, 215)
        Me.TimeConstVoltSmoothlbl.Name = "TimeConstVoltSmoothlbl"
        Me.TimeConstVoltSmoothlbl.Size = New System.Drawing.Size(216, 13)
        Me.TimeConstVoltSmoothlbl.TabIndex = 43
        Me.TimeConstVoltSmoothlbl.Text = "Time Constant Voltage Smoothing (seconds)"
        '
        'ZeroSeqTrigMinDurLbl
        '
        Me.ZeroSeqTrigMinDurLbl.AutoSize = True
        Me.ZeroSeqTrigMinDurLbl.Location = New System.Drawing.Point(56, 174)
        Me.ZeroSeqTrigMinDurLbl.Name = "ZeroSeqTrigMinDurLbl"
        Me.ZeroSeqTrigMinDurLbl.Size = New System.Drawing.Size(202, 13)
        Me.ZeroSeqTrigMinDurLbl.TabIndex = 42
        Me.ZeroSeqTrigMinDurLbl.Text = "Zero Sequence Trigger Min Duration (ms)"
        '
        'ZeroSeqTrig
        '
        Me.ZeroSeqTrig.AutoSize = True
        Me.ZeroSeqTrig.Location = New System.Drawing.Point(56, 133)
        Me.ZeroSeqTrig.Name = "ZeroSeqTrig"
        Me.ZeroSeqTrig.Size = New System.Drawing.Size(148, 13)
        Me.ZeroSeqTrig.TabIndex = 41
        Me.ZeroSeqTrig.Text = "Zero Sequence Trigger (volts)"
        '
        'NegSeqTrigMinDurLbl
        '
        Me.NegSeqTrigMinDurLbl.AutoSize = True
        Me.NegSeqTrigMinDurLbl.Location = New System.Drawing.Point(56, 95)
        Me.NegSeqTrigMinDurLbl.Name = "NegSeqTrigMinDurLbl"
        Me.NegSeqTrigMinDurLbl.Size = New System.Drawing.Size(223, 13)
        Me.NegSeqTrigMinDurLbl.TabIndex = 40
        Me.NegSeqTrigMinDurLbl.Text = "Negative Sequence Trigger Min Duration (ms)"
        '
        'NegSeqTrigLbl
        '
        Me.NegSeqTrigLbl.AutoSize = True
        Me.NegSeqTrigLbl.Location = New System.Drawing.Point(56, 51)
        Me.NegSeqTrigLbl.Name = "NegSeqTrigLbl"
        Me.NegSeqTrigLbl.Size = New System.Drawing.Size(169, 13)
        Me.NegSeqTrigLbl.TabIndex = 39
        Me.NegSeqTrigLbl.Text = "Negative Sequence Trigger (volts)"
        '
        'OverTriggerTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OverTriggerTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OverTriggerTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OverTriggerTxtBox.Location = New System.Drawing.Point(665, 208)
        Me.OverTriggerTxtBox.MaxLength = 10
        Me.OverTriggerTxtBox.Name = "OverTriggerTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.OverTriggerTxtBox, True)
        Me.OverTriggerTxtBox.Size = New System.Drawing.Size(71, 20)
        Me.OverTriggerTxtBox.TabIndex = 38
        '
        'UnderTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UnderTrigMinDurTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.UnderTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.UnderTrigMinDurTxtBox.Location = New System.Drawing.Point(665, 167)
        Me.UnderTrigMinDurTxtBox.MaxLength = 10
        Me.UnderTrigMinDurTxtBox.Name = "UnderTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.UnderTrigMinDurTxtBox, True)
        Me.UnderTrigMinDurTxtBox.Size = New System.Drawing.Size(71, 20)
        Me.UnderTrigMinDurTxtBox.TabIndex = 37
        '
        'UnderTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UnderTrigTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.UnderTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.UnderTrigTxtBox.Location = New System.Drawing.Point(665, 126)
        Me.UnderTrigTxtBox.MaxLength = 10
        Me.UnderTrigTxtBox.Name = "UnderTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.UnderTrigTxtBox, True)
        Me.UnderTrigTxtBox.Size = New System.Drawing.Size(71, 20)
        Me.UnderTrigTxtBox.TabIndex = 36
        '
        'RateOfChangeTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RateOfChangeTrigMinDurTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RateOfChangeTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RateOfChangeTrigMinDurTxtBox.Location = New System.Drawing.Point(665, 88)
        Me.RateOfChangeTrigMinDurTxtBox.MaxLength = 10
        Me.RateOfChangeTrigMinDurTxtBox.Name = "RateOfChangeTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.RateOfChangeTrigMinDurTxtBox, True)
        Me.RateOfChangeTrigMinDurTxtBox.Size = New System.Drawing.Size(71, 20)
        Me.RateOfChangeTrigMinDurTxtBox.TabIndex = 35
        '
        'RateOfChangeTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RateOfChangeTrigTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RateOfChangeTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RateOfChangeTrigTxtBox.Location = New System.Drawing.Point(665, 44)
        Me.RateOfChangeTrigTxtBox.MaxLength = 10
        Me.RateOfChangeTrigTxtBox.Name = "RateOfChangeTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.RateOfChangeTrigTxtBox, True)
        Me.RateOfChangeTrigTxtBox.Size = New System.Drawing.Size(71, 20)
        Me.RateOfChangeTrigTxtBox.TabIndex = 34
        '
        'DeadBanUpperLimitTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DeadBanUpperLimitTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DeadBanUpperLimitTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DeadBanUpperLimitTxtBox.Location = New System.Drawing.Point(311, 253)
        Me.DeadBanUpperLimitTxtBox.MaxLength = 10
        Me.DeadBanUpperLimitTxtBox.Name = "DeadBanUpperLimitTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.DeadBanUpperLimitTxtBox, True)
        Me.DeadBanUpperLimitTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.DeadBanUpperLimitTxtBox.TabIndex = 33
        '
        'TimeConstVoltageSmoothingTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TimeConstVoltageSmoothingTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TimeConstVoltageSmoothingTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TimeConstVoltageSmoothingTxtBox.Location = New System.Drawing.Point(311, 208)
        Me.TimeConstVoltageSmoothingTxtBox.MaxLength = 10
        Me.TimeConstVoltageSmoothingTxtBox.Name = "TimeConstVoltageSmoothingTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.TimeConstVoltageSmoothingTxtBox, True)
        Me.TimeConstVoltageSmoothingTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.TimeConstVoltageSmoothingTxtBox.TabIndex = 32
        '
        'ZeroSeqTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ZeroSeqTrigMinDurTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ZeroSeqTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ZeroSeqTrigMinDurTxtBox.Location = New System.Drawing.Point(311, 167)
        Me.ZeroSeqTrigMinDurTxtBox.MaxLength = 10
        Me.ZeroSeqTrigMinDurTxtBox.Name = "ZeroSeqTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.ZeroSeqTrigMinDurTxtBox, True)
        Me.ZeroSeqTrigMinDurTxtBox.Size = New System.Drawing.Size(96, 20)
        Me.ZeroSeqTrigMinDurTxtBox.TabIndex = 31
        '
        'ZeroseqTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ZeroseqTrigTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ZeroseqTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ZeroseqTrigTxtBox.Location = New System.Drawing.Point(311, 126)
        Me.ZeroseqTrigTxtBox.MaxLength = 10
        Me.ZeroseqTrigTxtBox.Name = "ZeroseqTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.ZeroseqTrigTxtBox, True)
        Me.ZeroseqTrigTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.ZeroseqTrigTxtBox.TabIndex = 30
        '
        'NegSeqTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.NegSeqTrigMinDurTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NegSeqTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.NegSeqTrigMinDurTxtBox.Location = New System.Drawing.Point(311, 88)
        Me.NegSeqTrigMinDurTxtBox.MaxLength = 10
        Me.NegSeqTrigMinDurTxtBox.Name = "NegSeqTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.NegSeqTrigMinDurTxtBox, True)
        Me.NegSeqTrigMinDurTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.NegSeqTrigMinDurTxtBox.TabIndex = 29
        '
        'NegativeSeqTrigTxtbox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.NegativeSeqTrigTxtbox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NegativeSeqTrigTxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.NegativeSeqTrigTxtbox.Location = New System.Drawing.Point(311, 44)
        Me.NegativeSeqTrigTxtbox.MaxLength = 10
        Me.NegativeSeqTrigTxtbox.Name = "NegativeSeqTrigTxtbox"
        Me.HelpProvider1.SetShowHelp(Me.NegativeSeqTrigTxtbox, True)
        Me.NegativeSeqTrigTxtbox.Size = New System.Drawing.Size(100, 20)
        Me.NegativeSeqTrigTxtbox.TabIndex = 28
        '
        'Volts3inputDescrTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3inputDescrTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3inputDescrTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3inputDescrTxtBox.Location = New System.Drawing.Point(229, 12)
        Me.Volts3inputDescrTxtBox.MaxLength = 29
        Me.Volts3inputDescrTxtBox.Name = "Volts3inputDescrTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts3inputDescrTxtBox, True)
        Me.Volts3inputDescrTxtBox.Size = New System.Drawing.Size(285, 20)
        Me.Volts3inputDescrTxtBox.TabIndex = 27
        '
        'RecloseHoldTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecloseHoldTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecloseHoldTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecloseHoldTxtBox.Location = New System.Drawing.Point(311, 291)
        Me.RecloseHoldTxtBox.MaxLength = 10
        Me.RecloseHoldTxtBox.Name = "RecloseHoldTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.RecloseHoldTxtBox, True)
        Me.RecloseHoldTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.RecloseHoldTxtBox.TabIndex = 52
        '
        'HysteresisTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.HysteresisTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.HysteresisTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.HysteresisTxtBox.Location = New System.Drawing.Point(311, 335)
        Me.HysteresisTxtBox.MaxLength = 10
        Me.HysteresisTxtBox.Name = "HysteresisTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.HysteresisTxtBox, True)
        Me.HysteresisTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.HysteresisTxtBox.TabIndex = 53
        '
        'RecloseHoldOffLbl
        '
        Me.RecloseHoldOffLbl.AutoSize = True
        Me.RecloseHoldOffLbl.Location = New System.Drawing.Point(56, 298)
        Me.RecloseHoldOffLbl.Name = "RecloseHoldOffLbl"
        Me.RecloseHoldOffLbl.Size = New System.Drawing.Size(110, 13)
        Me.RecloseHoldOffLbl.TabIndex = 54
        Me.RecloseHoldOffLbl.Text = "Reclose Hold Off (ms)"
        '
        'HysteresisLbl
        '
        Me.HysteresisLbl.AutoSize = True
        Me.HysteresisLbl.Location = New System.Drawing.Point(56, 342)
        Me.HysteresisLbl.Name = "HysteresisLbl"
        Me.HysteresisLbl.Size = New System.Drawing.Size(77, 13)
        Me.HysteresisLbl.TabIndex = 55
        Me.HysteresisLbl.Text = "Hysteresis (ms)"
        '
        'ROCTrigMinLbl
        '
        Me.ROCTrigMinLbl.AutoSize = True
        Me.ROCTrigMinLbl.Location = New System.Drawing.Point(434, 95)
        Me.ROCTrigMinLbl.Name = "ROCTrigMinLbl"
        Me.ROCTrigMinLbl.Size = New System.Drawing.Size(203, 13)
        Me.ROCTrigMinLbl.TabIndex = 56
        Me.ROCTrigMinLbl.Text = "Rate of Change Trigger Min Duration (ms)"
        '
        'OverTrigLbl
        '
        Me.OverTrigLbl.AutoSize = True
        Me.OverTrigLbl.Location = New System.Drawing.Point(434, 215)
        Me.OverTrigLbl.Name = "OverTrigLbl"
        Me.OverTrigLbl.Size = New System.Drawing.Size(97, 13)
        Me.OverTrigLbl.TabIndex = 57
        Me.OverTrigLbl.Text = "Over Trigger (volts)"
        '
        'OperationLimiterTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OperationLimiterTxtBox, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OperationLimiterTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OperationLimiterTxtBox.Location = New System.Drawing.Point(665, 253)
        Me.OperationLimiterTxtBox.MaxLength = 10
        Me.OperationLimiterTxtBox.Name = "OperationLimiterTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.OperationLimiterTxtBox, True)
        Me.OperationLimiterTxtBox.Size = New System.Drawing.Size(71, 20)
        Me.OperationLimiterTxtBox.TabIndex = 58
        '
        'OpLimLbl
        '
        Me.OpLimLbl.AutoSize = True
        Me.OpLimLbl.Location = New System.Drawing.Point(434, 260)
        Me.OpLimLbl.Name = "OpLimLbl"
        Me.OpLimLbl.Size = New System.Drawing.Size(108, 13)
        Me.OpLimLbl.TabIndex = 59
        Me.OpLimLbl.Text = "Operation Limiter (ms)"
        '
        'Volts3xEdit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3xEdit, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3xEdit, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3xEdit.Location = New System.Drawing.Point(414, 458)
        Me.Volts3xEdit.Name = "Volts3xEdit"
        Me.HelpProvider1.SetShowHelp(Me.Volts3xEdit, True)
        Me.Volts3xEdit.Size = New System.Drawing.Size(84, 23)
        Me.Volts3xEdit.TabIndex = 78
        Me.Volts3xEdit.Text = "Edit Blocking"
        Me.Volts3xEdit.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'VOLTS3Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 503)
        Me.Controls.Add(Me.Volts3xEdit)
        Me.Controls.Add(Me.OpLimLbl)
        Me.Controls.Add(Me.OperationLimiterTxtBox)
        Me.Controls.Add(Me.OverTrigLbl)
        Me.Controls.Add(Me.ROCTrigMinLbl)
        Me.Controls.Add(Me.HysteresisLbl)
        Me.Controls.Add(Me.RecloseHoldOffLbl)
        Me.Controls.Add(Me.HysteresisTxtBox)
        Me.Controls.Add(Me.RecloseHoldTxtBox)
        Me.Controls.Add(Me.Volts3Cancel)
        Me.Controls.Add(Me.Volts3Apply)
        Me.Controls.Add(Me.MaximumCalibrTxtBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.UnderTrigMinDurLbl)
        Me.Controls.Add(Me.UnderTrigLbl)
        Me.Controls.Add(Me.ROCTrigLbl)
        Me.Controls.Add(Me.DeadBandUpperLimLbl)
        Me.Controls.Add(Me.TimeConstVoltSmoothlbl)
        Me.Controls.Add(Me.ZeroSeqTrigMinDurLbl)
        Me.Controls.Add(Me.ZeroSeqTrig)
        Me.Controls.Add(Me.NegSeqTrigMinDurLbl)
        Me.Controls.Add(Me.NegSeqTrigLbl)
        Me.Controls.Add(Me.OverTriggerTxtBox)
        Me.Controls.Add(Me.UnderTrigMinDurTxtBox)
        Me.Controls.Add(Me.UnderTrigTxtBox)
        Me.Controls.Add(Me.RateOfChangeTrigMinDurTxtBox)
        Me.Controls.Add(Me.RateOfChangeTrigTxtBox)
        Me.Controls.Add(Me.DeadBanUpperLimitTxtBox)
        Me.Controls.Add(Me.TimeConstVoltageSmoothingTxtBox)
        Me.Controls.Add(Me.ZeroSeqTrigMinDurTxtBox)
        Me.Controls.Add(Me.ZeroseqTrigTxtBox)
        Me.Controls.Add(Me.NegSeqTrigMinDurTxtBox)
        Me.Controls.Add(Me.NegativeSeqTrigTxtbox)
        Me.Controls.Add(Me.Volts3inputDescrTxtBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Volts3Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(776, 531)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(776, 531)
        Me.Name = "VOLTS3Dialog"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VOLTS3"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Volts3Cancel As System.Windows.Forms.Button
    Friend WithEvents Volts3Apply As System.Windows.Forms.Button
    Friend WithEvents MaximumCalibrTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents UnderTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents UnderTrigLbl As System.Windows.Forms.Label
    Friend WithEvents ROCTrigLbl As System.Windows.Forms.Label
    Friend WithEvents DeadBandUpperLimLbl As System.Windows.Forms.Label
    Friend WithEvents TimeConstVoltSmoothlbl As System.Windows.Forms.Label
    Friend WithEvents ZeroSeqTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents ZeroSeqTrig As System.Windows.Forms.Label
    Friend WithEvents NegSeqTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents NegSeqTrigLbl As System.Windows.Forms.Label
    Friend WithEvents OverTriggerTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents UnderTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents UnderTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents RateOfChangeTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents RateOfChangeTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents DeadBanUpperLimitTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeConstVoltageSmoothingTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ZeroSeqTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ZeroseqTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents NegSeqTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents NegativeSeqTrigTxtbox As System.Windows.Forms.TextBox
    Friend WithEvents Volts3inputDescrTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents RecloseHoldTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents HysteresisTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents RecloseHoldOffLbl As System.Windows.Forms.Label
    Friend WithEvents HysteresisLbl As System.Windows.Forms.Label
    Friend WithEvents ROCTrigMinLbl As System.Windows.Forms.Label
    Friend WithEvents OverTrigLbl As System.Windows.Forms.Label
    Friend WithEvents OperationLimiterTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents OpLimLbl As System.Windows.Forms.Label
    Friend WithEvents Volts3xEdit As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
