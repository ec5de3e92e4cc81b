<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ACDCDialog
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
        Me.ACDCCancelBtn = New System.Windows.Forms.Button()
        Me.GraphUnitsTxtBox = New System.Windows.Forms.TextBox()
        Me.ACDCOKBtn = New System.Windows.Forms.Button()
        Me.SignalInputTxtBox = New System.Windows.Forms.TextBox()
        Me.ChannelTxtBox = New System.Windows.Forms.TextBox()
        Me.GraphUnitsLbl = New System.Windows.Forms.Label()
        Me.DCRadioBtn = New System.Windows.Forms.RadioButton()
        Me.SignalInputLbl = New System.Windows.Forms.Label()
        Me.ACRadiobtn = New System.Windows.Forms.RadioButton()
        Me.ChannelLbl = New System.Windows.Forms.Label()
        Me.ACDCgroupBox = New System.Windows.Forms.GroupBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ACDCgroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ACDCCancelBtn
        '
        Me.ACDCCancelBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ACDCCancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HelpProvider1.SetHelpKeyword(Me.ACDCCancelBtn, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ACDCCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ACDCCancelBtn.Location = New System.Drawing.Point(125, 202)
        Me.ACDCCancelBtn.Name = "ACDCCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.ACDCCancelBtn, True)
        Me.ACDCCancelBtn.Size = New System.Drawing.Size(67, 23)
        Me.ACDCCancelBtn.TabIndex = 3
        Me.ACDCCancelBtn.Text = "Cancel"
        '
        'GraphUnitsTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.GraphUnitsTxtBox, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GraphUnitsTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.GraphUnitsTxtBox.Location = New System.Drawing.Point(219, 150)
        Me.GraphUnitsTxtBox.MaxLength = 9
        Me.GraphUnitsTxtBox.Name = "GraphUnitsTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.GraphUnitsTxtBox, True)
        Me.GraphUnitsTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.GraphUnitsTxtBox.TabIndex = 1
        '
        'ACDCOKBtn
        '
        Me.ACDCOKBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.HelpProvider1.SetHelpKeyword(Me.ACDCOKBtn, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ACDCOKBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ACDCOKBtn.Location = New System.Drawing.Point(252, 202)
        Me.ACDCOKBtn.Name = "ACDCOKBtn"
        Me.HelpProvider1.SetShowHelp(Me.ACDCOKBtn, True)
        Me.ACDCOKBtn.Size = New System.Drawing.Size(67, 23)
        Me.ACDCOKBtn.TabIndex = 2
        Me.ACDCOKBtn.Text = "OK"
        '
        'SignalInputTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SignalInputTxtBox, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SignalInputTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.SignalInputTxtBox.Location = New System.Drawing.Point(219, 110)
        Me.SignalInputTxtBox.MaxLength = 15
        Me.SignalInputTxtBox.Name = "SignalInputTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.SignalInputTxtBox, True)
        Me.SignalInputTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.SignalInputTxtBox.TabIndex = 0
        '
        'ChannelTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelTxtBox, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelTxtBox.Location = New System.Drawing.Point(219, 69)
        Me.ChannelTxtBox.Name = "ChannelTxtBox"
        Me.ChannelTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.ChannelTxtBox, True)
        Me.ChannelTxtBox.Size = New System.Drawing.Size(100, 20)
        Me.ChannelTxtBox.TabIndex = 6
        '
        'GraphUnitsLbl
        '
        Me.GraphUnitsLbl.AutoSize = True
        Me.GraphUnitsLbl.Location = New System.Drawing.Point(122, 157)
        Me.GraphUnitsLbl.Name = "GraphUnitsLbl"
        Me.GraphUnitsLbl.Size = New System.Drawing.Size(63, 13)
        Me.GraphUnitsLbl.TabIndex = 33
        Me.GraphUnitsLbl.Text = "Graph Units"
        '
        'DCRadioBtn
        '
        Me.DCRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.DCRadioBtn, "AnalogACOrAnalogDC.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DCRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.DCRadioBtn.Location = New System.Drawing.Point(113, 10)
        Me.DCRadioBtn.Name = "DCRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.DCRadioBtn, True)
        Me.DCRadioBtn.Size = New System.Drawing.Size(76, 17)
        Me.DCRadioBtn.TabIndex = 5
        Me.DCRadioBtn.Text = "Analog DC"
        Me.DCRadioBtn.UseVisualStyleBackColor = True
        '
        'SignalInputLbl
        '
        Me.SignalInputLbl.AutoSize = True
        Me.SignalInputLbl.Location = New System.Drawing.Point(122, 117)
        Me.SignalInputLbl.Name = "SignalInputLbl"
        Me.SignalInputLbl.Size = New System.Drawing.Size(63, 13)
        Me.SignalInputLbl.TabIndex = 32
        Me.SignalInputLbl.Text = "Signal Input"
        '
        'ACRadiobtn
        '
        Me.ACRadiobtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.ACRadiobtn, "AnalogACOrAnalogDC.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ACRadiobtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ACRadiobtn.Location = New System.Drawing.Point(6, 10)
        Me.ACRadiobtn.Name = "ACRadiobtn"
        Me.HelpProvider1.SetShowHelp(Me.ACRadiobtn, True)
        Me.ACRadiobtn.Size = New System.Drawing.Size(75, 17)
        Me.ACRadiobtn.TabIndex = 4
        Me.ACRadiobtn.Text = "Analog AC"
        Me.ACRadiobtn.UseVisualStyleBackColor = True
        '
        'ChannelLbl
        '
        Me.ChannelLbl.AutoSize = True
        Me.ChannelLbl.Location = New System.Drawing.Point(122, 72)
        Me.ChannelLbl.Name = "ChannelLbl"
        Me.ChannelLbl.Size = New System.Drawing.Size(46, 13)
        Me.ChannelLbl.TabIndex = 31
        Me.ChannelLbl.Text = "Channel"
        '
        'ACDCgroupBox
        '
        Me.ACDCgroupBox.Controls.Add(Me.DCRadioBtn)
        Me.ACDCgroupBox.Controls.Add(Me.ACRadiobtn)
        Me.ACDCgroupBox.Location = New System.Drawing.Point(118, 24)
        Me.ACDCgroupBox.Name = "ACDCgroupBox"
        Me.ACDCgroupBox.Size = New System.Drawing.Size(201, 27)
        Me.ACDCgroupBox.TabIndex = 28
        Me.ACDCgroupBox.TabStop = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "Polycalb Help.chm"
        '
        'ACDCDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ACDCCancelBtn
        Me.ClientSize = New System.Drawing.Size(435, 315)
        Me.Controls.Add(Me.ACDCCancelBtn)
        Me.Controls.Add(Me.GraphUnitsTxtBox)
        Me.Controls.Add(Me.ACDCOKBtn)
        Me.Controls.Add(Me.SignalInputTxtBox)
        Me.Controls.Add(Me.ChannelTxtBox)
        Me.Controls.Add(Me.GraphUnitsLbl)
        Me.Controls.Add(Me.SignalInputLbl)
        Me.Controls.Add(Me.ChannelLbl)
        Me.Controls.Add(Me.ACDCgroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ACDCDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calibration Test Signal"
        Me.ACDCgroupBox.ResumeLayout(False)
        Me.ACDCgroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ACDCCancelBtn As System.Windows.Forms.Button
    Friend WithEvents GraphUnitsTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ACDCOKBtn As System.Windows.Forms.Button
    Friend WithEvents SignalInputTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ChannelTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents GraphUnitsLbl As System.Windows.Forms.Label
    Friend WithEvents DCRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents SignalInputLbl As System.Windows.Forms.Label
    Friend WithEvents ACRadiobtn As System.Windows.Forms.RadioButton
    Friend WithEvents ChannelLbl As System.Windows.Forms.Label
    Friend WithEvents ACDCgroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
