<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditAnalogTriggerInfoUserCtl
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

    Friend WithEvents EdtTypeGrouphPhaseTab As System.Windows.Forms.TabPage
    Friend WithEvents EditTypeGroupPhasePanel As System.Windows.Forms.Panel
    Friend WithEvents EdiTypeGroupApplybtn As System.Windows.Forms.Button
    Friend WithEvents ToEditDigitalTriggerInfoBtn As System.Windows.Forms.Button
    Friend WithEvents EditGroupCancelBtn As System.Windows.Forms.Button
    Friend WithEvents EditGroupNextChBtn As System.Windows.Forms.Button
    Friend WithEvents EditGroupPrevChCancelBtn As System.Windows.Forms.Button
    Friend WithEvents PhaseComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PhaseLabel As System.Windows.Forms.Label
    Friend WithEvents GroupTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Grouplabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Typelabel As System.Windows.Forms.Label
    Friend WithEvents GLableTypeTxt As System.Windows.Forms.TextBox
    Friend WithEvents BoardinfodispTxt As System.Windows.Forms.TextBox
    Friend WithEvents EditFreqtriggerTab As System.Windows.Forms.TabPage
    Friend WithEvents EditFreqTriggerPanel As System.Windows.Forms.Panel
    Friend WithEvents EditFreqBlockingButton As System.Windows.Forms.Button
    Friend WithEvents ApplyFreqBtn As System.Windows.Forms.Button
    Friend WithEvents OperationLimiterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Opeartionlimiter As System.Windows.Forms.Label
    Friend WithEvents MinDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DiviationForTriggerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RecloseHoldOffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeadBandTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ToEditAnalogTrigger As System.Windows.Forms.Button
    Friend WithEvents EditFreqCancelBtn As System.Windows.Forms.Button
    Friend WithEvents Minduration As System.Windows.Forms.Label
    Friend WithEvents DeviationFortrigger As System.Windows.Forms.Label
    Friend WithEvents RecloseHoldoff As System.Windows.Forms.Label
    Friend WithEvents DeadBandUpperlimit As System.Windows.Forms.Label
    Friend WithEvents TriggerActionTxtbox As System.Windows.Forms.TextBox
    Friend WithEvents IdentTxt As System.Windows.Forms.TextBox
    Friend WithEvents BoardTxt As System.Windows.Forms.TextBox
    Friend WithEvents AnalogTriggerinfoTab As System.Windows.Forms.TabPage
    Friend WithEvents EditAnalogTriggerInformationPanel As System.Windows.Forms.Panel
    Friend WithEvents AnalogTriggerInfoCancelBtn As System.Windows.Forms.Button
    Friend WithEvents ToEditFreqTriggerBtn As System.Windows.Forms.Button
    Friend WithEvents AnalogTriggerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TriggerOffLoseBlockingRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents TriggerOffSaveSettingsRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents AMPS3RadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents AMPS1RadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents DCVOLTSXRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents VOLTS3XRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents VOLTS3RadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents VOLTS1XRadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents VOLTS1RadioBtn As System.Windows.Forms.RadioButton
    Friend WithEvents AnalogNextDpmBtn As System.Windows.Forms.Button
    Friend WithEvents AnalogSetFreqBtn As System.Windows.Forms.Button
    Friend WithEvents AnalogPrevDpmBtn As System.Windows.Forms.Button
    Friend WithEvents BoardfreTriggerTxtbox As System.Windows.Forms.TextBox
    Friend WithEvents AnalogTriggerLV As System.Windows.Forms.ListView
    Friend WithEvents GLabel As System.Windows.Forms.ColumnHeader
    Friend WithEvents Triggeraction As System.Windows.Forms.ColumnHeader
    Friend WithEvents BlockingDig1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BlockingDig2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents OperationLimiter As System.Windows.Forms.ColumnHeader
    Friend WithEvents [Type] As System.Windows.Forms.ColumnHeader
    Friend WithEvents Group As System.Windows.Forms.ColumnHeader
    Friend WithEvents Phase As System.Windows.Forms.ColumnHeader
    Friend WithEvents DspcyclesTextbox As System.Windows.Forms.TextBox
    Friend WithEvents BoarddisplayTextbox As System.Windows.Forms.TextBox
    Friend WithEvents AnalogTriggerInfoTabCtl As System.Windows.Forms.TabControl
    Friend WithEvents EditAnalog As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
