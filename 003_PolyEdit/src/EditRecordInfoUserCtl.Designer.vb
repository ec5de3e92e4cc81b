Partial Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RecordInfoPanel2 = New System.Windows.Forms.Panel()
        Me.RecordInfoTabCtl = New System.Windows.Forms.TabControl()
        Me.RecorderInfoTab = New System.Windows.Forms.TabPage()
        Me.Recorderinfopanel1 = New System.Windows.Forms.Panel()
        Me.RecorderAppBtn = New System.Windows.Forms.Button()
        Me.ToModemSettingsBtn = New System.Windows.Forms.Button()
        Me.RecordLabelTextBox = New System.Windows.Forms.TextBox()
        Me.RecordLabel = New System.Windows.Forms.Label()
        Me.StationNameTxtBox = New System.Windows.Forms.TextBox()
        Me.StationName = New System.Windows.Forms.Label()
        Me.ModemsettingsTab = New System.Windows.Forms.TabPage()
        Me.ModemApplyBtn = New System.Windows.Forms.Button()
        Me.COM1CmbBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToMemorySettingsBtn = New System.Windows.Forms.Button()
        Me.ModemSettingCancelBtn = New System.Windows.Forms.Button()
        Me.OverViewCompressionTextBox = New System.Windows.Forms.TextBox()
        Me.Overviewcompression = New System.Windows.Forms.Label()
        Me.OverViewTextBox = New System.Windows.Forms.TextBox()
        Me.Overviewprefault = New System.Windows.Forms.Label()
        Me.FloppyDiskComboBox = New System.Windows.Forms.ComboBox()
        Me.Floppydiskformat = New System.Windows.Forms.Label()
        Me.DialOutComboBox = New System.Windows.Forms.ComboBox()
        Me.Dialoutuntil = New System.Windows.Forms.Label()
        Me.PhoneNumberTextBox = New System.Windows.Forms.TextBox()
        Me.Phonenumber = New System.Windows.Forms.Label()
        Me.RecorderCOMComboBox = New System.Windows.Forms.ComboBox()
        Me.Recordecom2speed = New System.Windows.Forms.Label()
        Me.HostPortComboBox = New System.Windows.Forms.ComboBox()
        Me.Hostport = New System.Windows.Forms.Label()
        Me.ModemTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Modemtype = New System.Windows.Forms.Label()
        Me.ModemPortComboBox = New System.Windows.Forms.ComboBox()
        Me.Modemport = New System.Windows.Forms.Label()
        Me.MemSettingsTab = New System.Windows.Forms.TabPage()
        Me.MemorySettingspanel = New System.Windows.Forms.Panel()
        Me.MemoryAppButton = New System.Windows.Forms.Button()
        Me.ToRatesSpeedsBtn = New System.Windows.Forms.Button()
        Me.MemorySettingCancelBtn = New System.Windows.Forms.Button()
        Me.MemoryOverWriteComboBox = New System.Windows.Forms.ComboBox()
        Me.memoryoverwrite = New System.Windows.Forms.Label()
        Me.MemoryLimitMbTextBox = New System.Windows.Forms.TextBox()
        Me.MemorylimitMbytes = New System.Windows.Forms.Label()
        Me.MemoryLimitTextBox = New System.Windows.Forms.TextBox()
        Me.Memorylimit = New System.Windows.Forms.Label()
        Me.Postfaultdataincyctxtbox = New System.Windows.Forms.TextBox()
        Me.PostFaultDataTextBox = New System.Windows.Forms.TextBox()
        Me.Maxfaultdataincyctxtbox = New System.Windows.Forms.TextBox()
        Me.MaxFaultDataTextBox = New System.Windows.Forms.TextBox()
        Me.Minfaultdataincyctxtbox = New System.Windows.Forms.TextBox()
        Me.MinFaultDataTextBox = New System.Windows.Forms.TextBox()
        Me.Prefdataincyclestxtbox = New System.Windows.Forms.TextBox()
        Me.PreFaultDataTextBox = New System.Windows.Forms.TextBox()
        Me.Postfaultdata = New System.Windows.Forms.Label()
        Me.Maximumfaultdata = New System.Windows.Forms.Label()
        Me.Minimumfaultdata = New System.Windows.Forms.Label()
        Me.Prefaultdata = New System.Windows.Forms.Label()
        Me.InCycles = New System.Windows.Forms.Label()
        Me.InSec = New System.Windows.Forms.Label()
        Me.PackingFactorTextBox = New System.Windows.Forms.TextBox()
        Me.PostFaultTextBox = New System.Windows.Forms.TextBox()
        Me.MaxFaultTextBox = New System.Windows.Forms.TextBox()
        Me.MinFaultTextBox = New System.Windows.Forms.TextBox()
        Me.Packingfactor = New System.Windows.Forms.Label()
        Me.Postfaultbuffers = New System.Windows.Forms.Label()
        Me.Maxfaultbuffers = New System.Windows.Forms.Label()
        Me.Minfaultbuffers = New System.Windows.Forms.Label()
        Me.PrefaultTextBox = New System.Windows.Forms.TextBox()
        Me.Prefaultbuffers = New System.Windows.Forms.Label()
        Me.RatesSpeedsTab = New System.Windows.Forms.TabPage()
        Me.SystemFreqCmbBox = New System.Windows.Forms.ComboBox()
        Me.RatesandSpeedApplyBtn = New System.Windows.Forms.Button()
        Me.TripMaskTextBox = New System.Windows.Forms.TextBox()
        Me.ToIRIGSettingsBtn = New System.Windows.Forms.Button()
        Me.RatesSpeedCancelBtn = New System.Windows.Forms.Button()
        Me.SearchForTripmask = New System.Windows.Forms.Label()
        Me.RecalcBtn = New System.Windows.Forms.Button()
        Me.ScanRateTextBox = New System.Windows.Forms.TextBox()
        Me.HardWareComboBox = New System.Windows.Forms.ComboBox()
        Me.SoftWareTextBox = New System.Windows.Forms.TextBox()
        Me.HostSpeedTextBox = New System.Windows.Forms.TextBox()
        Me.Scanrate = New System.Windows.Forms.Label()
        Me.HardWare = New System.Windows.Forms.Label()
        Me.SoftWare = New System.Windows.Forms.Label()
        Me.ScanRatedivisor = New System.Windows.Forms.Label()
        Me.HostProcessorspeed = New System.Windows.Forms.Label()
        Me.DspSpeedTextBox = New System.Windows.Forms.TextBox()
        Me.DSPspeed = New System.Windows.Forms.Label()
        Me.Sysfrequency = New System.Windows.Forms.Label()
        Me.IRIGBsettingsTab = New System.Windows.Forms.TabPage()
        Me.ByteoffsetinscanLbl = New System.Windows.Forms.Label()
        Me.SigbitPositionLbl = New System.Windows.Forms.Label()
        Me.IrigMaskComboBox = New System.Windows.Forms.ComboBox()
        Me.MicrosecLbl = New System.Windows.Forms.Label()
        Me.Nanosec1Lbl = New System.Windows.Forms.Label()
        Me.NanosecLbl = New System.Windows.Forms.Label()
        Me.SamplePerSecond = New System.Windows.Forms.TextBox()
        Me.SampleperSecLbl = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RTCIrigbOut = New System.Windows.Forms.TextBox()
        Me.RTCGlitchCounter = New System.Windows.Forms.TextBox()
        Me.RTCCableDelay = New System.Windows.Forms.TextBox()
        Me.RTCSampleRateCmbBox = New System.Windows.Forms.ComboBox()
        Me.IrigbIndDigLvItem = New System.Windows.Forms.ListView()
        Me.IdentCol = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GlableCol = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ScfTime = New System.Windows.Forms.TextBox()
        Me.RTCirigbOutShiftLbl = New System.Windows.Forms.Label()
        Me.RTCglitchcounterLbl = New System.Windows.Forms.Label()
        Me.RTCcabledelayLbl = New System.Windows.Forms.Label()
        Me.RTCsamplerateLbl = New System.Windows.Forms.Label()
        Me.SCFTimeValLbl = New System.Windows.Forms.Label()
        Me.IRIGBindDigLbl = New System.Windows.Forms.Label()
        Me.IrigBApplyBtn = New System.Windows.Forms.Button()
        Me.ToDpmInfoBtn = New System.Windows.Forms.Button()
        Me.IRIGMaskTextBox = New System.Windows.Forms.TextBox()
        Me.IRIGOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.IRIGSettingCancelBtn = New System.Windows.Forms.Button()
        Me.IRIGStateComboBox = New System.Windows.Forms.ComboBox()
        Me.IRIGBstate = New System.Windows.Forms.Label()
        Me.IRIGBmask = New System.Windows.Forms.Label()
        Me.IRIGBOffSet = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Dim RecordCancelBtn As New System.Windows.Forms.Button()
        Me.RecordInfoPanel2.SuspendLayout()
        Me.RecordInfoTabCtl.SuspendLayout()
        Me.RecorderInfoTab.SuspendLayout()
        Me.Recorderinfopanel1.SuspendLayout()
        Me.ModemsettingsTab.SuspendLayout()
        Me.MemSettingsTab.SuspendLayout()
        Me.MemorySettingspanel.SuspendLayout()
        Me.RatesSpeedsTab.SuspendLayout()
        Me.IRIGBsettingsTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'RecordCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(RecordCancelBtn, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(RecordCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        RecordCancelBtn.Location = New System.Drawing.Point(401, 415)
        RecordCancelBtn.Name = "RecordCancelBtn"
        Me.HelpProvider1.SetShowHelp(RecordCancelBtn, True)
        RecordCancelBtn.Size = New System.Drawing.Size(88, 23)
        RecordCancelBtn.TabIndex = 4
        RecordCancelBtn.Text = "Cancel"
        RecordCancelBtn.UseVisualStyleBackColor = True
        AddHandler RecordCancelBtn.Click, AddressOf Me.RecordCancelBtn_Click
        '
        'RecordInfoPanel2
        '
        Me.RecordInfoPanel2.Controls.Add(Me.RecordInfoTabCtl)
        Me.HelpProvider1.SetHelpKeyword(Me.RecordInfoPanel2, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecordInfoPanel2, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecordInfoPanel2.Location = New System.Drawing.Point(3, 19)
        Me.RecordInfoPanel2.Name = "RecordInfoPanel2"
        Me.HelpProvider1.SetShowHelp(Me.RecordInfoPanel2, True)
        Me.RecordInfoPanel2.Size = New System.Drawing.Size(759, 506)
        Me.RecordInfoPanel2.TabIndex = 1
        '
        'RecordInfoTabCtl
        '
        Me.RecordInfoTabCtl.Controls.Add(Me.RecorderInfoTab)
        Me.RecordInfoTabCtl.Controls.Add(Me.ModemsettingsTab)
        Me.RecordInfoTabCtl.Controls.Add(Me.MemSettingsTab)
        Me.RecordInfoTabCtl.Controls.Add(Me.RatesSpeedsTab)
        Me.RecordInfoTabCtl.Controls.Add(Me.IRIGBsettingsTab)
        Me.HelpProvider1.SetHelpKeyword(Me.RecordInfoTabCtl, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecordInfoTabCtl, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecordInfoTabCtl.Location = New System.Drawing.Point(12, 23)
        Me.RecordInfoTabCtl.Name = "RecordInfoTabCtl"
        Me.RecordInfoTabCtl.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.RecordInfoTabCtl, True)
        Me.RecordInfoTabCtl.Size = New System.Drawing.Size(750, 524)
        Me.RecordInfoTabCtl.TabIndex = 0
        '
        'RecorderInfoTab
        '
        Me.RecorderInfoTab.Controls.Add(Me.Recorderinfopanel1)
        Me.RecorderInfoTab.Location = New System.Drawing.Point(4, 22)
        Me.RecorderInfoTab.Name = "RecorderInfoTab"
        Me.RecorderInfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.RecorderInfoTab.Size = New System.Drawing.Size(742, 498)
        Me.RecorderInfoTab.TabIndex = 0
        Me.RecorderInfoTab.Text = "Recorder Information"
        Me.RecorderInfoTab.UseVisualStyleBackColor = True
        '
        'Recorderinfopanel1
        '
        Me.Recorderinfopanel1.Controls.Add(Me.RecorderAppBtn)
        Me.Recorderinfopanel1.Controls.Add(Me.ToModemSettingsBtn)
        Me.Recorderinfopanel1.Controls.Add(RecordCancelBtn)
        Me.Recorderinfopanel1.Controls.Add(Me.RecordLabelTextBox)
        Me.Recorderinfopanel1.Controls.Add(Me.RecordLabel)
        Me.Recorderinfopanel1.Controls.Add(Me.StationNameTxtBox)
        Me.Recorderinfopanel1.Controls.Add(Me.StationName)
        Me.Recorderinfopanel1.Location = New System.Drawing.Point(3, 3)
        Me.Recorderinfopanel1.Name = "Recorderinfopanel1"
        Me.Recorderinfopanel1.Size = New System.Drawing.Size(730, 439)
        Me.Recorderinfopanel1.TabIndex = 1
        '
        'RecorderAppBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecorderAppBtn, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecorderAppBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecorderAppBtn.Location = New System.Drawing.Point(254, 415)
        Me.RecorderAppBtn.Name = "RecorderAppBtn"
        Me.HelpProvider1.SetShowHelp(Me.RecorderAppBtn, True)
        Me.RecorderAppBtn.Size = New System.Drawing.Size(88, 23)
        Me.RecorderAppBtn.TabIndex = 6
        Me.RecorderAppBtn.Text = "Apply"
        Me.RecorderAppBtn.UseVisualStyleBackColor = True
        '
        'ToModemSettingsBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToModemSettingsBtn, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToModemSettingsBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToModemSettingsBtn.Location = New System.Drawing.Point(515, 415)
        Me.ToModemSettingsBtn.Name = "ToModemSettingsBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToModemSettingsBtn, True)
        Me.ToModemSettingsBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToModemSettingsBtn.TabIndex = 5
        Me.ToModemSettingsBtn.Text = "Next"
        Me.ToModemSettingsBtn.UseVisualStyleBackColor = True
        '
        'RecordLabelTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecordLabelTextBox, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecordLabelTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecordLabelTextBox.Location = New System.Drawing.Point(254, 186)
        Me.RecordLabelTextBox.MaxLength = 4
        Me.RecordLabelTextBox.Name = "RecordLabelTextBox"
        Me.HelpProvider1.SetShowHelp(Me.RecordLabelTextBox, True)
        Me.RecordLabelTextBox.Size = New System.Drawing.Size(349, 20)
        Me.RecordLabelTextBox.TabIndex = 3
        '
        'RecordLabel
        '
        Me.RecordLabel.AutoSize = True
        Me.RecordLabel.Location = New System.Drawing.Point(177, 189)
        Me.RecordLabel.Name = "RecordLabel"
        Me.RecordLabel.Size = New System.Drawing.Size(71, 13)
        Me.RecordLabel.TabIndex = 2
        Me.RecordLabel.Text = "Record Label"
        '
        'StationNameTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.StationNameTxtBox, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me.StationNameTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.StationNameTxtBox.Location = New System.Drawing.Point(254, 148)
        Me.StationNameTxtBox.MaxLength = 32
        Me.StationNameTxtBox.Name = "StationNameTxtBox"
        Me.HelpProvider1.SetShowHelp(Me.StationNameTxtBox, True)
        Me.StationNameTxtBox.Size = New System.Drawing.Size(349, 20)
        Me.StationNameTxtBox.TabIndex = 1
        '
        'StationName
        '
        Me.StationName.AutoSize = True
        Me.StationName.Location = New System.Drawing.Point(177, 151)
        Me.StationName.Name = "StationName"
        Me.StationName.Size = New System.Drawing.Size(71, 13)
        Me.StationName.TabIndex = 0
        Me.StationName.Text = "Station Name"
        '
        'ModemsettingsTab
        '
        Me.ModemsettingsTab.Controls.Add(Me.ModemApplyBtn)
        Me.ModemsettingsTab.Controls.Add(Me.COM1CmbBox)
        Me.ModemsettingsTab.Controls.Add(Me.Label1)
        Me.ModemsettingsTab.Controls.Add(Me.ToMemorySettingsBtn)
        Me.ModemsettingsTab.Controls.Add(Me.ModemSettingCancelBtn)
        Me.ModemsettingsTab.Controls.Add(Me.OverViewCompressionTextBox)
        Me.ModemsettingsTab.Controls.Add(Me.Overviewcompression)
        Me.ModemsettingsTab.Controls.Add(Me.OverViewTextBox)
        Me.ModemsettingsTab.Controls.Add(Me.Overviewprefault)
        Me.ModemsettingsTab.Controls.Add(Me.FloppyDiskComboBox)
        Me.ModemsettingsTab.Controls.Add(Me.Floppydiskformat)
        Me.ModemsettingsTab.Controls.Add(Me.DialOutComboBox)
        Me.ModemsettingsTab.Controls.Add(Me.Dialoutuntil)
        Me.ModemsettingsTab.Controls.Add(Me.PhoneNumberTextBox)
        Me.ModemsettingsTab.Controls.Add(Me.Phonenumber)
        Me.ModemsettingsTab.Controls.Add(Me.RecorderCOMComboBox)
        Me.ModemsettingsTab.Controls.Add(Me.Recordecom2speed)
        Me.ModemsettingsTab.Controls.Add(Me.HostPortComboBox)
        Me.ModemsettingsTab.Controls.Add(Me.Hostport)
        Me.ModemsettingsTab.Controls.Add(Me.ModemTypeComboBox)
        Me.ModemsettingsTab.Controls.Add(Me.Modemtype)
        Me.ModemsettingsTab.Controls.Add(Me.ModemPortComboBox)
        Me.ModemsettingsTab.Controls.Add(Me.Modemport)
        Me.ModemsettingsTab.Location = New System.Drawing.Point(4, 22)
        Me.ModemsettingsTab.Name = "ModemsettingsTab"
        Me.ModemsettingsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ModemsettingsTab.Size = New System.Drawing.Size(742, 498)
        Me.ModemsettingsTab.TabIndex = 1
        Me.ModemsettingsTab.Text = "Modem Settings"
        Me.ModemsettingsTab.UseVisualStyleBackColor = True
        '
        'ModemApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ModemApplyBtn, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ModemApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ModemApplyBtn.Location = New System.Drawing.Point(254, 415)
        Me.ModemApplyBtn.Name = "ModemApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.ModemApplyBtn, True)
        Me.ModemApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.ModemApplyBtn.TabIndex = 42
        Me.ModemApplyBtn.Text = "Apply"
        Me.ModemApplyBtn.UseVisualStyleBackColor = True
        '
        'COM1CmbBox
        '
        Me.COM1CmbBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COM1CmbBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.COM1CmbBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.COM1CmbBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.COM1CmbBox.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "115200"})
        Me.COM1CmbBox.Location = New System.Drawing.Point(255, 272)
        Me.COM1CmbBox.Name = "COM1CmbBox"
        Me.HelpProvider1.SetShowHelp(Me.COM1CmbBox, True)
        Me.COM1CmbBox.Size = New System.Drawing.Size(191, 21)
        Me.COM1CmbBox.TabIndex = 41
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(64, 276)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(179, 13)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Recorder COM 1 (AUX COM) Speed"
        '
        'ToMemorySettingsBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToMemorySettingsBtn, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToMemorySettingsBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToMemorySettingsBtn.Location = New System.Drawing.Point(515, 415)
        Me.ToMemorySettingsBtn.Name = "ToMemorySettingsBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToMemorySettingsBtn, True)
        Me.ToMemorySettingsBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToMemorySettingsBtn.TabIndex = 39
        Me.ToMemorySettingsBtn.Text = "Next"
        Me.ToMemorySettingsBtn.UseVisualStyleBackColor = True
        '
        'ModemSettingCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ModemSettingCancelBtn, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ModemSettingCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ModemSettingCancelBtn.Location = New System.Drawing.Point(401, 415)
        Me.ModemSettingCancelBtn.Name = "ModemSettingCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.ModemSettingCancelBtn, True)
        Me.ModemSettingCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.ModemSettingCancelBtn.TabIndex = 38
        Me.ModemSettingCancelBtn.Text = "Cancel"
        Me.ModemSettingCancelBtn.UseVisualStyleBackColor = True
        '
        'OverViewCompressionTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OverViewCompressionTextBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OverViewCompressionTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OverViewCompressionTextBox.Location = New System.Drawing.Point(567, 269)
        Me.OverViewCompressionTextBox.Name = "OverViewCompressionTextBox"
        Me.HelpProvider1.SetShowHelp(Me.OverViewCompressionTextBox, True)
        Me.OverViewCompressionTextBox.Size = New System.Drawing.Size(165, 20)
        Me.OverViewCompressionTextBox.TabIndex = 37
        Me.OverViewCompressionTextBox.Visible = False
        '
        'Overviewcompression
        '
        Me.Overviewcompression.AutoSize = True
        Me.Overviewcompression.Location = New System.Drawing.Point(453, 275)
        Me.Overviewcompression.Name = "Overviewcompression"
        Me.Overviewcompression.Size = New System.Drawing.Size(115, 13)
        Me.Overviewcompression.TabIndex = 36
        Me.Overviewcompression.Text = "Overview Compression"
        Me.Overviewcompression.Visible = False
        '
        'OverViewTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.OverViewTextBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.OverViewTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.OverViewTextBox.Location = New System.Drawing.Point(567, 218)
        Me.OverViewTextBox.Name = "OverViewTextBox"
        Me.HelpProvider1.SetShowHelp(Me.OverViewTextBox, True)
        Me.OverViewTextBox.Size = New System.Drawing.Size(165, 20)
        Me.OverViewTextBox.TabIndex = 35
        Me.OverViewTextBox.Visible = False
        '
        'Overviewprefault
        '
        Me.Overviewprefault.AutoSize = True
        Me.Overviewprefault.Location = New System.Drawing.Point(453, 225)
        Me.Overviewprefault.Name = "Overviewprefault"
        Me.Overviewprefault.Size = New System.Drawing.Size(91, 13)
        Me.Overviewprefault.TabIndex = 34
        Me.Overviewprefault.Text = "Overview Prefault"
        Me.Overviewprefault.Visible = False
        '
        'FloppyDiskComboBox
        '
        Me.FloppyDiskComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FloppyDiskComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.FloppyDiskComboBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.FloppyDiskComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.FloppyDiskComboBox.Items.AddRange(New Object() {"Unsupported", "3.5""Floppy"})
        Me.FloppyDiskComboBox.Location = New System.Drawing.Point(567, 177)
        Me.FloppyDiskComboBox.Name = "FloppyDiskComboBox"
        Me.HelpProvider1.SetShowHelp(Me.FloppyDiskComboBox, True)
        Me.FloppyDiskComboBox.Size = New System.Drawing.Size(165, 21)
        Me.FloppyDiskComboBox.TabIndex = 33
        Me.FloppyDiskComboBox.Visible = False
        '
        'Floppydiskformat
        '
        Me.Floppydiskformat.AutoSize = True
        Me.Floppydiskformat.Location = New System.Drawing.Point(453, 181)
        Me.Floppydiskformat.Name = "Floppydiskformat"
        Me.Floppydiskformat.Size = New System.Drawing.Size(97, 13)
        Me.Floppydiskformat.TabIndex = 32
        Me.Floppydiskformat.Text = "Floppy Disk Format"
        Me.Floppydiskformat.Visible = False
        '
        'DialOutComboBox
        '
        Me.DialOutComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DialOutComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.DialOutComboBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DialOutComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DialOutComboBox.Items.AddRange(New Object() {"Anybody is reached", "A Master is reached", "Master1 is reached", "Disabled"})
        Me.DialOutComboBox.Location = New System.Drawing.Point(567, 134)
        Me.DialOutComboBox.Name = "DialOutComboBox"
        Me.HelpProvider1.SetShowHelp(Me.DialOutComboBox, True)
        Me.DialOutComboBox.Size = New System.Drawing.Size(165, 21)
        Me.DialOutComboBox.TabIndex = 31
        '
        'Dialoutuntil
        '
        Me.Dialoutuntil.AutoSize = True
        Me.Dialoutuntil.Location = New System.Drawing.Point(453, 138)
        Me.Dialoutuntil.Name = "Dialoutuntil"
        Me.Dialoutuntil.Size = New System.Drawing.Size(69, 13)
        Me.Dialoutuntil.TabIndex = 30
        Me.Dialoutuntil.Text = "Dial Out Until"
        '
        'PhoneNumberTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PhoneNumberTextBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PhoneNumberTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PhoneNumberTextBox.Location = New System.Drawing.Point(255, 364)
        Me.PhoneNumberTextBox.MaxLength = 15
        Me.PhoneNumberTextBox.Name = "PhoneNumberTextBox"
        Me.HelpProvider1.SetShowHelp(Me.PhoneNumberTextBox, True)
        Me.PhoneNumberTextBox.Size = New System.Drawing.Size(191, 20)
        Me.PhoneNumberTextBox.TabIndex = 29
        '
        'Phonenumber
        '
        Me.Phonenumber.AutoSize = True
        Me.Phonenumber.Location = New System.Drawing.Point(64, 358)
        Me.Phonenumber.Name = "Phonenumber"
        Me.Phonenumber.Size = New System.Drawing.Size(118, 26)
        Me.Phonenumber.TabIndex = 28
        Me.Phonenumber.Text = "Phone Number/Modem" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Initialization"
        '
        'RecorderCOMComboBox
        '
        Me.RecorderCOMComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RecorderCOMComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.RecorderCOMComboBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecorderCOMComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecorderCOMComboBox.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "115200"})
        Me.RecorderCOMComboBox.Location = New System.Drawing.Point(255, 314)
        Me.RecorderCOMComboBox.Name = "RecorderCOMComboBox"
        Me.HelpProvider1.SetShowHelp(Me.RecorderCOMComboBox, True)
        Me.RecorderCOMComboBox.Size = New System.Drawing.Size(191, 21)
        Me.RecorderCOMComboBox.TabIndex = 27
        '
        'Recordecom2speed
        '
        Me.Recordecom2speed.AutoSize = True
        Me.Recordecom2speed.Location = New System.Drawing.Point(64, 317)
        Me.Recordecom2speed.Name = "Recordecom2speed"
        Me.Recordecom2speed.Size = New System.Drawing.Size(121, 13)
        Me.Recordecom2speed.TabIndex = 26
        Me.Recordecom2speed.Text = "Recorder COM 2 Speed"
        '
        'HostPortComboBox
        '
        Me.HostPortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HostPortComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.HostPortComboBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.HostPortComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.HostPortComboBox.Items.AddRange(New Object() {"9600", "19200", "38400", "57600"})
        Me.HostPortComboBox.Location = New System.Drawing.Point(255, 221)
        Me.HostPortComboBox.Name = "HostPortComboBox"
        Me.HelpProvider1.SetShowHelp(Me.HostPortComboBox, True)
        Me.HostPortComboBox.Size = New System.Drawing.Size(191, 21)
        Me.HostPortComboBox.TabIndex = 25
        '
        'Hostport
        '
        Me.Hostport.AutoSize = True
        Me.Hostport.Location = New System.Drawing.Point(64, 225)
        Me.Hostport.Name = "Hostport"
        Me.Hostport.Size = New System.Drawing.Size(136, 13)
        Me.Hostport.TabIndex = 24
        Me.Hostport.Text = "Local COM (COM 0) Speed"
        '
        'ModemTypeComboBox
        '
        Me.ModemTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModemTypeComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ModemTypeComboBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ModemTypeComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ModemTypeComboBox.Items.AddRange(New Object() {"No default initialization", "Telebit Trailblazer", "Telebit Worldblazer", "Hayes Ultra", "US Robotics Compatible"})
        Me.ModemTypeComboBox.Location = New System.Drawing.Point(255, 177)
        Me.ModemTypeComboBox.Name = "ModemTypeComboBox"
        Me.HelpProvider1.SetShowHelp(Me.ModemTypeComboBox, True)
        Me.ModemTypeComboBox.Size = New System.Drawing.Size(191, 21)
        Me.ModemTypeComboBox.TabIndex = 23
        '
        'Modemtype
        '
        Me.Modemtype.AutoSize = True
        Me.Modemtype.Location = New System.Drawing.Point(64, 181)
        Me.Modemtype.Name = "Modemtype"
        Me.Modemtype.Size = New System.Drawing.Size(69, 13)
        Me.Modemtype.TabIndex = 22
        Me.Modemtype.Text = "Modem Type"
        '
        'ModemPortComboBox
        '
        Me.ModemPortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModemPortComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ModemPortComboBox, "ModemAndCommunicationSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ModemPortComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ModemPortComboBox.Items.AddRange(New Object() {"Host Port (COM 0)", "Recorder COM1 (AUX COM)", "Recorder COM2", "Recorder COM3 (Internal)"})
        Me.ModemPortComboBox.Location = New System.Drawing.Point(255, 134)
        Me.ModemPortComboBox.Name = "ModemPortComboBox"
        Me.HelpProvider1.SetShowHelp(Me.ModemPortComboBox, True)
        Me.ModemPortComboBox.Size = New System.Drawing.Size(191, 21)
        Me.ModemPortComboBox.TabIndex = 21
        '
        'Modemport
        '
        Me.Modemport.AutoSize = True
        Me.Modemport.Location = New System.Drawing.Point(64, 138)
        Me.Modemport.Name = "Modemport"
        Me.Modemport.Size = New System.Drawing.Size(64, 13)
        Me.Modemport.TabIndex = 20
        Me.Modemport.Text = "Modem Port"
        '
        'MemSettingsTab
        '
        Me.MemSettingsTab.Controls.Add(Me.MemorySettingspanel)
        Me.MemSettingsTab.Location = New System.Drawing.Point(4, 22)
        Me.MemSettingsTab.Name = "MemSettingsTab"
        Me.MemSettingsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.MemSettingsTab.Size = New System.Drawing.Size(742, 498)
        Me.MemSettingsTab.TabIndex = 2
        Me.MemSettingsTab.Text = "Memory Settings"
        Me.MemSettingsTab.UseVisualStyleBackColor = True
        '
        'MemorySettingspanel
        '
        Me.MemorySettingspanel.Controls.Add(Me.MemoryAppButton)
        Me.MemorySettingspanel.Controls.Add(Me.ToRatesSpeedsBtn)
        Me.MemorySettingspanel.Controls.Add(Me.MemorySettingCancelBtn)
        Me.MemorySettingspanel.Controls.Add(Me.MemoryOverWriteComboBox)
        Me.MemorySettingspanel.Controls.Add(Me.memoryoverwrite)
        Me.MemorySettingspanel.Controls.Add(Me.MemoryLimitMbTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.MemorylimitMbytes)
        Me.MemorySettingspanel.Controls.Add(Me.MemoryLimitTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Memorylimit)
        Me.MemorySettingspanel.Controls.Add(Me.Postfaultdataincyctxtbox)
        Me.MemorySettingspanel.Controls.Add(Me.PostFaultDataTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Maxfaultdataincyctxtbox)
        Me.MemorySettingspanel.Controls.Add(Me.MaxFaultDataTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Minfaultdataincyctxtbox)
        Me.MemorySettingspanel.Controls.Add(Me.MinFaultDataTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Prefdataincyclestxtbox)
        Me.MemorySettingspanel.Controls.Add(Me.PreFaultDataTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Postfaultdata)
        Me.MemorySettingspanel.Controls.Add(Me.Maximumfaultdata)
        Me.MemorySettingspanel.Controls.Add(Me.Minimumfaultdata)
        Me.MemorySettingspanel.Controls.Add(Me.Prefaultdata)
        Me.MemorySettingspanel.Controls.Add(Me.InCycles)
        Me.MemorySettingspanel.Controls.Add(Me.InSec)
        Me.MemorySettingspanel.Controls.Add(Me.PackingFactorTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.PostFaultTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.MaxFaultTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.MinFaultTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Packingfactor)
        Me.MemorySettingspanel.Controls.Add(Me.Postfaultbuffers)
        Me.MemorySettingspanel.Controls.Add(Me.Maxfaultbuffers)
        Me.MemorySettingspanel.Controls.Add(Me.Minfaultbuffers)
        Me.MemorySettingspanel.Controls.Add(Me.PrefaultTextBox)
        Me.MemorySettingspanel.Controls.Add(Me.Prefaultbuffers)
        Me.HelpProvider1.SetHelpKeyword(Me.MemorySettingspanel, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MemorySettingspanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.MemorySettingspanel.Location = New System.Drawing.Point(31, 3)
        Me.MemorySettingspanel.Name = "MemorySettingspanel"
        Me.HelpProvider1.SetShowHelp(Me.MemorySettingspanel, True)
        Me.MemorySettingspanel.Size = New System.Drawing.Size(720, 489)
        Me.MemorySettingspanel.TabIndex = 1
        '
        'MemoryAppButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MemoryAppButton, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MemoryAppButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.MemoryAppButton.Location = New System.Drawing.Point(254, 415)
        Me.MemoryAppButton.Name = "MemoryAppButton"
        Me.HelpProvider1.SetShowHelp(Me.MemoryAppButton, True)
        Me.MemoryAppButton.Size = New System.Drawing.Size(88, 23)
        Me.MemoryAppButton.TabIndex = 32
        Me.MemoryAppButton.Text = "Apply"
        Me.MemoryAppButton.UseVisualStyleBackColor = True
        '
        'ToRatesSpeedsBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToRatesSpeedsBtn, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToRatesSpeedsBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToRatesSpeedsBtn.Location = New System.Drawing.Point(515, 415)
        Me.ToRatesSpeedsBtn.Name = "ToRatesSpeedsBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToRatesSpeedsBtn, True)
        Me.ToRatesSpeedsBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToRatesSpeedsBtn.TabIndex = 31
        Me.ToRatesSpeedsBtn.Text = "Next"
        Me.ToRatesSpeedsBtn.UseVisualStyleBackColor = True
        '
        'MemorySettingCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MemorySettingCancelBtn, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MemorySettingCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.MemorySettingCancelBtn.Location = New System.Drawing.Point(401, 415)
        Me.MemorySettingCancelBtn.Name = "MemorySettingCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.MemorySettingCancelBtn, True)
        Me.MemorySettingCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.MemorySettingCancelBtn.TabIndex = 30
        Me.MemorySettingCancelBtn.Text = "Cancel"
        Me.MemorySettingCancelBtn.UseVisualStyleBackColor = True
        '
        'MemoryOverWriteComboBox
        '
        Me.MemoryOverWriteComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MemoryOverWriteComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.MemoryOverWriteComboBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MemoryOverWriteComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MemoryOverWriteComboBox.Items.AddRange(New Object() {"No memory overwrite", "If fully transferred to master1", "If fully transferred to either master", "If an overview transferrred to master1", "Overwrite all records", "If fully transferred to anybody", "If an overview transferred to anybody"})
        Me.MemoryOverWriteComboBox.Location = New System.Drawing.Point(172, 361)
        Me.MemoryOverWriteComboBox.Name = "MemoryOverWriteComboBox"
        Me.HelpProvider1.SetShowHelp(Me.MemoryOverWriteComboBox, True)
        Me.MemoryOverWriteComboBox.Size = New System.Drawing.Size(233, 21)
        Me.MemoryOverWriteComboBox.TabIndex = 29
        '
        'memoryoverwrite
        '
        Me.memoryoverwrite.AutoSize = True
        Me.memoryoverwrite.Location = New System.Drawing.Point(31, 369)
        Me.memoryoverwrite.Name = "memoryoverwrite"
        Me.memoryoverwrite.Size = New System.Drawing.Size(92, 13)
        Me.memoryoverwrite.TabIndex = 28
        Me.memoryoverwrite.Text = "Memory Overwrite"
        '
        'MemoryLimitMbTextBox
        '
        Me.MemoryLimitMbTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.MemoryLimitMbTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MemoryLimitMbTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MemoryLimitMbTextBox.Location = New System.Drawing.Point(456, 322)
        Me.MemoryLimitMbTextBox.Name = "MemoryLimitMbTextBox"
        Me.MemoryLimitMbTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.MemoryLimitMbTextBox, True)
        Me.MemoryLimitMbTextBox.Size = New System.Drawing.Size(117, 20)
        Me.MemoryLimitMbTextBox.TabIndex = 27
        '
        'MemorylimitMbytes
        '
        Me.MemorylimitMbytes.AutoSize = True
        Me.MemorylimitMbytes.Location = New System.Drawing.Point(347, 329)
        Me.MemorylimitMbytes.Name = "MemorylimitMbytes"
        Me.MemorylimitMbytes.Size = New System.Drawing.Size(111, 13)
        Me.MemorylimitMbytes.TabIndex = 26
        Me.MemorylimitMbytes.Text = "Memory Limit (Mbytes)"
        '
        'MemoryLimitTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MemoryLimitTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MemoryLimitTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MemoryLimitTextBox.Location = New System.Drawing.Point(172, 318)
        Me.MemoryLimitTextBox.MaxLength = 4
        Me.MemoryLimitTextBox.Name = "MemoryLimitTextBox"
        Me.HelpProvider1.SetShowHelp(Me.MemoryLimitTextBox, True)
        Me.MemoryLimitTextBox.Size = New System.Drawing.Size(117, 20)
        Me.MemoryLimitTextBox.TabIndex = 25
        '
        'Memorylimit
        '
        Me.Memorylimit.AutoSize = True
        Me.Memorylimit.Location = New System.Drawing.Point(31, 325)
        Me.Memorylimit.Name = "Memorylimit"
        Me.Memorylimit.Size = New System.Drawing.Size(110, 13)
        Me.Memorylimit.TabIndex = 24
        Me.Memorylimit.Text = "Memory Limit (Buffers)"
        '
        'Postfaultdataincyctxtbox
        '
        Me.Postfaultdataincyctxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Postfaultdataincyctxtbox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Postfaultdataincyctxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Postfaultdataincyctxtbox.Location = New System.Drawing.Point(591, 244)
        Me.Postfaultdataincyctxtbox.Name = "Postfaultdataincyctxtbox"
        Me.Postfaultdataincyctxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Postfaultdataincyctxtbox, True)
        Me.Postfaultdataincyctxtbox.Size = New System.Drawing.Size(117, 20)
        Me.Postfaultdataincyctxtbox.TabIndex = 23
        '
        'PostFaultDataTextBox
        '
        Me.PostFaultDataTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.PostFaultDataTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PostFaultDataTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PostFaultDataTextBox.Location = New System.Drawing.Point(453, 244)
        Me.PostFaultDataTextBox.Name = "PostFaultDataTextBox"
        Me.PostFaultDataTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.PostFaultDataTextBox, True)
        Me.PostFaultDataTextBox.Size = New System.Drawing.Size(117, 20)
        Me.PostFaultDataTextBox.TabIndex = 22
        '
        'Maxfaultdataincyctxtbox
        '
        Me.Maxfaultdataincyctxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Maxfaultdataincyctxtbox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Maxfaultdataincyctxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Maxfaultdataincyctxtbox.Location = New System.Drawing.Point(591, 195)
        Me.Maxfaultdataincyctxtbox.Name = "Maxfaultdataincyctxtbox"
        Me.Maxfaultdataincyctxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Maxfaultdataincyctxtbox, True)
        Me.Maxfaultdataincyctxtbox.Size = New System.Drawing.Size(117, 20)
        Me.Maxfaultdataincyctxtbox.TabIndex = 21
        '
        'MaxFaultDataTextBox
        '
        Me.MaxFaultDataTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.MaxFaultDataTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MaxFaultDataTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaxFaultDataTextBox.Location = New System.Drawing.Point(453, 195)
        Me.MaxFaultDataTextBox.Name = "MaxFaultDataTextBox"
        Me.MaxFaultDataTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.MaxFaultDataTextBox, True)
        Me.MaxFaultDataTextBox.Size = New System.Drawing.Size(117, 20)
        Me.MaxFaultDataTextBox.TabIndex = 20
        '
        'Minfaultdataincyctxtbox
        '
        Me.Minfaultdataincyctxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Minfaultdataincyctxtbox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Minfaultdataincyctxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Minfaultdataincyctxtbox.Location = New System.Drawing.Point(591, 154)
        Me.Minfaultdataincyctxtbox.Name = "Minfaultdataincyctxtbox"
        Me.Minfaultdataincyctxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Minfaultdataincyctxtbox, True)
        Me.Minfaultdataincyctxtbox.Size = New System.Drawing.Size(117, 20)
        Me.Minfaultdataincyctxtbox.TabIndex = 19
        '
        'MinFaultDataTextBox
        '
        Me.MinFaultDataTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.MinFaultDataTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MinFaultDataTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MinFaultDataTextBox.Location = New System.Drawing.Point(453, 154)
        Me.MinFaultDataTextBox.Name = "MinFaultDataTextBox"
        Me.MinFaultDataTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.MinFaultDataTextBox, True)
        Me.MinFaultDataTextBox.Size = New System.Drawing.Size(117, 20)
        Me.MinFaultDataTextBox.TabIndex = 18
        '
        'Prefdataincyclestxtbox
        '
        Me.Prefdataincyclestxtbox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.Prefdataincyclestxtbox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Prefdataincyclestxtbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.Prefdataincyclestxtbox.Location = New System.Drawing.Point(591, 93)
        Me.Prefdataincyclestxtbox.Name = "Prefdataincyclestxtbox"
        Me.Prefdataincyclestxtbox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.Prefdataincyclestxtbox, True)
        Me.Prefdataincyclestxtbox.Size = New System.Drawing.Size(117, 20)
        Me.Prefdataincyclestxtbox.TabIndex = 17
        '
        'PreFaultDataTextBox
        '
        Me.PreFaultDataTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.PreFaultDataTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PreFaultDataTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PreFaultDataTextBox.Location = New System.Drawing.Point(453, 93)
        Me.PreFaultDataTextBox.Name = "PreFaultDataTextBox"
        Me.PreFaultDataTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.PreFaultDataTextBox, True)
        Me.PreFaultDataTextBox.Size = New System.Drawing.Size(117, 20)
        Me.PreFaultDataTextBox.TabIndex = 16
        '
        'Postfaultdata
        '
        Me.Postfaultdata.AutoSize = True
        Me.Postfaultdata.Location = New System.Drawing.Point(347, 247)
        Me.Postfaultdata.Name = "Postfaultdata"
        Me.Postfaultdata.Size = New System.Drawing.Size(74, 13)
        Me.Postfaultdata.TabIndex = 15
        Me.Postfaultdata.Text = "Postfault Data"
        '
        'Maximumfaultdata
        '
        Me.Maximumfaultdata.AutoSize = True
        Me.Maximumfaultdata.Location = New System.Drawing.Point(347, 202)
        Me.Maximumfaultdata.Name = "Maximumfaultdata"
        Me.Maximumfaultdata.Size = New System.Drawing.Size(103, 13)
        Me.Maximumfaultdata.TabIndex = 14
        Me.Maximumfaultdata.Text = "Maximum Fault Data"
        '
        'Minimumfaultdata
        '
        Me.Minimumfaultdata.AutoSize = True
        Me.Minimumfaultdata.Location = New System.Drawing.Point(347, 161)
        Me.Minimumfaultdata.Name = "Minimumfaultdata"
        Me.Minimumfaultdata.Size = New System.Drawing.Size(100, 13)
        Me.Minimumfaultdata.TabIndex = 13
        Me.Minimumfaultdata.Text = "Minimum Fault Data"
        '
        'Prefaultdata
        '
        Me.Prefaultdata.AutoSize = True
        Me.Prefaultdata.Location = New System.Drawing.Point(347, 100)
        Me.Prefaultdata.Name = "Prefaultdata"
        Me.Prefaultdata.Size = New System.Drawing.Size(69, 13)
        Me.Prefaultdata.TabIndex = 12
        Me.Prefaultdata.Text = "Prefault Data"
        '
        'InCycles
        '
        Me.InCycles.AutoSize = True
        Me.InCycles.Location = New System.Drawing.Point(600, 62)
        Me.InCycles.Name = "InCycles"
        Me.InCycles.Size = New System.Drawing.Size(49, 13)
        Me.InCycles.TabIndex = 11
        Me.InCycles.Text = "In cycles"
        '
        'InSec
        '
        Me.InSec.AutoSize = True
        Me.InSec.Location = New System.Drawing.Point(450, 62)
        Me.InSec.Name = "InSec"
        Me.InSec.Size = New System.Drawing.Size(59, 13)
        Me.InSec.TabIndex = 10
        Me.InSec.Text = "In seconds"
        '
        'PackingFactorTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PackingFactorTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PackingFactorTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PackingFactorTextBox.Location = New System.Drawing.Point(172, 284)
        Me.PackingFactorTextBox.MaxLength = 4
        Me.PackingFactorTextBox.Name = "PackingFactorTextBox"
        Me.HelpProvider1.SetShowHelp(Me.PackingFactorTextBox, True)
        Me.PackingFactorTextBox.Size = New System.Drawing.Size(117, 20)
        Me.PackingFactorTextBox.TabIndex = 9
        Me.PackingFactorTextBox.Visible = False
        '
        'PostFaultTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PostFaultTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PostFaultTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PostFaultTextBox.Location = New System.Drawing.Point(172, 244)
        Me.PostFaultTextBox.MaxLength = 3
        Me.PostFaultTextBox.Name = "PostFaultTextBox"
        Me.HelpProvider1.SetShowHelp(Me.PostFaultTextBox, True)
        Me.PostFaultTextBox.Size = New System.Drawing.Size(117, 20)
        Me.PostFaultTextBox.TabIndex = 8
        '
        'MaxFaultTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MaxFaultTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MaxFaultTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaxFaultTextBox.Location = New System.Drawing.Point(172, 195)
        Me.MaxFaultTextBox.MaxLength = 3
        Me.MaxFaultTextBox.Name = "MaxFaultTextBox"
        Me.HelpProvider1.SetShowHelp(Me.MaxFaultTextBox, True)
        Me.MaxFaultTextBox.Size = New System.Drawing.Size(117, 20)
        Me.MaxFaultTextBox.TabIndex = 7
        '
        'MinFaultTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MinFaultTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.MinFaultTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.MinFaultTextBox.Location = New System.Drawing.Point(172, 154)
        Me.MinFaultTextBox.MaxLength = 3
        Me.MinFaultTextBox.Name = "MinFaultTextBox"
        Me.HelpProvider1.SetShowHelp(Me.MinFaultTextBox, True)
        Me.MinFaultTextBox.Size = New System.Drawing.Size(117, 20)
        Me.MinFaultTextBox.TabIndex = 6
        '
        'Packingfactor
        '
        Me.Packingfactor.AutoSize = True
        Me.Packingfactor.Location = New System.Drawing.Point(31, 287)
        Me.Packingfactor.Name = "Packingfactor"
        Me.Packingfactor.Size = New System.Drawing.Size(79, 13)
        Me.Packingfactor.TabIndex = 5
        Me.Packingfactor.Text = "Packing Factor"
        Me.Packingfactor.Visible = False
        '
        'Postfaultbuffers
        '
        Me.Postfaultbuffers.AutoSize = True
        Me.Postfaultbuffers.Location = New System.Drawing.Point(31, 247)
        Me.Postfaultbuffers.Name = "Postfaultbuffers"
        Me.Postfaultbuffers.Size = New System.Drawing.Size(84, 13)
        Me.Postfaultbuffers.TabIndex = 4
        Me.Postfaultbuffers.Text = "Postfault Buffers"
        '
        'Maxfaultbuffers
        '
        Me.Maxfaultbuffers.AutoSize = True
        Me.Maxfaultbuffers.Location = New System.Drawing.Point(31, 202)
        Me.Maxfaultbuffers.Name = "Maxfaultbuffers"
        Me.Maxfaultbuffers.Size = New System.Drawing.Size(89, 13)
        Me.Maxfaultbuffers.TabIndex = 3
        Me.Maxfaultbuffers.Text = "Max Fault Buffers"
        '
        'Minfaultbuffers
        '
        Me.Minfaultbuffers.AutoSize = True
        Me.Minfaultbuffers.Location = New System.Drawing.Point(31, 161)
        Me.Minfaultbuffers.Name = "Minfaultbuffers"
        Me.Minfaultbuffers.Size = New System.Drawing.Size(81, 13)
        Me.Minfaultbuffers.TabIndex = 2
        Me.Minfaultbuffers.Text = "Min Fault Buffer"
        '
        'PrefaultTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PrefaultTextBox, "MemorySettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.PrefaultTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.PrefaultTextBox.Location = New System.Drawing.Point(172, 93)
        Me.PrefaultTextBox.MaxLength = 3
        Me.PrefaultTextBox.Name = "PrefaultTextBox"
        Me.HelpProvider1.SetShowHelp(Me.PrefaultTextBox, True)
        Me.PrefaultTextBox.Size = New System.Drawing.Size(117, 20)
        Me.PrefaultTextBox.TabIndex = 1
        '
        'Prefaultbuffers
        '
        Me.Prefaultbuffers.AutoSize = True
        Me.Prefaultbuffers.Location = New System.Drawing.Point(31, 100)
        Me.Prefaultbuffers.Name = "Prefaultbuffers"
        Me.Prefaultbuffers.Size = New System.Drawing.Size(79, 13)
        Me.Prefaultbuffers.TabIndex = 0
        Me.Prefaultbuffers.Text = "Prefault Buffers"
        '
        'RatesSpeedsTab
        '
        Me.RatesSpeedsTab.Controls.Add(Me.SystemFreqCmbBox)
        Me.RatesSpeedsTab.Controls.Add(Me.RatesandSpeedApplyBtn)
        Me.RatesSpeedsTab.Controls.Add(Me.TripMaskTextBox)
        Me.RatesSpeedsTab.Controls.Add(Me.ToIRIGSettingsBtn)
        Me.RatesSpeedsTab.Controls.Add(Me.RatesSpeedCancelBtn)
        Me.RatesSpeedsTab.Controls.Add(Me.SearchForTripmask)
        Me.RatesSpeedsTab.Controls.Add(Me.RecalcBtn)
        Me.RatesSpeedsTab.Controls.Add(Me.ScanRateTextBox)
        Me.RatesSpeedsTab.Controls.Add(Me.HardWareComboBox)
        Me.RatesSpeedsTab.Controls.Add(Me.SoftWareTextBox)
        Me.RatesSpeedsTab.Controls.Add(Me.HostSpeedTextBox)
        Me.RatesSpeedsTab.Controls.Add(Me.Scanrate)
        Me.RatesSpeedsTab.Controls.Add(Me.HardWare)
        Me.RatesSpeedsTab.Controls.Add(Me.SoftWare)
        Me.RatesSpeedsTab.Controls.Add(Me.ScanRatedivisor)
        Me.RatesSpeedsTab.Controls.Add(Me.HostProcessorspeed)
        Me.RatesSpeedsTab.Controls.Add(Me.DspSpeedTextBox)
        Me.RatesSpeedsTab.Controls.Add(Me.DSPspeed)
        Me.RatesSpeedsTab.Controls.Add(Me.Sysfrequency)
        Me.HelpProvider1.SetHelpKeyword(Me.RatesSpeedsTab, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RatesSpeedsTab, System.Windows.Forms.HelpNavigator.Topic)
        Me.RatesSpeedsTab.Location = New System.Drawing.Point(4, 22)
        Me.RatesSpeedsTab.Name = "RatesSpeedsTab"
        Me.RatesSpeedsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.HelpProvider1.SetShowHelp(Me.RatesSpeedsTab, True)
        Me.RatesSpeedsTab.Size = New System.Drawing.Size(742, 498)
        Me.RatesSpeedsTab.TabIndex = 3
        Me.RatesSpeedsTab.Text = "Rates & Speeds"
        Me.RatesSpeedsTab.UseVisualStyleBackColor = True
        '
        'SystemFreqCmbBox
        '
        Me.SystemFreqCmbBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SystemFreqCmbBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.SystemFreqCmbBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SystemFreqCmbBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.SystemFreqCmbBox.Items.AddRange(New Object() {"60", "50"})
        Me.SystemFreqCmbBox.Location = New System.Drawing.Point(435, 55)
        Me.SystemFreqCmbBox.Name = "SystemFreqCmbBox"
        Me.HelpProvider1.SetShowHelp(Me.SystemFreqCmbBox, True)
        Me.SystemFreqCmbBox.Size = New System.Drawing.Size(121, 21)
        Me.SystemFreqCmbBox.TabIndex = 37
        '
        'RatesandSpeedApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RatesandSpeedApplyBtn, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RatesandSpeedApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.RatesandSpeedApplyBtn.Location = New System.Drawing.Point(254, 415)
        Me.RatesandSpeedApplyBtn.Name = "RatesandSpeedApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.RatesandSpeedApplyBtn, True)
        Me.RatesandSpeedApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.RatesandSpeedApplyBtn.TabIndex = 36
        Me.RatesandSpeedApplyBtn.Text = "Apply"
        Me.RatesandSpeedApplyBtn.UseVisualStyleBackColor = True
        '
        'TripMaskTextBox
        '
        Me.TripMaskTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.TripMaskTextBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.TripMaskTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.TripMaskTextBox.Location = New System.Drawing.Point(435, 355)
        Me.TripMaskTextBox.Name = "TripMaskTextBox"
        Me.HelpProvider1.SetShowHelp(Me.TripMaskTextBox, True)
        Me.TripMaskTextBox.Size = New System.Drawing.Size(121, 20)
        Me.TripMaskTextBox.TabIndex = 35
        '
        'ToIRIGSettingsBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToIRIGSettingsBtn, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToIRIGSettingsBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToIRIGSettingsBtn.Location = New System.Drawing.Point(515, 415)
        Me.ToIRIGSettingsBtn.Name = "ToIRIGSettingsBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToIRIGSettingsBtn, True)
        Me.ToIRIGSettingsBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToIRIGSettingsBtn.TabIndex = 34
        Me.ToIRIGSettingsBtn.Text = "Next"
        Me.ToIRIGSettingsBtn.UseVisualStyleBackColor = True
        '
        'RatesSpeedCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RatesSpeedCancelBtn, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RatesSpeedCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.RatesSpeedCancelBtn.Location = New System.Drawing.Point(401, 415)
        Me.RatesSpeedCancelBtn.Name = "RatesSpeedCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.RatesSpeedCancelBtn, True)
        Me.RatesSpeedCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.RatesSpeedCancelBtn.TabIndex = 33
        Me.RatesSpeedCancelBtn.Text = "Cancel"
        Me.RatesSpeedCancelBtn.UseVisualStyleBackColor = True
        '
        'SearchForTripmask
        '
        Me.SearchForTripmask.AutoSize = True
        Me.SearchForTripmask.Location = New System.Drawing.Point(287, 358)
        Me.SearchForTripmask.Name = "SearchForTripmask"
        Me.SearchForTripmask.Size = New System.Drawing.Size(109, 13)
        Me.SearchForTripmask.TabIndex = 32
        Me.SearchForTripmask.Text = "Search For Trip Mask"
        '
        'RecalcBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecalcBtn, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecalcBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecalcBtn.Location = New System.Drawing.Point(572, 301)
        Me.RecalcBtn.Name = "RecalcBtn"
        Me.HelpProvider1.SetShowHelp(Me.RecalcBtn, True)
        Me.RecalcBtn.Size = New System.Drawing.Size(116, 23)
        Me.RecalcBtn.TabIndex = 31
        Me.RecalcBtn.Text = "Recalculate"
        Me.RecalcBtn.UseVisualStyleBackColor = True
        '
        'ScanRateTextBox
        '
        Me.ScanRateTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.ScanRateTextBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ScanRateTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ScanRateTextBox.Location = New System.Drawing.Point(435, 303)
        Me.ScanRateTextBox.Name = "ScanRateTextBox"
        Me.ScanRateTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.ScanRateTextBox, True)
        Me.ScanRateTextBox.Size = New System.Drawing.Size(121, 20)
        Me.ScanRateTextBox.TabIndex = 30
        '
        'HardWareComboBox
        '
        Me.HardWareComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HardWareComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.HardWareComboBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.HardWareComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.HardWareComboBox.Items.AddRange(New Object() {"60", "70", "80", "90", "100"})
        Me.HardWareComboBox.Location = New System.Drawing.Point(435, 253)
        Me.HardWareComboBox.Name = "HardWareComboBox"
        Me.HelpProvider1.SetShowHelp(Me.HardWareComboBox, True)
        Me.HardWareComboBox.Size = New System.Drawing.Size(121, 21)
        Me.HardWareComboBox.TabIndex = 29
        '
        'SoftWareTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SoftWareTextBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SoftWareTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.SoftWareTextBox.Location = New System.Drawing.Point(435, 204)
        Me.SoftWareTextBox.Name = "SoftWareTextBox"
        Me.HelpProvider1.SetShowHelp(Me.SoftWareTextBox, True)
        Me.SoftWareTextBox.Size = New System.Drawing.Size(121, 20)
        Me.SoftWareTextBox.TabIndex = 28
        '
        'HostSpeedTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.HostSpeedTextBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.HostSpeedTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.HostSpeedTextBox.Location = New System.Drawing.Point(435, 151)
        Me.HostSpeedTextBox.Name = "HostSpeedTextBox"
        Me.HelpProvider1.SetShowHelp(Me.HostSpeedTextBox, True)
        Me.HostSpeedTextBox.Size = New System.Drawing.Size(124, 20)
        Me.HostSpeedTextBox.TabIndex = 27
        '
        'Scanrate
        '
        Me.Scanrate.AutoSize = True
        Me.Scanrate.Location = New System.Drawing.Point(287, 310)
        Me.Scanrate.Name = "Scanrate"
        Me.Scanrate.Size = New System.Drawing.Size(80, 13)
        Me.Scanrate.TabIndex = 26
        Me.Scanrate.Text = "Scan Rate (Hz)"
        '
        'HardWare
        '
        Me.HardWare.AutoSize = True
        Me.HardWare.Location = New System.Drawing.Point(287, 256)
        Me.HardWare.Name = "HardWare"
        Me.HardWare.Size = New System.Drawing.Size(53, 13)
        Me.HardWare.TabIndex = 25
        Me.HardWare.Text = "Hardware"
        '
        'SoftWare
        '
        Me.SoftWare.AutoSize = True
        Me.SoftWare.Location = New System.Drawing.Point(289, 215)
        Me.SoftWare.Name = "SoftWare"
        Me.SoftWare.Size = New System.Drawing.Size(49, 13)
        Me.SoftWare.TabIndex = 24
        Me.SoftWare.Text = "Software"
        '
        'ScanRatedivisor
        '
        Me.ScanRatedivisor.AutoSize = True
        Me.ScanRatedivisor.Location = New System.Drawing.Point(287, 198)
        Me.ScanRatedivisor.Name = "ScanRatedivisor"
        Me.ScanRatedivisor.Size = New System.Drawing.Size(96, 13)
        Me.ScanRatedivisor.TabIndex = 23
        Me.ScanRatedivisor.Text = "Scan Rate Divisor:"
        '
        'HostProcessorspeed
        '
        Me.HostProcessorspeed.AutoSize = True
        Me.HostProcessorspeed.Location = New System.Drawing.Point(287, 154)
        Me.HostProcessorspeed.Name = "HostProcessorspeed"
        Me.HostProcessorspeed.Size = New System.Drawing.Size(113, 13)
        Me.HostProcessorspeed.TabIndex = 22
        Me.HostProcessorspeed.Text = "Host Processor Speed"
        '
        'DspSpeedTextBox
        '
        Me.DspSpeedTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.DspSpeedTextBox, "RatesAndSpeeds.html")
        Me.HelpProvider1.SetHelpNavigator(Me.DspSpeedTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.DspSpeedTextBox.Location = New System.Drawing.Point(435, 106)
        Me.DspSpeedTextBox.Name = "DspSpeedTextBox"
        Me.DspSpeedTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.DspSpeedTextBox, True)
        Me.DspSpeedTextBox.Size = New System.Drawing.Size(124, 20)
        Me.DspSpeedTextBox.TabIndex = 21
        '
        'DSPspeed
        '
        Me.DSPspeed.AutoSize = True
        Me.DSPspeed.Location = New System.Drawing.Point(287, 109)
        Me.DSPspeed.Name = "DSPspeed"
        Me.DSPspeed.Size = New System.Drawing.Size(85, 13)
        Me.DSPspeed.TabIndex = 19
        Me.DSPspeed.Text = "DSP Speed (Hz)"
        '
        'Sysfrequency
        '
        Me.Sysfrequency.AutoSize = True
        Me.Sysfrequency.Location = New System.Drawing.Point(287, 55)
        Me.Sysfrequency.Name = "Sysfrequency"
        Me.Sysfrequency.Size = New System.Drawing.Size(94, 13)
        Me.Sysfrequency.TabIndex = 18
        Me.Sysfrequency.Text = "System Frequency"
        '
        'IRIGBsettingsTab
        '
        Me.IRIGBsettingsTab.Controls.Add(Me.ByteoffsetinscanLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.SigbitPositionLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.IrigMaskComboBox)
        Me.IRIGBsettingsTab.Controls.Add(Me.MicrosecLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.Nanosec1Lbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.NanosecLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.SamplePerSecond)
        Me.IRIGBsettingsTab.Controls.Add(Me.SampleperSecLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.Label8)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCIrigbOut)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCGlitchCounter)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCCableDelay)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCSampleRateCmbBox)
        Me.IRIGBsettingsTab.Controls.Add(Me.IrigbIndDigLvItem)
        Me.IRIGBsettingsTab.Controls.Add(Me.ScfTime)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCirigbOutShiftLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCglitchcounterLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCcabledelayLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.RTCsamplerateLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.SCFTimeValLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGBindDigLbl)
        Me.IRIGBsettingsTab.Controls.Add(Me.IrigBApplyBtn)
        Me.IRIGBsettingsTab.Controls.Add(Me.ToDpmInfoBtn)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGMaskTextBox)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGOffsetTextBox)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGSettingCancelBtn)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGStateComboBox)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGBstate)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGBmask)
        Me.IRIGBsettingsTab.Controls.Add(Me.IRIGBOffSet)
        Me.HelpProvider1.SetHelpKeyword(Me.IRIGBsettingsTab, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IRIGBsettingsTab, System.Windows.Forms.HelpNavigator.Topic)
        Me.IRIGBsettingsTab.Location = New System.Drawing.Point(4, 22)
        Me.IRIGBsettingsTab.Name = "IRIGBsettingsTab"
        Me.IRIGBsettingsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.HelpProvider1.SetShowHelp(Me.IRIGBsettingsTab, True)
        Me.IRIGBsettingsTab.Size = New System.Drawing.Size(742, 498)
        Me.IRIGBsettingsTab.TabIndex = 4
        Me.IRIGBsettingsTab.Text = "IRIG-B Settings"
        Me.IRIGBsettingsTab.UseVisualStyleBackColor = True
        '
        'ByteoffsetinscanLbl
        '
        Me.ByteoffsetinscanLbl.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.ByteoffsetinscanLbl, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ByteoffsetinscanLbl, System.Windows.Forms.HelpNavigator.Topic)
        Me.ByteoffsetinscanLbl.Location = New System.Drawing.Point(417, 43)
        Me.ByteoffsetinscanLbl.Name = "ByteoffsetinscanLbl"
        Me.HelpProvider1.SetShowHelp(Me.ByteoffsetinscanLbl, True)
        Me.ByteoffsetinscanLbl.Size = New System.Drawing.Size(98, 13)
        Me.ByteoffsetinscanLbl.TabIndex = 37
        Me.ByteoffsetinscanLbl.Text = "Byte Offset in Scan"
        '
        'SigbitPositionLbl
        '
        Me.SigbitPositionLbl.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.SigbitPositionLbl, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SigbitPositionLbl, System.Windows.Forms.HelpNavigator.Topic)
        Me.SigbitPositionLbl.Location = New System.Drawing.Point(416, 87)
        Me.SigbitPositionLbl.Name = "SigbitPositionLbl"
        Me.HelpProvider1.SetShowHelp(Me.SigbitPositionLbl, True)
        Me.SigbitPositionLbl.Size = New System.Drawing.Size(91, 13)
        Me.SigbitPositionLbl.TabIndex = 36
        Me.SigbitPositionLbl.Text = "Signal Bit Position"
        '
        'IrigMaskComboBox
        '
        Me.IrigMaskComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IrigMaskComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.IrigMaskComboBox, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IrigMaskComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.IrigMaskComboBox.Items.AddRange(New Object() {"0", "1", "2", "4", "8", "16", "32", "64", "128"})
        Me.IrigMaskComboBox.Location = New System.Drawing.Point(290, 83)
        Me.IrigMaskComboBox.Name = "IrigMaskComboBox"
        Me.HelpProvider1.SetShowHelp(Me.IrigMaskComboBox, True)
        Me.IrigMaskComboBox.Size = New System.Drawing.Size(121, 21)
        Me.IrigMaskComboBox.TabIndex = 35
        '
        'MicrosecLbl
        '
        Me.MicrosecLbl.AutoSize = True
        Me.MicrosecLbl.Location = New System.Drawing.Point(199, 446)
        Me.MicrosecLbl.Name = "MicrosecLbl"
        Me.MicrosecLbl.Size = New System.Drawing.Size(78, 13)
        Me.MicrosecLbl.TabIndex = 34
        Me.MicrosecLbl.Text = "Micro Seconds"
        Me.MicrosecLbl.Visible = False
        '
        'Nanosec1Lbl
        '
        Me.Nanosec1Lbl.AutoSize = True
        Me.Nanosec1Lbl.Location = New System.Drawing.Point(199, 426)
        Me.Nanosec1Lbl.Name = "Nanosec1Lbl"
        Me.Nanosec1Lbl.Size = New System.Drawing.Size(78, 13)
        Me.Nanosec1Lbl.TabIndex = 33
        Me.Nanosec1Lbl.Text = "Nano Seconds"
        Me.Nanosec1Lbl.Visible = False
        '
        'NanosecLbl
        '
        Me.NanosecLbl.AutoSize = True
        Me.NanosecLbl.Location = New System.Drawing.Point(199, 396)
        Me.NanosecLbl.Name = "NanosecLbl"
        Me.NanosecLbl.Size = New System.Drawing.Size(78, 13)
        Me.NanosecLbl.TabIndex = 32
        Me.NanosecLbl.Text = "Nano Seconds"
        Me.NanosecLbl.Visible = False
        '
        'SamplePerSecond
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SamplePerSecond, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SamplePerSecond, System.Windows.Forms.HelpNavigator.Topic)
        Me.SamplePerSecond.Location = New System.Drawing.Point(315, 364)
        Me.SamplePerSecond.MaxLength = 6
        Me.SamplePerSecond.Name = "SamplePerSecond"
        Me.HelpProvider1.SetShowHelp(Me.SamplePerSecond, True)
        Me.SamplePerSecond.Size = New System.Drawing.Size(50, 20)
        Me.SamplePerSecond.TabIndex = 31
        Me.SamplePerSecond.Visible = False
        '
        'SampleperSecLbl
        '
        Me.SampleperSecLbl.AutoSize = True
        Me.SampleperSecLbl.Location = New System.Drawing.Point(199, 367)
        Me.SampleperSecLbl.Name = "SampleperSecLbl"
        Me.SampleperSecLbl.Size = New System.Drawing.Size(101, 13)
        Me.SampleperSecLbl.TabIndex = 30
        Me.SampleperSecLbl.Text = "Sample Per Second"
        Me.SampleperSecLbl.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(199, 340)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Seconds"
        Me.Label8.Visible = False
        '
        'RTCIrigbOut
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RTCIrigbOut, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RTCIrigbOut, System.Windows.Forms.HelpNavigator.Topic)
        Me.RTCIrigbOut.Location = New System.Drawing.Point(126, 444)
        Me.RTCIrigbOut.MaxLength = 7
        Me.RTCIrigbOut.Name = "RTCIrigbOut"
        Me.HelpProvider1.SetShowHelp(Me.RTCIrigbOut, True)
        Me.RTCIrigbOut.Size = New System.Drawing.Size(68, 20)
        Me.RTCIrigbOut.TabIndex = 28
        Me.RTCIrigbOut.Visible = False
        '
        'RTCGlitchCounter
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RTCGlitchCounter, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RTCGlitchCounter, System.Windows.Forms.HelpNavigator.Topic)
        Me.RTCGlitchCounter.Location = New System.Drawing.Point(126, 419)
        Me.RTCGlitchCounter.MaxLength = 6
        Me.RTCGlitchCounter.Name = "RTCGlitchCounter"
        Me.HelpProvider1.SetShowHelp(Me.RTCGlitchCounter, True)
        Me.RTCGlitchCounter.Size = New System.Drawing.Size(68, 20)
        Me.RTCGlitchCounter.TabIndex = 27
        Me.RTCGlitchCounter.Visible = False
        '
        'RTCCableDelay
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RTCCableDelay, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RTCCableDelay, System.Windows.Forms.HelpNavigator.Topic)
        Me.RTCCableDelay.Location = New System.Drawing.Point(126, 391)
        Me.RTCCableDelay.MaxLength = 6
        Me.RTCCableDelay.Name = "RTCCableDelay"
        Me.HelpProvider1.SetShowHelp(Me.RTCCableDelay, True)
        Me.RTCCableDelay.Size = New System.Drawing.Size(68, 20)
        Me.RTCCableDelay.TabIndex = 26
        Me.RTCCableDelay.Visible = False
        '
        'RTCSampleRateCmbBox
        '
        Me.RTCSampleRateCmbBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RTCSampleRateCmbBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.RTCSampleRateCmbBox, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RTCSampleRateCmbBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RTCSampleRateCmbBox.Items.AddRange(New Object() {"0", "1920", "2880", "3840", "4800", "5760", "6720", "7680", "8640"})
        Me.RTCSampleRateCmbBox.Location = New System.Drawing.Point(126, 364)
        Me.RTCSampleRateCmbBox.Name = "RTCSampleRateCmbBox"
        Me.HelpProvider1.SetShowHelp(Me.RTCSampleRateCmbBox, True)
        Me.RTCSampleRateCmbBox.Size = New System.Drawing.Size(68, 21)
        Me.RTCSampleRateCmbBox.TabIndex = 25
        Me.RTCSampleRateCmbBox.Visible = False
        '
        'IrigbIndDigLvItem
        '
        Me.IrigbIndDigLvItem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.IdentCol, Me.GlableCol})
        Me.IrigbIndDigLvItem.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.IrigbIndDigLvItem, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IrigbIndDigLvItem, System.Windows.Forms.HelpNavigator.Topic)
        Me.IrigbIndDigLvItem.HideSelection = False
        Me.IrigbIndDigLvItem.Location = New System.Drawing.Point(290, 169)
        Me.IrigbIndDigLvItem.MultiSelect = False
        Me.IrigbIndDigLvItem.Name = "IrigbIndDigLvItem"
        Me.HelpProvider1.SetShowHelp(Me.IrigbIndDigLvItem, True)
        Me.IrigbIndDigLvItem.Size = New System.Drawing.Size(390, 238)
        Me.IrigbIndDigLvItem.TabIndex = 24
        Me.IrigbIndDigLvItem.UseCompatibleStateImageBehavior = False
        Me.IrigbIndDigLvItem.View = System.Windows.Forms.View.Details
        '
        'IdentCol
        '
        Me.IdentCol.Text = "Input Description"
        Me.IdentCol.Width = 157
        '
        'GlableCol
        '
        Me.GlableCol.Text = "Graph Label"
        Me.GlableCol.Width = 184
        '
        'ScfTime
        '
        Me.ScfTime.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.ScfTime, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ScfTime, System.Windows.Forms.HelpNavigator.Topic)
        Me.ScfTime.Location = New System.Drawing.Point(126, 337)
        Me.ScfTime.Name = "ScfTime"
        Me.ScfTime.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.ScfTime, True)
        Me.ScfTime.Size = New System.Drawing.Size(68, 20)
        Me.ScfTime.TabIndex = 23
        Me.ScfTime.Visible = False
        '
        'RTCirigbOutShiftLbl
        '
        Me.RTCirigbOutShiftLbl.AutoSize = True
        Me.RTCirigbOutShiftLbl.Location = New System.Drawing.Point(17, 447)
        Me.RTCirigbOutShiftLbl.Name = "RTCirigbOutShiftLbl"
        Me.RTCirigbOutShiftLbl.Size = New System.Drawing.Size(108, 13)
        Me.RTCirigbOutShiftLbl.TabIndex = 22
        Me.RTCirigbOutShiftLbl.Text = "RTC IRIG-B Out Shift"
        Me.RTCirigbOutShiftLbl.Visible = False
        '
        'RTCglitchcounterLbl
        '
        Me.RTCglitchcounterLbl.AutoSize = True
        Me.RTCglitchcounterLbl.Location = New System.Drawing.Point(17, 419)
        Me.RTCglitchcounterLbl.Name = "RTCglitchcounterLbl"
        Me.RTCglitchcounterLbl.Size = New System.Drawing.Size(99, 13)
        Me.RTCglitchcounterLbl.TabIndex = 21
        Me.RTCglitchcounterLbl.Text = "RTC Glitch Counter"
        Me.RTCglitchcounterLbl.Visible = False
        '
        'RTCcabledelayLbl
        '
        Me.RTCcabledelayLbl.AutoSize = True
        Me.RTCcabledelayLbl.Location = New System.Drawing.Point(17, 391)
        Me.RTCcabledelayLbl.Name = "RTCcabledelayLbl"
        Me.RTCcabledelayLbl.Size = New System.Drawing.Size(89, 13)
        Me.RTCcabledelayLbl.TabIndex = 20
        Me.RTCcabledelayLbl.Text = "RTC Cable Delay"
        Me.RTCcabledelayLbl.Visible = False
        '
        'RTCsamplerateLbl
        '
        Me.RTCsamplerateLbl.AutoSize = True
        Me.RTCsamplerateLbl.Location = New System.Drawing.Point(17, 364)
        Me.RTCsamplerateLbl.Name = "RTCsamplerateLbl"
        Me.RTCsamplerateLbl.Size = New System.Drawing.Size(93, 13)
        Me.RTCsamplerateLbl.TabIndex = 19
        Me.RTCsamplerateLbl.Text = "RTC Sample Rate"
        Me.RTCsamplerateLbl.Visible = False
        '
        'SCFTimeValLbl
        '
        Me.SCFTimeValLbl.AutoSize = True
        Me.SCFTimeValLbl.Location = New System.Drawing.Point(17, 340)
        Me.SCFTimeValLbl.Name = "SCFTimeValLbl"
        Me.SCFTimeValLbl.Size = New System.Drawing.Size(83, 13)
        Me.SCFTimeValLbl.TabIndex = 18
        Me.SCFTimeValLbl.Text = "SCF Time Value"
        Me.SCFTimeValLbl.Visible = False
        '
        'IRIGBindDigLbl
        '
        Me.IRIGBindDigLbl.AutoSize = True
        Me.IRIGBindDigLbl.Location = New System.Drawing.Point(208, 169)
        Me.IRIGBindDigLbl.Name = "IRIGBindDigLbl"
        Me.IRIGBindDigLbl.Size = New System.Drawing.Size(76, 13)
        Me.IRIGBindDigLbl.TabIndex = 17
        Me.IRIGBindDigLbl.Text = "IRIG-B Ind Dig"
        '
        'IrigBApplyBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IrigBApplyBtn, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IrigBApplyBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.IrigBApplyBtn.Location = New System.Drawing.Point(290, 415)
        Me.IrigBApplyBtn.Name = "IrigBApplyBtn"
        Me.HelpProvider1.SetShowHelp(Me.IrigBApplyBtn, True)
        Me.IrigBApplyBtn.Size = New System.Drawing.Size(88, 23)
        Me.IrigBApplyBtn.TabIndex = 16
        Me.IrigBApplyBtn.Text = "Apply"
        Me.IrigBApplyBtn.UseVisualStyleBackColor = True
        '
        'ToDpmInfoBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ToDpmInfoBtn, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ToDpmInfoBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToDpmInfoBtn.Location = New System.Drawing.Point(515, 415)
        Me.ToDpmInfoBtn.Name = "ToDpmInfoBtn"
        Me.HelpProvider1.SetShowHelp(Me.ToDpmInfoBtn, True)
        Me.ToDpmInfoBtn.Size = New System.Drawing.Size(88, 23)
        Me.ToDpmInfoBtn.TabIndex = 15
        Me.ToDpmInfoBtn.Text = "Next"
        Me.ToDpmInfoBtn.UseVisualStyleBackColor = True
        '
        'IRIGMaskTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IRIGMaskTextBox, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IRIGMaskTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.IRIGMaskTextBox.Location = New System.Drawing.Point(518, 83)
        Me.IRIGMaskTextBox.MaxLength = 4
        Me.IRIGMaskTextBox.Name = "IRIGMaskTextBox"
        Me.HelpProvider1.SetShowHelp(Me.IRIGMaskTextBox, True)
        Me.IRIGMaskTextBox.Size = New System.Drawing.Size(121, 20)
        Me.IRIGMaskTextBox.TabIndex = 14
        '
        'IRIGOffsetTextBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IRIGOffsetTextBox, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IRIGOffsetTextBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.IRIGOffsetTextBox.Location = New System.Drawing.Point(290, 39)
        Me.IRIGOffsetTextBox.Name = "IRIGOffsetTextBox"
        Me.HelpProvider1.SetShowHelp(Me.IRIGOffsetTextBox, True)
        Me.IRIGOffsetTextBox.Size = New System.Drawing.Size(121, 20)
        Me.IRIGOffsetTextBox.TabIndex = 13
        '
        'IRIGSettingCancelBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.IRIGSettingCancelBtn, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IRIGSettingCancelBtn, System.Windows.Forms.HelpNavigator.Topic)
        Me.IRIGSettingCancelBtn.Location = New System.Drawing.Point(401, 415)
        Me.IRIGSettingCancelBtn.Name = "IRIGSettingCancelBtn"
        Me.HelpProvider1.SetShowHelp(Me.IRIGSettingCancelBtn, True)
        Me.IRIGSettingCancelBtn.Size = New System.Drawing.Size(88, 23)
        Me.IRIGSettingCancelBtn.TabIndex = 12
        Me.IRIGSettingCancelBtn.Text = "Cancel"
        Me.IRIGSettingCancelBtn.UseVisualStyleBackColor = True
        '
        'IRIGStateComboBox
        '
        Me.IRIGStateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IRIGStateComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.IRIGStateComboBox, "IRIG-BSettings.html")
        Me.HelpProvider1.SetHelpNavigator(Me.IRIGStateComboBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.IRIGStateComboBox.Items.AddRange(New Object() {"Non Inverted", "2* Inverted", "2* Non Inverted", "Inverted"})
        Me.IRIGStateComboBox.Location = New System.Drawing.Point(290, 129)
        Me.IRIGStateComboBox.Name = "IRIGStateComboBox"
        Me.HelpProvider1.SetShowHelp(Me.IRIGStateComboBox, True)
        Me.IRIGStateComboBox.Size = New System.Drawing.Size(121, 21)
        Me.IRIGStateComboBox.TabIndex = 11
        '
        'IRIGBstate
        '
        Me.IRIGBstate.AutoSize = True
        Me.IRIGBstate.Location = New System.Drawing.Point(207, 133)
        Me.IRIGBstate.Name = "IRIGBstate"
        Me.IRIGBstate.Size = New System.Drawing.Size(67, 13)
        Me.IRIGBstate.TabIndex = 10
        Me.IRIGBstate.Text = "IRIG-B State"
        '
        'IRIGBmask
        '
        Me.IRIGBmask.AutoSize = True
        Me.IRIGBmask.Location = New System.Drawing.Point(207, 87)
        Me.IRIGBmask.Name = "IRIGBmask"
        Me.IRIGBmask.Size = New System.Drawing.Size(68, 13)
        Me.IRIGBmask.TabIndex = 9
        Me.IRIGBmask.Text = "IRIG-B Mask"
        '
        'IRIGBOffSet
        '
        Me.IRIGBOffSet.AutoSize = True
        Me.IRIGBOffSet.Location = New System.Drawing.Point(207, 43)
        Me.IRIGBOffSet.Name = "IRIGBOffSet"
        Me.IRIGBOffSet.Size = New System.Drawing.Size(70, 13)
        Me.IRIGBOffSet.TabIndex = 8
        Me.IRIGBOffSet.Text = "IRIG-B Offset"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "POLYEDIT Help.chm")
        '
        'EditRecordInfoUserCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RecordInfoPanel2)
        Me.HelpProvider1.SetHelpKeyword(Me, "EditRecorderInfo.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "EditRecordInfoUserCtl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(784, 611)
        Me.RecordInfoPanel2.ResumeLayout(False)
        Me.RecordInfoTabCtl.ResumeLayout(False)
        Me.RecorderInfoTab.ResumeLayout(False)
        Me.Recorderinfopanel1.ResumeLayout(False)
        Me.Recorderinfopanel1.PerformLayout()
        Me.ModemsettingsTab.ResumeLayout(False)
        Me.ModemsettingsTab.PerformLayout()
        Me.MemSettingsTab.ResumeLayout(False)
        Me.MemorySettingspanel.ResumeLayout(False)
        Me.MemorySettingspanel.PerformLayout()
        Me.RatesSpeedsTab.ResumeLayout(False)
        Me.RatesSpeedsTab.PerformLayout()
        Me.IRIGBsettingsTab.ResumeLayout(False)
        Me.IRIGBsettingsTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
