<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditTriggerBlockingDialog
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
        Me.Dig2TxtBox = New System.Windows.Forms.TextBox()
        Me.DIG1TxtBox = New System.Windows.Forms.TextBox()
        Me.ToEditTypeGroupBtn = New System.Windows.Forms.Button()
        Me.EditBlockingCancelBtn = New System.Windows.Forms.Button()
        Me.EditBlockClearBtn = New System.Windows.Forms.Button()
        Me.DIG2Label = New System.Windows.Forms.Label()
        Me.DIG1label = New System.Windows.Forms.Label()
        Me.EditBlockingLV = New System.Windows.Forms.ListView()
        Me.ClicktotoggleOnandOff = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GLableEditTxt = New System.Windows.Forms.TextBox()
        Me.BoardnamedisplayTxt = New System.Windows.Forms.TextBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'Dig2TxtBox
        '
        Me.Dig2TxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Dig2TxtBox, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Dig2TxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Dig2TxtBox.Location = New System.Drawing.Point(599, 153)
        Me.Dig2TxtBox.Name = "Dig2TxtBox"
        Me.Dig2TxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Dig2TxtBox, True)
        Me.Dig2TxtBox.Size = New System.Drawing.Size(100, 20)
        Me.Dig2TxtBox.TabIndex = 19
        '
        'DIG1TxtBox
        '
        Me.DIG1TxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DIG1TxtBox, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DIG1TxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DIG1TxtBox.Location = New System.Drawing.Point(599, 112)
        Me.DIG1TxtBox.Name = "DIG1TxtBox"
        Me.DIG1TxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DIG1TxtBox, True)
        Me.DIG1TxtBox.Size = New System.Drawing.Size(100, 20)
        Me.DIG1TxtBox.TabIndex = 18
        '
        'ToEditTypeGroupBtn
        '
        Me.ToEditTypeGroupBtn.Location = New System.Drawing.Point(611, 423)
        Me.ToEditTypeGroupBtn.Name = "ToEditTypeGroupBtn"
        Me.ToEditTypeGroupBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditTypeGroupBtn.TabIndex = 17
        Me.ToEditTypeGroupBtn.Text = "Apply"
        Me.ToEditTypeGroupBtn.UseVisualStyleBackColor = True
        '
        'EditBlockingCancelBtn
        '
        Me.EditBlockingCancelBtn.Location = New System.Drawing.Point(493, 423)
        Me.EditBlockingCancelBtn.Name = "EditBlockingCancelBtn"
        Me.EditBlockingCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditBlockingCancelBtn.TabIndex = 16
        Me.EditBlockingCancelBtn.Text = "Cancel"
        Me.EditBlockingCancelBtn.UseVisualStyleBackColor = True
        '
        'EditBlockClearBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditBlockClearBtn, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditBlockClearBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditBlockClearBtn.Location = New System.Drawing.Point(450, 365)
        Me.EditBlockClearBtn.Name = "EditBlockClearBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditBlockClearBtn, True)
        Me.EditBlockClearBtn.Size = New System.Drawing.Size(96, 23)
        Me.EditBlockClearBtn.TabIndex = 15
        Me.EditBlockClearBtn.Text = "Clear All Settings"
        Me.EditBlockClearBtn.UseVisualStyleBackColor = True
        '
        'DIG2Label
        '
        Me.DIG2Label.AutoSize = True
        Me.DIG2Label.Location = New System.Drawing.Point(552, 156)
        Me.DIG2Label.Name = "DIG2Label"
        Me.DIG2Label.Size = New System.Drawing.Size(32, 13)
        Me.DIG2Label.TabIndex = 14
        Me.DIG2Label.Text = "DIG2"
        '
        'DIG1label
        '
        Me.DIG1label.AutoSize = True
        Me.DIG1label.Location = New System.Drawing.Point(552, 115)
        Me.DIG1label.Name = "DIG1label"
        Me.DIG1label.Size = New System.Drawing.Size(32, 13)
        Me.DIG1label.TabIndex = 13
        Me.DIG1label.Text = "DIG1"
        '
        'EditBlockingLV
        '
        Me.EditBlockingLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClicktotoggleOnandOff})
        Me.EditBlockingLV.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.EditBlockingLV, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditBlockingLV, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditBlockingLV.HideSelection = False
        Me.EditBlockingLV.Location = New System.Drawing.Point(71, 112)
        Me.EditBlockingLV.Name = "EditBlockingLV"
        Me.HelpProvider1.SetShowHelp(Me.EditBlockingLV, True)
        Me.EditBlockingLV.Size = New System.Drawing.Size(475, 247)
        Me.EditBlockingLV.TabIndex = 12
        Me.EditBlockingLV.UseCompatibleStateImageBehavior = False
        Me.EditBlockingLV.View = System.Windows.Forms.View.Details
        '
        'ClicktotoggleOnandOff
        '
        Me.ClicktotoggleOnandOff.Text = "Click to toggle selections ON and OFF"
        Me.ClicktotoggleOnandOff.Width = 300
        '
        'GLableEditTxt
        '
        Me.GLableEditTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.GLableEditTxt, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GLableEditTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.GLableEditTxt.Location = New System.Drawing.Point(71, 68)
        Me.GLableEditTxt.Name = "GLableEditTxt"
        Me.GLableEditTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.GLableEditTxt, True)
        Me.GLableEditTxt.Size = New System.Drawing.Size(283, 20)
        Me.GLableEditTxt.TabIndex = 11
        '
        'BoardnamedisplayTxt
        '
        Me.BoardnamedisplayTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.BoardnamedisplayTxt, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardnamedisplayTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardnamedisplayTxt.Location = New System.Drawing.Point(71, 28)
        Me.BoardnamedisplayTxt.Name = "BoardnamedisplayTxt"
        Me.BoardnamedisplayTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardnamedisplayTxt, True)
        Me.BoardnamedisplayTxt.Size = New System.Drawing.Size(283, 20)
        Me.BoardnamedisplayTxt.TabIndex = 10
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
                                    "POLYEDIT Help.chm")
        '
        'EditTriggerBlockingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 474)
        Me.Controls.Add(Me.Dig2TxtBox)
        Me.Controls.Add(Me.DIG1TxtBox)
        Me.Controls.Add(Me.ToEditTypeGroupBtn)
        Me.Controls.Add(Me.EditBlockingCancelBtn)
        Me.Controls.Add(Me.EditBlockClearBtn)
        Me.Controls.Add(Me.DIG2Label)
        Me.Controls.Add(Me.DIG1label)
        Me.Controls.Add(Me.EditBlockingLV)
        Me.Controls.Add(Me.GLableEditTxt)
        Me.Controls.Add(Me.BoardnamedisplayTxt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditTriggerBlockingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EditTriggerBlockingDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Dig2TxtBox As System.Windows.Forms.TextBox
    Friend WithEvents DIG1TxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ToEditTypeGroupBtn As System.Windows.Forms.Button
    Friend WithEvents EditBlockingCancelBtn As System.Windows.Forms.Button
    Friend WithEvents EditBlockClearBtn As System.Windows.Forms.Button
    Friend WithEvents DIG2Label As System.Windows.Forms.Label
    Friend WithEvents DIG1label As System.Windows.Forms.Label
    Friend WithEvents EditBlockingLV As System.Windows.Forms.ListView
    Friend WithEvents ClicktotoggleOnandOff As System.Windows.Forms.ColumnHeader
    Friend WithEvents GLableEditTxt As System.Windows.Forms.TextBox
    Friend WithEvents BoardnamedisplayTxt As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
