<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Volts1Dialog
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
        Me.Volts1OperationLimiterTxtBox = New System.Windows.Forms.TextBox
        Me.Volts1OverTriggerVoltsTxtBox = New System.Windows.Forms.TextBox
        Me.Volts1HysteresisTxtBox = New System.Windows.Forms.TextBox
        Me.HysteresisLbl = New System.Windows.Forms.Label
        Me.RcTriggerMinLbl = New System.Windows.Forms.Label
        Me.RcTriggerPercentLbl = New System.Windows.Forms.Label
        Me.Volts1ApplyBtn = New System.Windows.Forms.Button
        Me.Volts1MaxCalibrTextBox = New System.Windows.Forms.TextBox
        Me.Volts1RecloseHoldOffTxtBox = New System.Windows.Forms.TextBox
        Me.Volts1UnderTriggerMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.Volts1UnderTriggerVoltsTextBox = New System.Windows.Forms.TextBox
        Me.Volts1ROCMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.Volts1ROCPercentTxtBox = New System.Windows.Forms.TextBox
        Me.Volts1DeadBandUpperTextBox = New System.Windows.Forms.TextBox
        Me.Volts1TimeConstantTextBox = New System.Windows.Forms.TextBox
        Me.MaxCalibratedValueLbl = New System.Windows.Forms.Label
        Me.OperationLimiterlbl = New System.Windows.Forms.Label
        Me.OvertriggerLbl = New System.Windows.Forms.Label
        Me.UnderTriggerMinduration = New System.Windows.Forms.Label
        Me.UnderTriggerMinDurationlbl = New System.Windows.Forms.Label
        Me.RecloseHoldOfflbl = New System.Windows.Forms.Label
        Me.DeadbandUpeerLimitLbl = New System.Windows.Forms.Label
        Me.TimeconstantVoltageSmoothing = New System.Windows.Forms.Label
        Me.Volts1InputDescTxt = New System.Windows.Forms.TextBox
        Me.Volts1CancelBtn = New System.Windows.Forms.Button
        Me.Volts1Edit = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'Volts1OperationLimiterTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1OperationLimiterTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1OperationLimiterTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1OperationLimiterTxtBox.Location = New System.Drawing.Point(540, 194)
        Me.Volts1OperationLimiterTxtBox.MaxLength = 10
        Me.Volts1OperationLimiterTxtBox.Name = "Volts1OperationLimiterTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1OperationLimiterTxtBox, True)
        Me.Volts1OperationLimiterTxtBox.Size = New System.Drawing.Size(75, 20)
        Me.Volts1OperationLimiterTxtBox.TabIndex = 76
        '
        'Volts1OverTriggerVoltsTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1OverTriggerVoltsTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1OverTriggerVoltsTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1OverTriggerVoltsTxtBox.Location = New System.Drawing.Point(540, 161)
        Me.Volts1OverTriggerVoltsTxtBox.MaxLength = 10
        Me.Volts1OverTriggerVoltsTxtBox.Name = "Volts1OverTriggerVoltsTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1OverTriggerVoltsTxtBox, True)
        Me.Volts1OverTriggerVoltsTxtBox.Size = New System.Drawing.Size(75, 20)
        Me.Volts1OverTriggerVoltsTxtBox.TabIndex = 75
        '
        'Volts1HysteresisTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1HysteresisTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1HysteresisTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1HysteresisTxtBox.Location = New System.Drawing.Point(540, 73)
        Me.Volts1HysteresisTxtBox.MaxLength = 10
        Me.Volts1HysteresisTxtBox.Name = "Volts1HysteresisTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1HysteresisTxtBox, True)
        Me.Volts1HysteresisTxtBox.Size = New System.Drawing.Size(75, 20)
        Me.Volts1HysteresisTxtBox.TabIndex = 74
        '
        'HysteresisLbl
        '
        Me.HysteresisLbl.AutoSize = True
        Me.HysteresisLbl.Location = New System.Drawing.Point(425, 73)
        Me.HysteresisLbl.Name = "HysteresisLbl"
        Me.HysteresisLbl.Size = New System.Drawing.Size(77, 13)
        Me.HysteresisLbl.TabIndex = 73
        Me.HysteresisLbl.Text = "Hysteresis (ms)"
        '
        'RcTriggerMinLbl
        '
        Me.RcTriggerMinLbl.AutoSize = True
        Me.RcTriggerMinLbl.Location = New System.Drawing.Point(9, 197)
        Me.RcTriggerMinLbl.Name = "RcTriggerMinLbl"
        Me.RcTriggerMinLbl.Size = New System.Drawing.Size(227, 13)
        Me.RcTriggerMinLbl.TabIndex = 72
        Me.RcTriggerMinLbl.Text = "Rate of Change Trigger Minimum Duration (ms)"
        '
        'RcTriggerPercentLbl
        '
        Me.RcTriggerPercentLbl.AutoSize = True
        Me.RcTriggerPercentLbl.Location = New System.Drawing.Point(9, 157)
        Me.RcTriggerPercentLbl.Name = "RcTriggerPercentLbl"
        Me.RcTriggerPercentLbl.Size = New System.Drawing.Size(195, 13)
        Me.RcTriggerPercentLbl.TabIndex = 71
        Me.RcTriggerPercentLbl.Text = "Rate of Change Trigger (Percent/Cycle)"
        '
        'Volts1ApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1ApplyBtn, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1ApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1ApplyBtn.Location = New System.Drawing.Point(540, 391)
        Me.Volts1ApplyBtn.Name = "Volts1ApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.Volts1ApplyBtn, True)
        Me.Volts1ApplyBtn.Size = New System.Drawing.Size(75, 23)
        Me.Volts1ApplyBtn.TabIndex = 70
        Me.Volts1ApplyBtn.Text = "Apply"
        Me.Volts1ApplyBtn.UseVisualStyleBackColor = True
        '
        'Volts1MaxCalibrTextBox
        '
        Me.Volts1MaxCalibrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1MaxCalibrTextBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1MaxCalibrTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1MaxCalibrTextBox.Location = New System.Drawing.Point(260, 333)
        Me.Volts1MaxCalibrTextBox.MaxLength = 10
        Me.Volts1MaxCalibrTextBox.Name = "Volts1MaxCalibrTextBox"
        Me.Volts1MaxCalibrTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Volts1MaxCalibrTextBox, True)
        Me.Volts1MaxCalibrTextBox.Size = New System.Drawing.Size(164, 20)
        Me.Volts1MaxCalibrTextBox.TabIndex = 69
        '
        'Volts1RecloseHoldOffTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1RecloseHoldOffTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1RecloseHoldOffTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1RecloseHoldOffTxtBox.Location = New System.Drawing.Point(540, 111)
        Me.Volts1RecloseHoldOffTxtBox.MaxLength = 10
        Me.Volts1RecloseHoldOffTxtBox.Name = "Volts1RecloseHoldOffTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1RecloseHoldOffTxtBox, True)
        Me.Volts1RecloseHoldOffTxtBox.Size = New System.Drawing.Size(75, 20)
        Me.Volts1RecloseHoldOffTxtBox.TabIndex = 68
        '
        'Volts1UnderTriggerMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1UnderTriggerMinDurTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1UnderTriggerMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1UnderTriggerMinDurTxtBox.Location = New System.Drawing.Point(289, 275)
        Me.Volts1UnderTriggerMinDurTxtBox.MaxLength = 10
        Me.Volts1UnderTriggerMinDurTxtBox.Name = "Volts1UnderTriggerMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1UnderTriggerMinDurTxtBox, True)
        Me.Volts1UnderTriggerMinDurTxtBox.Size = New System.Drawing.Size(109, 20)
        Me.Volts1UnderTriggerMinDurTxtBox.TabIndex = 67
        '
        'Volts1UnderTriggerVoltsTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1UnderTriggerVoltsTextBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1UnderTriggerVoltsTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1UnderTriggerVoltsTextBox.Location = New System.Drawing.Point(289, 236)
        Me.Volts1UnderTriggerVoltsTextBox.MaxLength = 10
        Me.Volts1UnderTriggerVoltsTextBox.Name = "Volts1UnderTriggerVoltsTextBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1UnderTriggerVoltsTextBox, True)
        Me.Volts1UnderTriggerVoltsTextBox.Size = New System.Drawing.Size(109, 20)
        Me.Volts1UnderTriggerVoltsTextBox.TabIndex = 66
        '
        'Volts1ROCMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1ROCMinDurTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1ROCMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1ROCMinDurTxtBox.Location = New System.Drawing.Point(289, 192)
        Me.Volts1ROCMinDurTxtBox.MaxLength = 10
        Me.Volts1ROCMinDurTxtBox.Name = "Volts1ROCMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1ROCMinDurTxtBox, True)
        Me.Volts1ROCMinDurTxtBox.Size = New System.Drawing.Size(109, 20)
        Me.Volts1ROCMinDurTxtBox.TabIndex = 65
        '
        'Volts1ROCPercentTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1ROCPercentTxtBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1ROCPercentTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1ROCPercentTxtBox.Location = New System.Drawing.Point(289, 154)
        Me.Volts1ROCPercentTxtBox.MaxLength = 10
        Me.Volts1ROCPercentTxtBox.Name = "Volts1ROCPercentTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1ROCPercentTxtBox, True)
        Me.Volts1ROCPercentTxtBox.Size = New System.Drawing.Size(109, 20)
        Me.Volts1ROCPercentTxtBox.TabIndex = 64
        '
        'Volts1DeadBandUpperTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1DeadBandUpperTextBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1DeadBandUpperTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1DeadBandUpperTextBox.Location = New System.Drawing.Point(289, 111)
        Me.Volts1DeadBandUpperTextBox.MaxLength = 10
        Me.Volts1DeadBandUpperTextBox.Name = "Volts1DeadBandUpperTextBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1DeadBandUpperTextBox, True)
        Me.Volts1DeadBandUpperTextBox.Size = New System.Drawing.Size(109, 20)
        Me.Volts1DeadBandUpperTextBox.TabIndex = 63
        '
        'Volts1TimeConstantTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1TimeConstantTextBox, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1TimeConstantTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1TimeConstantTextBox.Location = New System.Drawing.Point(289, 70)
        Me.Volts1TimeConstantTextBox.MaxLength = 10
        Me.Volts1TimeConstantTextBox.Name = "Volts1TimeConstantTextBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts1TimeConstantTextBox, True)
        Me.Volts1TimeConstantTextBox.Size = New System.Drawing.Size(109, 20)
        Me.Volts1TimeConstantTextBox.TabIndex = 62
        '
        'MaxCalibratedValueLbl
        '
        Me.MaxCalibratedValueLbl.AutoSize = True
        Me.MaxCalibratedValueLbl.Location = New System.Drawing.Point(102, 340)
        Me.MaxCalibratedValueLbl.Name = "MaxCalibratedValueLbl"
        Me.MaxCalibratedValueLbl.Size = New System.Drawing.Size(131, 13)
        Me.MaxCalibratedValueLbl.TabIndex = 61
        Me.MaxCalibratedValueLbl.Text = "Maximum Calibrated Value"
        '
        'OperationLimiterlbl
        '
        Me.OperationLimiterlbl.AutoSize = True
        Me.OperationLimiterlbl.Location = New System.Drawing.Point(427, 199)
        Me.OperationLimiterlbl.Name = "OperationLimiterlbl"
        Me.OperationLimiterlbl.Size = New System.Drawing.Size(108, 13)
        Me.OperationLimiterlbl.TabIndex = 60
        Me.OperationLimiterlbl.Text = "Operation Limiter (ms)"
        '
        'OvertriggerLbl
        '
        Me.OvertriggerLbl.AutoSize = True
        Me.OvertriggerLbl.Location = New System.Drawing.Point(425, 161)
        Me.OvertriggerLbl.Name = "OvertriggerLbl"
        Me.OvertriggerLbl.Size = New System.Drawing.Size(97, 13)
        Me.OvertriggerLbl.TabIndex = 59
        Me.OvertriggerLbl.Text = "Over Trigger (volts)"
        '
        'UnderTriggerMinduration
        '
        Me.UnderTriggerMinduration.AutoSize = True
        Me.UnderTriggerMinduration.Location = New System.Drawing.Point(9, 278)
        Me.UnderTriggerMinduration.Name = "UnderTriggerMinduration"
        Me.UnderTriggerMinduration.Size = New System.Drawing.Size(157, 13)
        Me.UnderTriggerMinduration.TabIndex = 58
        Me.UnderTriggerMinduration.Text = "Under Trigger Min Duration (ms)"
        '
        'UnderTriggerMinDurationlbl
        '
        Me.UnderTriggerMinDurationlbl.AutoSize = True
        Me.UnderTriggerMinDurationlbl.Location = New System.Drawing.Point(9, 236)
        Me.UnderTriggerMinDurationlbl.Name = "UnderTriggerMinDurationlbl"
        Me.UnderTriggerMinDurationlbl.Size = New System.Drawing.Size(103, 13)
        Me.UnderTriggerMinDurationlbl.TabIndex = 57
        Me.UnderTriggerMinDurationlbl.Text = "Under Trigger (volts)"
        '
        'RecloseHoldOfflbl
        '
        Me.RecloseHoldOfflbl.AutoSize = True
        Me.RecloseHoldOfflbl.Location = New System.Drawing.Point(425, 114)
        Me.RecloseHoldOfflbl.Name = "RecloseHoldOfflbl"
        Me.RecloseHoldOfflbl.Size = New System.Drawing.Size(110, 13)
        Me.RecloseHoldOfflbl.TabIndex = 56
        Me.RecloseHoldOfflbl.Text = "Reclose Hold Off (ms)"
        '
        'DeadbandUpeerLimitLbl
        '
        Me.DeadbandUpeerLimitLbl.AutoSize = True
        Me.DeadbandUpeerLimitLbl.Location = New System.Drawing.Point(9, 111)
        Me.DeadbandUpeerLimitLbl.Name = "DeadbandUpeerLimitLbl"
        Me.DeadbandUpeerLimitLbl.Size = New System.Drawing.Size(148, 13)
        Me.DeadbandUpeerLimitLbl.TabIndex = 55
        Me.DeadbandUpeerLimitLbl.Text = "Dead Band Upper Limit (volts)"
        '
        'TimeconstantVoltageSmoothing
        '
        Me.TimeconstantVoltageSmoothing.AutoSize = True
        Me.TimeconstantVoltageSmoothing.Location = New System.Drawing.Point(9, 73)
        Me.TimeconstantVoltageSmoothing.Name = "TimeconstantVoltageSmoothing"
        Me.TimeconstantVoltageSmoothing.Size = New System.Drawing.Size(216, 13)
        Me.TimeconstantVoltageSmoothing.TabIndex = 54
        Me.TimeconstantVoltageSmoothing.Text = "Time Constant Voltage Smoothing (seconds)"
        '
        'Volts1InputDescTxt
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1InputDescTxt, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1InputDescTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1InputDescTxt.Location = New System.Drawing.Point(159, 28)
        Me.Volts1InputDescTxt.MaxLength = 29
        Me.Volts1InputDescTxt.Name = "Volts1InputDescTxt"
        Me.HelpProvider1.SetShowHelp(Me.Volts1InputDescTxt, True)
        Me.Volts1InputDescTxt.Size = New System.Drawing.Size(294, 20)
        Me.Volts1InputDescTxt.TabIndex = 53
        '
        'Volts1CancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1CancelBtn, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1CancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1CancelBtn.Location = New System.Drawing.Point(450, 391)
        Me.Volts1CancelBtn.Name = "Volts1CancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.Volts1CancelBtn, True)
        Me.Volts1CancelBtn.Size = New System.Drawing.Size(72, 23)
        Me.Volts1CancelBtn.TabIndex = 51
        Me.Volts1CancelBtn.Text = "Close"
        Me.Volts1CancelBtn.UseVisualStyleBackColor = True
        '
        'Volts1Edit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts1Edit, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts1Edit, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts1Edit.Location = New System.Drawing.Point(340, 391)
        Me.Volts1Edit.Name = "Volts1Edit"
        Me.HelpProvider1.SetShowHelp(Me.Volts1Edit, True)
        Me.Volts1Edit.Size = New System.Drawing.Size(84, 23)
        Me.Volts1Edit.TabIndex = 77
        Me.Volts1Edit.Text = "Edit Blocking"
        Me.Volts1Edit.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
            "POLYEDIT Help.chm")
        '
        'Volts1Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 423)
        Me.Controls.Add(Me.Volts1Edit)
        Me.Controls.Add(Me.Volts1OperationLimiterTxtBox)
        Me.Controls.Add(Me.Volts1OverTriggerVoltsTxtBox)
        Me.Controls.Add(Me.Volts1HysteresisTxtBox)
        Me.Controls.Add(Me.HysteresisLbl)
        Me.Controls.Add(Me.RcTriggerMinLbl)
        Me.Controls.Add(Me.RcTriggerPercentLbl)
        Me.Controls.Add(Me.Volts1ApplyBtn)
        Me.Controls.Add(Me.Volts1MaxCalibrTextBox)
        Me.Controls.Add(Me.Volts1RecloseHoldOffTxtBox)
        Me.Controls.Add(Me.Volts1UnderTriggerMinDurTxtBox)
        Me.Controls.Add(Me.Volts1UnderTriggerVoltsTextBox)
        Me.Controls.Add(Me.Volts1ROCMinDurTxtBox)
        Me.Controls.Add(Me.Volts1ROCPercentTxtBox)
        Me.Controls.Add(Me.Volts1DeadBandUpperTextBox)
        Me.Controls.Add(Me.Volts1TimeConstantTextBox)
        Me.Controls.Add(Me.MaxCalibratedValueLbl)
        Me.Controls.Add(Me.OperationLimiterlbl)
        Me.Controls.Add(Me.OvertriggerLbl)
        Me.Controls.Add(Me.UnderTriggerMinduration)
        Me.Controls.Add(Me.UnderTriggerMinDurationlbl)
        Me.Controls.Add(Me.RecloseHoldOfflbl)
        Me.Controls.Add(Me.DeadbandUpeerLimitLbl)
        Me.Controls.Add(Me.TimeconstantVoltageSmoothing)
        Me.Controls.Add(Me.Volts1InputDescTxt)
        Me.Controls.Add(Me.Volts1CancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Volts1Trigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(629, 451)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(629, 451)
        Me.Name = "Volts1Dialog"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VOLTS1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Volts1OperationLimiterTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1OverTriggerVoltsTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1HysteresisTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents HysteresisLbl As System.Windows.Forms.Label
    Friend WithEvents RcTriggerMinLbl As System.Windows.Forms.Label
    Friend WithEvents RcTriggerPercentLbl As System.Windows.Forms.Label
    Friend WithEvents Volts1ApplyBtn As System.Windows.Forms.Button
    Friend WithEvents Volts1MaxCalibrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1RecloseHoldOffTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1UnderTriggerMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1UnderTriggerVoltsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1ROCMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1ROCPercentTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1DeadBandUpperTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts1TimeConstantTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxCalibratedValueLbl As System.Windows.Forms.Label
    Friend WithEvents OperationLimiterlbl As System.Windows.Forms.Label
    Friend WithEvents OvertriggerLbl As System.Windows.Forms.Label
    Friend WithEvents UnderTriggerMinduration As System.Windows.Forms.Label
    Friend WithEvents UnderTriggerMinDurationlbl As System.Windows.Forms.Label
    Friend WithEvents RecloseHoldOfflbl As System.Windows.Forms.Label
    Friend WithEvents DeadbandUpeerLimitLbl As System.Windows.Forms.Label
    Friend WithEvents TimeconstantVoltageSmoothing As System.Windows.Forms.Label
    Friend WithEvents Volts1InputDescTxt As System.Windows.Forms.TextBox
    Friend WithEvents Volts1CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Volts1Edit As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
