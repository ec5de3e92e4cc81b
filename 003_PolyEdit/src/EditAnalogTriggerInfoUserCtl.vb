' Partial class whose constructor only calls InitializeComponent; it holds a public Boolean flag
' and private fields referencing several dialog types, none of them set here.
Partial Public Class EditAnalogTriggerInfoUserCtl

    Public Voltflag As Boolean
    Private x As EditFreqBlockingDialog
    Private y As EditTriggerBlockingDialog
    Private AMPS1 As AmpsDialog
    Private AMPS3 As Amps3Dialog
    Private VOLTS3 As VOLTS3Dialog
    Private VOLTS3X As VOLTS3XDialog
    Private DCVOLTSX As DcVoltsx
    Private VOLTS1 As Volts1Dialog
    Private VOLS1X As Volts1xDialog

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
