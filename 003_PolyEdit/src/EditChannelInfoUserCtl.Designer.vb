<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditChannelInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    'Component overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ChannelInfoTabCtl = New System.Windows.Forms.TabControl
        Me.ChannelinfoTab = New System.Windows.Forms.TabPage
        Me.ChannelInfoPanel = New System.Windows.Forms.Panel
        Me.ToCalibrationDataBtn = New System.Windows.Forms.Button
        Me.ChannelInfoCancelBtn = New System.Windows.Forms.Button
        Me.ToEditChNameBtn = New System.Windows.Forms.Button
        Me.BoardinformTxtbox = New System.Windows.Forms.TextBox
        Me.ChannelNextDpmBtn = New System.Windows.Forms.Button
        Me.ChannelPrevDpmBtn = New System.Windows.Forms.Button
        Me.ChannelInfoLV1 = New System.Windows.Forms.ListView
        Me.GraLabel = New System.Windows.Forms.ColumnHeader
        Me.CTPTRATIOP = New System.Windows.Forms.ColumnHeader
        Me.CTPTRATIOS = New System.Windows.Forms.ColumnHeader
        Me.DECPT = New System.Windows.Forms.ColumnHeader
        Me.CalibrationS = New System.Windows.Forms.ColumnHeader
        Me.CalibrationP = New System.Windows.Forms.ColumnHeader
        Me.AnalogChannelConfig = New System.Windows.Forms.Label
        Me.ChannelInfoLV = New System.Windows.Forms.ListView
        Me.InputDesc = New System.Windows.Forms.ColumnHeader
        Me.GraphLab = New System.Windows.Forms.ColumnHeader
        Me.Graphunits = New System.Windows.Forms.ColumnHeader
        Me.AnalogNames = New System.Windows.Forms.Label
        Me.EditChannelnameTab = New System.Windows.Forms.TabPage
        Me.EditChannelNamePanel = New System.Windows.Forms.Panel
        Me.ApplyBtn = New System.Windows.Forms.Button
        Me.GUnitsTxtBox = New System.Windows.Forms.TextBox
        Me.GunitsLbl = New System.Windows.Forms.Label
        Me.EditChannelCancelBtn = New System.Windows.Forms.Button
        Me.NextChannelBtn = New System.Windows.Forms.Button
        Me.PrevChannelBtn = New System.Windows.Forms.Button
        Me.GraphLabelTextBox = New System.Windows.Forms.TextBox
        Me.InputDescriptionTextBox = New System.Windows.Forms.TextBox
        Me.Graphlabel = New System.Windows.Forms.Label
        Me.Inputdescription = New System.Windows.Forms.Label
        Me.CalibrationDataPanelTab = New System.Windows.Forms.TabPage
        Me.ApplyCalibBtn = New System.Windows.Forms.Button
        Me.EditAnalogTriggerInfoBtn = New System.Windows.Forms.Button
        Me.CalibrationCancelBtn = New System.Windows.Forms.Button
        Me.PrimaryCalibrTextBox = New System.Windows.Forms.TextBox
        Me.SecondaryCalibrTextBox = New System.Windows.Forms.TextBox
        Me.MoveDecimalTextBox = New System.Windows.Forms.TextBox
        Me.CTPTSecondaryTextBox = New System.Windows.Forms.TextBox
        Me.CTPTPrimaryTextBox = New System.Windows.Forms.TextBox
        Me.Primarycalibration = New System.Windows.Forms.Label
        Me.Secondarycalibration = New System.Windows.Forms.Label
        Me.MoveDecimalpoint = New System.Windows.Forms.Label
        Me.CTPTsecondary = New System.Windows.Forms.Label
        Me.CTPTprimary = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ChannelInfoTabCtl.SuspendLayout()
        Me.ChannelinfoTab.SuspendLayout()
        Me.ChannelInfoPanel.SuspendLayout()
        Me.EditChannelnameTab.SuspendLayout()
        Me.EditChannelNamePanel.SuspendLayout()
        Me.CalibrationDataPanelTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChannelInfoTabCtl
        '
        Me.ChannelInfoTabCtl.Controls.Add(Me.ChannelinfoTab)
        Me.ChannelInfoTabCtl.Controls.Add(Me.EditChannelnameTab)
        Me.ChannelInfoTabCtl.Controls.Add(Me.CalibrationDataPanelTab)
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelInfoTabCtl, "EditChannelInformation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelInfoTabCtl, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelInfoTabCtl.Location = New System.Drawing.Point(11, 34)
        Me.ChannelInfoTabCtl.Name = "ChannelInfoTabCtl"
        Me.ChannelInfoTabCtl.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.ChannelInfoTabCtl, True)
        Me.ChannelInfoTabCtl.Size = New System.Drawing.Size(773, 496)
        Me.ChannelInfoTabCtl.TabIndex = 0
        '
        'ChannelinfoTab
        '
        Me.ChannelinfoTab.Controls.Add(Me.ChannelInfoPanel)
        Me.ChannelinfoTab.Location = New System.Drawing.Point(4, 22)
        Me.ChannelinfoTab.Name = "ChannelinfoTab"
        Me.ChannelinfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ChannelinfoTab.Size = New System.Drawing.Size(765, 470)
        Me.ChannelinfoTab.TabIndex = 0
        Me.ChannelinfoTab.Text = "Channel Information"
        Me.ChannelinfoTab.UseVisualStyleBackColor = True
        '
        'ChannelInfoPanel
        '
        Me.ChannelInfoPanel.Controls.Add(Me.ToCalibrationDataBtn)
        Me.ChannelInfoPanel.Controls.Add(Me.ChannelInfoCancelBtn)
        Me.ChannelInfoPanel.Controls.Add(Me.ToEditChNameBtn)
        Me.ChannelInfoPanel.Controls.Add(Me.BoardinformTxtbox)
        Me.ChannelInfoPanel.Controls.Add(Me.ChannelNextDpmBtn)
        Me.ChannelInfoPanel.Controls.Add(Me.ChannelPrevDpmBtn)
        Me.ChannelInfoPanel.Controls.Add(Me.ChannelInfoLV1)
        Me.ChannelInfoPanel.Controls.Add(Me.AnalogChannelConfig)
        Me.ChannelInfoPanel.Controls.Add(Me.ChannelInfoLV)
        Me.ChannelInfoPanel.Controls.Add(Me.AnalogNames)
        Me.ChannelInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelInfoPanel, "ChannelInformation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelInfoPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelInfoPanel.Location = New System.Drawing.Point(3, 3)
        Me.ChannelInfoPanel.Name = "ChannelInfoPanel"
        Me.HelpProvider1.SetShowHelp(Me.ChannelInfoPanel, True)
        Me.ChannelInfoPanel.Size = New System.Drawing.Size(759, 464)
        Me.ChannelInfoPanel.TabIndex = 1
        '
        'ToCalibrationDataBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToCalibrationDataBtn, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToCalibrationDataBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToCalibrationDataBtn.Location = New System.Drawing.Point(595, 429)
        Me.ToCalibrationDataBtn.Name = "ToCalibrationDataBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToCalibrationDataBtn, True)
        Me.ToCalibrationDataBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToCalibrationDataBtn.TabIndex = 9
        Me.ToCalibrationDataBtn.Text = "Edit Config"
        Me.ToCalibrationDataBtn.UseVisualStyleBackColor = True
        '
        'ChannelInfoCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelInfoCancelBtn, "EditChannelInformation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelInfoCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelInfoCancelBtn.Location = New System.Drawing.Point(689, 429)
        Me.ChannelInfoCancelBtn.Name = "ChannelInfoCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.ChannelInfoCancelBtn, True)
        Me.ChannelInfoCancelBtn.Size = New System.Drawing.Size(67, 23)
        Me.ChannelInfoCancelBtn.TabIndex = 8
        Me.ChannelInfoCancelBtn.Text = "Cancel"
        Me.ChannelInfoCancelBtn.UseVisualStyleBackColor = True
        '
        'ToEditChNameBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToEditChNameBtn, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToEditChNameBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToEditChNameBtn.Location = New System.Drawing.Point(595, 220)
        Me.ToEditChNameBtn.Name = "ToEditChNameBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToEditChNameBtn, True)
        Me.ToEditChNameBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToEditChNameBtn.TabIndex = 7
        Me.ToEditChNameBtn.Text = "Edit Channel"
        Me.ToEditChNameBtn.UseVisualStyleBackColor = True
        '
        'BoardinformTxtbox
        '
        Me.BoardinformTxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.BoardinformTxtbox, "EditChannelInformation.html")
        Me.HelpProvider1.SetHelpNavigator(Me.BoardinformTxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.BoardinformTxtbox.Location = New System.Drawing.Point(234, 429)
        Me.BoardinformTxtbox.Name = "BoardinformTxtbox"
        Me.BoardinformTxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.BoardinformTxtbox, True)
        Me.BoardinformTxtbox.Size = New System.Drawing.Size(101, 20)
        Me.BoardinformTxtbox.TabIndex = 6
        '
        'ChannelNextDpmBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelNextDpmBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelNextDpmBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelNextDpmBtn.Location = New System.Drawing.Point(372, 427)
        Me.ChannelNextDpmBtn.Name = "ChannelNextDpmBtn"
        Me.HelpProvider1.SetShowHelp(Me.ChannelNextDpmBtn, True)
        Me.ChannelNextDpmBtn.Size = New System.Drawing.Size(88, 23)
        Me.ChannelNextDpmBtn.TabIndex = 5
        Me.ChannelNextDpmBtn.Text = "Next DPM"
        Me.ChannelNextDpmBtn.UseVisualStyleBackColor = True
        '
        'ChannelPrevDpmBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelPrevDpmBtn, "NextPreviousDPM.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelPrevDpmBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelPrevDpmBtn.Location = New System.Drawing.Point(96, 427)
        Me.ChannelPrevDpmBtn.Name = "ChannelPrevDpmBtn"
        Me.HelpProvider1.SetShowHelp(Me.ChannelPrevDpmBtn, True)
        Me.ChannelPrevDpmBtn.Size = New System.Drawing.Size(88, 23)
        Me.ChannelPrevDpmBtn.TabIndex = 4
        Me.ChannelPrevDpmBtn.Text = "Prev DPM"
        Me.ChannelPrevDpmBtn.UseVisualStyleBackColor = True
        '
        'ChannelInfoLV1
        '
        Me.ChannelInfoLV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GraLabel, Me.CTPTRATIOP, Me.CTPTRATIOS, Me.DECPT, Me.CalibrationS, Me.CalibrationP})
        Me.ChannelInfoLV1.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelInfoLV1, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelInfoLV1, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelInfoLV1.HideSelection = False
        Me.ChannelInfoLV1.Location = New System.Drawing.Point(34, 249)
        Me.ChannelInfoLV1.MultiSelect = False
        Me.ChannelInfoLV1.Name = "ChannelInfoLV1"
        Me.HelpProvider1.SetShowHelp(Me.ChannelInfoLV1, True)
        Me.ChannelInfoLV1.Size = New System.Drawing.Size(689, 172)
        Me.ChannelInfoLV1.TabIndex = 3
        Me.ChannelInfoLV1.UseCompatibleStateImageBehavior = False
        Me.ChannelInfoLV1.View = System.Windows.Forms.View.Details
        '
        'GraLabel
        '
        Me.GraLabel.Text = "Graph Label"
        Me.GraLabel.Width = 90
        '
        'CTPTRATIOP
        '
        Me.CTPTRATIOP.Text = "CT/PT Ratio Primary"
        Me.CTPTRATIOP.Width = 130
        '
        'CTPTRATIOS
        '
        Me.CTPTRATIOS.Text = "CT/PT Ratio Secondary"
        Me.CTPTRATIOS.Width = 130
        '
        'DECPT
        '
        Me.DECPT.Text = "Dec Pt"
        Me.DECPT.Width = 50
        '
        'CalibrationS
        '
        Me.CalibrationS.Text = "Calibration Secondary"
        Me.CalibrationS.Width = 130
        '
        'CalibrationP
        '
        Me.CalibrationP.Text = "Calibration Primary"
        Me.CalibrationP.Width = 130
        '
        'AnalogChannelConfig
        '
        Me.AnalogChannelConfig.AutoSize = True
        Me.AnalogChannelConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnalogChannelConfig.Location = New System.Drawing.Point(286, 227)
        Me.AnalogChannelConfig.Name = "AnalogChannelConfig"
        Me.AnalogChannelConfig.Size = New System.Drawing.Size(281, 17)
        Me.AnalogChannelConfig.TabIndex = 2
        Me.AnalogChannelConfig.Text = "ANALOG CHANNEL CONFIGURATION"
        '
        'ChannelInfoLV
        '
        Me.ChannelInfoLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.InputDesc, Me.GraphLab, Me.Graphunits})
        Me.ChannelInfoLV.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.ChannelInfoLV, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ChannelInfoLV, System.Windows.Forms.HelpNavigator.Topic)
        Me.ChannelInfoLV.HideSelection = False
        Me.ChannelInfoLV.Location = New System.Drawing.Point(34, 32)
        Me.ChannelInfoLV.MultiSelect = False
        Me.ChannelInfoLV.Name = "ChannelInfoLV"
        Me.HelpProvider1.SetShowHelp(Me.ChannelInfoLV, True)
        Me.ChannelInfoLV.Size = New System.Drawing.Size(689, 177)
        Me.ChannelInfoLV.TabIndex = 1
        Me.ChannelInfoLV.UseCompatibleStateImageBehavior = False
        Me.ChannelInfoLV.View = System.Windows.Forms.View.Details
        '
        'InputDesc
        '
        Me.InputDesc.Text = "Input Description"
        Me.InputDesc.Width = 278
        '
        'GraphLab
        '
        Me.GraphLab.Text = "Graph Label"
        Me.GraphLab.Width = 249
        '
        'Graphunits
        '
        Me.Graphunits.Text = "Graph Units"
        Me.Graphunits.Width = 201
        '
        'AnalogNames
        '
        Me.AnalogNames.AutoSize = True
        Me.AnalogNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnalogNames.Location = New System.Drawing.Point(240, 12)
        Me.AnalogNames.Name = "AnalogNames"
        Me.AnalogNames.Size = New System.Drawing.Size(372, 17)
        Me.AnalogNames.TabIndex = 0
        Me.AnalogNames.Text = "ANALOG / DIGITAL / COUNTER CHANNEL NAMES"
        '
        'EditChannelnameTab
        '
        Me.EditChannelnameTab.Controls.Add(Me.EditChannelNamePanel)
        Me.EditChannelnameTab.Location = New System.Drawing.Point(4, 22)
        Me.EditChannelnameTab.Name = "EditChannelnameTab"
        Me.EditChannelnameTab.Padding = New System.Windows.Forms.Padding(3)
        Me.EditChannelnameTab.Size = New System.Drawing.Size(765, 470)
        Me.EditChannelnameTab.TabIndex = 1
        Me.EditChannelnameTab.Text = "Edit Channel Name"
        Me.EditChannelnameTab.UseVisualStyleBackColor = True
        '
        'EditChannelNamePanel
        '
        Me.EditChannelNamePanel.Controls.Add(Me.ApplyBtn)
        Me.EditChannelNamePanel.Controls.Add(Me.GUnitsTxtBox)
        Me.EditChannelNamePanel.Controls.Add(Me.GunitsLbl)
        Me.EditChannelNamePanel.Controls.Add(Me.EditChannelCancelBtn)
        Me.EditChannelNamePanel.Controls.Add(Me.NextChannelBtn)
        Me.EditChannelNamePanel.Controls.Add(Me.PrevChannelBtn)
        Me.EditChannelNamePanel.Controls.Add(Me.GraphLabelTextBox)
        Me.EditChannelNamePanel.Controls.Add(Me.InputDescriptionTextBox)
        Me.EditChannelNamePanel.Controls.Add(Me.Graphlabel)
        Me.EditChannelNamePanel.Controls.Add(Me.Inputdescription)
        Me.HelpProvider1.SetHelpKeyword(Me.EditChannelNamePanel, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditChannelNamePanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditChannelNamePanel.Location = New System.Drawing.Point(3, 3)
        Me.EditChannelNamePanel.Name = "EditChannelNamePanel"
        Me.HelpProvider1.SetShowHelp(Me.EditChannelNamePanel, True)
        Me.EditChannelNamePanel.Size = New System.Drawing.Size(750, 464)
        Me.EditChannelNamePanel.TabIndex = 1
        '
        'ApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ApplyBtn, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ApplyBtn.Location = New System.Drawing.Point(515, 427)
        Me.ApplyBtn.Name = "ApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.ApplyBtn, True)
        Me.ApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.ApplyBtn.TabIndex = 9
        Me.ApplyBtn.Text = "Apply"
        Me.ApplyBtn.UseVisualStyleBackColor = True
        '
        'GUnitsTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.GUnitsTxtBox, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GUnitsTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.GUnitsTxtBox.Location = New System.Drawing.Point(388, 161)
        Me.GUnitsTxtBox.MaxLength = 8
        Me.GUnitsTxtBox.Name = "GUnitsTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.GUnitsTxtBox, True)
        Me.GUnitsTxtBox.Size = New System.Drawing.Size(174, 20)
        Me.GUnitsTxtBox.TabIndex = 8
        '
        'GunitsLbl
        '
        Me.GunitsLbl.AutoSize = True
        Me.GunitsLbl.Location = New System.Drawing.Point(249, 165)
        Me.GunitsLbl.Name = "GunitsLbl"
        Me.GunitsLbl.Size = New System.Drawing.Size(63, 13)
        Me.GunitsLbl.TabIndex = 7
        Me.GunitsLbl.Text = "Graph Units"
        '
        'EditChannelCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditChannelCancelBtn, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditChannelCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditChannelCancelBtn.Location = New System.Drawing.Point(620, 427)
        Me.EditChannelCancelBtn.Name = "EditChannelCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditChannelCancelBtn, True)
        Me.EditChannelCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditChannelCancelBtn.TabIndex = 6
        Me.EditChannelCancelBtn.Text = "Cancel"
        Me.EditChannelCancelBtn.UseVisualStyleBackColor = True
        '
        'NextChannelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.NextChannelBtn, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.NextChannelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.NextChannelBtn.Location = New System.Drawing.Point(413, 236)
        Me.NextChannelBtn.Name = "NextChannelBtn"
        Me.HelpProvider1.SetShowHelp(Me.NextChannelBtn, True)
        Me.NextChannelBtn.Size = New System.Drawing.Size(130, 23)
        Me.NextChannelBtn.TabIndex = 5
        Me.NextChannelBtn.Text = "Next Channel"
        Me.NextChannelBtn.UseVisualStyleBackColor = True
        '
        'PrevChannelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PrevChannelBtn, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PrevChannelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.PrevChannelBtn.Location = New System.Drawing.Point(254, 236)
        Me.PrevChannelBtn.Name = "PrevChannelBtn"
        Me.HelpProvider1.SetShowHelp(Me.PrevChannelBtn, True)
        Me.PrevChannelBtn.Size = New System.Drawing.Size(130, 23)
        Me.PrevChannelBtn.TabIndex = 4
        Me.PrevChannelBtn.Text = "Prev Channel"
        Me.PrevChannelBtn.UseVisualStyleBackColor = True
        '
        'GraphLabelTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.GraphLabelTextBox, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.GraphLabelTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.GraphLabelTextBox.Location = New System.Drawing.Point(388, 123)
        Me.GraphLabelTextBox.MaxLength = 8
        Me.GraphLabelTextBox.Name = "GraphLabelTextBox"
        Me.HelpProvider1.SetShowHelp(Me.GraphLabelTextBox, True)
        Me.GraphLabelTextBox.Size = New System.Drawing.Size(174, 20)
        Me.GraphLabelTextBox.TabIndex = 3
        '
        'InputDescriptionTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.InputDescriptionTextBox, "ChannelName.html")
        Me.HelpProvider1.SetHelpNavigator(Me.InputDescriptionTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.InputDescriptionTextBox.Location = New System.Drawing.Point(388, 85)
        Me.InputDescriptionTextBox.MaxLength = 29
        Me.InputDescriptionTextBox.Name = "InputDescriptionTextBox"
        Me.HelpProvider1.SetShowHelp(Me.InputDescriptionTextBox, True)
        Me.InputDescriptionTextBox.Size = New System.Drawing.Size(174, 20)
        Me.InputDescriptionTextBox.TabIndex = 2
        '
        'Graphlabel
        '
        Me.Graphlabel.AutoSize = True
        Me.Graphlabel.Location = New System.Drawing.Point(249, 127)
        Me.Graphlabel.Name = "Graphlabel"
        Me.Graphlabel.Size = New System.Drawing.Size(65, 13)
        Me.Graphlabel.TabIndex = 1
        Me.Graphlabel.Text = "Graph Label"
        '
        'Inputdescription
        '
        Me.Inputdescription.AutoSize = True
        Me.Inputdescription.Location = New System.Drawing.Point(249, 89)
        Me.Inputdescription.Name = "Inputdescription"
        Me.Inputdescription.Size = New System.Drawing.Size(87, 13)
        Me.Inputdescription.TabIndex = 0
        Me.Inputdescription.Text = "Input Description"
        '
        'CalibrationDataPanelTab
        '
        Me.CalibrationDataPanelTab.Controls.Add(Me.ApplyCalibBtn)
        Me.CalibrationDataPanelTab.Controls.Add(Me.EditAnalogTriggerInfoBtn)
        Me.CalibrationDataPanelTab.Controls.Add(Me.CalibrationCancelBtn)
        Me.CalibrationDataPanelTab.Controls.Add(Me.PrimaryCalibrTextBox)
        Me.CalibrationDataPanelTab.Controls.Add(Me.SecondaryCalibrTextBox)
        Me.CalibrationDataPanelTab.Controls.Add(Me.MoveDecimalTextBox)
        Me.CalibrationDataPanelTab.Controls.Add(Me.CTPTSecondaryTextBox)
        Me.CalibrationDataPanelTab.Controls.Add(Me.CTPTPrimaryTextBox)
        Me.CalibrationDataPanelTab.Controls.Add(Me.Primarycalibration)
        Me.CalibrationDataPanelTab.Controls.Add(Me.Secondarycalibration)
        Me.CalibrationDataPanelTab.Controls.Add(Me.MoveDecimalpoint)
        Me.CalibrationDataPanelTab.Controls.Add(Me.CTPTsecondary)
        Me.CalibrationDataPanelTab.Controls.Add(Me.CTPTprimary)
        Me.HelpProvider1.SetHelpKeyword(Me.CalibrationDataPanelTab, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibrationDataPanelTab, System.Windows.Forms.HelpNavigator.Topic)
        Me.CalibrationDataPanelTab.Location = New System.Drawing.Point(4, 22)
        Me.CalibrationDataPanelTab.Name = "CalibrationDataPanelTab"
        Me.CalibrationDataPanelTab.Padding = New System.Windows.Forms.Padding(3)
        Me.HelpProvider1.SetShowHelp(Me.CalibrationDataPanelTab, True)
        Me.CalibrationDataPanelTab.Size = New System.Drawing.Size(765, 470)
        Me.CalibrationDataPanelTab.TabIndex = 2
        Me.CalibrationDataPanelTab.Text = "Calibration Data"
        Me.CalibrationDataPanelTab.UseVisualStyleBackColor = True
        '
        'ApplyCalibBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ApplyCalibBtn, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ApplyCalibBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ApplyCalibBtn.Location = New System.Drawing.Point(457, 427)
        Me.ApplyCalibBtn.Name = "ApplyCalibBtn"
        Me.HelpProvider1.SetShowHelp(Me.ApplyCalibBtn, True)
        Me.ApplyCalibBtn.Size = New System.Drawing.Size(88, 23)
        Me.ApplyCalibBtn.TabIndex = 34
        Me.ApplyCalibBtn.Text = "Apply"
        Me.ApplyCalibBtn.UseVisualStyleBackColor = True
        '
        'EditAnalogTriggerInfoBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.EditAnalogTriggerInfoBtn, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.EditAnalogTriggerInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.EditAnalogTriggerInfoBtn.Location = New System.Drawing.Point(660, 427)
        Me.EditAnalogTriggerInfoBtn.Name = "EditAnalogTriggerInfoBtn"
        Me.HelpProvider1.SetShowHelp(Me.EditAnalogTriggerInfoBtn, True)
        Me.EditAnalogTriggerInfoBtn.Size = New System.Drawing.Size(88, 23)
        Me.EditAnalogTriggerInfoBtn.TabIndex = 33
        Me.EditAnalogTriggerInfoBtn.Text = "Next"
        Me.EditAnalogTriggerInfoBtn.UseVisualStyleBackColor = True
        '
        'CalibrationCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.CalibrationCancelBtn, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibrationCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.CalibrationCancelBtn.Location = New System.Drawing.Point(566, 427)
        Me.CalibrationCancelBtn.Name = "CalibrationCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.CalibrationCancelBtn, True)
        Me.CalibrationCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.CalibrationCancelBtn.TabIndex = 32
        Me.CalibrationCancelBtn.Text = "Cancel"
        Me.CalibrationCancelBtn.UseVisualStyleBackColor = True
        '
        'PrimaryCalibrTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PrimaryCalibrTextBox, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PrimaryCalibrTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PrimaryCalibrTextBox.Location = New System.Drawing.Point(410, 256)
        Me.PrimaryCalibrTextBox.Name = "PrimaryCalibrTextBox"
        Me.HelpProvider1.SetShowHelp(Me.PrimaryCalibrTextBox, True)
        Me.PrimaryCalibrTextBox.Size = New System.Drawing.Size(100, 20)
        Me.PrimaryCalibrTextBox.TabIndex = 31
        '
        'SecondaryCalibrTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SecondaryCalibrTextBox, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SecondaryCalibrTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.SecondaryCalibrTextBox.Location = New System.Drawing.Point(410, 216)
        Me.SecondaryCalibrTextBox.Name = "SecondaryCalibrTextBox"
        Me.HelpProvider1.SetShowHelp(Me.SecondaryCalibrTextBox, True)
        Me.SecondaryCalibrTextBox.Size = New System.Drawing.Size(100, 20)
        Me.SecondaryCalibrTextBox.TabIndex = 30
        '
        'MoveDecimalTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MoveDecimalTextBox, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MoveDecimalTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MoveDecimalTextBox.Location = New System.Drawing.Point(410, 171)
        Me.MoveDecimalTextBox.Name = "MoveDecimalTextBox"
        Me.HelpProvider1.SetShowHelp(Me.MoveDecimalTextBox, True)
        Me.MoveDecimalTextBox.Size = New System.Drawing.Size(100, 20)
        Me.MoveDecimalTextBox.TabIndex = 29
        '
        'CTPTSecondaryTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.CTPTSecondaryTextBox, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.CTPTSecondaryTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.CTPTSecondaryTextBox.Location = New System.Drawing.Point(410, 129)
        Me.CTPTSecondaryTextBox.Name = "CTPTSecondaryTextBox"
        Me.HelpProvider1.SetShowHelp(Me.CTPTSecondaryTextBox, True)
        Me.CTPTSecondaryTextBox.Size = New System.Drawing.Size(100, 20)
        Me.CTPTSecondaryTextBox.TabIndex = 28
        '
        'CTPTPrimaryTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.CTPTPrimaryTextBox, "EditConfigurationData.html")
        Me.HelpProvider1.SetHelpNavigator(Me.CTPTPrimaryTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.CTPTPrimaryTextBox.Location = New System.Drawing.Point(410, 80)
        Me.CTPTPrimaryTextBox.Name = "CTPTPrimaryTextBox"
        Me.HelpProvider1.SetShowHelp(Me.CTPTPrimaryTextBox, True)
        Me.CTPTPrimaryTextBox.Size = New System.Drawing.Size(100, 20)
        Me.CTPTPrimaryTextBox.TabIndex = 27
        '
        'Primarycalibration
        '
        Me.Primarycalibration.AutoSize = True
        Me.Primarycalibration.Location = New System.Drawing.Point(253, 259)
        Me.Primarycalibration.Name = "Primarycalibration"
        Me.Primarycalibration.Size = New System.Drawing.Size(93, 13)
        Me.Primarycalibration.TabIndex = 26
        Me.Primarycalibration.Text = "Primary Calibration"
        '
        'Secondarycalibration
        '
        Me.Secondarycalibration.AutoSize = True
        Me.Secondarycalibration.Location = New System.Drawing.Point(253, 219)
        Me.Secondarycalibration.Name = "Secondarycalibration"
        Me.Secondarycalibration.Size = New System.Drawing.Size(110, 13)
        Me.Secondarycalibration.TabIndex = 25
        Me.Secondarycalibration.Text = "Secondary Calibration"
        '
        'MoveDecimalpoint
        '
        Me.MoveDecimalpoint.AutoSize = True
        Me.MoveDecimalpoint.Location = New System.Drawing.Point(253, 174)
        Me.MoveDecimalpoint.Name = "MoveDecimalpoint"
        Me.MoveDecimalpoint.Size = New System.Drawing.Size(102, 13)
        Me.MoveDecimalpoint.TabIndex = 24
        Me.MoveDecimalpoint.Text = "Move Decimal Point"
        '
        'CTPTsecondary
        '
        Me.CTPTsecondary.AutoSize = True
        Me.CTPTsecondary.Location = New System.Drawing.Point(253, 132)
        Me.CTPTsecondary.Name = "CTPTsecondary"
        Me.CTPTsecondary.Size = New System.Drawing.Size(94, 13)
        Me.CTPTsecondary.TabIndex = 23
        Me.CTPTsecondary.Text = "CT/PT Secondary"
        '
        'CTPTprimary
        '
        Me.CTPTprimary.AutoSize = True
        Me.CTPTprimary.Location = New System.Drawing.Point(253, 83)
        Me.CTPTprimary.Name = "CTPTprimary"
        Me.CTPTprimary.Size = New System.Drawing.Size(77, 13)
        Me.CTPTprimary.TabIndex = 22
        Me.CTPTprimary.Text = "CT/PT Primary"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, _
            "POLYEDIT Help.chm")
        '
        'EditChannelInfoUserCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ChannelInfoTabCtl)
        Me.HelpProvider1.SetHelpKeyword(Me, "EditChannelInformation.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "EditChannelInfoUserCtl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(784, 611)
        Me.ChannelInfoTabCtl.ResumeLayout(False)
        Me.ChannelinfoTab.ResumeLayout(False)
        Me.ChannelInfoPanel.ResumeLayout(False)
        Me.ChannelInfoPanel.PerformLayout()
        Me.EditChannelnameTab.ResumeLayout(False)
        Me.EditChannelNamePanel.ResumeLayout(False)
        Me.EditChannelNamePanel.PerformLayout()
        Me.CalibrationDataPanelTab.ResumeLayout(False)
        Me.CalibrationDataPanelTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ChannelInfoTabCtl As System.Windows.Forms.TabControl
    Friend WithEvents ChannelinfoTab As System.Windows.Forms.TabPage
    Friend WithEvents EditChannelnameTab As System.Windows.Forms.TabPage
    Friend WithEvents ChannelInfoPanel As System.Windows.Forms.Panel
    Friend WithEvents ToEditChNameBtn As System.Windows.Forms.Button
    Friend WithEvents BoardinformTxtbox As System.Windows.Forms.TextBox
    Friend WithEvents ChannelNextDpmBtn As System.Windows.Forms.Button
    Friend WithEvents ChannelPrevDpmBtn As System.Windows.Forms.Button
    Friend WithEvents ChannelInfoLV1 As System.Windows.Forms.ListView
    Friend WithEvents GraLabel As System.Windows.Forms.ColumnHeader
    Friend WithEvents CTPTRATIOP As System.Windows.Forms.ColumnHeader
    Friend WithEvents CTPTRATIOS As System.Windows.Forms.ColumnHeader
    Friend WithEvents DECPT As System.Windows.Forms.ColumnHeader
    Friend WithEvents AnalogChannelConfig As System.Windows.Forms.Label
    Friend WithEvents ChannelInfoLV As System.Windows.Forms.ListView
    Friend WithEvents InputDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents GraphLab As System.Windows.Forms.ColumnHeader
    Friend WithEvents Graphunits As System.Windows.Forms.ColumnHeader
    Friend WithEvents AnalogNames As System.Windows.Forms.Label
    Friend WithEvents EditChannelNamePanel As System.Windows.Forms.Panel
    Friend WithEvents EditChannelCancelBtn As System.Windows.Forms.Button
    Friend WithEvents NextChannelBtn As System.Windows.Forms.Button
    Friend WithEvents PrevChannelBtn As System.Windows.Forms.Button
    Friend WithEvents GraphLabelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InputDescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Graphlabel As System.Windows.Forms.Label
    Friend WithEvents Inputdescription As System.Windows.Forms.Label
    Friend WithEvents CalibrationDataPanelTab As System.Windows.Forms.TabPage
    Friend WithEvents EditAnalogTriggerInfoBtn As System.Windows.Forms.Button
    Friend WithEvents CalibrationCancelBtn As System.Windows.Forms.Button
    Friend WithEvents PrimaryCalibrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondaryCalibrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MoveDecimalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CTPTSecondaryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CTPTPrimaryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Primarycalibration As System.Windows.Forms.Label
    Friend WithEvents Secondarycalibration As System.Windows.Forms.Label
    Friend WithEvents MoveDecimalpoint As System.Windows.Forms.Label
    Friend WithEvents CTPTsecondary As System.Windows.Forms.Label
    Friend WithEvents CTPTprimary As System.Windows.Forms.Label
    Friend WithEvents ChannelInfoCancelBtn As System.Windows.Forms.Button
    Friend WithEvents ToCalibrationDataBtn As System.Windows.Forms.Button
    Friend WithEvents GUnitsTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents GunitsLbl As System.Windows.Forms.Label
    Friend WithEvents ApplyBtn As System.Windows.Forms.Button
    Friend WithEvents ApplyCalibBtn As System.Windows.Forms.Button
    Friend WithEvents CalibrationS As System.Windows.Forms.ColumnHeader
    Friend WithEvents CalibrationP As System.Windows.Forms.ColumnHeader
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
