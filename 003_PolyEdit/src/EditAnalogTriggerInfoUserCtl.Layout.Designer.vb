Partial Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EdtTypeGrouphPhaseTab = New System.Windows.Forms.TabPage()
        Me.EditTypeGroupPhasePanel = New System.Windows.Forms.Panel()
        Me.EdiTypeGroupApplybtn = New System.Windows.Forms.Button()
        Me.ToEditDigitalTriggerInfoBtn = New System.Windows.Forms.Button()
        Me.EditGroupCancelBtn = New System.Windows.Forms.Button()
        Me.EditGroupNextChBtn = New System.Windows.Forms.Button()
        Me.EditGroupPrevChCancelBtn = New System.Windows.Forms.Button()
        Me.PhaseComboBox = New System.Windows.Forms.ComboBox()
        Me.PhaseLabel = New System.Windows.Forms.Label()
        Me.GroupTextBox = New System.Windows.Forms.TextBox()
        Me.Grouplabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Typelabel = New System.Windows.Forms.Label()
        Me.GLableTypeTxt = New System.Windows.Forms.TextBox()
        Me.BoardinfodispTxt = New System.Windows.Forms.TextBox()
        Me.EditFreqtriggerTab = New System.Windows.Forms.TabPage()
        Me.EditFreqTriggerPanel = New System.Windows.Forms.Panel()
        Me.EditFreqBlockingButton = New System.Windows.Forms.Button()
        Me.ApplyFreqBtn = New System.Windows.Forms.Button()
        Me.OperationLimiterTextBox = New System.Windows.Forms.TextBox()
        Me.Opeartionlimiter = New System.Windows.Forms.Label()
        Me.MinDurationTextBox = New System.Windows.Forms.TextBox()
        Me.DiviationForTriggerTextBox = New System.Windows.Forms.TextBox()
        Me.RecloseHoldOffTextBox = New System.Windows.Forms.TextBox()
        Me.DeadBandTextBox = New System.Windows.Forms.TextBox()
        Me.ToEditAnalogTrigger = New System.Windows.Forms.Button()
        Me.EditFreqCancelBtn = New System.Windows.Forms.Button()
        Me.Minduration = New System.Windows.Forms.Label()
        Me.DeviationFortrigger = New System.Windows.Forms.Label()
        Me.RecloseHoldoff = New System.Windows.Forms.Label()
        Me.DeadBandUpperlimit = New System.Windows.Forms.Label()
        Me.TriggerActionTxtbox = New System.Windows.Forms.TextBox()
        Me.IdentTxt = New System.Windows.Forms.TextBox()
        Me.BoardTxt = New System.Windows.Forms.TextBox()
        Me.AnalogTriggerinfoTab = New System.Windows.Forms.TabPage()
        Me.EditAnalogTriggerInformationPanel = New System.Windows.Forms.Panel()
        Me.EditAnalog = New System.Windows.Forms.Button()
        Me.AnalogTriggerInfoCancelBtn = New System.Windows.Forms.Button()
        Me.ToEditFreqTriggerBtn = New System.Windows.Forms.Button()
        Me.AnalogTriggerGroupBox = New System.Windows.Forms.GroupBox()
        Me.TriggerOffLoseBlockingRadioBtn = New System.Windows.Forms.RadioButton()
        Me.TriggerOffSaveSettingsRadioBtn = New System.Windows.Forms.RadioButton()
        Me.AMPS3RadioBtn = New System.Windows.Forms.RadioButton()
        Me.AMPS1RadioBtn = New System.Windows.Forms.RadioButton()
        Me.DCVOLTSXRadioBtn = New System.Windows.Forms.RadioButton()
        Me.VOLTS3XRadioBtn = New System.Windows.Forms.RadioButton()
        Me.VOLTS3RadioBtn = New System.Windows.Forms.RadioButton()
        Me.VOLTS1XRadioBtn = New System.Windows.Forms.RadioButton()
        Me.VOLTS1RadioBtn = New System.Windows.Forms.RadioButton()
        Me.AnalogNextDpmBtn = New System.Windows.Forms.Button()
        Me.AnalogSetFreqBtn = New System.Windows.Forms.Button()
        Me.AnalogPrevDpmBtn = New System.Windows.Forms.Button()
        Me.BoardfreTriggerTxtbox = New System.Windows.Forms.TextBox()
        Me.AnalogTriggerLV = New System.Windows.Forms.ListView()
        Me.GLabel = New System.Windows.Forms.ColumnHeader()
        Me.Triggeraction = New System.Windows.Forms.ColumnHeader()
        Me.BlockingDig1 = New System.Windows.Forms.ColumnHeader()
        Me.BlockingDig2 = New System.Windows.Forms.ColumnHeader()
        Me.OperationLimiter = New System.Windows.Forms.ColumnHeader()
        Me.Type = New System.Windows.Forms.ColumnHeader()
        Me.Group = New System.Windows.Forms.ColumnHeader()
        Me.Phase = New System.Windows.Forms.ColumnHeader()
        Me.DspcyclesTextbox = New System.Windows.Forms.TextBox()
        Me.BoarddisplayTextbox = New System.Windows.Forms.TextBox()
        Me.AnalogTriggerInfoTabCtl = New System.Windows.Forms.TabControl()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.EdtTypeGrouphPhaseTab.SuspendLayout()
        Me.EditTypeGroupPhasePanel.SuspendLayout()
        Me.EditFreqtriggerTab.SuspendLayout()
        Me.EditFreqTriggerPanel.SuspendLayout()
        Me.AnalogTriggerinfoTab.SuspendLayout()
        Me.EditAnalogTriggerInformationPanel.SuspendLayout()
        Me.AnalogTriggerGroupBox.SuspendLayout()
        Me.AnalogTriggerInfoTabCtl.SuspendLayout()
        Me.SuspendLayout()
        '
        'EdtTypeGrouphPhaseTab
        '
        Me.EdtTypeGrouphPhaseTab.Controls.Add(Me.EditTypeGroupPhasePanel)
        Me.EdtTypeGrouphPhaseTab.Location = New System.Drawing.Point(4, 22)
        Me.EdtTypeGrouphPhaseTab.Name = "EdtTypeGrouphPhaseTab"
        Me.EdtTypeGrouphPhaseTab.Padding = New System.Windows.Forms.Padding(3)
        Me.EdtTypeGrouphPhaseTab.Size = New System.Drawing.Size(754, 464)
        Me.EdtTypeGrouphPhaseTab.TabIndex = 5
        Me.EdtTypeGrouphPhaseTab.Text = "Edit Type Group Phase"
        Me.EdtTypeGrouphPhaseTab.UseVisualStyleBackColor = True
        '
        'EditTypeGroupPhasePanel
        '
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.EdiTypeGroupApplybtn)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.ToEditDigitalTriggerInfoBtn)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.EditGroupCancelBtn)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.EditGroupNextChBtn)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.EditGroupPrevChCancelBtn)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.PhaseComboBox)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.PhaseLabel)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.GroupTextBox)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.Grouplabel)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.TypeComboBox)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.Typelabel)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.GLableTypeTxt)
        Me.EditTypeGroupPhasePanel.Controls.Add(Me.BoardinfodispTxt)
        Me.EditTypeGroupPhasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.EditTypeGroupPhasePanel, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditTypeGroupPhasePanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditTypeGroupPhasePanel.Location = New System.Drawing.Point(3, 3)
        Me.EditTypeGroupPhasePanel.Name = "EditTypeGroupPhasePanel"
        Me.HelpProvider1.SetShowHelp(Me.EditTypeGroupPhasePanel, True)
        Me.EditTypeGroupPhasePanel.Size = New System.Drawing.Size(748, 458)
        Me.EditTypeGroupPhasePanel.TabIndex = 1
        '
        'EdiTypeGroupApplybtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EdiTypeGroupApplybtn, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EdiTypeGroupApplybtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EdiTypeGroupApplybtn.Location = New System.Drawing.Point(420, 427)
        Me.EdiTypeGroupApplybtn.Name = "EdiTypeGroupApplybtn"
        Me.HelpProvider1.SetShowHelp(Me.EdiTypeGroupApplybtn, True)
        Me.EdiTypeGroupApplybtn.Size = New System.Drawing.Size(88, 23)
        Me.EdiTypeGroupApplybtn.TabIndex = 11
        Me.EdiTypeGroupApplybtn.Text = "Apply"
        Me.EdiTypeGroupApplybtn.UseVisualStyleBackColor = True
        '
        'ToEditDigitalTriggerInfoBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditDigitalTriggerInfoBtn, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditDigitalTriggerInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditDigitalTriggerInfoBtn.Location = New System.Drawing.Point(621, 427)
        Me.ToEditDigitalTriggerInfoBtn.Name = "ToEditDigitalTriggerInfoBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToEditDigitalTriggerInfoBtn, True)
        Me.ToEditDigitalTriggerInfoBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditDigitalTriggerInfoBtn.TabIndex = 11
        Me.ToEditDigitalTriggerInfoBtn.Text = "Next"
        Me.ToEditDigitalTriggerInfoBtn.UseVisualStyleBackColor = True
        '
        'EditGroupCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupCancelBtn, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupCancelBtn.Location = New System.Drawing.Point(522, 427)
        Me.EditGroupCancelBtn.Name = "EditGroupCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupCancelBtn, True)
        Me.EditGroupCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditGroupCancelBtn.TabIndex = 10
        Me.EditGroupCancelBtn.Text = "Cancel"
        Me.EditGroupCancelBtn.UseVisualStyleBackColor = True
        '
        'EditGroupNextChBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupNextChBtn, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupNextChBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupNextChBtn.Location = New System.Drawing.Point(369, 284)
        Me.EditGroupNextChBtn.Name = "EditGroupNextChBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupNextChBtn, True)
        Me.EditGroupNextChBtn.Size = New System.Drawing.Size(105, 23)
        Me.EditGroupNextChBtn.TabIndex = 9
        Me.EditGroupNextChBtn.Text = "Next Channel"
        Me.EditGroupNextChBtn.UseVisualStyleBackColor = True
        '
        'EditGroupPrevChCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditGroupPrevChCancelBtn, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditGroupPrevChCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditGroupPrevChCancelBtn.Location = New System.Drawing.Point(235, 284)
        Me.EditGroupPrevChCancelBtn.Name = "EditGroupPrevChCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditGroupPrevChCancelBtn, True)
        Me.EditGroupPrevChCancelBtn.Size = New System.Drawing.Size(105, 23)
        Me.EditGroupPrevChCancelBtn.TabIndex = 8
        Me.EditGroupPrevChCancelBtn.Text = "Prev Channel"
        Me.EditGroupPrevChCancelBtn.UseVisualStyleBackColor = True
        '
        'PhaseComboBox
        '
        Me.PhaseComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PhaseComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.PhaseComboBox, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PhaseComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PhaseComboBox.Items.AddRange(New Object() {"0", "A", "B", "C"})
        Me.PhaseComboBox.Location = New System.Drawing.Point(345, 237)
        Me.PhaseComboBox.Name = "PhaseComboBox"
        Me.HelpProvider1.SetShowHelp(Me.PhaseComboBox, True)
        Me.PhaseComboBox.Size = New System.Drawing.Size(129, 21)
        Me.PhaseComboBox.TabIndex = 7
        '
        'PhaseLabel
        '
        Me.PhaseLabel.AutoSize = True
        Me.PhaseLabel.Location = New System.Drawing.Point(283, 240)
        Me.PhaseLabel.Name = "PhaseLabel"
        Me.PhaseLabel.Size = New System.Drawing.Size(37, 13)
        Me.PhaseLabel.TabIndex = 6
        Me.PhaseLabel.Text = "Phase"
        '
        'GroupTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.GroupTextBox, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.GroupTextBox.Location = New System.Drawing.Point(345, 187)
        Me.GroupTextBox.Name = "GroupTextBox"
        Me.HelpProvider1.SetShowHelp(Me.GroupTextBox, True)
        Me.GroupTextBox.Size = New System.Drawing.Size(129, 20)
        Me.GroupTextBox.TabIndex = 5
        '
        'Grouplabel
        '
        Me.Grouplabel.AutoSize = True
        Me.Grouplabel.Location = New System.Drawing.Point(283, 190)
        Me.Grouplabel.Name = "Grouplabel"
        Me.Grouplabel.Size = New System.Drawing.Size(36, 13)
        Me.Grouplabel.TabIndex = 4
        Me.Grouplabel.Text = "Group"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.TypeComboBox, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TypeComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TypeComboBox.Items.AddRange(New Object() {"V", "I"})
        Me.TypeComboBox.Location = New System.Drawing.Point(345, 136)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.HelpProvider1.SetShowHelp(Me.TypeComboBox, True)
        Me.TypeComboBox.Size = New System.Drawing.Size(129, 21)
        Me.TypeComboBox.TabIndex = 3
        '
        'Typelabel
        '
        Me.Typelabel.AutoSize = True
        Me.Typelabel.Location = New System.Drawing.Point(283, 139)
        Me.Typelabel.Name = "Typelabel"
        Me.Typelabel.Size = New System.Drawing.Size(31, 13)
        Me.Typelabel.TabIndex = 2
        Me.Typelabel.Text = "Type"
        '
        'GLableTypeTxt
        '
        Me.GLableTypeTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.GLableTypeTxt, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GLableTypeTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.GLableTypeTxt.Location = New System.Drawing.Point(218, 90)
        Me.GLableTypeTxt.Name = "GLableTypeTxt"
        Me.GLableTypeTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.GLableTypeTxt, True)
        Me.GLableTypeTxt.Size = New System.Drawing.Size(256, 20)
        Me.GLableTypeTxt.TabIndex = 1
        '
        'BoardinfodispTxt
        '
        Me.BoardinfodispTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.BoardinfodispTxt, "TypeGroupAndPhase.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardinfodispTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardinfodispTxt.Location = New System.Drawing.Point(218, 40)
        Me.BoardinfodispTxt.Name = "BoardinfodispTxt"
        Me.BoardinfodispTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardinfodispTxt, True)
        Me.BoardinfodispTxt.Size = New System.Drawing.Size(256, 20)
        Me.BoardinfodispTxt.TabIndex = 0
        '
        'EditFreqtriggerTab
        '
        Me.EditFreqtriggerTab.Controls.Add(Me.EditFreqTriggerPanel)
        Me.EditFreqtriggerTab.Location = New System.Drawing.Point(4, 22)
        Me.EditFreqtriggerTab.Name = "EditFreqtriggerTab"
        Me.EditFreqtriggerTab.Padding = New System.Windows.Forms.Padding(3)
        Me.EditFreqtriggerTab.Size = New System.Drawing.Size(754, 464)
        Me.EditFreqtriggerTab.TabIndex = 1
        Me.EditFreqtriggerTab.Text = "Edit Freq Trigger"
        Me.EditFreqtriggerTab.UseVisualStyleBackColor = True
        '
        'EditFreqTriggerPanel
        '
        Me.EditFreqTriggerPanel.Controls.Add(Me.EditFreqBlockingButton)
        Me.EditFreqTriggerPanel.Controls.Add(Me.ApplyFreqBtn)
        Me.EditFreqTriggerPanel.Controls.Add(Me.OperationLimiterTextBox)
        Me.EditFreqTriggerPanel.Controls.Add(Me.Opeartionlimiter)
        Me.EditFreqTriggerPanel.Controls.Add(Me.MinDurationTextBox)
        Me.EditFreqTriggerPanel.Controls.Add(Me.DiviationForTriggerTextBox)
        Me.EditFreqTriggerPanel.Controls.Add(Me.RecloseHoldOffTextBox)
        Me.EditFreqTriggerPanel.Controls.Add(Me.DeadBandTextBox)
        Me.EditFreqTriggerPanel.Controls.Add(Me.ToEditAnalogTrigger)
        Me.EditFreqTriggerPanel.Controls.Add(Me.EditFreqCancelBtn)
        Me.EditFreqTriggerPanel.Controls.Add(Me.Minduration)
        Me.EditFreqTriggerPanel.Controls.Add(Me.DeviationFortrigger)
        Me.EditFreqTriggerPanel.Controls.Add(Me.RecloseHoldoff)
        Me.EditFreqTriggerPanel.Controls.Add(Me.DeadBandUpperlimit)
        Me.EditFreqTriggerPanel.Controls.Add(Me.TriggerActionTxtbox)
        Me.EditFreqTriggerPanel.Controls.Add(Me.IdentTxt)
        Me.EditFreqTriggerPanel.Controls.Add(Me.BoardTxt)
        Me.EditFreqTriggerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.EditFreqTriggerPanel, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditFreqTriggerPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditFreqTriggerPanel.Location = New System.Drawing.Point(3, 3)
        Me.EditFreqTriggerPanel.Name = "EditFreqTriggerPanel"
        Me.HelpProvider1.SetShowHelp(Me.EditFreqTriggerPanel, True)
        Me.EditFreqTriggerPanel.Size = New System.Drawing.Size(748, 458)
        Me.EditFreqTriggerPanel.TabIndex = 1
        '
        'EditFreqBlockingButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditFreqBlockingButton, "BlockingCodes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditFreqBlockingButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditFreqBlockingButton.Location = New System.Drawing.Point(210, 427)
        Me.EditFreqBlockingButton.Name = "EditFreqBlockingButton"
        Me.HelpProvider1.SetShowHelp(Me.EditFreqBlockingButton, True)
        Me.EditFreqBlockingButton.Size = New System.Drawing.Size(90, 23)
        Me.EditFreqBlockingButton.TabIndex = 16
        Me.EditFreqBlockingButton.Text = "Edit Blocking"
        Me.EditFreqBlockingButton.UseVisualStyleBackColor = True
        '
        'ApplyFreqBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ApplyFreqBtn, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ApplyFreqBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ApplyFreqBtn.Location = New System.Drawing.Point(420, 427)
        Me.ApplyFreqBtn.Name = "ApplyFreqBtn"
        Me.HelpProvider1.SetShowHelp(Me.ApplyFreqBtn, True)
        Me.ApplyFreqBtn.Size = New System.Drawing.Size(85, 23)
        Me.ApplyFreqBtn.TabIndex = 15
        Me.ApplyFreqBtn.Text = "Apply"
        Me.ApplyFreqBtn.UseVisualStyleBackColor = True
        '
        'OperationLimiterTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OperationLimiterTextBox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OperationLimiterTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OperationLimiterTextBox.Location = New System.Drawing.Point(231, 322)
        Me.OperationLimiterTextBox.MaxLength = 10
        Me.OperationLimiterTextBox.Name = "OperationLimiterTextBox"
        Me.HelpProvider1.SetShowHelp(Me.OperationLimiterTextBox, True)
        Me.OperationLimiterTextBox.Size = New System.Drawing.Size(165, 20)
        Me.OperationLimiterTextBox.TabIndex = 14
        '
        'Opeartionlimiter
        '
        Me.Opeartionlimiter.AutoSize = True
        Me.Opeartionlimiter.Location = New System.Drawing.Point(52, 325)
        Me.Opeartionlimiter.Name = "Opeartionlimiter"
        Me.Opeartionlimiter.Size = New System.Drawing.Size(125, 13)
        Me.Opeartionlimiter.TabIndex = 13
        Me.Opeartionlimiter.Text = "Operation Limiter (msecs)"
        '
        'MinDurationTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MinDurationTextBox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MinDurationTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MinDurationTextBox.Location = New System.Drawing.Point(231, 282)
        Me.MinDurationTextBox.MaxLength = 10
        Me.MinDurationTextBox.Name = "MinDurationTextBox"
        Me.HelpProvider1.SetShowHelp(Me.MinDurationTextBox, True)
        Me.MinDurationTextBox.Size = New System.Drawing.Size(165, 20)
        Me.MinDurationTextBox.TabIndex = 12
        '
        'DiviationForTriggerTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DiviationForTriggerTextBox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DiviationForTriggerTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DiviationForTriggerTextBox.Location = New System.Drawing.Point(231, 243)
        Me.DiviationForTriggerTextBox.MaxLength = 10
        Me.DiviationForTriggerTextBox.Name = "DiviationForTriggerTextBox"
        Me.HelpProvider1.SetShowHelp(Me.DiviationForTriggerTextBox, True)
        Me.DiviationForTriggerTextBox.Size = New System.Drawing.Size(165, 20)
        Me.DiviationForTriggerTextBox.TabIndex = 11
        '
        'RecloseHoldOffTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecloseHoldOffTextBox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecloseHoldOffTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecloseHoldOffTextBox.Location = New System.Drawing.Point(231, 203)
        Me.RecloseHoldOffTextBox.MaxLength = 10
        Me.RecloseHoldOffTextBox.Name = "RecloseHoldOffTextBox"
        Me.HelpProvider1.SetShowHelp(Me.RecloseHoldOffTextBox, True)
        Me.RecloseHoldOffTextBox.Size = New System.Drawing.Size(165, 20)
        Me.RecloseHoldOffTextBox.TabIndex = 10
        '
        'DeadBandTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DeadBandTextBox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DeadBandTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DeadBandTextBox.Location = New System.Drawing.Point(231, 164)
        Me.DeadBandTextBox.MaxLength = 10
        Me.DeadBandTextBox.Name = "DeadBandTextBox"
        Me.HelpProvider1.SetShowHelp(Me.DeadBandTextBox, True)
        Me.DeadBandTextBox.Size = New System.Drawing.Size(165, 20)
        Me.DeadBandTextBox.TabIndex = 9
        '
        'ToEditAnalogTrigger
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditAnalogTrigger, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditAnalogTrigger, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditAnalogTrigger.Location = New System.Drawing.Point(621, 427)
        Me.ToEditAnalogTrigger.Name = "ToEditAnalogTrigger"
        Me.HelpProvider1.SetShowHelp(Me.ToEditAnalogTrigger, True)
        Me.ToEditAnalogTrigger.Size = New System.Drawing.Size(88, 23)
        Me.ToEditAnalogTrigger.TabIndex = 8
        Me.ToEditAnalogTrigger.Text = "Next"
        Me.ToEditAnalogTrigger.UseVisualStyleBackColor = True
        '
        'EditFreqCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditFreqCancelBtn, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditFreqCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditFreqCancelBtn.Location = New System.Drawing.Point(522, 427)
        Me.EditFreqCancelBtn.Name = "EditFreqCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditFreqCancelBtn, True)
        Me.EditFreqCancelBtn.Size = New System.Drawing.Size(93, 23)
        Me.EditFreqCancelBtn.TabIndex = 7
        Me.EditFreqCancelBtn.Text = "Cancel"
        Me.EditFreqCancelBtn.UseVisualStyleBackColor = True
        '
        'Minduration
        '
        Me.Minduration.AutoSize = True
        Me.Minduration.Location = New System.Drawing.Point(52, 285)
        Me.Minduration.Name = "Minduration"
        Me.Minduration.Size = New System.Drawing.Size(106, 13)
        Me.Minduration.TabIndex = 6
        Me.Minduration.Text = "Min Duration (msecs)"
        '
        'DeviationFortrigger
        '
        Me.DeviationFortrigger.AutoSize = True
        Me.DeviationFortrigger.Location = New System.Drawing.Point(52, 246)
        Me.DeviationFortrigger.Name = "DeviationFortrigger"
        Me.DeviationFortrigger.Size = New System.Drawing.Size(128, 13)
        Me.DeviationFortrigger.TabIndex = 5
        Me.DeviationFortrigger.Text = "Deviation For Trigger (Hz)"
        '
        'RecloseHoldoff
        '
        Me.RecloseHoldoff.AutoSize = True
        Me.RecloseHoldoff.Location = New System.Drawing.Point(52, 206)
        Me.RecloseHoldoff.Name = "RecloseHoldoff"
        Me.RecloseHoldoff.Size = New System.Drawing.Size(127, 13)
        Me.RecloseHoldoff.TabIndex = 4
        Me.RecloseHoldoff.Text = "Reclose Hold Off (msecs)"
        '
        'DeadBandUpperlimit
        '
        Me.DeadBandUpperlimit.AutoSize = True
        Me.DeadBandUpperlimit.Location = New System.Drawing.Point(52, 167)
        Me.DeadBandUpperlimit.Name = "DeadBandUpperlimit"
        Me.DeadBandUpperlimit.Size = New System.Drawing.Size(148, 13)
        Me.DeadBandUpperlimit.TabIndex = 3
        Me.DeadBandUpperlimit.Text = "Dead Band Upper Limit (volts)"
        '
        'TriggerActionTxtbox
        '
        Me.TriggerActionTxtbox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.TriggerActionTxtbox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TriggerActionTxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TriggerActionTxtbox.Location = New System.Drawing.Point(111, 117)
        Me.TriggerActionTxtbox.Name = "TriggerActionTxtbox"
        Me.TriggerActionTxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.TriggerActionTxtbox, True)
        Me.TriggerActionTxtbox.Size = New System.Drawing.Size(313, 20)
        Me.TriggerActionTxtbox.TabIndex = 2
        '
        'IdentTxt
        '
        Me.IdentTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.IdentTxt, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IdentTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.IdentTxt.Location = New System.Drawing.Point(111, 67)
        Me.IdentTxt.Name = "IdentTxt"
        Me.IdentTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.IdentTxt, True)
        Me.IdentTxt.Size = New System.Drawing.Size(313, 20)
        Me.IdentTxt.TabIndex = 1
        '
        'BoardTxt
        '
        Me.BoardTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HelpProvider1.SetHelpKeyword(Me.BoardTxt, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardTxt, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardTxt.Location = New System.Drawing.Point(111, 22)
        Me.BoardTxt.Name = "BoardTxt"
        Me.BoardTxt.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardTxt, True)
        Me.BoardTxt.Size = New System.Drawing.Size(313, 20)
        Me.BoardTxt.TabIndex = 0
        '
        'AnalogTriggerinfoTab
        '
        Me.AnalogTriggerinfoTab.Controls.Add(Me.EditAnalogTriggerInformationPanel)
        Me.AnalogTriggerinfoTab.Location = New System.Drawing.Point(4, 22)
        Me.AnalogTriggerinfoTab.Name = "AnalogTriggerinfoTab"
        Me.AnalogTriggerinfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.AnalogTriggerinfoTab.Size = New System.Drawing.Size(754, 464)
        Me.AnalogTriggerinfoTab.TabIndex = 0
        Me.AnalogTriggerinfoTab.Text = "Analog Trigger Information"
        Me.AnalogTriggerinfoTab.UseVisualStyleBackColor = True
        '
        'EditAnalogTriggerInformationPanel
        '
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.EditAnalog)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.AnalogTriggerInfoCancelBtn)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.ToEditFreqTriggerBtn)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.AnalogTriggerGroupBox)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.AnalogNextDpmBtn)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.AnalogSetFreqBtn)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.AnalogPrevDpmBtn)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.BoardfreTriggerTxtbox)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.AnalogTriggerLV)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.DspcyclesTextbox)
        Me.EditAnalogTriggerInformationPanel.Controls.Add(Me.BoarddisplayTextbox)
        Me.HelpProvider1.SetHelpKeyword(Me.EditAnalogTriggerInformationPanel, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditAnalogTriggerInformationPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditAnalogTriggerInformationPanel.Location = New System.Drawing.Point(3, 3)
        Me.EditAnalogTriggerInformationPanel.Name = "EditAnalogTriggerInformationPanel"
        Me.HelpProvider1.SetShowHelp(Me.EditAnalogTriggerInformationPanel, True)
        Me.EditAnalogTriggerInformationPanel.Size = New System.Drawing.Size(758, 458)
        Me.EditAnalogTriggerInformationPanel.TabIndex = 1
        '
        'EditAnalog
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditAnalog, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditAnalog, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditAnalog.Location = New System.Drawing.Point(438, 427)
        Me.EditAnalog.Name = "EditAnalog"
        Me.HelpProvider1.SetShowHelp(Me.EditAnalog, True)
        Me.EditAnalog.Size = New System.Drawing.Size(114, 23)
        Me.EditAnalog.TabIndex = 10
        Me.EditAnalog.Text = "Edit Analog Trigger"
        Me.EditAnalog.UseVisualStyleBackColor = True
        '
        'AnalogTriggerInfoCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.AnalogTriggerInfoCancelBtn, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnalogTriggerInfoCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnalogTriggerInfoCancelBtn.Location = New System.Drawing.Point(568, 427)
        Me.AnalogTriggerInfoCancelBtn.Name = "AnalogTriggerInfoCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.AnalogTriggerInfoCancelBtn, True)
        Me.AnalogTriggerInfoCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.AnalogTriggerInfoCancelBtn.TabIndex = 9
        Me.AnalogTriggerInfoCancelBtn.Text = "Cancel"
        Me.AnalogTriggerInfoCancelBtn.UseVisualStyleBackColor = True
        '
        'ToEditFreqTriggerBtn
        '
        Me.ToEditFreqTriggerBtn.Enabled = False
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditFreqTriggerBtn, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditFreqTriggerBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditFreqTriggerBtn.Location = New System.Drawing.Point(662, 427)
        Me.ToEditFreqTriggerBtn.Name = "ToEditFreqTriggerBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToEditFreqTriggerBtn, True)
        Me.ToEditFreqTriggerBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditFreqTriggerBtn.TabIndex = 8
        Me.ToEditFreqTriggerBtn.Text = "Next"
        Me.ToEditFreqTriggerBtn.UseVisualStyleBackColor = True
        Me.ToEditFreqTriggerBtn.Visible = False
        '
        'AnalogTriggerGroupBox
        '
        Me.AnalogTriggerGroupBox.Controls.Add(Me.TriggerOffLoseBlockingRadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.TriggerOffSaveSettingsRadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.AMPS3RadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.AMPS1RadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.DCVOLTSXRadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.VOLTS3XRadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.VOLTS3RadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.VOLTS1XRadioBtn)
        Me.AnalogTriggerGroupBox.Controls.Add(Me.VOLTS1RadioBtn)
        Me.AnalogTriggerGroupBox.Location = New System.Drawing.Point(617, 21)
        Me.AnalogTriggerGroupBox.Name = "AnalogTriggerGroupBox"
        Me.AnalogTriggerGroupBox.Size = New System.Drawing.Size(131, 379)
        Me.AnalogTriggerGroupBox.TabIndex = 7
        Me.AnalogTriggerGroupBox.TabStop = False
        Me.AnalogTriggerGroupBox.Text = "Select Trigger Type"
        '
        'TriggerOffLoseBlockingRadioBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TriggerOffLoseBlockingRadioBtn, "TurningTriggersOff.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TriggerOffLoseBlockingRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.TriggerOffLoseBlockingRadioBtn.Location = New System.Drawing.Point(6, 325)
        Me.TriggerOffLoseBlockingRadioBtn.Name = "TriggerOffLoseBlockingRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.TriggerOffLoseBlockingRadioBtn, True)
        Me.TriggerOffLoseBlockingRadioBtn.Size = New System.Drawing.Size(132, 47)
        Me.TriggerOffLoseBlockingRadioBtn.TabIndex = 8
        Me.TriggerOffLoseBlockingRadioBtn.TabStop = True
        Me.TriggerOffLoseBlockingRadioBtn.Text = "TRIGGER OFF LOSE " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "BLOCKING AND " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "OP LIMITER"
        Me.TriggerOffLoseBlockingRadioBtn.UseVisualStyleBackColor = True
        '
        'TriggerOffSaveSettingsRadioBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TriggerOffSaveSettingsRadioBtn, "TurningTriggersOff.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TriggerOffSaveSettingsRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.TriggerOffSaveSettingsRadioBtn.Location = New System.Drawing.Point(6, 289)
        Me.TriggerOffSaveSettingsRadioBtn.Name = "TriggerOffSaveSettingsRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.TriggerOffSaveSettingsRadioBtn, True)
        Me.TriggerOffSaveSettingsRadioBtn.Size = New System.Drawing.Size(120, 30)
        Me.TriggerOffSaveSettingsRadioBtn.TabIndex = 7
        Me.TriggerOffSaveSettingsRadioBtn.TabStop = True
        Me.TriggerOffSaveSettingsRadioBtn.Text = "TRIGGER OFF" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "SAVE SETTINGS"
        Me.TriggerOffSaveSettingsRadioBtn.UseVisualStyleBackColor = True
        '
        'AMPS3RadioBtn
        '
        Me.AMPS3RadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.AMPS3RadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AMPS3RadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.AMPS3RadioBtn.Location = New System.Drawing.Point(6, 251)
        Me.AMPS3RadioBtn.Name = "AMPS3RadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.AMPS3RadioBtn, True)
        Me.AMPS3RadioBtn.Size = New System.Drawing.Size(61, 17)
        Me.AMPS3RadioBtn.TabIndex = 6
        Me.AMPS3RadioBtn.TabStop = True
        Me.AMPS3RadioBtn.Text = "AMPS3"
        Me.AMPS3RadioBtn.UseVisualStyleBackColor = True
        '
        'AMPS1RadioBtn
        '
        Me.AMPS1RadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.AMPS1RadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AMPS1RadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.AMPS1RadioBtn.Location = New System.Drawing.Point(6, 215)
        Me.AMPS1RadioBtn.Name = "AMPS1RadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.AMPS1RadioBtn, True)
        Me.AMPS1RadioBtn.Size = New System.Drawing.Size(61, 17)
        Me.AMPS1RadioBtn.TabIndex = 5
        Me.AMPS1RadioBtn.TabStop = True
        Me.AMPS1RadioBtn.Text = "AMPS1"
        Me.AMPS1RadioBtn.UseVisualStyleBackColor = True
        '
        'DCVOLTSXRadioBtn
        '
        Me.DCVOLTSXRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.DCVOLTSXRadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DCVOLTSXRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.DCVOLTSXRadioBtn.Location = New System.Drawing.Point(6, 178)
        Me.DCVOLTSXRadioBtn.Name = "DCVOLTSXRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.DCVOLTSXRadioBtn, True)
        Me.DCVOLTSXRadioBtn.Size = New System.Drawing.Size(82, 17)
        Me.DCVOLTSXRadioBtn.TabIndex = 4
        Me.DCVOLTSXRadioBtn.TabStop = True
        Me.DCVOLTSXRadioBtn.Text = "DCVOLTSX"
        Me.DCVOLTSXRadioBtn.UseVisualStyleBackColor = True
        '
        'VOLTS3XRadioBtn
        '
        Me.VOLTS3XRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.VOLTS3XRadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.VOLTS3XRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.VOLTS3XRadioBtn.Location = New System.Drawing.Point(6, 137)
        Me.VOLTS3XRadioBtn.Name = "VOLTS3XRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.VOLTS3XRadioBtn, True)
        Me.VOLTS3XRadioBtn.Size = New System.Drawing.Size(73, 17)
        Me.VOLTS3XRadioBtn.TabIndex = 3
        Me.VOLTS3XRadioBtn.TabStop = True
        Me.VOLTS3XRadioBtn.Text = "VOLTS3X"
        Me.VOLTS3XRadioBtn.UseVisualStyleBackColor = True
        '
        'VOLTS3RadioBtn
        '
        Me.VOLTS3RadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.VOLTS3RadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.VOLTS3RadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.VOLTS3RadioBtn.Location = New System.Drawing.Point(6, 104)
        Me.VOLTS3RadioBtn.Name = "VOLTS3RadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.VOLTS3RadioBtn, True)
        Me.VOLTS3RadioBtn.Size = New System.Drawing.Size(66, 17)
        Me.VOLTS3RadioBtn.TabIndex = 2
        Me.VOLTS3RadioBtn.TabStop = True
        Me.VOLTS3RadioBtn.Text = "VOLTS3"
        Me.VOLTS3RadioBtn.UseVisualStyleBackColor = True
        '
        'VOLTS1XRadioBtn
        '
        Me.VOLTS1XRadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.VOLTS1XRadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.VOLTS1XRadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.VOLTS1XRadioBtn.Location = New System.Drawing.Point(6, 67)
        Me.VOLTS1XRadioBtn.Name = "VOLTS1XRadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.VOLTS1XRadioBtn, True)
        Me.VOLTS1XRadioBtn.Size = New System.Drawing.Size(73, 17)
        Me.VOLTS1XRadioBtn.TabIndex = 1
        Me.VOLTS1XRadioBtn.TabStop = True
        Me.VOLTS1XRadioBtn.Text = "VOLTS1X"
        Me.VOLTS1XRadioBtn.UseVisualStyleBackColor = True
        '
        'VOLTS1RadioBtn
        '
        Me.VOLTS1RadioBtn.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.VOLTS1RadioBtn, "TriggerTypes.html")
        Me.HelpProvider1.SetHelpNavigator(Me.VOLTS1RadioBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.VOLTS1RadioBtn.Location = New System.Drawing.Point(6, 28)
        Me.VOLTS1RadioBtn.Name = "VOLTS1RadioBtn"
        Me.HelpProvider1.SetShowHelp(Me.VOLTS1RadioBtn, True)
        Me.VOLTS1RadioBtn.Size = New System.Drawing.Size(66, 17)
        Me.VOLTS1RadioBtn.TabIndex = 0
        Me.VOLTS1RadioBtn.TabStop = True
        Me.VOLTS1RadioBtn.Text = "VOLTS1"
        Me.VOLTS1RadioBtn.UseVisualStyleBackColor = True
        '
        'AnalogNextDpmBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.AnalogNextDpmBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnalogNextDpmBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnalogNextDpmBtn.Location = New System.Drawing.Point(223, 427)
        Me.AnalogNextDpmBtn.Name = "AnalogNextDpmBtn"
        Me.HelpProvider1.SetShowHelp(Me.AnalogNextDpmBtn, True)
        Me.AnalogNextDpmBtn.Size = New System.Drawing.Size(88, 23)
        Me.AnalogNextDpmBtn.TabIndex = 6
        Me.AnalogNextDpmBtn.Text = "Next DPM"
        Me.AnalogNextDpmBtn.UseVisualStyleBackColor = True
        '
        'AnalogSetFreqBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.AnalogSetFreqBtn, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnalogSetFreqBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnalogSetFreqBtn.Location = New System.Drawing.Point(334, 427)
        Me.AnalogSetFreqBtn.Name = "AnalogSetFreqBtn"
        Me.HelpProvider1.SetShowHelp(Me.AnalogSetFreqBtn, True)
        Me.AnalogSetFreqBtn.Size = New System.Drawing.Size(88, 23)
        Me.AnalogSetFreqBtn.TabIndex = 5
        Me.AnalogSetFreqBtn.Text = "Set Freq. Trig"
        Me.AnalogSetFreqBtn.UseVisualStyleBackColor = True
        '
        'AnalogPrevDpmBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.AnalogPrevDpmBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnalogPrevDpmBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnalogPrevDpmBtn.Location = New System.Drawing.Point(71, 427)
        Me.AnalogPrevDpmBtn.Name = "AnalogPrevDpmBtn"
        Me.HelpProvider1.SetShowHelp(Me.AnalogPrevDpmBtn, True)
        Me.AnalogPrevDpmBtn.Size = New System.Drawing.Size(88, 23)
        Me.AnalogPrevDpmBtn.TabIndex = 4
        Me.AnalogPrevDpmBtn.Text = "Prev DPM"
        Me.AnalogPrevDpmBtn.UseVisualStyleBackColor = True
        '
        'BoardfreTriggerTxtbox
        '
        Me.BoardfreTriggerTxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.BoardfreTriggerTxtbox, "SetAFrequencyTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardfreTriggerTxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardfreTriggerTxtbox.Location = New System.Drawing.Point(223, 401)
        Me.BoardfreTriggerTxtbox.Name = "BoardfreTriggerTxtbox"
        Me.BoardfreTriggerTxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardfreTriggerTxtbox, True)
        Me.BoardfreTriggerTxtbox.Size = New System.Drawing.Size(271, 20)
        Me.BoardfreTriggerTxtbox.TabIndex = 3
        '
        'AnalogTriggerLV
        '
        Me.AnalogTriggerLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GLabel, Me.Triggeraction, Me.BlockingDig1, Me.BlockingDig2, Me.OperationLimiter, Me.Type, Me.Group, Me.Phase})
        Me.AnalogTriggerLV.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.AnalogTriggerLV, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnalogTriggerLV, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnalogTriggerLV.HideSelection = False
        Me.AnalogTriggerLV.Location = New System.Drawing.Point(3, 88)
        Me.AnalogTriggerLV.MultiSelect = False
        Me.AnalogTriggerLV.Name = "AnalogTriggerLV"
        Me.HelpProvider1.SetShowHelp(Me.AnalogTriggerLV, True)
        Me.AnalogTriggerLV.Size = New System.Drawing.Size(610, 305)
        Me.AnalogTriggerLV.TabIndex = 2
        Me.AnalogTriggerLV.UseCompatibleStateImageBehavior = False
        Me.AnalogTriggerLV.View = System.Windows.Forms.View.Details
        '
        'GLabel
        '
        Me.GLabel.Text = "Graph Label"
        Me.GLabel.Width = 90
        '
        'Triggeraction
        '
        Me.Triggeraction.Text = "Trigger Type"
        Me.Triggeraction.Width = 90
        '
        'BlockingDig1
        '
        Me.BlockingDig1.Text = "Blocking DIG1 "
        Me.BlockingDig1.Width = 90
        '
        'BlockingDig2
        '
        Me.BlockingDig2.Text = "Blocking DIG2"
        Me.BlockingDig2.Width = 90
        '
        'OperationLimiter
        '
        Me.OperationLimiter.Text = "Operation Limiter"
        Me.OperationLimiter.Width = 95
        '
        'Type
        '
        Me.Type.Text = "Type"
        Me.Type.Width = 40
        '
        'Group
        '
        Me.Group.Text = "Group"
        Me.Group.Width = 50
        '
        'Phase
        '
        Me.Phase.Text = "Phase"
        '
        'DspcyclesTextbox
        '
        Me.DspcyclesTextbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DspcyclesTextbox, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DspcyclesTextbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DspcyclesTextbox.Location = New System.Drawing.Point(3, 62)
        Me.DspcyclesTextbox.Name = "DspcyclesTextbox"
        Me.DspcyclesTextbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DspcyclesTextbox, True)
        Me.DspcyclesTextbox.Size = New System.Drawing.Size(560, 20)
        Me.DspcyclesTextbox.TabIndex = 1
        '
        'BoarddisplayTextbox
        '
        Me.BoarddisplayTextbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.BoarddisplayTextbox, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoarddisplayTextbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoarddisplayTextbox.Location = New System.Drawing.Point(223, 21)
        Me.BoarddisplayTextbox.Name = "BoarddisplayTextbox"
        Me.BoarddisplayTextbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoarddisplayTextbox, True)
        Me.BoarddisplayTextbox.Size = New System.Drawing.Size(271, 20)
        Me.BoarddisplayTextbox.TabIndex = 0
        '
        'AnalogTriggerInfoTabCtl
        '
        Me.AnalogTriggerInfoTabCtl.Controls.Add(Me.AnalogTriggerinfoTab)
        Me.AnalogTriggerInfoTabCtl.Controls.Add(Me.EditFreqtriggerTab)
        Me.AnalogTriggerInfoTabCtl.Controls.Add(Me.EdtTypeGrouphPhaseTab)
        Me.HelpProvider1.SetHelpKeyword(Me.AnalogTriggerInfoTabCtl, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AnalogTriggerInfoTabCtl, System.Windows.Forms.HelpNavigator.Topic)
        Me.AnalogTriggerInfoTabCtl.Location = New System.Drawing.Point(19, 37)
        Me.AnalogTriggerInfoTabCtl.Name = "AnalogTriggerInfoTabCtl"
        Me.AnalogTriggerInfoTabCtl.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.AnalogTriggerInfoTabCtl, True)
        Me.AnalogTriggerInfoTabCtl.Size = New System.Drawing.Size(762, 490)
        Me.AnalogTriggerInfoTabCtl.TabIndex = 3
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'EditAnalogTriggerInfoUserCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AnalogTriggerInfoTabCtl)
        Me.HelpProvider1.SetHelpKeyword(Me, "EditAnalogTrigger.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "EditAnalogTriggerInfoUserCtl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(784, 594)
        Me.EdtTypeGrouphPhaseTab.ResumeLayout(False)
        Me.EditTypeGroupPhasePanel.ResumeLayout(False)
        Me.EditTypeGroupPhasePanel.PerformLayout()
        Me.EditFreqtriggerTab.ResumeLayout(False)
        Me.EditFreqTriggerPanel.ResumeLayout(False)
        Me.EditFreqTriggerPanel.PerformLayout()
        Me.AnalogTriggerinfoTab.ResumeLayout(False)
        Me.EditAnalogTriggerInformationPanel.ResumeLayout(False)
        Me.EditAnalogTriggerInformationPanel.PerformLayout()
        Me.AnalogTriggerGroupBox.ResumeLayout(False)
        Me.AnalogTriggerGroupBox.PerformLayout()
        Me.AnalogTriggerInfoTabCtl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
