' A Windows Forms user control that edits a recorder's record settings across tab pages for
' recorder info, modem, memory, rates and speeds, and IRIG-B, using panels, labels, text boxes,
' combo boxes and buttons declared here as designer fields. It also exposes public numeric fields
' for fault-data and memory values that other code can read or set. The constructor must run
' InitializeComponent before any control field is used, because until then every control field is
' Nothing. Dispose releases the components container first and then lets the base UserControl
' release its child controls and window handle.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds designer-created components that are not child controls; it stays Nothing if none were
    ''' added, which is why Dispose checks it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handlers declared with Handles on these controls attach automatically;
    ''' assigning a different control to one of these fields detaches those handlers from the old
    ''' instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents RecordInfoPanel2 As System.Windows.Forms.Panel
    Friend WithEvents RecordInfoTabCtl As System.Windows.Forms.TabControl
    Friend WithEvents RecorderInfoTab As System.Windows.Forms.TabPage
    Friend WithEvents ModemsettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents Recorderinfopanel1 As System.Windows.Forms.Panel
    Friend WithEvents ToModemSettingsBtn As System.Windows.Forms.Button
    Friend WithEvents RecordLabelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RecordLabel As System.Windows.Forms.Label
    Friend WithEvents StationNameTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents StationName As System.Windows.Forms.Label
    Friend WithEvents MemSettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents RatesSpeedsTab As System.Windows.Forms.TabPage
    Friend WithEvents IRIGBsettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents ToMemorySettingsBtn As System.Windows.Forms.Button
    Friend WithEvents ModemSettingCancelBtn As System.Windows.Forms.Button
    Friend WithEvents OverViewCompressionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Overviewcompression As System.Windows.Forms.Label
    Friend WithEvents OverViewTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Overviewprefault As System.Windows.Forms.Label
    Friend WithEvents FloppyDiskComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Floppydiskformat As System.Windows.Forms.Label
    Friend WithEvents DialOutComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Dialoutuntil As System.Windows.Forms.Label
    Friend WithEvents PhoneNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Phonenumber As System.Windows.Forms.Label
    Friend WithEvents RecorderCOMComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Recordecom2speed As System.Windows.Forms.Label
    Friend WithEvents HostPortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Hostport As System.Windows.Forms.Label
    Friend WithEvents ModemTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Modemtype As System.Windows.Forms.Label
    Friend WithEvents ModemPortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Modemport As System.Windows.Forms.Label
    Friend WithEvents MemorySettingspanel As System.Windows.Forms.Panel
    Friend WithEvents ToRatesSpeedsBtn As System.Windows.Forms.Button
    Friend WithEvents MemorySettingCancelBtn As System.Windows.Forms.Button
    Friend WithEvents MemoryOverWriteComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents memoryoverwrite As System.Windows.Forms.Label
    Friend WithEvents MemoryLimitMbTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MemorylimitMbytes As System.Windows.Forms.Label
    Friend WithEvents MemoryLimitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Memorylimit As System.Windows.Forms.Label
    Friend WithEvents Postfaultdataincyctxtbox As System.Windows.Forms.TextBox
    Friend WithEvents PostFaultDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Maxfaultdataincyctxtbox As System.Windows.Forms.TextBox
    Friend WithEvents MaxFaultDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Minfaultdataincyctxtbox As System.Windows.Forms.TextBox
    Friend WithEvents MinFaultDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Prefdataincyclestxtbox As System.Windows.Forms.TextBox
    Friend WithEvents PreFaultDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Postfaultdata As System.Windows.Forms.Label
    Friend WithEvents Maximumfaultdata As System.Windows.Forms.Label
    Friend WithEvents Minimumfaultdata As System.Windows.Forms.Label
    Friend WithEvents Prefaultdata As System.Windows.Forms.Label
    Friend WithEvents InCycles As System.Windows.Forms.Label
    Friend WithEvents InSec As System.Windows.Forms.Label
    Friend WithEvents RTCcabledelayLbl As System.Windows.Forms.Label
    Friend WithEvents RTCIrigbOut As System.Windows.Forms.TextBox
    Friend WithEvents RTCGlitchCounter As System.Windows.Forms.TextBox
    Friend WithEvents RTCCableDelay As System.Windows.Forms.TextBox
    Friend WithEvents RTCSampleRateCmbBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents MicrosecLbl As System.Windows.Forms.Label
    Friend WithEvents Nanosec1Lbl As System.Windows.Forms.Label
    Friend WithEvents NanosecLbl As System.Windows.Forms.Label
    Friend WithEvents SamplePerSecond As System.Windows.Forms.TextBox
    Friend WithEvents SampleperSecLbl As System.Windows.Forms.Label
    Friend WithEvents IrigMaskComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SigbitPositionLbl As System.Windows.Forms.Label
    Friend WithEvents IdentCol As System.Windows.Forms.ColumnHeader
    Friend WithEvents GlableCol As System.Windows.Forms.ColumnHeader
    Friend WithEvents ByteoffsetinscanLbl As System.Windows.Forms.Label
    ''' <summary>
    ''' A HelpProvider supplies help text or help-file links to the controls it is configured for,
    ''' shown when the user presses F1 on them.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    ''' <summary>
    ''' These public fields are declared Short, so each holds -32768 to 32767, except MemLimit,
    ''' which is UShort like memory_limit. Converting a larger number with CShort, for example
    ''' 40000 typed into a text box, throws an OverflowException instead of wrapping.
    ''' </summary>
    Public Prefault As Short
    Public PostFault As Short
    Public MinFault As Short
    Public MaxFault As Short
    ''' <summary>
    ''' UShort covers 0 to 65535, so converting a negative entry such as -1 with CUShort throws an
    ''' OverflowException rather than producing 65535.
    ''' </summary>
    Public MemLimit As UShort
    ''' <summary>
    ''' Shares the Short range described above, so assigning it from an integer outside -32768 to
    ''' 32767 with CShort throws an OverflowException.
    ''' </summary>
    Public PackFactor As Short

    ''' <summary>
    ''' InitializeComponent must come first: until it runs, every Friend control field is still
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base class releases its resources even if disposing the
        ' components container throws.
        Try
            ' disposing is False when the call comes from the finalizer; managed components are
            ' left alone then, since they may already have been finalized. AndAlso also skips the
            ' call when no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Always runs last so the base UserControl disposes child controls and releases the
            ' window handle after this control's own cleanup.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
