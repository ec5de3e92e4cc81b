<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AmpsDialog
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
		Me.InpDescTxt = New System.Windows.Forms.TextBox
		Me.OverTriggerAmpsLbl = New System.Windows.Forms.Label
		Me.OverTriggerMinDurationmsLbl = New System.Windows.Forms.Label
		Me.OperationLimitermsLbl = New System.Windows.Forms.Label
		Me.OverTriggerAmpsTextbox = New System.Windows.Forms.TextBox
		Me.OverTriggerMindurationmsTxtBox = New System.Windows.Forms.TextBox
		Me.OperationLimiterMsTextBox = New System.Windows.Forms.TextBox
		Me.MaximumCalibratedValueLbl = New System.Windows.Forms.Label
		Me.MaximumCalibratedValueMStxtbox = New System.Windows.Forms.TextBox
		Me.ApplyBtn = New System.Windows.Forms.Button
		Me.CancelBtn = New System.Windows.Forms.Button
		Me.AmpsEdit = New System.Windows.Forms.Button
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.SuspendLayout()
		'
		'InpDescTxt
		'
		Me.HelpProvider1.SetHelpKeyword(Me.InpDescTxt, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.InpDescTxt, System.Windows.Forms.HelpNavigator.Topic)
		Me.InpDescTxt.Location = New System.Drawing.Point(63, 25)
		Me.InpDescTxt.MaxLength = 29
		Me.InpDescTxt.Name = "InpDescTxt"
		Me.HelpProvider1.SetShowHelp(Me.InpDescTxt, True)
		Me.InpDescTxt.Size = New System.Drawing.Size(293, 20)
		Me.InpDescTxt.TabIndex = 1
		'
		'OverTriggerAmpsLbl
		'
		Me.OverTriggerAmpsLbl.AutoSize = True
		Me.OverTriggerAmpsLbl.Location = New System.Drawing.Point(28, 102)
		Me.OverTriggerAmpsLbl.Name = "OverTriggerAmpsLbl"
		Me.OverTriggerAmpsLbl.Size = New System.Drawing.Size(100, 13)
		Me.OverTriggerAmpsLbl.TabIndex = 2
		Me.OverTriggerAmpsLbl.Text = "Over Trigger (amps)"
		'
		'OverTriggerMinDurationmsLbl
		'
		Me.OverTriggerMinDurationmsLbl.AutoSize = True
		Me.OverTriggerMinDurationmsLbl.Location = New System.Drawing.Point(28, 147)
		Me.OverTriggerMinDurationmsLbl.Name = "OverTriggerMinDurationmsLbl"
		Me.OverTriggerMinDurationmsLbl.Size = New System.Drawing.Size(175, 13)
		Me.OverTriggerMinDurationmsLbl.TabIndex = 3
		Me.OverTriggerMinDurationmsLbl.Text = "Over Trigger Minimum Duration (ms)"
		'
		'OperationLimitermsLbl
		'
		Me.OperationLimitermsLbl.AutoSize = True
		Me.OperationLimitermsLbl.Location = New System.Drawing.Point(28, 195)
		Me.OperationLimitermsLbl.Name = "OperationLimitermsLbl"
		Me.OperationLimitermsLbl.Size = New System.Drawing.Size(108, 13)
		Me.OperationLimitermsLbl.TabIndex = 4
		Me.OperationLimitermsLbl.Text = "Operation Limiter (ms)"
		'
		'OverTriggerAmpsTextbox
		'
		Me.HelpProvider1.SetHelpKeyword(Me.OverTriggerAmpsTextbox, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.OverTriggerAmpsTextbox, System.Windows.Forms.HelpNavigator.Topic)
		Me.OverTriggerAmpsTextbox.Location = New System.Drawing.Point(256, 95)
		Me.OverTriggerAmpsTextbox.MaxLength = 10
		Me.OverTriggerAmpsTextbox.Name = "OverTriggerAmpsTextbox"
		Me.HelpProvider1.SetShowHelp(Me.OverTriggerAmpsTextbox, True)
		Me.OverTriggerAmpsTextbox.Size = New System.Drawing.Size(100, 20)
		Me.OverTriggerAmpsTextbox.TabIndex = 5
		'
		'OverTriggerMindurationmsTxtBox
		'
		Me.HelpProvider1.SetHelpKeyword(Me.OverTriggerMindurationmsTxtBox, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.OverTriggerMindurationmsTxtBox, System.Windows.Forms.HelpNavigator.Topic)
		Me.OverTriggerMindurationmsTxtBox.Location = New System.Drawing.Point(256, 140)
		Me.OverTriggerMindurationmsTxtBox.MaxLength = 10
		Me.OverTriggerMindurationmsTxtBox.Name = "OverTriggerMindurationmsTxtBox"
		Me.HelpProvider1.SetShowHelp(Me.OverTriggerMindurationmsTxtBox, True)
		Me.OverTriggerMindurationmsTxtBox.Size = New System.Drawing.Size(100, 20)
		Me.OverTriggerMindurationmsTxtBox.TabIndex = 6
		'
		'OperationLimiterMsTextBox
		'
		Me.HelpProvider1.SetHelpKeyword(Me.OperationLimiterMsTextBox, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.OperationLimiterMsTextBox, System.Windows.Forms.HelpNavigator.Topic)
		Me.OperationLimiterMsTextBox.Location = New System.Drawing.Point(256, 188)
		Me.OperationLimiterMsTextBox.MaxLength = 10
		Me.OperationLimiterMsTextBox.Name = "OperationLimiterMsTextBox"
		Me.HelpProvider1.SetShowHelp(Me.OperationLimiterMsTextBox, True)
		Me.OperationLimiterMsTextBox.Size = New System.Drawing.Size(100, 20)
		Me.OperationLimiterMsTextBox.TabIndex = 7
		'
		'MaximumCalibratedValueLbl
		'
		Me.MaximumCalibratedValueLbl.AutoSize = True
		Me.MaximumCalibratedValueLbl.Location = New System.Drawing.Point(60, 267)
		Me.MaximumCalibratedValueLbl.Name = "MaximumCalibratedValueLbl"
		Me.MaximumCalibratedValueLbl.Size = New System.Drawing.Size(130, 13)
		Me.MaximumCalibratedValueLbl.TabIndex = 8
		Me.MaximumCalibratedValueLbl.Text = "Maximum Calibrated value"
		'
		'MaximumCalibratedValueMStxtbox
		'
		Me.MaximumCalibratedValueMStxtbox.BackColor = System.Drawing.SystemColors.Window
		Me.HelpProvider1.SetHelpKeyword(Me.MaximumCalibratedValueMStxtbox, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.MaximumCalibratedValueMStxtbox, System.Windows.Forms.HelpNavigator.Topic)
		Me.MaximumCalibratedValueMStxtbox.Location = New System.Drawing.Point(256, 260)
		Me.MaximumCalibratedValueMStxtbox.Name = "MaximumCalibratedValueMStxtbox"
		Me.MaximumCalibratedValueMStxtbox.ReadOnly = True
		Me.HelpProvider1.SetShowHelp(Me.MaximumCalibratedValueMStxtbox, True)
		Me.MaximumCalibratedValueMStxtbox.Size = New System.Drawing.Size(100, 20)
		Me.MaximumCalibratedValueMStxtbox.TabIndex = 9
		'
		'ApplyBtn
		'
		Me.HelpProvider1.SetHelpKeyword(Me.ApplyBtn, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.ApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
		Me.ApplyBtn.Location = New System.Drawing.Point(302, 360)
		Me.ApplyBtn.Name = "ApplyBtn"
		Me.HelpProvider1.SetShowHelp(Me.ApplyBtn, True)
		Me.ApplyBtn.Size = New System.Drawing.Size(84, 23)
		Me.ApplyBtn.TabIndex = 10
		Me.ApplyBtn.Text = "Apply"
		Me.ApplyBtn.UseVisualStyleBackColor = True
		'
		'CancelBtn
		'
		Me.HelpProvider1.SetHelpKeyword(Me.CancelBtn, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me.CancelBtn, System.Windows.Forms.HelpNavigator.Topic)
		Me.CancelBtn.Location = New System.Drawing.Point(190, 360)
		Me.CancelBtn.Name = "CancelBtn"
		Me.HelpProvider1.SetShowHelp(Me.CancelBtn, True)
		Me.CancelBtn.Size = New System.Drawing.Size(84, 23)
		Me.CancelBtn.TabIndex = 11
		Me.CancelBtn.Text = "Close"
		Me.CancelBtn.UseVisualStyleBackColor = True
		'
		'AmpsEdit
		'
		Me.HelpProvider1.SetHelpKeyword(Me.AmpsEdit, "BlockingCodes.html")
		Me.HelpProvider1.SetHelpNavigator(Me.AmpsEdit, System.Windows.Forms.HelpNavigator.Topic)
		Me.AmpsEdit.Location = New System.Drawing.Point(80, 360)
		Me.AmpsEdit.Name = "AmpsEdit"
		Me.HelpProvider1.SetShowHelp(Me.AmpsEdit, True)
		Me.AmpsEdit.Size = New System.Drawing.Size(84, 23)
		Me.AmpsEdit.TabIndex = 12
		Me.AmpsEdit.Text = "Edit Blocking"
		Me.AmpsEdit.UseVisualStyleBackColor = True
		'
		'HelpProvider1
		'
		Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
			"POLYEDIT Help.chm")
		'
		'AmpsDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(400, 410)
		Me.Controls.Add(Me.AmpsEdit)
		Me.Controls.Add(Me.CancelBtn)
		Me.Controls.Add(Me.ApplyBtn)
		Me.Controls.Add(Me.MaximumCalibratedValueMStxtbox)
		Me.Controls.Add(Me.MaximumCalibratedValueLbl)
		Me.Controls.Add(Me.OperationLimiterMsTextBox)
		Me.Controls.Add(Me.OverTriggerMindurationmsTxtBox)
		Me.Controls.Add(Me.OverTriggerAmpsTextbox)
		Me.Controls.Add(Me.OperationLimitermsLbl)
		Me.Controls.Add(Me.OverTriggerMinDurationmsLbl)
		Me.Controls.Add(Me.OverTriggerAmpsLbl)
		Me.Controls.Add(Me.InpDescTxt)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.HelpProvider1.SetHelpKeyword(Me, "Amps1Trigger.html")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.MaximizeBox = False
		Me.MaximumSize = New System.Drawing.Size(406, 438)
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(406, 438)
		Me.Name = "AmpsDialog"
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "AMPS1"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents InpDescTxt As System.Windows.Forms.TextBox
	Friend WithEvents OverTriggerAmpsLbl As System.Windows.Forms.Label
	Friend WithEvents OverTriggerMinDurationmsLbl As System.Windows.Forms.Label
	Friend WithEvents OperationLimitermsLbl As System.Windows.Forms.Label
	Friend WithEvents OverTriggerAmpsTextbox As System.Windows.Forms.TextBox
	Friend WithEvents OverTriggerMindurationmsTxtBox As System.Windows.Forms.TextBox
	Friend WithEvents OperationLimiterMsTextBox As System.Windows.Forms.TextBox
	Friend WithEvents MaximumCalibratedValueLbl As System.Windows.Forms.Label
	Friend WithEvents MaximumCalibratedValueMStxtbox As System.Windows.Forms.TextBox
	Friend WithEvents ApplyBtn As System.Windows.Forms.Button
	Friend WithEvents CancelBtn As System.Windows.Forms.Button
	Friend WithEvents AmpsEdit As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
