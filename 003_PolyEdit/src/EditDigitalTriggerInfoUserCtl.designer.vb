Partial Class EditDigitalTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToEditIndividualDigitalTabCtl = New System.Windows.Forms.TabControl
        Me.DigTrigInfoTab = New System.Windows.Forms.TabPage
        Me.EditDigitalTriggerInfoPanel = New System.Windows.Forms.Panel
        Me.EditGroupTriggerBtn = New System.Windows.Forms.Button
        Me.DigitalTriggerInfoCancelBtn = New System.Windows.Forms.Button
        Me.ToEditGroupTriggerSettingBtn = New System.Windows.Forms.Button
        Me.DigitalNextDpmBtn = New System.Windows.Forms.Button
        Me.DigitalPrevDpmBtn = New System.Windows.Forms.Button
        Me.DigitalGroupBox = New System.Windows.Forms.GroupBox
        Me.TriggerOffLoseRadioBtn = New System.Windows.Forms.RadioButton
        Me.TriggerOffRadioBtn = New System.Windows.Forms.RadioButton
        Me.ZDigitalRadioBtn = New System.Windows.Forms.RadioButton
        Me.XDigitalRadioBtn = New System.Windows.Forms.RadioButton
        Me.DigitalRadioBtn = New System.Windows.Forms.RadioButton
        Me.DigitalLV1 = New System.Windows.Forms.ListView
        Me.GraphLBL = New System.Windows.Forms.ColumnHeader
        Me.CHAN = New System.Windows.Forms.ColumnHeader
        Me.TriAction = New System.Windows.Forms.ColumnHeader
        Me.Normalstate = New System.Windows.Forms.ColumnHeader
        Me.changetoAbn = New System.Windows.Forms.ColumnHeader
        Me.AnyChg = New System.Windows.Forms.ColumnHeader
        Me.Whileabn = New System.Windows.Forms.ColumnHeader
        Me.DigitalLV = New System.Windows.Forms.ListView
        Me.gLabel = New System.Windows.Forms.ColumnHeader
        Me.TrigAction = New System.Windows.Forms.ColumnHeader
        Me.Blockingdig1 = New System.Windows.Forms.ColumnHeader
        Me.Blockingdig2 = New System.Windows.Forms.ColumnHeader
        Me.OperLimiter = New System.Windows.Forms.ColumnHeader
        Me.WhileAbnormaltimer = New System.Windows.Forms.ColumnHeader
        Me.DSPcycTxt = New System.Windows.Forms.TextBox
        Me.Boardtxtbox = New System.Windows.Forms.TextBox
        Me.EdGroupTriginfoTab = New System.Windows.Forms.TabPage
        Me.EditGroupTriggerSettingsPanel = New System.Windows.Forms.Panel
        Me.EditDigitalBlockingButton = New System.Windows.Forms.Button
        Me.EditGroupTriggerApplyBtn = New System.Windows.Forms.Button
        Me.OperationLimiterLabel = New System.Windows.Forms.Label
        Me.WhileAbnormalTimerlabel = New System.Windows.Forms.Label
        Me.ToEditBlockingBtn = New System.Windows.Forms.Button
        Me.EditGroupTriggerCancelBtn = New System.Windows.Forms.Button
        Me.OpLimitTextBox = New System.Windows.Forms.TextBox
        Me.WhileAbnormalTextBox = New System.Windows.Forms.TextBox
        Me.SelectedDigitalLVTxtBox = New System.Windows.Forms.TextBox
        Me.EdIndividualDigTrigInfoTab = New System.Windows.Forms.TabPage
        Me.EditIndividualDigitalTriggerPanel = New System.Windows.Forms.Panel
        Me.EditIndividualApplyBtn = New System.Windows.Forms.Button
        Me.IndividualDigitalOkBtn = New System.Windows.Forms.Button
        Me.IndividualDigitalCancelBtn = New System.Windows.Forms.Button
        Me.IndividualNextChBtn = New System.Windows.Forms.Button
        Me.IndividualPrevChBtn = New System.Windows.Forms.Button
        Me.WhileAbnormalComboBox = New System.Windows.Forms.ComboBox
        Me.AnyChangeComboBox = New System.Windows.Forms.ComboBox
        Me.ChangeAbnormalComboBox = New System.Windows.Forms.ComboBox
        Me.NormalComboBox = New System.Windows.Forms.ComboBox
        Me.Whileabnormal = New System.Windows.Forms.Label
        Me.AnychangeLbl = New System.Windows.Forms.Label
        Me.Changetoabnormal = New System.Windows.Forms.Label
        Me.NormalStateLabel = New System.Windows.Forms.Label
        Me.DigitalChnlDescTxtBox = New System.Windows.Forms.TextBox
        Me.BoardsTxtbox = New System.Windows.Forms.TextBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToEditIndividualDigitalTabCtl.SuspendLayout()
        Me.DigTrigInfoTab.SuspendLayout()
        Me.EditDigitalTriggerInfoPanel.SuspendLayout()
        Me.DigitalGroupBox.SuspendLayout()
        Me.EdGroupTriginfoTab.SuspendLayout()
        Me.EditGroupTriggerSettingsPanel.SuspendLayout()
        Me.EdIndividualDigTrigInfoTab.SuspendLayout()
        Me.EditIndividualDigitalTriggerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToEditIndividualDigitalTabCtl
        '
        Me.ToEditIndividualDigitalTabCtl.Controls.Add(Me.DigTrigInfoTab)
        Me.ToEditIndividualDigitalTabCtl.Controls.Add(Me.EdGroupTriginfoTab)
        Me.ToEditIndividualDigitalTabCtl.Controls.Add(Me.EdIndividualDigTrigInfoTab)
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditIndividualDigitalTabCtl, "EditDigitalTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditIndividualDigitalTabCtl, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditIndividualDigitalTabCtl.Location = New System.Drawing.Point(14, 40)
        Me.ToEditIndividualDigitalTabCtl.Name = "ToEditIndividualDigitalTabCtl"
        Me.ToEditIndividualDigitalTabCtl.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.ToEditIndividualDigitalTabCtl, True)
        Me.ToEditIndividualDigitalTabCtl.Size = New System.Drawing.Size(767, 481)
        Me.ToEditIndividualDigitalTabCtl.TabIndex = 0
        '
        'DigTrigInfoTab
        '
        Me.DigTrigInfoTab.Controls.Add(Me.EditDigitalTriggerInfoPanel)
        Me.DigTrigInfoTab.Location = New System.Drawing.Point(4, 22)
        Me.DigTrigInfoTab.Name = "DigTrigInfoTab"
        Me.DigTrigInfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DigTrigInfoTab.Size = New System.Drawing.Size(759, 455)
        Me.DigTrigInfoTab.TabIndex = 0
        Me.DigTrigInfoTab.Text = "Digital Trigger Information"
        Me.DigTrigInfoTab.UseVisualStyleBackColor = True
        '
        'EditDigitalTriggerInfoPanel
        '
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.EditGroupTriggerBtn)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DigitalTriggerInfoCancelBtn)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.ToEditGroupTriggerSettingBtn)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DigitalNextDpmBtn)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DigitalPrevDpmBtn)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DigitalGroupBox)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DigitalLV1)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DigitalLV)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.DSPcycTxt)
        Me.EditDigitalTriggerInfoPanel.Controls.Add(Me.Boardtxtbox)
        Me.HelpProvider1.SetHelpKeyword(Me.EditDigitalTriggerInfoPanel, "EditDigitalTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditDigitalTriggerInfoPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDigitalTriggerInfoPanel.Location = New System.Drawing.Point(3, 3)
        Me.EditDigitalTriggerInfoPanel.Name = "EditDigitalTriggerInfoPanel"
        Me.HelpProvider1.SetShowHelp(Me.EditDigitalTriggerInfoPanel, True)
        Me.EditDigitalTriggerInfoPanel.Size = New System.Drawing.Size(763, 449)
        Me.EditDigitalTriggerInfoPanel.TabIndex = 1
        '
        'EditGroupTriggerBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupTriggerBtn, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupTriggerBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupTriggerBtn.Location = New System.Drawing.Point(517, 203)
        Me.EditGroupTriggerBtn.Name = "EditGroupTriggerBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupTriggerBtn, True)
        Me.EditGroupTriggerBtn.Size = New System.Drawing.Size(99, 23)
        Me.EditGroupTriggerBtn.TabIndex = 9
        Me.EditGroupTriggerBtn.Text = "Edit "
        Me.EditGroupTriggerBtn.UseVisualStyleBackColor = True
        '
        'DigitalTriggerInfoCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalTriggerInfoCancelBtn, "EditDigitalTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalTriggerInfoCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalTriggerInfoCancelBtn.Location = New System.Drawing.Point(631, 423)
        Me.DigitalTriggerInfoCancelBtn.Name = "DigitalTriggerInfoCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.DigitalTriggerInfoCancelBtn, True)
        Me.DigitalTriggerInfoCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.DigitalTriggerInfoCancelBtn.TabIndex = 8
        Me.DigitalTriggerInfoCancelBtn.Text = "Cancel"
        Me.DigitalTriggerInfoCancelBtn.UseVisualStyleBackColor = True
        '
        'ToEditGroupTriggerSettingBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditGroupTriggerSettingBtn, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditGroupTriggerSettingBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditGroupTriggerSettingBtn.Location = New System.Drawing.Point(517, 423)
        Me.ToEditGroupTriggerSettingBtn.Name = "ToEditGroupTriggerSettingBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToEditGroupTriggerSettingBtn, True)
        Me.ToEditGroupTriggerSettingBtn.Size = New System.Drawing.Size(99, 23)
        Me.ToEditGroupTriggerSettingBtn.TabIndex = 7
        Me.ToEditGroupTriggerSettingBtn.Text = "Edit"
        Me.ToEditGroupTriggerSettingBtn.UseVisualStyleBackColor = True
        '
        'DigitalNextDpmBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalNextDpmBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalNextDpmBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalNextDpmBtn.Location = New System.Drawing.Point(181, 423)
        Me.DigitalNextDpmBtn.Name = "DigitalNextDpmBtn"
        Me.HelpProvider1.SetShowHelp(Me.DigitalNextDpmBtn, True)
        Me.DigitalNextDpmBtn.Size = New System.Drawing.Size(88, 23)
        Me.DigitalNextDpmBtn.TabIndex = 6
        Me.DigitalNextDpmBtn.Text = "Next DPM"
        Me.DigitalNextDpmBtn.UseVisualStyleBackColor = True
        '
        'DigitalPrevDpmBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalPrevDpmBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalPrevDpmBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalPrevDpmBtn.Location = New System.Drawing.Point(65, 423)
        Me.DigitalPrevDpmBtn.Name = "DigitalPrevDpmBtn"
        Me.HelpProvider1.SetShowHelp(Me.DigitalPrevDpmBtn, True)
        Me.DigitalPrevDpmBtn.Size = New System.Drawing.Size(88, 23)
        Me.DigitalPrevDpmBtn.TabIndex = 5
        Me.DigitalPrevDpmBtn.Text = "Prev DPM"
        Me.DigitalPrevDpmBtn.UseVisualStyleBackColor = True
        '
        'DigitalGroupBox
        '
        Me.DigitalGroupBox.Controls.Add(Me.TriggerOffLoseRadioBtn)
        Me.DigitalGroupBox.Controls.Add(Me.TriggerOffRadioBtn)
        Me.DigitalGroupBox.Controls.Add(Me.ZDigitalRadioBtn)
        Me.DigitalGroupBox.Controls.Add(Me.XDigitalRadioBtn)
        Me.DigitalGroupBox.Controls.Add(Me.DigitalRadioBtn)
        Me.DigitalGroupBox.Location = New System.Drawing.Point(622, 78)
        Me.DigitalGroupBox.Name = "DigitalGroupBox"
        Me.DigitalGroupBox.Size = New System.Drawing.Size(131, 251)
        Me.DigitalGroupBox.TabIndex = 4
        Me.DigitalGroupBox.TabStop = False
        Me.DigitalGroupBox.Text = "Select Trigger Action"
        '
        'TriggerOffLoseRadioBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TriggerOffLoseRadioBtn, "DigitalTriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TriggerOffLoseRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.TriggerOffLoseRadioBtn.Location = New System.Drawing.Point(9, 156)
        Me.TriggerOffLoseRadioBtn.Name = "TriggerOffLoseRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.TriggerOffLoseRadioBtn, True)
        Me.TriggerOffLoseRadioBtn.Size = New System.Drawing.Size(128, 61)
        Me.TriggerOffLoseRadioBtn.TabIndex = 4
        Me.TriggerOffLoseRadioBtn.TabStop = True
        Me.TriggerOffLoseRadioBtn.Text = "TRIGGER OFF LOSE BLOCKING AND OP LIMITER" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.TriggerOffLoseRadioBtn.UseVisualStyleBackColor = True
        '
        'TriggerOffRadioBtn
        '
        Me.TriggerOffRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.TriggerOffRadioBtn, "DigitalTriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TriggerOffRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.TriggerOffRadioBtn.Location = New System.Drawing.Point(9, 120)
        Me.TriggerOffRadioBtn.Name = "TriggerOffRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.TriggerOffRadioBtn, True)
        Me.TriggerOffRadioBtn.Size = New System.Drawing.Size(110, 30)
        Me.TriggerOffRadioBtn.TabIndex = 3
        Me.TriggerOffRadioBtn.TabStop = True
        Me.TriggerOffRadioBtn.Text = "TRIGGER OFF " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "SAVE SETTINGS"
        Me.TriggerOffRadioBtn.UseVisualStyleBackColor = True
        '
        'ZDigitalRadioBtn
        '
        Me.ZDigitalRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.ZDigitalRadioBtn, "DigitalTriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ZDigitalRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ZDigitalRadioBtn.Location = New System.Drawing.Point(9, 97)
        Me.ZDigitalRadioBtn.Name = "ZDigitalRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.ZDigitalRadioBtn, True)
        Me.ZDigitalRadioBtn.Size = New System.Drawing.Size(77, 17)
        Me.ZDigitalRadioBtn.TabIndex = 2
        Me.ZDigitalRadioBtn.TabStop = True
        Me.ZDigitalRadioBtn.Text = "Z DIGITAL"
        Me.ZDigitalRadioBtn.UseVisualStyleBackColor = True
        '
        'XDigitalRadioBtn
        '
        Me.XDigitalRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.XDigitalRadioBtn, "DigitalTriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.XDigitalRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.XDigitalRadioBtn.Location = New System.Drawing.Point(9, 62)
        Me.XDigitalRadioBtn.Name = "XDigitalRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.XDigitalRadioBtn, True)
        Me.XDigitalRadioBtn.Size = New System.Drawing.Size(77, 17)
        Me.XDigitalRadioBtn.TabIndex = 1
        Me.XDigitalRadioBtn.TabStop = True
        Me.XDigitalRadioBtn.Text = "X DIGITAL"
        Me.XDigitalRadioBtn.UseVisualStyleBackColor = True
        '
        'DigitalRadioBtn
        '
        Me.DigitalRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalRadioBtn, "DigitalTriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalRadioBtn.Location = New System.Drawing.Point(9, 19)
        Me.DigitalRadioBtn.Name = "DigitalRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.DigitalRadioBtn, True)
        Me.DigitalRadioBtn.Size = New System.Drawing.Size(67, 17)
        Me.DigitalRadioBtn.TabIndex = 0
        Me.DigitalRadioBtn.TabStop = True
        Me.DigitalRadioBtn.Text = "DIGITAL"
        Me.DigitalRadioBtn.UseVisualStyleBackColor = True
        '
        'DigitalLV1
        '
        Me.DigitalLV1.BackColor = System.Drawing.SystemColors.Window
        Me.DigitalLV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GraphLBL, Me.CHAN, Me.TriAction, Me.Normalstate, Me.changetoAbn, Me.AnyChg, Me.Whileabn})
        Me.DigitalLV1.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalLV1, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalLV1, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalLV1.HideSelection = False
        Me.DigitalLV1.Location = New System.Drawing.Point(3, 232)
        Me.DigitalLV1.MultiSelect = False
        Me.DigitalLV1.Name = "DigitalLV1"
        Me.HelpProvider1.SetShowHelp(Me.DigitalLV1, True)
        Me.DigitalLV1.Size = New System.Drawing.Size(613, 174)
        Me.DigitalLV1.TabIndex = 3
        Me.DigitalLV1.UseCompatibleStateImageBehavior = False
        Me.DigitalLV1.View = System.Windows.Forms.View.Details
        '
        'GraphLBL
        '
        Me.GraphLBL.Text = "Graph Label"
        Me.GraphLBL.Width = 94
        '
        'CHAN
        '
        Me.CHAN.Text = "Chan #"
        Me.CHAN.Width = 69
        '
        'TriAction
        '
        Me.TriAction.Text = "Trigger Action"
        Me.TriAction.Width = 97
        '
        'Normalstate
        '
        Me.Normalstate.Text = "Normal State"
        Me.Normalstate.Width = 88
        '
        'changetoAbn
        '
        Me.changetoAbn.Text = "Change to Abn"
        Me.changetoAbn.Width = 102
        '
        'AnyChg
        '
        Me.AnyChg.Text = "Any Change"
        Me.AnyChg.Width = 72
        '
        'Whileabn
        '
        Me.Whileabn.Text = "While Abnormal"
        Me.Whileabn.Width = 88
        '
        'DigitalLV
        '
        Me.DigitalLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.gLabel, Me.TrigAction, Me.Blockingdig1, Me.Blockingdig2, Me.OperLimiter, Me.WhileAbnormaltimer})
        Me.DigitalLV.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalLV, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalLV, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalLV.HideSelection = False
        Me.DigitalLV.Location = New System.Drawing.Point(3, 78)
        Me.DigitalLV.Name = "DigitalLV"
        Me.HelpProvider1.SetShowHelp(Me.DigitalLV, True)
        Me.DigitalLV.Size = New System.Drawing.Size(613, 119)
        Me.DigitalLV.TabIndex = 2
        Me.DigitalLV.UseCompatibleStateImageBehavior = False
        Me.DigitalLV.View = System.Windows.Forms.View.Details
        '
        'gLabel
        '
        Me.gLabel.Text = "Graph Label"
        Me.gLabel.Width = 96
        '
        'TrigAction
        '
        Me.TrigAction.Text = "Trigger Action"
        Me.TrigAction.Width = 112
        '
        'Blockingdig1
        '
        Me.Blockingdig1.Text = "Blocking  Dig1"
        Me.Blockingdig1.Width = 90
        '
        'Blockingdig2
        '
        Me.Blockingdig2.Text = "Blocking  Dig2"
        Me.Blockingdig2.Width = 90
        '
        'OperLimiter
        '
        Me.OperLimiter.Text = "Operation Limiter"
        Me.OperLimiter.Width = 103
        '
        'WhileAbnormaltimer
        '
        Me.WhileAbnormaltimer.Text = "While Abnormal Timer"
        Me.WhileAbnormaltimer.Width = 117
        '
        'DSPcycTxt
        '
        Me.DSPcycTxt.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DSPcycTxt, "EditDigitalTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DSPcycTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.DSPcycTxt.Location = New System.Drawing.Point(221, 48)
        Me.DSPcycTxt.Name = "DSPcycTxt"
        Me.DSPcycTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DSPcycTxt, True)
        Me.DSPcycTxt.Size = New System.Drawing.Size(292, 20)
        Me.DSPcycTxt.TabIndex = 1
        '
        'Boardtxtbox
        '
        Me.Boardtxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Boardtxtbox, "EditDigitalTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Boardtxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Boardtxtbox.Location = New System.Drawing.Point(277, 22)
        Me.Boardtxtbox.Name = "Boardtxtbox"
        Me.Boardtxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Boardtxtbox, True)
        Me.Boardtxtbox.Size = New System.Drawing.Size(180, 20)
        Me.Boardtxtbox.TabIndex = 0
        '
        'EdGroupTriginfoTab
        '
        Me.EdGroupTriginfoTab.Controls.Add(Me.EditGroupTriggerSettingsPanel)
        Me.EdGroupTriginfoTab.Location = New System.Drawing.Point(4, 22)
        Me.EdGroupTriginfoTab.Name = "EdGroupTriginfoTab"
        Me.EdGroupTriginfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.EdGroupTriginfoTab.Size = New System.Drawing.Size(759, 455)
        Me.EdGroupTriginfoTab.TabIndex = 1
        Me.EdGroupTriginfoTab.Text = "Edit Group Trigger Settings"
        Me.EdGroupTriginfoTab.UseVisualStyleBackColor = True
        '
        'EditGroupTriggerSettingsPanel
        '
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.EditDigitalBlockingButton)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.EditGroupTriggerApplyBtn)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.OperationLimiterLabel)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.WhileAbnormalTimerlabel)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.ToEditBlockingBtn)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.EditGroupTriggerCancelBtn)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.OpLimitTextBox)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.WhileAbnormalTextBox)
        Me.EditGroupTriggerSettingsPanel.Controls.Add(Me.SelectedDigitalLVTxtBox)
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupTriggerSettingsPanel, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupTriggerSettingsPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupTriggerSettingsPanel.Location = New System.Drawing.Point(3, 3)
        Me.EditGroupTriggerSettingsPanel.Name = "EditGroupTriggerSettingsPanel"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupTriggerSettingsPanel, True)
        Me.EditGroupTriggerSettingsPanel.Size = New System.Drawing.Size(763, 449)
        Me.EditGroupTriggerSettingsPanel.TabIndex = 8
        '
        'EditDigitalBlockingButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditDigitalBlockingButton, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditDigitalBlockingButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditDigitalBlockingButton.Location = New System.Drawing.Point(328, 423)
        Me.EditDigitalBlockingButton.Name = "EditDigitalBlockingButton"
        Me.HelpProvider1.SetShowHelp(Me.EditDigitalBlockingButton, True)
        Me.EditDigitalBlockingButton.Size = New System.Drawing.Size(90, 23)
        Me.EditDigitalBlockingButton.TabIndex = 17
        Me.EditDigitalBlockingButton.Text = "Edit Blocking"
        Me.EditDigitalBlockingButton.UseVisualStyleBackColor = True
        '
        'EditGroupTriggerApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupTriggerApplyBtn, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupTriggerApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupTriggerApplyBtn.Location = New System.Drawing.Point(440, 423)
        Me.EditGroupTriggerApplyBtn.Name = "EditGroupTriggerApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupTriggerApplyBtn, True)
        Me.EditGroupTriggerApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditGroupTriggerApplyBtn.TabIndex = 15
        Me.EditGroupTriggerApplyBtn.Text = "Apply"
        Me.EditGroupTriggerApplyBtn.UseVisualStyleBackColor = True
        '
        'OperationLimiterLabel
        '
        Me.OperationLimiterLabel.AutoSize = True
        Me.OperationLimiterLabel.Location = New System.Drawing.Point(263, 208)
        Me.OperationLimiterLabel.Name = "OperationLimiterLabel"
        Me.OperationLimiterLabel.Size = New System.Drawing.Size(131, 13)
        Me.OperationLimiterLabel.TabIndex = 14
        Me.OperationLimiterLabel.Text = "Operation Limiter (in msec)"
        '
        'WhileAbnormalTimerlabel
        '
        Me.WhileAbnormalTimerlabel.AutoSize = True
        Me.WhileAbnormalTimerlabel.Location = New System.Drawing.Point(263, 160)
        Me.WhileAbnormalTimerlabel.Name = "WhileAbnormalTimerlabel"
        Me.WhileAbnormalTimerlabel.Size = New System.Drawing.Size(155, 13)
        Me.WhileAbnormalTimerlabel.TabIndex = 13
        Me.WhileAbnormalTimerlabel.Text = "While Abnormal Timer (in msec)"
        '
        'ToEditBlockingBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditBlockingBtn, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditBlockingBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditBlockingBtn.Location = New System.Drawing.Point(638, 423)
        Me.ToEditBlockingBtn.Name = "ToEditBlockingBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToEditBlockingBtn, True)
        Me.ToEditBlockingBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditBlockingBtn.TabIndex = 12
        Me.ToEditBlockingBtn.Text = "Next"
        Me.ToEditBlockingBtn.UseVisualStyleBackColor = True
        '
        'EditGroupTriggerCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupTriggerCancelBtn, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupTriggerCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupTriggerCancelBtn.Location = New System.Drawing.Point(544, 423)
        Me.EditGroupTriggerCancelBtn.Name = "EditGroupTriggerCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupTriggerCancelBtn, True)
        Me.EditGroupTriggerCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditGroupTriggerCancelBtn.TabIndex = 11
        Me.EditGroupTriggerCancelBtn.Text = "Cancel"
        Me.EditGroupTriggerCancelBtn.UseVisualStyleBackColor = True
        '
        'OpLimitTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OpLimitTextBox, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OpLimitTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OpLimitTextBox.Location = New System.Drawing.Point(440, 205)
        Me.OpLimitTextBox.Name = "OpLimitTextBox"
        Me.HelpProvider1.SetShowHelp(Me.OpLimitTextBox, True)
        Me.OpLimitTextBox.Size = New System.Drawing.Size(119, 20)
        Me.OpLimitTextBox.TabIndex = 10
        '
        'WhileAbnormalTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.WhileAbnormalTextBox, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.WhileAbnormalTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.WhileAbnormalTextBox.Location = New System.Drawing.Point(440, 157)
        Me.WhileAbnormalTextBox.Name = "WhileAbnormalTextBox"
        Me.HelpProvider1.SetShowHelp(Me.WhileAbnormalTextBox, True)
        Me.WhileAbnormalTextBox.Size = New System.Drawing.Size(119, 20)
        Me.WhileAbnormalTextBox.TabIndex = 9
        '
        'SelectedDigitalLVTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SelectedDigitalLVTxtBox, "DigitalGroupIndividualDigitalChannelAndGraphLabel.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SelectedDigitalLVTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.SelectedDigitalLVTxtBox.Location = New System.Drawing.Point(339, 87)
        Me.SelectedDigitalLVTxtBox.MaxLength = 29
        Me.SelectedDigitalLVTxtBox.Name = "SelectedDigitalLVTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.SelectedDigitalLVTxtBox, True)
        Me.SelectedDigitalLVTxtBox.Size = New System.Drawing.Size(220, 20)
        Me.SelectedDigitalLVTxtBox.TabIndex = 7
        '
        'EdIndividualDigTrigInfoTab
        '
        Me.EdIndividualDigTrigInfoTab.Controls.Add(Me.EditIndividualDigitalTriggerPanel)
        Me.EdIndividualDigTrigInfoTab.Location = New System.Drawing.Point(4, 22)
        Me.EdIndividualDigTrigInfoTab.Name = "EdIndividualDigTrigInfoTab"
        Me.EdIndividualDigTrigInfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.EdIndividualDigTrigInfoTab.Size = New System.Drawing.Size(759, 455)
        Me.EdIndividualDigTrigInfoTab.TabIndex = 3
        Me.EdIndividualDigTrigInfoTab.Text = "Edit Individual Digital Trigger"
        Me.EdIndividualDigTrigInfoTab.UseVisualStyleBackColor = True
        '
        'EditIndividualDigitalTriggerPanel
        '
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.EditIndividualApplyBtn)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.IndividualDigitalOkBtn)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.IndividualDigitalCancelBtn)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.IndividualNextChBtn)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.IndividualPrevChBtn)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.WhileAbnormalComboBox)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.AnyChangeComboBox)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.ChangeAbnormalComboBox)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.NormalComboBox)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.Whileabnormal)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.AnychangeLbl)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.Changetoabnormal)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.NormalStateLabel)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.DigitalChnlDescTxtBox)
        Me.EditIndividualDigitalTriggerPanel.Controls.Add(Me.BoardsTxtbox)
        Me.EditIndividualDigitalTriggerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditIndividualDigitalTriggerPanel.Location = New System.Drawing.Point(3, 3)
        Me.EditIndividualDigitalTriggerPanel.Name = "EditIndividualDigitalTriggerPanel"
        Me.EditIndividualDigitalTriggerPanel.Size = New System.Drawing.Size(753, 449)
        Me.EditIndividualDigitalTriggerPanel.TabIndex = 1
        '
        'EditIndividualApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditIndividualApplyBtn, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditIndividualApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditIndividualApplyBtn.Location = New System.Drawing.Point(439, 423)
        Me.EditIndividualApplyBtn.Name = "EditIndividualApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditIndividualApplyBtn, True)
        Me.EditIndividualApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditIndividualApplyBtn.TabIndex = 13
        Me.EditIndividualApplyBtn.Text = "Apply"
        Me.EditIndividualApplyBtn.UseVisualStyleBackColor = True
        '
        'IndividualDigitalOkBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IndividualDigitalOkBtn, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IndividualDigitalOkBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.IndividualDigitalOkBtn.Location = New System.Drawing.Point(653, 423)
        Me.IndividualDigitalOkBtn.Name = "IndividualDigitalOkBtn"
        Me.HelpProvider1.SetShowHelp(Me.IndividualDigitalOkBtn, True)
        Me.IndividualDigitalOkBtn.Size = New System.Drawing.Size(88, 23)
        Me.IndividualDigitalOkBtn.TabIndex = 13
        Me.IndividualDigitalOkBtn.Text = "OK"
        Me.IndividualDigitalOkBtn.UseVisualStyleBackColor = True
        '
        'IndividualDigitalCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IndividualDigitalCancelBtn, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IndividualDigitalCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.IndividualDigitalCancelBtn.Location = New System.Drawing.Point(544, 423)
        Me.IndividualDigitalCancelBtn.Name = "IndividualDigitalCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.IndividualDigitalCancelBtn, True)
        Me.IndividualDigitalCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.IndividualDigitalCancelBtn.TabIndex = 12
        Me.IndividualDigitalCancelBtn.Text = "Cancel"
        Me.IndividualDigitalCancelBtn.UseVisualStyleBackColor = True
        '
        'IndividualNextChBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IndividualNextChBtn, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IndividualNextChBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.IndividualNextChBtn.Location = New System.Drawing.Point(397, 342)
        Me.IndividualNextChBtn.Name = "IndividualNextChBtn"
        Me.HelpProvider1.SetShowHelp(Me.IndividualNextChBtn, True)
        Me.IndividualNextChBtn.Size = New System.Drawing.Size(121, 23)
        Me.IndividualNextChBtn.TabIndex = 11
        Me.IndividualNextChBtn.Text = "Next Channel"
        Me.IndividualNextChBtn.UseVisualStyleBackColor = True
        '
        'IndividualPrevChBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IndividualPrevChBtn, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IndividualPrevChBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.IndividualPrevChBtn.Location = New System.Drawing.Point(265, 342)
        Me.IndividualPrevChBtn.Name = "IndividualPrevChBtn"
        Me.HelpProvider1.SetShowHelp(Me.IndividualPrevChBtn, True)
        Me.IndividualPrevChBtn.Size = New System.Drawing.Size(115, 23)
        Me.IndividualPrevChBtn.TabIndex = 10
        Me.IndividualPrevChBtn.Text = "Prev Channel"
        Me.IndividualPrevChBtn.UseVisualStyleBackColor = True
        '
        'WhileAbnormalComboBox
        '
        Me.WhileAbnormalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WhileAbnormalComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.WhileAbnormalComboBox, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.WhileAbnormalComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.WhileAbnormalComboBox.Items.AddRange(New Object() {"Off", "On"})
        Me.WhileAbnormalComboBox.Location = New System.Drawing.Point(397, 293)
        Me.WhileAbnormalComboBox.Name = "WhileAbnormalComboBox"
        Me.HelpProvider1.SetShowHelp(Me.WhileAbnormalComboBox, True)
        Me.WhileAbnormalComboBox.Size = New System.Drawing.Size(121, 21)
        Me.WhileAbnormalComboBox.TabIndex = 9
        '
        'AnyChangeComboBox
        '
        Me.AnyChangeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnyChangeComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.AnyChangeComboBox, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnyChangeComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnyChangeComboBox.Items.AddRange(New Object() {"Off", "On"})
        Me.AnyChangeComboBox.Location = New System.Drawing.Point(397, 247)
        Me.AnyChangeComboBox.Name = "AnyChangeComboBox"
        Me.HelpProvider1.SetShowHelp(Me.AnyChangeComboBox, True)
        Me.AnyChangeComboBox.Size = New System.Drawing.Size(121, 21)
        Me.AnyChangeComboBox.TabIndex = 8
        '
        'ChangeAbnormalComboBox
        '
        Me.ChangeAbnormalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChangeAbnormalComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ChangeAbnormalComboBox, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChangeAbnormalComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChangeAbnormalComboBox.Items.AddRange(New Object() {"Off", "On"})
        Me.ChangeAbnormalComboBox.Location = New System.Drawing.Point(397, 196)
        Me.ChangeAbnormalComboBox.Name = "ChangeAbnormalComboBox"
        Me.HelpProvider1.SetShowHelp(Me.ChangeAbnormalComboBox, True)
        Me.ChangeAbnormalComboBox.Size = New System.Drawing.Size(121, 21)
        Me.ChangeAbnormalComboBox.TabIndex = 7
        '
        'NormalComboBox
        '
        Me.NormalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NormalComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.NormalComboBox, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NormalComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.NormalComboBox.Items.AddRange(New Object() {"Open:0", "Closed:1", "Off:0", "On:1", "Closed:0", "Open:1", "On:0", "Off:1"})
        Me.NormalComboBox.Location = New System.Drawing.Point(397, 147)
        Me.NormalComboBox.Name = "NormalComboBox"
        Me.HelpProvider1.SetShowHelp(Me.NormalComboBox, True)
        Me.NormalComboBox.Size = New System.Drawing.Size(121, 21)
        Me.NormalComboBox.TabIndex = 6
        '
        'Whileabnormal
        '
        Me.Whileabnormal.AutoSize = True
        Me.Whileabnormal.Location = New System.Drawing.Point(262, 296)
        Me.Whileabnormal.Name = "Whileabnormal"
        Me.Whileabnormal.Size = New System.Drawing.Size(81, 13)
        Me.Whileabnormal.TabIndex = 5
        Me.Whileabnormal.Text = "While Abnormal"
        '
        'AnychangeLbl
        '
        Me.AnychangeLbl.AutoSize = True
        Me.AnychangeLbl.Location = New System.Drawing.Point(262, 250)
        Me.AnychangeLbl.Name = "AnychangeLbl"
        Me.AnychangeLbl.Size = New System.Drawing.Size(65, 13)
        Me.AnychangeLbl.TabIndex = 4
        Me.AnychangeLbl.Text = "Any Change"
        '
        'Changetoabnormal
        '
        Me.Changetoabnormal.AutoSize = True
        Me.Changetoabnormal.Location = New System.Drawing.Point(262, 199)
        Me.Changetoabnormal.Name = "Changetoabnormal"
        Me.Changetoabnormal.Size = New System.Drawing.Size(103, 13)
        Me.Changetoabnormal.TabIndex = 3
        Me.Changetoabnormal.Text = "Change to Abnormal"
        '
        'NormalStateLabel
        '
        Me.NormalStateLabel.AutoSize = True
        Me.NormalStateLabel.Location = New System.Drawing.Point(262, 150)
        Me.NormalStateLabel.Name = "NormalStateLabel"
        Me.NormalStateLabel.Size = New System.Drawing.Size(68, 13)
        Me.NormalStateLabel.TabIndex = 2
        Me.NormalStateLabel.Text = "Normal State"
        '
        'DigitalChnlDescTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DigitalChnlDescTxtBox, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DigitalChnlDescTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DigitalChnlDescTxtBox.Location = New System.Drawing.Point(267, 90)
        Me.DigitalChnlDescTxtBox.MaxLength = 29
        Me.DigitalChnlDescTxtBox.Name = "DigitalChnlDescTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.DigitalChnlDescTxtBox, True)
        Me.DigitalChnlDescTxtBox.Size = New System.Drawing.Size(303, 20)
        Me.DigitalChnlDescTxtBox.TabIndex = 1
        '
        'BoardsTxtbox
        '
        Me.BoardsTxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.BoardsTxtbox, "IndividualDigitalTriggerSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardsTxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardsTxtbox.Location = New System.Drawing.Point(265, 43)
        Me.BoardsTxtbox.Name = "BoardsTxtbox"
        Me.BoardsTxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardsTxtbox, True)
        Me.BoardsTxtbox.Size = New System.Drawing.Size(305, 20)
        Me.BoardsTxtbox.TabIndex = 0
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
            "POLYEDIT Help.chm")
        '
        'EditDigitalTriggerInfoUserCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.ToEditIndividualDigitalTabCtl)
        Me.HelpProvider1.SetHelpKeyword(Me, "EditDigitalTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "EditDigitalTriggerInfoUserCtl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(784, 611)
        Me.ToEditIndividualDigitalTabCtl.ResumeLayout(False)
        Me.DigTrigInfoTab.ResumeLayout(False)
        Me.EditDigitalTriggerInfoPanel.ResumeLayout(False)
        Me.EditDigitalTriggerInfoPanel.PerformLayout()
        Me.DigitalGroupBox.ResumeLayout(False)
        Me.DigitalGroupBox.PerformLayout()
        Me.EdGroupTriginfoTab.ResumeLayout(False)
        Me.EditGroupTriggerSettingsPanel.ResumeLayout(False)
        Me.EditGroupTriggerSettingsPanel.PerformLayout()
        Me.EdIndividualDigTrigInfoTab.ResumeLayout(False)
        Me.EditIndividualDigitalTriggerPanel.ResumeLayout(False)
        Me.EditIndividualDigitalTriggerPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
