<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyCalibMainFrm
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
        Me.MainMenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrateChannelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpPolyCalibToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChannelsLbl = New System.Windows.Forms.Label()
        Me.CalibrateChannelsListview = New System.Windows.Forms.ListView()
        Me.ChannelColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.ReadingColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.CalibratedLbl = New System.Windows.Forms.Label()
        Me.CalibratedChannelsListView = New System.Windows.Forms.ListView()
        Me.LabelColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.DCColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.HDColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.InputColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.FactorColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.UnitsColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.DataLoadProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SaveSCFFile = New System.Windows.Forms.SaveFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.MainMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenuStrip1
        '
        Me.MainMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.CalibrateToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MainMenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenuStrip1.Name = "MainMenuStrip1"
        Me.MainMenuStrip1.Size = New System.Drawing.Size(640, 24)
        Me.MainMenuStrip1.TabIndex = 0
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.OpenToolStripMenuItem.Text = "&Open..."
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As..."
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CalibrateChannelToolStripMenuItem})
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.CalibrateToolStripMenuItem.Text = "&Calibrate"
        '
        'CalibrateChannelToolStripMenuItem
        '
        Me.CalibrateChannelToolStripMenuItem.Name = "CalibrateChannelToolStripMenuItem"
        Me.CalibrateChannelToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.CalibrateChannelToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.CalibrateChannelToolStripMenuItem.Text = "Calibrate &Channel..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpPolyCalibToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpPolyCalibToolStripMenuItem
        '
        Me.HelpPolyCalibToolStripMenuItem.Name = "HelpPolyCalibToolStripMenuItem"
        Me.HelpPolyCalibToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.HelpPolyCalibToolStripMenuItem.Text = "PolyCalib &Help"
        '
        'ChannelsLbl
        '
        Me.ChannelsLbl.AutoSize = True
        Me.ChannelsLbl.Location = New System.Drawing.Point(12, 36)
        Me.ChannelsLbl.Name = "ChannelsLbl"
        Me.ChannelsLbl.Size = New System.Drawing.Size(110, 13)
        Me.ChannelsLbl.TabIndex = 1
        Me.ChannelsLbl.Text = "Channels to Calibrate"
        '
        'CalibrateChannelsListview
        '
        Me.CalibrateChannelsListview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ChannelColumnHeader, Me.ReadingColumnHeader})
        Me.CalibrateChannelsListview.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.CalibrateChannelsListview, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibrateChannelsListview, System.Windows.Forms.HelpNavigator.Topic)
        Me.CalibrateChannelsListview.HideSelection = False
        Me.CalibrateChannelsListview.Location = New System.Drawing.Point(15, 56)
        Me.CalibrateChannelsListview.MultiSelect = False
        Me.CalibrateChannelsListview.Name = "CalibrateChannelsListview"
        Me.HelpProvider1.SetShowHelp(Me.CalibrateChannelsListview, True)
        Me.CalibrateChannelsListview.Size = New System.Drawing.Size(200, 300)
        Me.CalibrateChannelsListview.TabIndex = 2
        Me.CalibrateChannelsListview.UseCompatibleStateImageBehavior = False
        Me.CalibrateChannelsListview.View = System.Windows.Forms.View.Details
        '
        'ChannelColumnHeader
        '
        Me.ChannelColumnHeader.Text = "Channel"
        Me.ChannelColumnHeader.Width = 100
        '
        'ReadingColumnHeader
        '
        Me.ReadingColumnHeader.Text = "Reading"
        Me.ReadingColumnHeader.Width = 90
        '
        'CalibratedLbl
        '
        Me.CalibratedLbl.AutoSize = True
        Me.CalibratedLbl.Location = New System.Drawing.Point(230, 36)
        Me.CalibratedLbl.Name = "CalibratedLbl"
        Me.CalibratedLbl.Size = New System.Drawing.Size(103, 13)
        Me.CalibratedLbl.TabIndex = 4
        Me.CalibratedLbl.Text = "Calibrated Channels"
        '
        'CalibratedChannelsListView
        '
        Me.CalibratedChannelsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LabelColumnHeader, Me.DCColumnHeader, Me.HDColumnHeader, Me.InputColumnHeader, Me.FactorColumnHeader, Me.UnitsColumnHeader})
        Me.CalibratedChannelsListView.FullRowSelect = True
        Me.HelpProvider1.SetHelpKeyword(Me.CalibratedChannelsListView, "CalibrateChannels.html")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibratedChannelsListView, System.Windows.Forms.HelpNavigator.Topic)
        Me.CalibratedChannelsListView.Location = New System.Drawing.Point(233, 56)
        Me.CalibratedChannelsListView.Name = "CalibratedChannelsListView"
        Me.HelpProvider1.SetShowHelp(Me.CalibratedChannelsListView, True)
        Me.CalibratedChannelsListView.Size = New System.Drawing.Size(395, 300)
        Me.CalibratedChannelsListView.TabIndex = 5
        Me.CalibratedChannelsListView.UseCompatibleStateImageBehavior = False
        Me.CalibratedChannelsListView.View = System.Windows.Forms.View.Details
        '
        'LabelColumnHeader
        '
        Me.LabelColumnHeader.Text = "Channel"
        Me.LabelColumnHeader.Width = 80
        '
        'DCColumnHeader
        '
        Me.DCColumnHeader.Text = "DC"
        Me.DCColumnHeader.Width = 60
        '
        'HDColumnHeader
        '
        Me.HDColumnHeader.Text = "HD %"
        Me.HDColumnHeader.Width = 60
        '
        'InputColumnHeader
        '
        Me.InputColumnHeader.Text = "Input"
        Me.InputColumnHeader.Width = 60
        '
        'FactorColumnHeader
        '
        Me.FactorColumnHeader.Text = "Factor"
        Me.FactorColumnHeader.Width = 70
        '
        'UnitsColumnHeader
        '
        Me.UnitsColumnHeader.Text = "Units"
        Me.UnitsColumnHeader.Width = 60
        '
        'DataLoadProgressBar
        '
        Me.DataLoadProgressBar.Location = New System.Drawing.Point(15, 366)
        Me.DataLoadProgressBar.Name = "DataLoadProgressBar"
        Me.DataLoadProgressBar.Size = New System.Drawing.Size(613, 23)
        Me.DataLoadProgressBar.TabIndex = 6
        Me.DataLoadProgressBar.Visible = False
        '
        'SaveSCFFile
        '
        Me.SaveSCFFile.Filter = "SCF files (*.scf)|*.scf|All files (*.*)|*.*"
        Me.SaveSCFFile.Title = "Save SCF As"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "Polycalb Help.chm"
        '
        'PolyCalibMainFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 401)
        Me.Controls.Add(Me.DataLoadProgressBar)
        Me.Controls.Add(Me.CalibratedChannelsListView)
        Me.Controls.Add(Me.CalibratedLbl)
        Me.Controls.Add(Me.CalibrateChannelsListview)
        Me.Controls.Add(Me.ChannelsLbl)
        Me.Controls.Add(Me.MainMenuStrip1)
        Me.HelpProvider1.SetHelpKeyword(Me, "1-2-3GettingStartedInPOLYCALIB.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.MainMenuStrip = Me.MainMenuStrip1
        Me.Name = "PolyCalibMainFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "POLYCALIB"
        Me.MainMenuStrip1.ResumeLayout(False)
        Me.MainMenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainMenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrateChannelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpPolyCalibToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChannelsLbl As System.Windows.Forms.Label
    Friend WithEvents CalibrateChannelsListview As System.Windows.Forms.ListView
    Friend WithEvents ChannelColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ReadingColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents CalibratedLbl As System.Windows.Forms.Label
    Friend WithEvents CalibratedChannelsListView As System.Windows.Forms.ListView
    Friend WithEvents LabelColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DCColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents HDColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents InputColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FactorColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents UnitsColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DataLoadProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SaveSCFFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
