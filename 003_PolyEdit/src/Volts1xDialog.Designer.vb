<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Volts1xDialog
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
        Me.EditTrigBlockingButton = New System.Windows.Forms.Button
        Me.ApplyAnalogBtn = New System.Windows.Forms.Button
        Me.MaxCalibrTextBox = New System.Windows.Forms.TextBox
        Me.OperationLimTextBox = New System.Windows.Forms.TextBox
        Me.OverTriggerTextBox = New System.Windows.Forms.TextBox
        Me.UnderTriggerMinDurationTextBox = New System.Windows.Forms.TextBox
        Me.UnderTriggerTextBox = New System.Windows.Forms.TextBox
        Me.RecloseHoldTextBox = New System.Windows.Forms.TextBox
        Me.DeadBandUpperTextBox = New System.Windows.Forms.TextBox
        Me.TimeConstantTextBox = New System.Windows.Forms.TextBox
        Me.MaxCalibratedValueLbl = New System.Windows.Forms.Label
        Me.OperationLimiterlbl = New System.Windows.Forms.Label
        Me.OvertriggerLbl = New System.Windows.Forms.Label
        Me.UnderTriggerMinduration = New System.Windows.Forms.Label
        Me.UnderTriggerMinDurationlbl = New System.Windows.Forms.Label
        Me.RecloseHoldOfflbl = New System.Windows.Forms.Label
        Me.DeadbandUpeerLimitLbl = New System.Windows.Forms.Label
        Me.TimeconstantVoltageSmoothing = New System.Windows.Forms.Label
        Me.InputDescTxt = New System.Windows.Forms.TextBox
        Me.EditAnalogTriggerCancelBtn = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'EditTrigBlockingButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditTrigBlockingButton, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditTrigBlockingButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditTrigBlockingButton.Location = New System.Drawing.Point(82, 413)
        Me.EditTrigBlockingButton.Name = "EditTrigBlockingButton"
        Me.HelpProvider1.SetShowHelp(Me.EditTrigBlockingButton, True)
        Me.EditTrigBlockingButton.Size = New System.Drawing.Size(81, 23)
        Me.EditTrigBlockingButton.TabIndex = 60
        Me.EditTrigBlockingButton.Text = "Edit Blocking"
        Me.EditTrigBlockingButton.UseVisualStyleBackColor = True
        '
        'ApplyAnalogBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ApplyAnalogBtn, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ApplyAnalogBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ApplyAnalogBtn.Location = New System.Drawing.Point(408, 413)
        Me.ApplyAnalogBtn.Name = "ApplyAnalogBtn"
        Me.HelpProvider1.SetShowHelp(Me.ApplyAnalogBtn, True)
        Me.ApplyAnalogBtn.Size = New System.Drawing.Size(76, 23)
        Me.ApplyAnalogBtn.TabIndex = 59
        Me.ApplyAnalogBtn.Text = "Apply"
        Me.ApplyAnalogBtn.UseVisualStyleBackColor = True
        '
        'MaxCalibrTextBox
        '
        Me.MaxCalibrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.MaxCalibrTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MaxCalibrTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaxCalibrTextBox.Location = New System.Drawing.Point(332, 338)
        Me.MaxCalibrTextBox.MaxLength = 10
        Me.MaxCalibrTextBox.Name = "MaxCalibrTextBox"
        Me.MaxCalibrTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.MaxCalibrTextBox, True)
        Me.MaxCalibrTextBox.Size = New System.Drawing.Size(131, 20)
        Me.MaxCalibrTextBox.TabIndex = 58
        '
        'OperationLimTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OperationLimTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OperationLimTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OperationLimTextBox.Location = New System.Drawing.Point(332, 298)
        Me.OperationLimTextBox.MaxLength = 10
        Me.OperationLimTextBox.Name = "OperationLimTextBox"
        Me.HelpProvider1.SetShowHelp(Me.OperationLimTextBox, True)
        Me.OperationLimTextBox.Size = New System.Drawing.Size(133, 20)
        Me.OperationLimTextBox.TabIndex = 57
        '
        'OverTriggerTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OverTriggerTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OverTriggerTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OverTriggerTextBox.Location = New System.Drawing.Point(332, 257)
        Me.OverTriggerTextBox.MaxLength = 10
        Me.OverTriggerTextBox.Name = "OverTriggerTextBox"
        Me.HelpProvider1.SetShowHelp(Me.OverTriggerTextBox, True)
        Me.OverTriggerTextBox.Size = New System.Drawing.Size(133, 20)
        Me.OverTriggerTextBox.TabIndex = 56
        '
        'UnderTriggerMinDurationTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UnderTriggerMinDurationTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.UnderTriggerMinDurationTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.UnderTriggerMinDurationTextBox.Location = New System.Drawing.Point(332, 218)
        Me.UnderTriggerMinDurationTextBox.MaxLength = 10
        Me.UnderTriggerMinDurationTextBox.Name = "UnderTriggerMinDurationTextBox"
        Me.HelpProvider1.SetShowHelp(Me.UnderTriggerMinDurationTextBox, True)
        Me.UnderTriggerMinDurationTextBox.Size = New System.Drawing.Size(133, 20)
        Me.UnderTriggerMinDurationTextBox.TabIndex = 55
        '
        'UnderTriggerTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UnderTriggerTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.UnderTriggerTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.UnderTriggerTextBox.Location = New System.Drawing.Point(332, 174)
        Me.UnderTriggerTextBox.MaxLength = 10
        Me.UnderTriggerTextBox.Name = "UnderTriggerTextBox"
        Me.HelpProvider1.SetShowHelp(Me.UnderTriggerTextBox, True)
        Me.UnderTriggerTextBox.Size = New System.Drawing.Size(133, 20)
        Me.UnderTriggerTextBox.TabIndex = 54
        '
        'RecloseHoldTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecloseHoldTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecloseHoldTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecloseHoldTextBox.Location = New System.Drawing.Point(332, 136)
        Me.RecloseHoldTextBox.MaxLength = 10
        Me.RecloseHoldTextBox.Name = "RecloseHoldTextBox"
        Me.HelpProvider1.SetShowHelp(Me.RecloseHoldTextBox, True)
        Me.RecloseHoldTextBox.Size = New System.Drawing.Size(133, 20)
        Me.RecloseHoldTextBox.TabIndex = 53
        '
        'DeadBandUpperTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DeadBandUpperTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DeadBandUpperTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DeadBandUpperTextBox.Location = New System.Drawing.Point(332, 93)
        Me.DeadBandUpperTextBox.MaxLength = 10
        Me.DeadBandUpperTextBox.Name = "DeadBandUpperTextBox"
        Me.HelpProvider1.SetShowHelp(Me.DeadBandUpperTextBox, True)
        Me.DeadBandUpperTextBox.Size = New System.Drawing.Size(133, 20)
        Me.DeadBandUpperTextBox.TabIndex = 52
        '
        'TimeConstantTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TimeConstantTextBox, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TimeConstantTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TimeConstantTextBox.Location = New System.Drawing.Point(332, 52)
        Me.TimeConstantTextBox.MaxLength = 10
        Me.TimeConstantTextBox.Name = "TimeConstantTextBox"
        Me.HelpProvider1.SetShowHelp(Me.TimeConstantTextBox, True)
        Me.TimeConstantTextBox.Size = New System.Drawing.Size(133, 20)
        Me.TimeConstantTextBox.TabIndex = 51
        '
        'MaxCalibratedValueLbl
        '
        Me.MaxCalibratedValueLbl.AutoSize = True
        Me.MaxCalibratedValueLbl.Location = New System.Drawing.Point(79, 345)
        Me.MaxCalibratedValueLbl.Name = "MaxCalibratedValueLbl"
        Me.MaxCalibratedValueLbl.Size = New System.Drawing.Size(131, 13)
        Me.MaxCalibratedValueLbl.TabIndex = 50
        Me.MaxCalibratedValueLbl.Text = "Maximum Calibrated Value"
        '
        'OperationLimiterlbl
        '
        Me.OperationLimiterlbl.AutoSize = True
        Me.OperationLimiterlbl.Location = New System.Drawing.Point(79, 305)
        Me.OperationLimiterlbl.Name = "OperationLimiterlbl"
        Me.OperationLimiterlbl.Size = New System.Drawing.Size(108, 13)
        Me.OperationLimiterlbl.TabIndex = 49
        Me.OperationLimiterlbl.Text = "Operation Limiter (ms)"
        '
        'OvertriggerLbl
        '
        Me.OvertriggerLbl.AutoSize = True
        Me.OvertriggerLbl.Location = New System.Drawing.Point(79, 264)
        Me.OvertriggerLbl.Name = "OvertriggerLbl"
        Me.OvertriggerLbl.Size = New System.Drawing.Size(97, 13)
        Me.OvertriggerLbl.TabIndex = 48
        Me.OvertriggerLbl.Text = "Over Trigger (volts)"
        '
        'UnderTriggerMinduration
        '
        Me.UnderTriggerMinduration.AutoSize = True
        Me.UnderTriggerMinduration.Location = New System.Drawing.Point(79, 225)
        Me.UnderTriggerMinduration.Name = "UnderTriggerMinduration"
        Me.UnderTriggerMinduration.Size = New System.Drawing.Size(157, 13)
        Me.UnderTriggerMinduration.TabIndex = 47
        Me.UnderTriggerMinduration.Text = "Under Trigger Min Duration (ms)"
        '
        'UnderTriggerMinDurationlbl
        '
        Me.UnderTriggerMinDurationlbl.AutoSize = True
        Me.UnderTriggerMinDurationlbl.Location = New System.Drawing.Point(79, 181)
        Me.UnderTriggerMinDurationlbl.Name = "UnderTriggerMinDurationlbl"
        Me.UnderTriggerMinDurationlbl.Size = New System.Drawing.Size(103, 13)
        Me.UnderTriggerMinDurationlbl.TabIndex = 46
        Me.UnderTriggerMinDurationlbl.Text = "Under Trigger (volts)"
        '
        'RecloseHoldOfflbl
        '
        Me.RecloseHoldOfflbl.AutoSize = True
        Me.RecloseHoldOfflbl.Location = New System.Drawing.Point(79, 143)
        Me.RecloseHoldOfflbl.Name = "RecloseHoldOfflbl"
        Me.RecloseHoldOfflbl.Size = New System.Drawing.Size(110, 13)
        Me.RecloseHoldOfflbl.TabIndex = 45
        Me.RecloseHoldOfflbl.Text = "Reclose Hold Off (ms)"
        '
        'DeadbandUpeerLimitLbl
        '
        Me.DeadbandUpeerLimitLbl.AutoSize = True
        Me.DeadbandUpeerLimitLbl.Location = New System.Drawing.Point(79, 100)
        Me.DeadbandUpeerLimitLbl.Name = "DeadbandUpeerLimitLbl"
        Me.DeadbandUpeerLimitLbl.Size = New System.Drawing.Size(148, 13)
        Me.DeadbandUpeerLimitLbl.TabIndex = 44
        Me.DeadbandUpeerLimitLbl.Text = "Dead Band Upper Limit (volts)"
        '
        'TimeconstantVoltageSmoothing
        '
        Me.TimeconstantVoltageSmoothing.AutoSize = True
        Me.TimeconstantVoltageSmoothing.Location = New System.Drawing.Point(79, 59)
        Me.TimeconstantVoltageSmoothing.Name = "TimeconstantVoltageSmoothing"
        Me.TimeconstantVoltageSmoothing.Size = New System.Drawing.Size(216, 13)
        Me.TimeconstantVoltageSmoothing.TabIndex = 43
        Me.TimeconstantVoltageSmoothing.Text = "Time Constant Voltage Smoothing (seconds)"
        '
        'InputDescTxt
        '
        Me.HelpProvider1.SetHelpKeyword(Me.InputDescTxt, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.InputDescTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.InputDescTxt.Location = New System.Drawing.Point(145, 14)
        Me.InputDescTxt.MaxLength = 29
        Me.InputDescTxt.Name = "InputDescTxt"
        Me.HelpProvider1.SetShowHelp(Me.InputDescTxt, True)
        Me.InputDescTxt.Size = New System.Drawing.Size(291, 20)
        Me.InputDescTxt.TabIndex = 42
        '
        'EditAnalogTriggerCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditAnalogTriggerCancelBtn, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditAnalogTriggerCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditAnalogTriggerCancelBtn.Location = New System.Drawing.Point(294, 413)
        Me.EditAnalogTriggerCancelBtn.Name = "EditAnalogTriggerCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditAnalogTriggerCancelBtn, True)
        Me.EditAnalogTriggerCancelBtn.Size = New System.Drawing.Size(68, 23)
        Me.EditAnalogTriggerCancelBtn.TabIndex = 40
        Me.EditAnalogTriggerCancelBtn.Text = "Close"
        Me.EditAnalogTriggerCancelBtn.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'Volts1xDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(572, 456)
        Me.Controls.Add(Me.EditTrigBlockingButton)
        Me.Controls.Add(Me.ApplyAnalogBtn)
        Me.Controls.Add(Me.MaxCalibrTextBox)
        Me.Controls.Add(Me.OperationLimTextBox)
        Me.Controls.Add(Me.OverTriggerTextBox)
        Me.Controls.Add(Me.UnderTriggerMinDurationTextBox)
        Me.Controls.Add(Me.UnderTriggerTextBox)
        Me.Controls.Add(Me.RecloseHoldTextBox)
        Me.Controls.Add(Me.DeadBandUpperTextBox)
        Me.Controls.Add(Me.TimeConstantTextBox)
        Me.Controls.Add(Me.MaxCalibratedValueLbl)
        Me.Controls.Add(Me.OperationLimiterlbl)
        Me.Controls.Add(Me.OvertriggerLbl)
        Me.Controls.Add(Me.UnderTriggerMinduration)
        Me.Controls.Add(Me.UnderTriggerMinDurationlbl)
        Me.Controls.Add(Me.RecloseHoldOfflbl)
        Me.Controls.Add(Me.DeadbandUpeerLimitLbl)
        Me.Controls.Add(Me.TimeconstantVoltageSmoothing)
        Me.Controls.Add(Me.InputDescTxt)
        Me.Controls.Add(Me.EditAnalogTriggerCancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Volts1XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(578, 484)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(578, 484)
        Me.Name = "Volts1xDialog"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VOLTS1X"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EditTrigBlockingButton As System.Windows.Forms.Button
    Friend WithEvents ApplyAnalogBtn As System.Windows.Forms.Button
    Friend WithEvents MaxCalibrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OperationLimTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OverTriggerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnderTriggerMinDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnderTriggerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RecloseHoldTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeadBandUpperTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeConstantTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxCalibratedValueLbl As System.Windows.Forms.Label
    Friend WithEvents OperationLimiterlbl As System.Windows.Forms.Label
    Friend WithEvents OvertriggerLbl As System.Windows.Forms.Label
    Friend WithEvents UnderTriggerMinduration As System.Windows.Forms.Label
    Friend WithEvents UnderTriggerMinDurationlbl As System.Windows.Forms.Label
    Friend WithEvents RecloseHoldOfflbl As System.Windows.Forms.Label
    Friend WithEvents DeadbandUpeerLimitLbl As System.Windows.Forms.Label
    Friend WithEvents TimeconstantVoltageSmoothing As System.Windows.Forms.Label
    Friend WithEvents InputDescTxt As System.Windows.Forms.TextBox
    Friend WithEvents EditAnalogTriggerCancelBtn As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
