' Declares the designer half of a Windows Forms user control: its buttons, text box, combo box,
' column header and help provider as WithEvents fields, along with a table index constant, two
' flags and a dialog reference. It also supplies construction and disposal.
Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class EditDigitalTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any Handles clause in this partial class attach to these controls' events.
    ''' </summary>
    Friend WithEvents BoardsTxtbox As System.Windows.Forms.TextBox
    Friend WithEvents DigitalTriggerInfoCancelBtn As System.Windows.Forms.Button
    Friend WithEvents Blockingdig2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EditGroupTriggerBtn As System.Windows.Forms.Button
    Friend WithEvents NormalComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents EditGroupTriggerApplyBtn As System.Windows.Forms.Button
    Friend WithEvents EditIndividualApplyBtn As System.Windows.Forms.Button
    Friend WithEvents EditDigitalBlockingButton As System.Windows.Forms.Button

	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

	Public Const _TRIGGER_TABLE_INDEX_ As Short = 1

	Private isFirstTime As Boolean = True
	Private ignoreThisCall As Boolean = False

	Private x As DigitalBlockingDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on an explicit Dispose, not from finalization, and
            ' only if it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally ensures the base control is disposed even if releasing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
