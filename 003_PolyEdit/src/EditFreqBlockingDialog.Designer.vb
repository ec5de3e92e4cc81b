<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditFreqBlockingDialog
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
        Me.ToEditAnalogTriggerBtn = New System.Windows.Forms.Button()
        Me.EditBlockCancelBtn = New System.Windows.Forms.Button()
        Me.ClearSettingBtn = New System.Windows.Forms.Button()
        Me.DIG2TextBox = New System.Windows.Forms.TextBox()
        Me.DIG1TextBox = New System.Windows.Forms.TextBox()
        Me.EditBlockLV = New System.Windows.Forms.ListView()
        Me.ClicktoToggleSelectionsONandoFF = New System.Windows.Forms.ColumnHeader()
        Me.GLableTxt = New System.Windows.Forms.TextBox()
        Me.BoardNametxtbox = New System.Windows.Forms.TextBox()
        Me.DiG1 = New System.Windows.Forms.Label()
        Me.DiG2 = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'ToEditAnalogTriggerBtn
        '
        Me.ToEditAnalogTriggerBtn.Location = New System.Drawing.Point(561, 427)
        Me.ToEditAnalogTriggerBtn.Name = "ToEditAnalogTriggerBtn"
        Me.ToEditAnalogTriggerBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditAnalogTriggerBtn.TabIndex = 17
        Me.ToEditAnalogTriggerBtn.Text = "Apply"
        Me.ToEditAnalogTriggerBtn.UseVisualStyleBackColor = True
        '
        'EditBlockCancelBtn
        '
        Me.EditBlockCancelBtn.Location = New System.Drawing.Point(443, 427)
        Me.EditBlockCancelBtn.Name = "EditBlockCancelBtn"
        Me.EditBlockCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditBlockCancelBtn.TabIndex = 16
        Me.EditBlockCancelBtn.Text = "Cancel"
        Me.EditBlockCancelBtn.UseVisualStyleBackColor = True
        '
        'ClearSettingBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ClearSettingBtn, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ClearSettingBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ClearSettingBtn.Location = New System.Drawing.Point(409, 356)
        Me.ClearSettingBtn.Name = "ClearSettingBtn"
        Me.HelpProvider1.SetShowHelp(Me.ClearSettingBtn, True)
        Me.ClearSettingBtn.Size = New System.Drawing.Size(96, 26)
        Me.ClearSettingBtn.TabIndex = 15
        Me.ClearSettingBtn.Text = "Clear All Settings"
        Me.ClearSettingBtn.UseVisualStyleBackColor = True
        '
        'DIG2TextBox
        '
        Me.DIG2TextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DIG2TextBox, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DIG2TextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DIG2TextBox.Location = New System.Drawing.Point(549, 160)
        Me.DIG2TextBox.Name = "DIG2TextBox"
        Me.DIG2TextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DIG2TextBox, True)
        Me.DIG2TextBox.Size = New System.Drawing.Size(100, 20)
        Me.DIG2TextBox.TabIndex = 14
        '
        'DIG1TextBox
        '
        Me.DIG1TextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DIG1TextBox, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DIG1TextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DIG1TextBox.Location = New System.Drawing.Point(549, 126)
        Me.DIG1TextBox.Name = "DIG1TextBox"
        Me.DIG1TextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DIG1TextBox, True)
        Me.DIG1TextBox.Size = New System.Drawing.Size(100, 20)
        Me.DIG1TextBox.TabIndex = 13
        '
        'EditBlockLV
        '
        Me.EditBlockLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClicktoToggleSelectionsONandoFF})
        Me.EditBlockLV.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.EditBlockLV, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditBlockLV, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditBlockLV.HideSelection = False
        Me.EditBlockLV.Location = New System.Drawing.Point(54, 126)
        Me.EditBlockLV.Name = "EditBlockLV"
        Me.HelpProvider1.SetShowHelp(Me.EditBlockLV, True)
        Me.EditBlockLV.Size = New System.Drawing.Size(451, 224)
        Me.EditBlockLV.TabIndex = 12
        Me.EditBlockLV.UseCompatibleStateImageBehavior = False
        Me.EditBlockLV.View = System.Windows.Forms.View.Details
        '
        'ClicktoToggleSelectionsONandoFF
        '
        Me.ClicktoToggleSelectionsONandoFF.Text = "Click to toggle selections ON and OFF"
        Me.ClicktoToggleSelectionsONandoFF.Width = 300
        '
        'GLableTxt
        '
        Me.GLableTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.GLableTxt, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GLableTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.GLableTxt.Location = New System.Drawing.Point(54, 74)
        Me.GLableTxt.Name = "GLableTxt"
        Me.GLableTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.GLableTxt, True)
        Me.GLableTxt.Size = New System.Drawing.Size(291, 20)
        Me.GLableTxt.TabIndex = 11
        '
        'BoardNametxtbox
        '
        Me.BoardNametxtbox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.BoardNametxtbox, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardNametxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardNametxtbox.Location = New System.Drawing.Point(54, 28)
        Me.BoardNametxtbox.Name = "BoardNametxtbox"
        Me.BoardNametxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardNametxtbox, True)
        Me.BoardNametxtbox.Size = New System.Drawing.Size(291, 20)
        Me.BoardNametxtbox.TabIndex = 10
        '
        'DiG1
        '
        Me.DiG1.AutoSize = True
        Me.DiG1.Location = New System.Drawing.Point(511, 129)
        Me.DiG1.Name = "DiG1"
        Me.DiG1.Size = New System.Drawing.Size(32, 13)
        Me.DiG1.TabIndex = 18
        Me.DiG1.Text = "DIG1"
        '
        'DiG2
        '
        Me.DiG2.AutoSize = True
        Me.DiG2.Location = New System.Drawing.Point(511, 163)
        Me.DiG2.Name = "DiG2"
        Me.DiG2.Size = New System.Drawing.Size(32, 13)
        Me.DiG2.TabIndex = 19
        Me.DiG2.Text = "DIG2"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'EditFreqBlockingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(657, 479)
        Me.Controls.Add(Me.DiG2)
        Me.Controls.Add(Me.DiG1)
        Me.Controls.Add(Me.ToEditAnalogTriggerBtn)
        Me.Controls.Add(Me.EditBlockCancelBtn)
        Me.Controls.Add(Me.ClearSettingBtn)
        Me.Controls.Add(Me.DIG2TextBox)
        Me.Controls.Add(Me.DIG1TextBox)
        Me.Controls.Add(Me.EditBlockLV)
        Me.Controls.Add(Me.GLableTxt)
        Me.Controls.Add(Me.BoardNametxtbox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditFreqBlockingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EditFreqBlockingDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToEditAnalogTriggerBtn As System.Windows.Forms.Button
    Friend WithEvents EditBlockCancelBtn As System.Windows.Forms.Button
    Friend WithEvents ClearSettingBtn As System.Windows.Forms.Button
    Friend WithEvents DIG2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents DIG1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents EditBlockLV As System.Windows.Forms.ListView
    Friend WithEvents ClicktoToggleSelectionsONandoFF As System.Windows.Forms.ColumnHeader
    Friend WithEvents GLableTxt As System.Windows.Forms.TextBox
    Friend WithEvents BoardNametxtbox As System.Windows.Forms.TextBox
    Friend WithEvents DiG1 As System.Windows.Forms.Label
    Friend WithEvents DiG2 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
