<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenFileForm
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
        Me.ConfigFileLbl = New System.Windows.Forms.Label
        Me.ConfigFileTxtBox = New System.Windows.Forms.TextBox
        Me.RecName = New System.Windows.Forms.Label
        Me.RecNameTxtBox = New System.Windows.Forms.TextBox
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.AllFileListbox = New System.Windows.Forms.ListBox
        Me.SearchFolderButton = New System.Windows.Forms.Button
        Me.FileOKButton = New System.Windows.Forms.Button
        Me.RecordnameListBox = New System.Windows.Forms.ListBox
        Me.Filecancel = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'ConfigFileLbl
        '
        Me.ConfigFileLbl.AutoSize = True
        Me.ConfigFileLbl.Location = New System.Drawing.Point(38, 30)
        Me.ConfigFileLbl.Name = "ConfigFileLbl"
        Me.ConfigFileLbl.Size = New System.Drawing.Size(93, 13)
        Me.ConfigFileLbl.TabIndex = 0
        Me.ConfigFileLbl.Text = "Configuration Files"
        '
        'ConfigFileTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ConfigFileTxtBox, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ConfigFileTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.ConfigFileTxtBox.Location = New System.Drawing.Point(41, 55)
        Me.ConfigFileTxtBox.Name = "ConfigFileTxtBox"
        Me.ConfigFileTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.ConfigFileTxtBox, True)
        Me.ConfigFileTxtBox.Size = New System.Drawing.Size(334, 20)
        Me.ConfigFileTxtBox.TabIndex = 12
        '
        'RecName
        '
        Me.RecName.AutoSize = True
        Me.RecName.Location = New System.Drawing.Point(38, 219)
        Me.RecName.Name = "RecName"
        Me.RecName.Size = New System.Drawing.Size(73, 13)
        Me.RecName.TabIndex = 3
        Me.RecName.Text = "Record Name"
        '
        'RecNameTxtBox
        '
        Me.HelpProvider1.SetHelpKeyword(Me.RecNameTxtBox, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecNameTxtBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecNameTxtBox.Location = New System.Drawing.Point(41, 246)
        Me.RecNameTxtBox.Name = "RecNameTxtBox"
        Me.RecNameTxtBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.RecNameTxtBox, True)
        Me.RecNameTxtBox.Size = New System.Drawing.Size(334, 20)
        Me.RecNameTxtBox.TabIndex = 14
        '
        'FolderBrowser
        '
        Me.FolderBrowser.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'AllFileListbox
        '
        Me.AllFileListbox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.AllFileListbox, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.AllFileListbox, System.Windows.Forms.HelpNavigator.Topic)
        Me.AllFileListbox.HorizontalScrollbar = True
        Me.AllFileListbox.Location = New System.Drawing.Point(41, 98)
        Me.AllFileListbox.Name = "AllFileListbox"
        Me.HelpProvider1.SetShowHelp(Me.AllFileListbox, True)
        Me.AllFileListbox.Size = New System.Drawing.Size(334, 108)
        Me.AllFileListbox.TabIndex = 2
        '
        'SearchFolderButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SearchFolderButton, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.SearchFolderButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.SearchFolderButton.Location = New System.Drawing.Point(394, 52)
        Me.SearchFolderButton.Name = "SearchFolderButton"
        Me.HelpProvider1.SetShowHelp(Me.SearchFolderButton, True)
        Me.SearchFolderButton.Size = New System.Drawing.Size(94, 23)
        Me.SearchFolderButton.TabIndex = 1
        Me.SearchFolderButton.Text = "Search Folders"
        Me.SearchFolderButton.UseVisualStyleBackColor = True
        '
        'FileOKButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.FileOKButton, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.FileOKButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.FileOKButton.Location = New System.Drawing.Point(394, 285)
        Me.FileOKButton.Name = "FileOKButton"
        Me.HelpProvider1.SetShowHelp(Me.FileOKButton, True)
        Me.FileOKButton.Size = New System.Drawing.Size(75, 23)
        Me.FileOKButton.TabIndex = 4
        Me.FileOKButton.Text = "OK"
        Me.FileOKButton.UseVisualStyleBackColor = True
        '
        'RecordnameListBox
        '
        Me.RecordnameListBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.RecordnameListBox, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.RecordnameListBox, System.Windows.Forms.HelpNavigator.Topic)
        Me.RecordnameListBox.Location = New System.Drawing.Point(41, 285)
        Me.RecordnameListBox.Name = "RecordnameListBox"
        Me.HelpProvider1.SetShowHelp(Me.RecordnameListBox, True)
        Me.RecordnameListBox.Size = New System.Drawing.Size(334, 95)
        Me.RecordnameListBox.TabIndex = 3
        '
        'Filecancel
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Filecancel, "OpenCalibrationFiles.html")
        Me.HelpProvider1.SetHelpNavigator(Me.Filecancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.Filecancel.Location = New System.Drawing.Point(394, 357)
        Me.Filecancel.Name = "Filecancel"
        Me.HelpProvider1.SetShowHelp(Me.Filecancel, True)
        Me.Filecancel.Size = New System.Drawing.Size(75, 23)
        Me.Filecancel.TabIndex = 5
        Me.Filecancel.Text = "Cancel"
        Me.Filecancel.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "PolycalbHelp.chm")
        '
        'OpenFileForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 407)
        Me.Controls.Add(Me.Filecancel)
        Me.Controls.Add(Me.RecordnameListBox)
        Me.Controls.Add(Me.FileOKButton)
        Me.Controls.Add(Me.SearchFolderButton)
        Me.Controls.Add(Me.AllFileListbox)
        Me.Controls.Add(Me.RecNameTxtBox)
        Me.Controls.Add(Me.RecName)
        Me.Controls.Add(Me.ConfigFileTxtBox)
        Me.Controls.Add(Me.ConfigFileLbl)
        Me.Name = "OpenFileForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select SCF and Fault Record For Calibratiing "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ConfigFileLbl As System.Windows.Forms.Label
    Friend WithEvents ConfigFileTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents RecName As System.Windows.Forms.Label
    Friend WithEvents RecNameTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents AllFileListbox As System.Windows.Forms.ListBox
    Friend WithEvents SearchFolderButton As System.Windows.Forms.Button
    Friend WithEvents FileOKButton As System.Windows.Forms.Button
    Friend WithEvents RecordnameListBox As System.Windows.Forms.ListBox
    Friend WithEvents Filecancel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
