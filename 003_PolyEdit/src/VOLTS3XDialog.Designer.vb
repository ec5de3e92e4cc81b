<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VOLTS3XDialog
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
        Me.Volts3xinputDescrTxtBox = New System.Windows.Forms.TextBox()
        Me.NegativeSeqTrigTxtbox = New System.Windows.Forms.TextBox()
        Me.NegSeqTrigMinDurTxtBox = New System.Windows.Forms.TextBox()
        Me.ZeroseqTrigTxtBox = New System.Windows.Forms.TextBox()
        Me.ZeroSeqTrigMinDurTxtBox = New System.Windows.Forms.TextBox()
        Me.TimeConstVoltageSmoothingTxtBox = New System.Windows.Forms.TextBox()
        Me.DeadBanUpperLimitTxtBox = New System.Windows.Forms.TextBox()
        Me.RecloseHoldOffTxtBox = New System.Windows.Forms.TextBox()
        Me.UnderTrigTxtBox = New System.Windows.Forms.TextBox()
        Me.UnderTigMinDurTxtBox = New System.Windows.Forms.TextBox()
        Me.OverTrigTxtBox = New System.Windows.Forms.TextBox()
        Me.OperationLimiterTxtBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.MaximumCalibrTxtBox = New System.Windows.Forms.TextBox()
        Me.Volts3xApply = New System.Windows.Forms.Button()
        Me.Volts3xCancel = New System.Windows.Forms.Button()
        Me.Volts3xEdit = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'HelpProvider1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3xinputDescrTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3xinputDescrTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        '
        'Volts3xinputDescrTxtBox
        '
        Me.Volts3xinputDescrTxtBox.Location = New System.Drawing.Point(224, 12)
        Me.Volts3xinputDescrTxtBox.MaxLength = 29
        Me.Volts3xinputDescrTxtBox.Name = "Volts3xinputDescrTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.Volts3xinputDescrTxtBox, True)
        Me.Volts3xinputDescrTxtBox.Size = New System.Drawing.Size(196, 20)
        Me.Volts3xinputDescrTxtBox.TabIndex = 0
        '
        'NegativeSeqTrigTxtbox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.NegativeSeqTrigTxtbox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NegativeSeqTrigTxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.NegativeSeqTrigTxtbox.Location = New System.Drawing.Point(245, 60)
        Me.NegativeSeqTrigTxtbox.MaxLength = 10
        Me.NegativeSeqTrigTxtbox.Name = "NegativeSeqTrigTxtbox"
        Me.HelpProvider1.SetShowHelp(Me.NegativeSeqTrigTxtbox, True)
        Me.NegativeSeqTrigTxtbox.Size = New System.Drawing.Size(79, 20)
        Me.NegativeSeqTrigTxtbox.TabIndex = 1
        '
        'NegSeqTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.NegSeqTrigMinDurTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NegSeqTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.NegSeqTrigMinDurTxtBox.Location = New System.Drawing.Point(245, 96)
        Me.NegSeqTrigMinDurTxtBox.MaxLength = 10
        Me.NegSeqTrigMinDurTxtBox.Name = "NegSeqTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.NegSeqTrigMinDurTxtBox, True)
        Me.NegSeqTrigMinDurTxtBox.Size = New System.Drawing.Size(79, 20)
        Me.NegSeqTrigMinDurTxtBox.TabIndex = 2
        '
        'ZeroseqTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ZeroseqTrigTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ZeroseqTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ZeroseqTrigTxtBox.Location = New System.Drawing.Point(245, 135)
        Me.ZeroseqTrigTxtBox.MaxLength = 10
        Me.ZeroseqTrigTxtBox.Name = "ZeroseqTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.ZeroseqTrigTxtBox, True)
        Me.ZeroseqTrigTxtBox.Size = New System.Drawing.Size(79, 20)
        Me.ZeroseqTrigTxtBox.TabIndex = 3
        '
        'ZeroSeqTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ZeroSeqTrigMinDurTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ZeroSeqTrigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ZeroSeqTrigMinDurTxtBox.Location = New System.Drawing.Point(245, 174)
        Me.ZeroSeqTrigMinDurTxtBox.MaxLength = 10
        Me.ZeroSeqTrigMinDurTxtBox.Name = "ZeroSeqTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.ZeroSeqTrigMinDurTxtBox, True)
        Me.ZeroSeqTrigMinDurTxtBox.Size = New System.Drawing.Size(79, 20)
        Me.ZeroSeqTrigMinDurTxtBox.TabIndex = 4
        '
        'TimeConstVoltageSmoothingTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TimeConstVoltageSmoothingTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TimeConstVoltageSmoothingTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TimeConstVoltageSmoothingTxtBox.Location = New System.Drawing.Point(245, 213)
        Me.TimeConstVoltageSmoothingTxtBox.MaxLength = 10
        Me.TimeConstVoltageSmoothingTxtBox.Name = "TimeConstVoltageSmoothingTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.TimeConstVoltageSmoothingTxtBox, True)
        Me.TimeConstVoltageSmoothingTxtBox.Size = New System.Drawing.Size(79, 20)
        Me.TimeConstVoltageSmoothingTxtBox.TabIndex = 5
        '
        'DeadBanUpperLimitTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DeadBanUpperLimitTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DeadBanUpperLimitTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DeadBanUpperLimitTxtBox.Location = New System.Drawing.Point(245, 252)
        Me.DeadBanUpperLimitTxtBox.MaxLength = 10
        Me.DeadBanUpperLimitTxtBox.Name = "DeadBanUpperLimitTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.DeadBanUpperLimitTxtBox, True)
        Me.DeadBanUpperLimitTxtBox.Size = New System.Drawing.Size(79, 20)
        Me.DeadBanUpperLimitTxtBox.TabIndex = 6
        '
        'RecloseHoldOffTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecloseHoldOffTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecloseHoldOffTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecloseHoldOffTxtBox.Location = New System.Drawing.Point(523, 60)
        Me.RecloseHoldOffTxtBox.MaxLength = 10
        Me.RecloseHoldOffTxtBox.Name = "RecloseHoldOffTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.RecloseHoldOffTxtBox, True)
        Me.RecloseHoldOffTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.RecloseHoldOffTxtBox.TabIndex = 7
        '
        'UnderTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UnderTrigTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.UnderTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.UnderTrigTxtBox.Location = New System.Drawing.Point(523, 96)
        Me.UnderTrigTxtBox.MaxLength = 10
        Me.UnderTrigTxtBox.Name = "UnderTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.UnderTrigTxtBox, True)
        Me.UnderTrigTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.UnderTrigTxtBox.TabIndex = 8
        '
        'UnderTigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UnderTigMinDurTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.UnderTigMinDurTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.UnderTigMinDurTxtBox.Location = New System.Drawing.Point(523, 135)
        Me.UnderTigMinDurTxtBox.MaxLength = 10
        Me.UnderTigMinDurTxtBox.Name = "UnderTigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.UnderTigMinDurTxtBox, True)
        Me.UnderTigMinDurTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.UnderTigMinDurTxtBox.TabIndex = 9
        '
        'OverTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OverTrigTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OverTrigTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OverTrigTxtBox.Location = New System.Drawing.Point(523, 174)
        Me.OverTrigTxtBox.MaxLength = 10
        Me.OverTrigTxtBox.Name = "OverTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.OverTrigTxtBox, True)
        Me.OverTrigTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.OverTrigTxtBox.TabIndex = 10
        '
        'OperationLimiterTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OperationLimiterTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OperationLimiterTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OperationLimiterTxtBox.Location = New System.Drawing.Point(523, 213)
        Me.OperationLimiterTxtBox.MaxLength = 10
        Me.OperationLimiterTxtBox.Name = "OperationLimiterTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.OperationLimiterTxtBox, True)
        Me.OperationLimiterTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.OperationLimiterTxtBox.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(169, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Negative Sequence Trigger (volts)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(223, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Negative Sequence Trigger Min Duration (ms)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Zero Sequence Trigger (volts)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(202, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Zero Sequence Trigger Min Duration (ms)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 220)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(216, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Time Constant Voltage Smoothing (seconds)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 259)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(148, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Dead Band Upper Limit (volts)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(346, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(110, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Reclose Hold Off (ms)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(346, 103)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Under Trigger (volts)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(346, 142)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(166, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Under Trigger Min Duration (volts)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(346, 181)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(97, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Over Trigger (volts)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(346, 220)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(108, 13)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Operation Limiter (ms)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(161, 322)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(131, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Maximum Calibrated Value"
        '
        'MaximumCalibrTxtBox
        '
        Me.MaximumCalibrTxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.MaximumCalibrTxtBox, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MaximumCalibrTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximumCalibrTxtBox.Location = New System.Drawing.Point(347, 315)
        Me.MaximumCalibrTxtBox.Name = "MaximumCalibrTxtBox"
        Me.MaximumCalibrTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.MaximumCalibrTxtBox, True)
        Me.MaximumCalibrTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.MaximumCalibrTxtBox.TabIndex = 24
        '
        'Volts3xApply
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3xApply, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3xApply, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3xApply.Location = New System.Drawing.Point(548, 388)
        Me.Volts3xApply.Name = "Volts3xApply"
        Me.HelpProvider1.SetShowHelp(Me.Volts3xApply, True)
        Me.Volts3xApply.Size = New System.Drawing.Size(84, 23)
        Me.Volts3xApply.TabIndex = 25
        Me.Volts3xApply.Text = "Apply"
        Me.Volts3xApply.UseVisualStyleBackColor = True
        '
        'Volts3xCancel
        '
        Me.Volts3xCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3xCancel, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3xCancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3xCancel.Location = New System.Drawing.Point(426, 388)
        Me.Volts3xCancel.Name = "Volts3xCancel"
        Me.HelpProvider1.SetShowHelp(Me.Volts3xCancel, True)
        Me.Volts3xCancel.Size = New System.Drawing.Size(84, 23)
        Me.Volts3xCancel.TabIndex = 26
        Me.Volts3xCancel.Text = "Close"
        Me.Volts3xCancel.UseVisualStyleBackColor = True
        '
        'Volts3xEdit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Volts3xEdit, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Volts3xEdit, System.Windows.Forms.HelpNavigator.Topic)
        Me.Volts3xEdit.Location = New System.Drawing.Point(312, 388)
        Me.Volts3xEdit.Name = "Volts3xEdit"
        Me.HelpProvider1.SetShowHelp(Me.Volts3xEdit, True)
        Me.Volts3xEdit.Size = New System.Drawing.Size(84, 23)
        Me.Volts3xEdit.TabIndex = 79
        Me.Volts3xEdit.Text = "Edit Blocking"
        Me.Volts3xEdit.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'VOLTS3XDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Volts3xCancel
        Me.ClientSize = New System.Drawing.Size(655, 433)
        Me.Controls.Add(Me.Volts3xEdit)
        Me.Controls.Add(Me.Volts3xCancel)
        Me.Controls.Add(Me.Volts3xApply)
        Me.Controls.Add(Me.MaximumCalibrTxtBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.OperationLimiterTxtBox)
        Me.Controls.Add(Me.OverTrigTxtBox)
        Me.Controls.Add(Me.UnderTigMinDurTxtBox)
        Me.Controls.Add(Me.UnderTrigTxtBox)
        Me.Controls.Add(Me.RecloseHoldOffTxtBox)
        Me.Controls.Add(Me.DeadBanUpperLimitTxtBox)
        Me.Controls.Add(Me.TimeConstVoltageSmoothingTxtBox)
        Me.Controls.Add(Me.ZeroSeqTrigMinDurTxtBox)
        Me.Controls.Add(Me.ZeroseqTrigTxtBox)
        Me.Controls.Add(Me.NegSeqTrigMinDurTxtBox)
        Me.Controls.Add(Me.NegativeSeqTrigTxtbox)
        Me.Controls.Add(Me.Volts3xinputDescrTxtBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Volts3XTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(661, 461)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(661, 461)
        Me.Name = "VOLTS3XDialog"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VOLTS3X"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Volts3xinputDescrTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents NegativeSeqTrigTxtbox As System.Windows.Forms.TextBox
    Friend WithEvents NegSeqTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ZeroseqTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ZeroSeqTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeConstVoltageSmoothingTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents DeadBanUpperLimitTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents RecloseHoldOffTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents UnderTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents UnderTigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents OverTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents OperationLimiterTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MaximumCalibrTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents Volts3xApply As System.Windows.Forms.Button
    Friend WithEvents Volts3xCancel As System.Windows.Forms.Button
    Friend WithEvents Volts3xEdit As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
