<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DcVoltsx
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DcVoltsx))
        Me.TimeConstDCsmoothsecsLbl = New System.Windows.Forms.Label
        Me.VoltsxOverTrigLbl = New System.Windows.Forms.Label
        Me.VoltsxOverTrigMinDurLbl = New System.Windows.Forms.Label
        Me.VoltsxUnderTrigLbl = New System.Windows.Forms.Label
        Me.VoltsxunderTrigMinDurLbl = New System.Windows.Forms.Label
        Me.VoltsxOperationLimiterLbl = New System.Windows.Forms.Label
        Me.VoltsxMaximumCalibrValueLbl = New System.Windows.Forms.Label
        Me.VoltsxinputDescTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxTimeConstDcSmoothingTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxOverTrigTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxOverTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxUnderTrigTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxUnderTrigMinDurTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxOpLimiterTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxMaxClibrTxtBox = New System.Windows.Forms.TextBox
        Me.VoltsxCanclBtn = New System.Windows.Forms.Button
        Me.VoltsxApplyBtn = New System.Windows.Forms.Button
        Me.DcVoltsxEdit = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'TimeConstDCsmoothsecsLbl
        '
        resources.ApplyResources(Me.TimeConstDCsmoothsecsLbl, "TimeConstDCsmoothsecsLbl")
        Me.TimeConstDCsmoothsecsLbl.Name = "TimeConstDCsmoothsecsLbl"
        '
        'VoltsxOverTrigLbl
        '
        resources.ApplyResources(Me.VoltsxOverTrigLbl, "VoltsxOverTrigLbl")
        Me.VoltsxOverTrigLbl.Name = "VoltsxOverTrigLbl"
        '
        'VoltsxOverTrigMinDurLbl
        '
        resources.ApplyResources(Me.VoltsxOverTrigMinDurLbl, "VoltsxOverTrigMinDurLbl")
        Me.VoltsxOverTrigMinDurLbl.Name = "VoltsxOverTrigMinDurLbl"
        '
        'VoltsxUnderTrigLbl
        '
        resources.ApplyResources(Me.VoltsxUnderTrigLbl, "VoltsxUnderTrigLbl")
        Me.VoltsxUnderTrigLbl.Name = "VoltsxUnderTrigLbl"
        '
        'VoltsxunderTrigMinDurLbl
        '
        resources.ApplyResources(Me.VoltsxunderTrigMinDurLbl, "VoltsxunderTrigMinDurLbl")
        Me.VoltsxunderTrigMinDurLbl.Name = "VoltsxunderTrigMinDurLbl"
        '
        'VoltsxOperationLimiterLbl
        '
        resources.ApplyResources(Me.VoltsxOperationLimiterLbl, "VoltsxOperationLimiterLbl")
        Me.VoltsxOperationLimiterLbl.Name = "VoltsxOperationLimiterLbl"
        '
        'VoltsxMaximumCalibrValueLbl
        '
        resources.ApplyResources(Me.VoltsxMaximumCalibrValueLbl, "VoltsxMaximumCalibrValueLbl")
        Me.VoltsxMaximumCalibrValueLbl.Name = "VoltsxMaximumCalibrValueLbl"
        '
        'VoltsxinputDescTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxinputDescTxtBox, resources.GetString("VoltsxinputDescTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxinputDescTxtBox, CType(resources.GetObject("VoltsxinputDescTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxinputDescTxtBox, "VoltsxinputDescTxtBox")
        Me.VoltsxinputDescTxtBox.Name = "VoltsxinputDescTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxinputDescTxtBox, CType(resources.GetObject("VoltsxinputDescTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxTimeConstDcSmoothingTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxTimeConstDcSmoothingTxtBox, resources.GetString("VoltsxTimeConstDcSmoothingTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxTimeConstDcSmoothingTxtBox, CType(resources.GetObject("VoltsxTimeConstDcSmoothingTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxTimeConstDcSmoothingTxtBox, "VoltsxTimeConstDcSmoothingTxtBox")
        Me.VoltsxTimeConstDcSmoothingTxtBox.Name = "VoltsxTimeConstDcSmoothingTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxTimeConstDcSmoothingTxtBox, CType(resources.GetObject("VoltsxTimeConstDcSmoothingTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxOverTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxOverTrigTxtBox, resources.GetString("VoltsxOverTrigTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxOverTrigTxtBox, CType(resources.GetObject("VoltsxOverTrigTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxOverTrigTxtBox, "VoltsxOverTrigTxtBox")
        Me.VoltsxOverTrigTxtBox.Name = "VoltsxOverTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxOverTrigTxtBox, CType(resources.GetObject("VoltsxOverTrigTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxOverTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxOverTrigMinDurTxtBox, resources.GetString("VoltsxOverTrigMinDurTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxOverTrigMinDurTxtBox, CType(resources.GetObject("VoltsxOverTrigMinDurTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxOverTrigMinDurTxtBox, "VoltsxOverTrigMinDurTxtBox")
        Me.VoltsxOverTrigMinDurTxtBox.Name = "VoltsxOverTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxOverTrigMinDurTxtBox, CType(resources.GetObject("VoltsxOverTrigMinDurTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxUnderTrigTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxUnderTrigTxtBox, resources.GetString("VoltsxUnderTrigTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxUnderTrigTxtBox, CType(resources.GetObject("VoltsxUnderTrigTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxUnderTrigTxtBox, "VoltsxUnderTrigTxtBox")
        Me.VoltsxUnderTrigTxtBox.Name = "VoltsxUnderTrigTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxUnderTrigTxtBox, CType(resources.GetObject("VoltsxUnderTrigTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxUnderTrigMinDurTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxUnderTrigMinDurTxtBox, resources.GetString("VoltsxUnderTrigMinDurTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxUnderTrigMinDurTxtBox, CType(resources.GetObject("VoltsxUnderTrigMinDurTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxUnderTrigMinDurTxtBox, "VoltsxUnderTrigMinDurTxtBox")
        Me.VoltsxUnderTrigMinDurTxtBox.Name = "VoltsxUnderTrigMinDurTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxUnderTrigMinDurTxtBox, CType(resources.GetObject("VoltsxUnderTrigMinDurTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxOpLimiterTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxOpLimiterTxtBox, resources.GetString("VoltsxOpLimiterTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxOpLimiterTxtBox, CType(resources.GetObject("VoltsxOpLimiterTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxOpLimiterTxtBox, "VoltsxOpLimiterTxtBox")
        Me.VoltsxOpLimiterTxtBox.Name = "VoltsxOpLimiterTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxOpLimiterTxtBox, CType(resources.GetObject("VoltsxOpLimiterTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxMaxClibrTxtBox
        '
        Me.VoltsxMaxClibrTxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxMaxClibrTxtBox, resources.GetString("VoltsxMaxClibrTxtBox.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxMaxClibrTxtBox, CType(resources.GetObject("VoltsxMaxClibrTxtBox.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxMaxClibrTxtBox, "VoltsxMaxClibrTxtBox")
        Me.VoltsxMaxClibrTxtBox.Name = "VoltsxMaxClibrTxtBox"
        Me.VoltsxMaxClibrTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.VoltsxMaxClibrTxtBox, CType(resources.GetObject("VoltsxMaxClibrTxtBox.ShowHelp"), Boolean))
        '
        'VoltsxCanclBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxCanclBtn, resources.GetString("VoltsxCanclBtn.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxCanclBtn, CType(resources.GetObject("VoltsxCanclBtn.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxCanclBtn, "VoltsxCanclBtn")
        Me.VoltsxCanclBtn.Name = "VoltsxCanclBtn"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxCanclBtn, CType(resources.GetObject("VoltsxCanclBtn.ShowHelp"), Boolean))
        Me.VoltsxCanclBtn.UseVisualStyleBackColor = True
        '
        'VoltsxApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VoltsxApplyBtn, resources.GetString("VoltsxApplyBtn.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.VoltsxApplyBtn, CType(resources.GetObject("VoltsxApplyBtn.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.VoltsxApplyBtn, "VoltsxApplyBtn")
        Me.VoltsxApplyBtn.Name = "VoltsxApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.VoltsxApplyBtn, CType(resources.GetObject("VoltsxApplyBtn.ShowHelp"), Boolean))
        Me.VoltsxApplyBtn.UseVisualStyleBackColor = True
        '
        'DcVoltsxEdit
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DcVoltsxEdit, resources.GetString("DcVoltsxEdit.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.DcVoltsxEdit, CType(resources.GetObject("DcVoltsxEdit.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        resources.ApplyResources(Me.DcVoltsxEdit, "DcVoltsxEdit")
        Me.DcVoltsxEdit.Name = "DcVoltsxEdit"
        Me.HelpProvider1.SetShowHelp(Me.DcVoltsxEdit, CType(resources.GetObject("DcVoltsxEdit.ShowHelp"), Boolean))
        Me.DcVoltsxEdit.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        resources.ApplyResources(Me.HelpProvider1, "HelpProvider1")
        '
        'DcVoltsx
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DcVoltsxEdit)
        Me.Controls.Add(Me.VoltsxApplyBtn)
        Me.Controls.Add(Me.VoltsxCanclBtn)
        Me.Controls.Add(Me.VoltsxMaxClibrTxtBox)
        Me.Controls.Add(Me.VoltsxOpLimiterTxtBox)
        Me.Controls.Add(Me.VoltsxUnderTrigMinDurTxtBox)
        Me.Controls.Add(Me.VoltsxUnderTrigTxtBox)
        Me.Controls.Add(Me.VoltsxOverTrigMinDurTxtBox)
        Me.Controls.Add(Me.VoltsxOverTrigTxtBox)
        Me.Controls.Add(Me.VoltsxTimeConstDcSmoothingTxtBox)
        Me.Controls.Add(Me.VoltsxinputDescTxtBox)
        Me.Controls.Add(Me.VoltsxMaximumCalibrValueLbl)
        Me.Controls.Add(Me.VoltsxOperationLimiterLbl)
        Me.Controls.Add(Me.VoltsxunderTrigMinDurLbl)
        Me.Controls.Add(Me.VoltsxUnderTrigLbl)
        Me.Controls.Add(Me.VoltsxOverTrigMinDurLbl)
        Me.Controls.Add(Me.VoltsxOverTrigLbl)
        Me.Controls.Add(Me.TimeConstDCsmoothsecsLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DcVoltsx"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TimeConstDCsmoothsecsLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxOverTrigLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxOverTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxUnderTrigLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxunderTrigMinDurLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxOperationLimiterLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxMaximumCalibrValueLbl As System.Windows.Forms.Label
    Friend WithEvents VoltsxinputDescTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxTimeConstDcSmoothingTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxOverTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxOverTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxUnderTrigTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxUnderTrigMinDurTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxOpLimiterTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxMaxClibrTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents VoltsxCanclBtn As System.Windows.Forms.Button
    Friend WithEvents VoltsxApplyBtn As System.Windows.Forms.Button
    Friend WithEvents DcVoltsxEdit As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
