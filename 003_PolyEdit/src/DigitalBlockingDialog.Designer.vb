<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DigitalBlockingDialog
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
        Me.Boardsname = New System.Windows.Forms.TextBox
        Me.GraphLabel = New System.Windows.Forms.TextBox
        Me.EditBlocLV = New System.Windows.Forms.ListView
        Me.ClicktoToggleoNandOff = New System.Windows.Forms.ColumnHeader
        Me.Dig2Txt = New System.Windows.Forms.TextBox
        Me.DIG1Text = New System.Windows.Forms.TextBox
        Me.DIG2LbL = New System.Windows.Forms.Label
        Me.DIG1Lbl = New System.Windows.Forms.Label
        Me.ClearEditBlockBtn = New System.Windows.Forms.Button
        Me.EditBlockCancelBtn = New System.Windows.Forms.Button
        Me.EditBlockApplyBtn = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'Boardsname
        '
        Me.Boardsname.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Boardsname, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Boardsname, System.Windows.Forms.HelpNavigator.Topic)
        Me.Boardsname.Location = New System.Drawing.Point(60, 23)
        Me.Boardsname.Name = "Boardsname"
        Me.Boardsname.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Boardsname, True)
        Me.Boardsname.Size = New System.Drawing.Size(195, 20)
        Me.Boardsname.TabIndex = 11
        '
        'GraphLabel
        '
        Me.GraphLabel.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.GraphLabel, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GraphLabel, System.Windows.Forms.HelpNavigator.Topic)
        Me.GraphLabel.Location = New System.Drawing.Point(60, 58)
        Me.GraphLabel.Name = "GraphLabel"
        Me.GraphLabel.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.GraphLabel, True)
        Me.GraphLabel.Size = New System.Drawing.Size(195, 20)
        Me.GraphLabel.TabIndex = 12
        '
        'EditBlocLV
        '
        Me.EditBlocLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClicktoToggleoNandOff})
        Me.EditBlocLV.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.EditBlocLV, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditBlocLV, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditBlocLV.HideSelection = False
        Me.EditBlocLV.Location = New System.Drawing.Point(60, 101)
        Me.EditBlocLV.Name = "EditBlocLV"
        Me.HelpProvider1.SetShowHelp(Me.EditBlocLV, True)
        Me.EditBlocLV.ShowItemToolTips = True
        Me.EditBlocLV.Size = New System.Drawing.Size(422, 286)
        Me.EditBlocLV.TabIndex = 13
        Me.EditBlocLV.UseCompatibleStateImageBehavior = False
        Me.EditBlocLV.View = System.Windows.Forms.View.Details
        '
        'ClicktoToggleoNandOff
        '
        Me.ClicktoToggleoNandOff.Text = "Click to toggle selections ON and OFF"
        Me.ClicktoToggleoNandOff.Width = 201
        '
        'Dig2Txt
        '
        Me.Dig2Txt.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Dig2Txt, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Dig2Txt, System.Windows.Forms.HelpNavigator.Topic)
        Me.Dig2Txt.Location = New System.Drawing.Point(568, 182)
        Me.Dig2Txt.Name = "Dig2Txt"
        Me.Dig2Txt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Dig2Txt, True)
        Me.Dig2Txt.Size = New System.Drawing.Size(100, 20)
        Me.Dig2Txt.TabIndex = 20
        '
        'DIG1Text
        '
        Me.DIG1Text.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DIG1Text, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DIG1Text, System.Windows.Forms.HelpNavigator.Topic)
        Me.DIG1Text.Location = New System.Drawing.Point(568, 141)
        Me.DIG1Text.Name = "DIG1Text"
        Me.DIG1Text.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DIG1Text, True)
        Me.DIG1Text.Size = New System.Drawing.Size(100, 20)
        Me.DIG1Text.TabIndex = 19
        '
        'DIG2LbL
        '
        Me.DIG2LbL.AutoSize = True
        Me.DIG2LbL.Location = New System.Drawing.Point(500, 185)
        Me.DIG2LbL.Name = "DIG2LbL"
        Me.DIG2LbL.Size = New System.Drawing.Size(32, 13)
        Me.DIG2LbL.TabIndex = 18
        Me.DIG2LbL.Text = "DIG2"
        '
        'DIG1Lbl
        '
        Me.DIG1Lbl.AutoSize = True
        Me.DIG1Lbl.Location = New System.Drawing.Point(500, 144)
        Me.DIG1Lbl.Name = "DIG1Lbl"
        Me.DIG1Lbl.Size = New System.Drawing.Size(32, 13)
        Me.DIG1Lbl.TabIndex = 17
        Me.DIG1Lbl.Text = "DIG1"
        '
        'ClearEditBlockBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ClearEditBlockBtn, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ClearEditBlockBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ClearEditBlockBtn.Location = New System.Drawing.Point(371, 404)
        Me.ClearEditBlockBtn.Name = "ClearEditBlockBtn"
        Me.HelpProvider1.SetShowHelp(Me.ClearEditBlockBtn, True)
        Me.ClearEditBlockBtn.Size = New System.Drawing.Size(111, 23)
        Me.ClearEditBlockBtn.TabIndex = 21
        Me.ClearEditBlockBtn.Text = "Clear All Settings"
        Me.ClearEditBlockBtn.UseVisualStyleBackColor = True
        '
        'EditBlockCancelBtn
        '
        Me.EditBlockCancelBtn.Location = New System.Drawing.Point(486, 454)
        Me.EditBlockCancelBtn.Name = "EditBlockCancelBtn"
        Me.EditBlockCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditBlockCancelBtn.TabIndex = 22
        Me.EditBlockCancelBtn.Text = "Cancel"
        Me.EditBlockCancelBtn.UseVisualStyleBackColor = True
        '
        'EditBlockApplyBtn
        '
        Me.EditBlockApplyBtn.Location = New System.Drawing.Point(580, 454)
        Me.EditBlockApplyBtn.Name = "EditBlockApplyBtn"
        Me.EditBlockApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditBlockApplyBtn.TabIndex = 23
        Me.EditBlockApplyBtn.Text = "Apply"
        Me.EditBlockApplyBtn.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
            "POLYEDIT Help.chm")
        '
        'DigitalBlockingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 489)
        Me.Controls.Add(Me.EditBlockApplyBtn)
        Me.Controls.Add(Me.EditBlockCancelBtn)
        Me.Controls.Add(Me.ClearEditBlockBtn)
        Me.Controls.Add(Me.Dig2Txt)
        Me.Controls.Add(Me.DIG1Text)
        Me.Controls.Add(Me.DIG2LbL)
        Me.Controls.Add(Me.DIG1Lbl)
        Me.Controls.Add(Me.EditBlocLV)
        Me.Controls.Add(Me.GraphLabel)
        Me.Controls.Add(Me.Boardsname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DigitalBlockingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DigitalBlockingDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Boardsname As System.Windows.Forms.TextBox
    Friend WithEvents GraphLabel As System.Windows.Forms.TextBox
    Friend WithEvents EditBlocLV As System.Windows.Forms.ListView
    Friend WithEvents ClicktoToggleoNandOff As System.Windows.Forms.ColumnHeader
    Friend WithEvents Dig2Txt As System.Windows.Forms.TextBox
    Friend WithEvents DIG1Text As System.Windows.Forms.TextBox
    Friend WithEvents DIG2LbL As System.Windows.Forms.Label
    Friend WithEvents DIG1Lbl As System.Windows.Forms.Label
    Friend WithEvents ClearEditBlockBtn As System.Windows.Forms.Button
    Friend WithEvents EditBlockCancelBtn As System.Windows.Forms.Button
    Friend WithEvents EditBlockApplyBtn As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
