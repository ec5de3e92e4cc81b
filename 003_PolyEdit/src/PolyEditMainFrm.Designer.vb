<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyEditMainFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyEditMainFrm))
        Me.OpionsPanel = New System.Windows.Forms.Panel()
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.HomeBtn = New System.Windows.Forms.Button()
        Me.EditDigitalInfoBtn = New System.Windows.Forms.Button()
        Me.EditAnalogInfoBtn = New System.Windows.Forms.Button()
        Me.EditChannelInfoBtn = New System.Windows.Forms.Button()
        Me.EditDpmInfoBtn = New System.Windows.Forms.Button()
        Me.EditRecorderInfoBtn = New System.Windows.Forms.Button()
        Me.FileMenu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenSCFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSCFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpPolyEditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutPolyEditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.HomeListPanel = New System.Windows.Forms.Panel()
        Me.EditChannelInfoUserCtl1 = New PolyEdit.EditChannelInfoUserCtl()
        Me.EditRecordInfoUserCtl1 = New PolyEdit.EditRecordInfoUserCtl()
        Me.EditDpmInfoUserCtl1 = New PolyEdit.EditDpmInfoUserCtl()
        Me.EditAnalogTriggerInfoUserCtl1 = New PolyEdit.EditAnalogTriggerInfoUserCtl()
        Me.EditDigitalTriggerInfoUserCtl1 = New PolyEdit.EditDigitalTriggerInfoUserCtl()
        Me.NextDPMBtn = New System.Windows.Forms.Button()
        Me.PrevDPMBtn = New System.Windows.Forms.Button()
        Me.ToEditRecorderInfoBtn = New System.Windows.Forms.Button()
        Me.HomeCancelBtn = New System.Windows.Forms.Button()
        Me.HomeListView = New System.Windows.Forms.ListView()
        Me.Inputdescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Graphlabel = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Triggertype = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StationNameTxt = New System.Windows.Forms.TextBox()
        Me.SCFOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SCFSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ChmHelpProvider = New System.Windows.Forms.HelpProvider()
        Me.OpionsPanel.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        Me.FileMenu.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.HomeListPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpionsPanel
        '
        Me.OpionsPanel.Controls.Add(Me.OptionsGroupBox)
        Me.OpionsPanel.Controls.Add(Me.FileMenu)
        Me.OpionsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.OpionsPanel.Location = New System.Drawing.Point(0, 0)
        Me.OpionsPanel.Name = "OpionsPanel"
        Me.OpionsPanel.Size = New System.Drawing.Size(200, 645)
        Me.OpionsPanel.TabIndex = 0
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.HomeBtn)
        Me.OptionsGroupBox.Controls.Add(Me.EditDigitalInfoBtn)
        Me.OptionsGroupBox.Controls.Add(Me.EditAnalogInfoBtn)
        Me.OptionsGroupBox.Controls.Add(Me.EditChannelInfoBtn)
        Me.OptionsGroupBox.Controls.Add(Me.EditDpmInfoBtn)
        Me.OptionsGroupBox.Controls.Add(Me.EditRecorderInfoBtn)
        Me.OptionsGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsGroupBox.Location = New System.Drawing.Point(12, 63)
        Me.OptionsGroupBox.Name = "OptionsGroupBox"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(171, 402)
        Me.OptionsGroupBox.TabIndex = 5
        Me.OptionsGroupBox.TabStop = False
        '
        'HomeBtn
        '
        Me.HomeBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ChmHelpProvider.SetHelpKeyword(Me.HomeBtn, "1-2-3GettingStartedInPOLYEDIT.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.HomeBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.HomeBtn.Location = New System.Drawing.Point(6, 44)
        Me.HomeBtn.Name = "HomeBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.HomeBtn, True)
        Me.HomeBtn.Size = New System.Drawing.Size(155, 23)
        Me.HomeBtn.TabIndex = 0
        Me.HomeBtn.Text = "Home"
        Me.HomeBtn.UseVisualStyleBackColor = True
        '
        'EditDigitalInfoBtn
        '
        Me.EditDigitalInfoBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChmHelpProvider.SetHelpKeyword(Me.EditDigitalInfoBtn, "EditDigitalTrigger.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.EditDigitalInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDigitalInfoBtn.Location = New System.Drawing.Point(6, 349)
        Me.EditDigitalInfoBtn.Name = "EditDigitalInfoBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.EditDigitalInfoBtn, True)
        Me.EditDigitalInfoBtn.Size = New System.Drawing.Size(155, 23)
        Me.EditDigitalInfoBtn.TabIndex = 5
        Me.EditDigitalInfoBtn.Text = "Edit Digital Trigger Information"
        Me.EditDigitalInfoBtn.UseVisualStyleBackColor = True
        '
        'EditAnalogInfoBtn
        '
        Me.ChmHelpProvider.SetHelpKeyword(Me.EditAnalogInfoBtn, "EditAnalogTrigger.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.EditAnalogInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditAnalogInfoBtn.Location = New System.Drawing.Point(6, 288)
        Me.EditAnalogInfoBtn.Name = "EditAnalogInfoBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.EditAnalogInfoBtn, True)
        Me.EditAnalogInfoBtn.Size = New System.Drawing.Size(155, 23)
        Me.EditAnalogInfoBtn.TabIndex = 4
        Me.EditAnalogInfoBtn.Text = "Edit Analog Trigger Information"
        Me.EditAnalogInfoBtn.UseVisualStyleBackColor = True
        '
        'EditChannelInfoBtn
        '
        Me.ChmHelpProvider.SetHelpKeyword(Me.EditChannelInfoBtn, "EditChannelInformation.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.EditChannelInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditChannelInfoBtn.Location = New System.Drawing.Point(6, 227)
        Me.EditChannelInfoBtn.Name = "EditChannelInfoBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.EditChannelInfoBtn, True)
        Me.EditChannelInfoBtn.Size = New System.Drawing.Size(155, 23)
        Me.EditChannelInfoBtn.TabIndex = 3
        Me.EditChannelInfoBtn.Text = "Edit Channel Information"
        Me.EditChannelInfoBtn.UseVisualStyleBackColor = True
        '
        'EditDpmInfoBtn
        '
        Me.ChmHelpProvider.SetHelpKeyword(Me.EditDpmInfoBtn, "EditDPMInfomation.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.EditDpmInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDpmInfoBtn.Location = New System.Drawing.Point(6, 166)
        Me.EditDpmInfoBtn.Name = "EditDpmInfoBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.EditDpmInfoBtn, True)
        Me.EditDpmInfoBtn.Size = New System.Drawing.Size(155, 23)
        Me.EditDpmInfoBtn.TabIndex = 2
        Me.EditDpmInfoBtn.Text = "Edit DPM Information"
        Me.EditDpmInfoBtn.UseVisualStyleBackColor = True
        '
        'EditRecorderInfoBtn
        '
        Me.ChmHelpProvider.SetHelpKeyword(Me.EditRecorderInfoBtn, "EditRecorderInfo.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.EditRecorderInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditRecorderInfoBtn.Location = New System.Drawing.Point(6, 105)
        Me.EditRecorderInfoBtn.Name = "EditRecorderInfoBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.EditRecorderInfoBtn, True)
        Me.EditRecorderInfoBtn.Size = New System.Drawing.Size(155, 23)
        Me.EditRecorderInfoBtn.TabIndex = 1
        Me.EditRecorderInfoBtn.Text = "Edit Recorder Info"
        Me.EditRecorderInfoBtn.UseVisualStyleBackColor = True
        '
        'FileMenu
        '
        Me.FileMenu.BackColor = System.Drawing.Color.Transparent
        Me.FileMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.FileMenu.Location = New System.Drawing.Point(0, 0)
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(200, 24)
        Me.FileMenu.TabIndex = 6
        Me.FileMenu.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenSCFToolStripMenuItem, Me.SaveSCFToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenSCFToolStripMenuItem
        '
        Me.OpenSCFToolStripMenuItem.Name = "OpenSCFToolStripMenuItem"
        Me.OpenSCFToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenSCFToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.OpenSCFToolStripMenuItem.Text = "&Open SCF"
        '
        'SaveSCFToolStripMenuItem
        '
        Me.SaveSCFToolStripMenuItem.Name = "SaveSCFToolStripMenuItem"
        Me.SaveSCFToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveSCFToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SaveSCFToolStripMenuItem.Text = "&Save Config"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CalibMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'CalibMenuItem
        '
        Me.CalibMenuItem.Name = "CalibMenuItem"
        Me.CalibMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.CalibMenuItem.Text = "Use secondary calib"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpPolyEditToolStripMenuItem, Me.AboutPolyEditToolStripMenuItem})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'HelpPolyEditToolStripMenuItem
        '
        Me.HelpPolyEditToolStripMenuItem.Name = "HelpPolyEditToolStripMenuItem"
        Me.HelpPolyEditToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.HelpPolyEditToolStripMenuItem.Text = "Help"
        '
        'AboutPolyEditToolStripMenuItem
        '
        Me.AboutPolyEditToolStripMenuItem.Name = "AboutPolyEditToolStripMenuItem"
        Me.AboutPolyEditToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.AboutPolyEditToolStripMenuItem.Text = "About PolyEdit"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.HomeListPanel)
        Me.Panel2.Controls.Add(Me.OpionsPanel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(984, 645)
        Me.Panel2.TabIndex = 1
        '
        'HomeListPanel
        '
        Me.HomeListPanel.Controls.Add(Me.EditChannelInfoUserCtl1)
        Me.HomeListPanel.Controls.Add(Me.EditRecordInfoUserCtl1)
        Me.HomeListPanel.Controls.Add(Me.EditDpmInfoUserCtl1)
        Me.HomeListPanel.Controls.Add(Me.EditAnalogTriggerInfoUserCtl1)
        Me.HomeListPanel.Controls.Add(Me.EditDigitalTriggerInfoUserCtl1)
        Me.HomeListPanel.Controls.Add(Me.NextDPMBtn)
        Me.HomeListPanel.Controls.Add(Me.PrevDPMBtn)
        Me.HomeListPanel.Controls.Add(Me.ToEditRecorderInfoBtn)
        Me.HomeListPanel.Controls.Add(Me.HomeCancelBtn)
        Me.HomeListPanel.Controls.Add(Me.HomeListView)
        Me.HomeListPanel.Controls.Add(Me.StationNameTxt)
        Me.HomeListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HomeListPanel.Location = New System.Drawing.Point(200, 0)
        Me.HomeListPanel.Name = "HomeListPanel"
        Me.HomeListPanel.Size = New System.Drawing.Size(784, 645)
        Me.HomeListPanel.TabIndex = 3
        '
        'EditChannelInfoUserCtl1
        '
        Me.EditChannelInfoUserCtl1.AutoScroll = True
        Me.EditChannelInfoUserCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditChannelInfoUserCtl1.Location = New System.Drawing.Point(0, 0)
        Me.EditChannelInfoUserCtl1.Name = "EditChannelInfoUserCtl1"
        Me.EditChannelInfoUserCtl1.Size = New System.Drawing.Size(784, 645)
        Me.EditChannelInfoUserCtl1.TabIndex = 21
        '
        'EditRecordInfoUserCtl1
        '
        Me.EditRecordInfoUserCtl1.AutoScroll = True
        Me.EditRecordInfoUserCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditRecordInfoUserCtl1.Location = New System.Drawing.Point(0, 0)
        Me.EditRecordInfoUserCtl1.Name = "EditRecordInfoUserCtl1"
        Me.EditRecordInfoUserCtl1.Size = New System.Drawing.Size(784, 645)
        Me.EditRecordInfoUserCtl1.TabIndex = 20
        '
        'EditDpmInfoUserCtl1
        '
        Me.EditDpmInfoUserCtl1.AutoScroll = True
        Me.EditDpmInfoUserCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditDpmInfoUserCtl1.Location = New System.Drawing.Point(0, 0)
        Me.EditDpmInfoUserCtl1.Name = "EditDpmInfoUserCtl1"
        Me.EditDpmInfoUserCtl1.Size = New System.Drawing.Size(784, 645)
        Me.EditDpmInfoUserCtl1.TabIndex = 19
        '
        'EditAnalogTriggerInfoUserCtl1
        '
        Me.EditAnalogTriggerInfoUserCtl1.AutoScroll = True
        Me.EditAnalogTriggerInfoUserCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditAnalogTriggerInfoUserCtl1.Location = New System.Drawing.Point(0, 0)
        Me.EditAnalogTriggerInfoUserCtl1.Name = "EditAnalogTriggerInfoUserCtl1"
        Me.EditAnalogTriggerInfoUserCtl1.Size = New System.Drawing.Size(784, 645)
        Me.EditAnalogTriggerInfoUserCtl1.TabIndex = 18
        '
        'EditDigitalTriggerInfoUserCtl1
        '
        Me.EditDigitalTriggerInfoUserCtl1.AutoScroll = True
        Me.EditDigitalTriggerInfoUserCtl1.AutoSize = True
        Me.EditDigitalTriggerInfoUserCtl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.EditDigitalTriggerInfoUserCtl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditDigitalTriggerInfoUserCtl1.Location = New System.Drawing.Point(0, 0)
        Me.EditDigitalTriggerInfoUserCtl1.Name = "EditDigitalTriggerInfoUserCtl1"
        Me.EditDigitalTriggerInfoUserCtl1.Size = New System.Drawing.Size(784, 645)
        Me.EditDigitalTriggerInfoUserCtl1.TabIndex = 17
        '
        'NextDPMBtn
        '
        Me.ChmHelpProvider.SetHelpKeyword(Me.NextDPMBtn, "NextPreviousDPM.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.NextDPMBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.NextDPMBtn.Location = New System.Drawing.Point(378, 497)
        Me.NextDPMBtn.Name = "NextDPMBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.NextDPMBtn, True)
        Me.NextDPMBtn.Size = New System.Drawing.Size(99, 23)
        Me.NextDPMBtn.TabIndex = 16
        Me.NextDPMBtn.Text = "Next DPM"
        Me.NextDPMBtn.UseVisualStyleBackColor = True
        '
        'PrevDPMBtn
        '
        Me.ChmHelpProvider.SetHelpKeyword(Me.PrevDPMBtn, "NextPreviousDPM.html")
        Me.ChmHelpProvider.SetHelpNavigator(Me.PrevDPMBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.PrevDPMBtn.Location = New System.Drawing.Point(235, 497)
        Me.PrevDPMBtn.Name = "PrevDPMBtn"
        Me.ChmHelpProvider.SetShowHelp(Me.PrevDPMBtn, True)
        Me.PrevDPMBtn.Size = New System.Drawing.Size(100, 23)
        Me.PrevDPMBtn.TabIndex = 15
        Me.PrevDPMBtn.Text = "Prev DPM"
        Me.PrevDPMBtn.UseVisualStyleBackColor = True
        '
        'ToEditRecorderInfoBtn
        '
        Me.ToEditRecorderInfoBtn.Location = New System.Drawing.Point(634, 497)
        Me.ToEditRecorderInfoBtn.Name = "ToEditRecorderInfoBtn"
        Me.ToEditRecorderInfoBtn.Size = New System.Drawing.Size(99, 23)
        Me.ToEditRecorderInfoBtn.TabIndex = 9
        Me.ToEditRecorderInfoBtn.Text = "Next"
        Me.ToEditRecorderInfoBtn.UseVisualStyleBackColor = True
        '
        'HomeCancelBtn
        '
        Me.HomeCancelBtn.Location = New System.Drawing.Point(517, 497)
        Me.HomeCancelBtn.Name = "HomeCancelBtn"
        Me.HomeCancelBtn.Size = New System.Drawing.Size(100, 23)
        Me.HomeCancelBtn.TabIndex = 6
        Me.HomeCancelBtn.Text = "Close"
        Me.HomeCancelBtn.UseVisualStyleBackColor = True
        '
        'HomeListView
        '
        Me.HomeListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Inputdescription, Me.Graphlabel, Me.Triggertype})
        Me.HomeListView.FullRowSelect = True
        Me.HomeListView.Location = New System.Drawing.Point(31, 77)
        Me.HomeListView.Name = "HomeListView"
        Me.HomeListView.Size = New System.Drawing.Size(633, 367)
        Me.HomeListView.TabIndex = 8
        Me.HomeListView.UseCompatibleStateImageBehavior = False
        Me.HomeListView.View = System.Windows.Forms.View.Details
        '
        'Inputdescription
        '
        Me.Inputdescription.Text = "Input Description"
        Me.Inputdescription.Width = 176
        '
        'Graphlabel
        '
        Me.Graphlabel.Text = "Graph Label"
        Me.Graphlabel.Width = 128
        '
        'Triggertype
        '
        Me.Triggertype.Text = "Trigger Type"
        Me.Triggertype.Width = 119
        '
        'StationNameTxt
        '
        Me.StationNameTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.StationNameTxt.Location = New System.Drawing.Point(177, 31)
        Me.StationNameTxt.Name = "StationNameTxt"
        Me.StationNameTxt.ReadOnly = True
        Me.StationNameTxt.Size = New System.Drawing.Size(418, 20)
        Me.StationNameTxt.TabIndex = 5
        Me.StationNameTxt.Text = "This POLYEDIT only supports Inlink 4 and above DPM trigger processing files!"
        '
        'SCFOpenFileDialog
        '
        Me.SCFOpenFileDialog.DefaultExt = "scf"
        Me.SCFOpenFileDialog.Filter = "SCF Files *.scf|*.scf"
        Me.SCFOpenFileDialog.Title = "Open Belvatia Tech SCF file"
        '
        'ChmHelpProvider
        '
        Me.ChmHelpProvider.HelpNamespace = "POLYEDIT Help.chm"
        '
        'PolyEditMainFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(984, 645)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.FileMenu
        Me.Name = "PolyEditMainFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PolyEdit Version 2.0.2 Build 20181121"
        Me.OpionsPanel.ResumeLayout(False)
        Me.OpionsPanel.PerformLayout()
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.FileMenu.ResumeLayout(False)
        Me.FileMenu.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.HomeListPanel.ResumeLayout(False)
        Me.HomeListPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpionsPanel As System.Windows.Forms.Panel
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HomeBtn As System.Windows.Forms.Button
    Friend WithEvents EditDigitalInfoBtn As System.Windows.Forms.Button
    Friend WithEvents EditAnalogInfoBtn As System.Windows.Forms.Button
    Friend WithEvents EditChannelInfoBtn As System.Windows.Forms.Button
    Friend WithEvents EditDpmInfoBtn As System.Windows.Forms.Button
    Friend WithEvents EditRecorderInfoBtn As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents HomeListPanel As System.Windows.Forms.Panel
    Friend WithEvents ToEditRecorderInfoBtn As System.Windows.Forms.Button
    Friend WithEvents HomeCancelBtn As System.Windows.Forms.Button
    Friend WithEvents HomeListView As System.Windows.Forms.ListView
    Friend WithEvents Inputdescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents Graphlabel As System.Windows.Forms.ColumnHeader
    Friend WithEvents Triggertype As System.Windows.Forms.ColumnHeader
    Friend WithEvents StationNameTxt As System.Windows.Forms.TextBox
    Friend WithEvents FileMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenSCFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SCFOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveSCFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SCFSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents NextDPMBtn As System.Windows.Forms.Button
    Friend WithEvents PrevDPMBtn As System.Windows.Forms.Button
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpPolyEditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutPolyEditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChmHelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents EditDigitalTriggerInfoUserCtl1 As PolyEdit.EditDigitalTriggerInfoUserCtl
    Friend WithEvents EditAnalogTriggerInfoUserCtl1 As PolyEdit.EditAnalogTriggerInfoUserCtl
    Friend WithEvents EditDpmInfoUserCtl1 As PolyEdit.EditDpmInfoUserCtl
    Friend WithEvents EditRecordInfoUserCtl1 As PolyEdit.EditRecordInfoUserCtl
    Friend WithEvents EditChannelInfoUserCtl1 As PolyEdit.EditChannelInfoUserCtl

End Class
