<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditDpmInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.ToEditChInfoBtn = New System.Windows.Forms.Button()
        Me.EditDpmInfoCancelBtn = New System.Windows.Forms.Button()
        Me.NextDpmInfoBtn = New System.Windows.Forms.Button()
        Me.PrevDpmInfoBtn = New System.Windows.Forms.Button()
        Me.BaseFreqTextBox = New System.Windows.Forms.TextBox()
        Me.FreqLeftShiftTextBox = New System.Windows.Forms.TextBox()
        Me.TimeConstantTextBox = New System.Windows.Forms.TextBox()
        Me.ADOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.VDNTextBox = New System.Windows.Forms.TextBox()
        Me.EditDpmPanel = New System.Windows.Forms.Panel()
        Me.EditDpmApplyBtn = New System.Windows.Forms.Button()
        Me.EditDPMinformation = New System.Windows.Forms.Label()
        Me.VUPTextBox = New System.Windows.Forms.TextBox()
        Me.COSLIMTextBox = New System.Windows.Forms.TextBox()
        Me.BandPassFilterTextBox = New System.Windows.Forms.TextBox()
        Me.Basefrequency = New System.Windows.Forms.Label()
        Me.FreqLeftshift = New System.Windows.Forms.Label()
        Me.TimeConstantFreqsmoothing = New System.Windows.Forms.Label()
        Me.ADOffSet = New System.Windows.Forms.Label()
        Me.VdN = New System.Windows.Forms.Label()
        Me.Vup = New System.Windows.Forms.Label()
        Me.Coslim = New System.Windows.Forms.Label()
        Me.QForBandpassfilter = New System.Windows.Forms.Label()
        Me.BoardInfoTextbox = New System.Windows.Forms.TextBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.EditDpmPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToEditChInfoBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditChInfoBtn, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditChInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditChInfoBtn.Location = New System.Drawing.Point(636, 473)
        Me.ToEditChInfoBtn.Name = "ToEditChInfoBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToEditChInfoBtn, True)
        Me.ToEditChInfoBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditChInfoBtn.TabIndex = 20
        Me.ToEditChInfoBtn.Text = "Next"
        Me.ToEditChInfoBtn.UseVisualStyleBackColor = True
        '
        'EditDpmInfoCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditDpmInfoCancelBtn, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditDpmInfoCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDpmInfoCancelBtn.Location = New System.Drawing.Point(542, 473)
        Me.EditDpmInfoCancelBtn.Name = "EditDpmInfoCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditDpmInfoCancelBtn, True)
        Me.EditDpmInfoCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditDpmInfoCancelBtn.TabIndex = 19
        Me.EditDpmInfoCancelBtn.Text = "Cancel"
        Me.EditDpmInfoCancelBtn.UseVisualStyleBackColor = True
        '
        'NextDpmInfoBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.NextDpmInfoBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NextDpmInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.NextDpmInfoBtn.Location = New System.Drawing.Point(316, 473)
        Me.NextDpmInfoBtn.Name = "NextDpmInfoBtn"
        Me.HelpProvider1.SetShowHelp(Me.NextDpmInfoBtn, True)
        Me.NextDpmInfoBtn.Size = New System.Drawing.Size(88, 23)
        Me.NextDpmInfoBtn.TabIndex = 18
        Me.NextDpmInfoBtn.Text = "Next DPM"
        Me.NextDpmInfoBtn.UseVisualStyleBackColor = True
        '
        'PrevDpmInfoBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PrevDpmInfoBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PrevDpmInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.PrevDpmInfoBtn.Location = New System.Drawing.Point(158, 473)
        Me.PrevDpmInfoBtn.Name = "PrevDpmInfoBtn"
        Me.HelpProvider1.SetShowHelp(Me.PrevDpmInfoBtn, True)
        Me.PrevDpmInfoBtn.Size = New System.Drawing.Size(88, 23)
        Me.PrevDpmInfoBtn.TabIndex = 17
        Me.PrevDpmInfoBtn.Text = "Prev DPM"
        Me.PrevDpmInfoBtn.UseVisualStyleBackColor = True
        '
        'BaseFreqTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.BaseFreqTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BaseFreqTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BaseFreqTextBox.Location = New System.Drawing.Point(316, 426)
        Me.BaseFreqTextBox.Name = "BaseFreqTextBox"
        Me.HelpProvider1.SetShowHelp(Me.BaseFreqTextBox, True)
        Me.BaseFreqTextBox.Size = New System.Drawing.Size(140, 20)
        Me.BaseFreqTextBox.TabIndex = 16
        '
        'FreqLeftShiftTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.FreqLeftShiftTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.FreqLeftShiftTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.FreqLeftShiftTextBox.Location = New System.Drawing.Point(316, 373)
        Me.FreqLeftShiftTextBox.Name = "FreqLeftShiftTextBox"
        Me.HelpProvider1.SetShowHelp(Me.FreqLeftShiftTextBox, True)
        Me.FreqLeftShiftTextBox.Size = New System.Drawing.Size(140, 20)
        Me.FreqLeftShiftTextBox.TabIndex = 15
        '
        'TimeConstantTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TimeConstantTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TimeConstantTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TimeConstantTextBox.Location = New System.Drawing.Point(316, 324)
        Me.TimeConstantTextBox.Name = "TimeConstantTextBox"
        Me.HelpProvider1.SetShowHelp(Me.TimeConstantTextBox, True)
        Me.TimeConstantTextBox.Size = New System.Drawing.Size(140, 20)
        Me.TimeConstantTextBox.TabIndex = 14
        '
        'ADOffsetTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ADOffsetTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ADOffsetTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ADOffsetTextBox.Location = New System.Drawing.Point(316, 278)
        Me.ADOffsetTextBox.Name = "ADOffsetTextBox"
        Me.HelpProvider1.SetShowHelp(Me.ADOffsetTextBox, True)
        Me.ADOffsetTextBox.Size = New System.Drawing.Size(140, 20)
        Me.ADOffsetTextBox.TabIndex = 13
        '
        'VDNTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VDNTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.VDNTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.VDNTextBox.Location = New System.Drawing.Point(316, 232)
        Me.VDNTextBox.Name = "VDNTextBox"
        Me.HelpProvider1.SetShowHelp(Me.VDNTextBox, True)
        Me.VDNTextBox.Size = New System.Drawing.Size(140, 20)
        Me.VDNTextBox.TabIndex = 12
        '
        'EditDpmPanel
        '
        Me.EditDpmPanel.AutoScroll = True
        Me.EditDpmPanel.Controls.Add(Me.EditDpmApplyBtn)
        Me.EditDpmPanel.Controls.Add(Me.EditDPMinformation)
        Me.EditDpmPanel.Controls.Add(Me.ToEditChInfoBtn)
        Me.EditDpmPanel.Controls.Add(Me.EditDpmInfoCancelBtn)
        Me.EditDpmPanel.Controls.Add(Me.NextDpmInfoBtn)
        Me.EditDpmPanel.Controls.Add(Me.PrevDpmInfoBtn)
        Me.EditDpmPanel.Controls.Add(Me.BaseFreqTextBox)
        Me.EditDpmPanel.Controls.Add(Me.FreqLeftShiftTextBox)
        Me.EditDpmPanel.Controls.Add(Me.TimeConstantTextBox)
        Me.EditDpmPanel.Controls.Add(Me.ADOffsetTextBox)
        Me.EditDpmPanel.Controls.Add(Me.VDNTextBox)
        Me.EditDpmPanel.Controls.Add(Me.VUPTextBox)
        Me.EditDpmPanel.Controls.Add(Me.COSLIMTextBox)
        Me.EditDpmPanel.Controls.Add(Me.BandPassFilterTextBox)
        Me.EditDpmPanel.Controls.Add(Me.Basefrequency)
        Me.EditDpmPanel.Controls.Add(Me.FreqLeftshift)
        Me.EditDpmPanel.Controls.Add(Me.TimeConstantFreqsmoothing)
        Me.EditDpmPanel.Controls.Add(Me.ADOffSet)
        Me.EditDpmPanel.Controls.Add(Me.VdN)
        Me.EditDpmPanel.Controls.Add(Me.Vup)
        Me.EditDpmPanel.Controls.Add(Me.Coslim)
        Me.EditDpmPanel.Controls.Add(Me.QForBandpassfilter)
        Me.EditDpmPanel.Controls.Add(Me.BoardInfoTextbox)
        Me.HelpProvider1.SetHelpKeyword(Me.EditDpmPanel, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditDpmPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDpmPanel.Location = New System.Drawing.Point(22, 21)
        Me.EditDpmPanel.Name = "EditDpmPanel"
        Me.HelpProvider1.SetShowHelp(Me.EditDpmPanel, True)
        Me.EditDpmPanel.Size = New System.Drawing.Size(730, 553)
        Me.EditDpmPanel.TabIndex = 1
        '
        'EditDpmApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditDpmApplyBtn, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditDpmApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDpmApplyBtn.Location = New System.Drawing.Point(448, 473)
        Me.EditDpmApplyBtn.Name = "EditDpmApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditDpmApplyBtn, True)
        Me.EditDpmApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditDpmApplyBtn.TabIndex = 22
        Me.EditDpmApplyBtn.Text = "Apply"
        Me.EditDpmApplyBtn.UseVisualStyleBackColor = True
        '
        'EditDPMinformation
        '
        Me.EditDPMinformation.AutoSize = True
        Me.EditDPMinformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditDPMinformation.Location = New System.Drawing.Point(313, 16)
        Me.EditDPMinformation.Name = "EditDPMinformation"
        Me.EditDPMinformation.Size = New System.Drawing.Size(157, 13)
        Me.EditDPMinformation.TabIndex = 21
        Me.EditDPMinformation.Text = "EDIT DPM INFORMATION"
        '
        'VUPTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.VUPTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.VUPTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.VUPTextBox.Location = New System.Drawing.Point(316, 187)
        Me.VUPTextBox.Name = "VUPTextBox"
        Me.HelpProvider1.SetShowHelp(Me.VUPTextBox, True)
        Me.VUPTextBox.Size = New System.Drawing.Size(140, 20)
        Me.VUPTextBox.TabIndex = 11
        '
        'COSLIMTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.COSLIMTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.COSLIMTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.COSLIMTextBox.Location = New System.Drawing.Point(316, 141)
        Me.COSLIMTextBox.Name = "COSLIMTextBox"
        Me.HelpProvider1.SetShowHelp(Me.COSLIMTextBox, True)
        Me.COSLIMTextBox.Size = New System.Drawing.Size(140, 20)
        Me.COSLIMTextBox.TabIndex = 10
        '
        'BandPassFilterTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.BandPassFilterTextBox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BandPassFilterTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BandPassFilterTextBox.Location = New System.Drawing.Point(316, 92)
        Me.BandPassFilterTextBox.Name = "BandPassFilterTextBox"
        Me.HelpProvider1.SetShowHelp(Me.BandPassFilterTextBox, True)
        Me.BandPassFilterTextBox.Size = New System.Drawing.Size(140, 20)
        Me.BandPassFilterTextBox.TabIndex = 9
        '
        'Basefrequency
        '
        Me.Basefrequency.AutoSize = True
        Me.Basefrequency.Location = New System.Drawing.Point(73, 426)
        Me.Basefrequency.Name = "Basefrequency"
        Me.Basefrequency.Size = New System.Drawing.Size(106, 13)
        Me.Basefrequency.TabIndex = 8
        Me.Basefrequency.Text = "Base Frequency (Hz)"
        '
        'FreqLeftshift
        '
        Me.FreqLeftshift.AutoSize = True
        Me.FreqLeftshift.Location = New System.Drawing.Point(73, 376)
        Me.FreqLeftshift.Name = "FreqLeftshift"
        Me.FreqLeftshift.Size = New System.Drawing.Size(102, 13)
        Me.FreqLeftshift.TabIndex = 7
        Me.FreqLeftshift.Text = "Frequency Left Shift"
        '
        'TimeConstantFreqsmoothing
        '
        Me.TimeConstantFreqsmoothing.AutoSize = True
        Me.TimeConstantFreqsmoothing.Location = New System.Drawing.Point(73, 327)
        Me.TimeConstantFreqsmoothing.Name = "TimeConstantFreqsmoothing"
        Me.TimeConstantFreqsmoothing.Size = New System.Drawing.Size(230, 13)
        Me.TimeConstantFreqsmoothing.TabIndex = 6
        Me.TimeConstantFreqsmoothing.Text = "Time Constant Frequency Smoothing (seconds)"
        '
        'ADOffSet
        '
        Me.ADOffSet.AutoSize = True
        Me.ADOffSet.Location = New System.Drawing.Point(73, 281)
        Me.ADOffSet.Name = "ADOffSet"
        Me.ADOffSet.Size = New System.Drawing.Size(152, 13)
        Me.ADOffSet.TabIndex = 5
        Me.ADOffSet.Text = "A/D Offset (In A/D Counts +/-)"
        '
        'VdN
        '
        Me.VdN.AutoSize = True
        Me.VdN.Location = New System.Drawing.Point(73, 235)
        Me.VdN.Name = "VdN"
        Me.VdN.Size = New System.Drawing.Size(135, 13)
        Me.VdN.TabIndex = 4
        Me.VdN.Text = "VDN (used by slow counts)"
        '
        'Vup
        '
        Me.Vup.AutoSize = True
        Me.Vup.Location = New System.Drawing.Point(73, 190)
        Me.Vup.Name = "Vup"
        Me.Vup.Size = New System.Drawing.Size(134, 13)
        Me.Vup.TabIndex = 3
        Me.Vup.Text = "VUP (used by slow counts)"
        '
        'Coslim
        '
        Me.Coslim.AutoSize = True
        Me.Coslim.Location = New System.Drawing.Point(73, 144)
        Me.Coslim.Name = "Coslim"
        Me.Coslim.Size = New System.Drawing.Size(172, 13)
        Me.Coslim.TabIndex = 2
        Me.Coslim.Text = "COSLIM (Percentage of Full Scale)"
        '
        'QForBandpassfilter
        '
        Me.QForBandpassfilter.AutoSize = True
        Me.QForBandpassfilter.Location = New System.Drawing.Point(73, 99)
        Me.QForBandpassfilter.Name = "QForBandpassfilter"
        Me.QForBandpassfilter.Size = New System.Drawing.Size(108, 13)
        Me.QForBandpassfilter.TabIndex = 1
        Me.QForBandpassfilter.Text = "Q For Bandpass Filter"
        '
        'BoardInfoTextbox
        '
        Me.BoardInfoTextbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.BoardInfoTextbox, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardInfoTextbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardInfoTextbox.Location = New System.Drawing.Point(255, 53)
        Me.BoardInfoTextbox.Name = "BoardInfoTextbox"
        Me.BoardInfoTextbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardInfoTextbox, True)
        Me.BoardInfoTextbox.Size = New System.Drawing.Size(281, 20)
        Me.BoardInfoTextbox.TabIndex = 0
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'EditDpmInfoUserCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EditDpmPanel)
        Me.HelpProvider1.SetHelpKeyword(Me, "EditDPMInfomation.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "EditDpmInfoUserCtl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(784, 611)
        Me.EditDpmPanel.ResumeLayout(False)
        Me.EditDpmPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToEditChInfoBtn As System.Windows.Forms.Button
    Friend WithEvents EditDpmInfoCancelBtn As System.Windows.Forms.Button
    Friend WithEvents NextDpmInfoBtn As System.Windows.Forms.Button
    Friend WithEvents PrevDpmInfoBtn As System.Windows.Forms.Button
    Friend WithEvents BaseFreqTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FreqLeftShiftTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeConstantTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ADOffsetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VDNTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EditDpmPanel As System.Windows.Forms.Panel
    Friend WithEvents VUPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents COSLIMTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BandPassFilterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Basefrequency As System.Windows.Forms.Label
    Friend WithEvents FreqLeftshift As System.Windows.Forms.Label
    Friend WithEvents TimeConstantFreqsmoothing As System.Windows.Forms.Label
    Friend WithEvents ADOffSet As System.Windows.Forms.Label
    Friend WithEvents VdN As System.Windows.Forms.Label
    Friend WithEvents Vup As System.Windows.Forms.Label
    Friend WithEvents Coslim As System.Windows.Forms.Label
    Friend WithEvents QForBandpassfilter As System.Windows.Forms.Label
    Friend WithEvents BoardInfoTextbox As System.Windows.Forms.TextBox
    Friend WithEvents EditDPMinformation As System.Windows.Forms.Label
    Friend WithEvents EditDpmApplyBtn As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
