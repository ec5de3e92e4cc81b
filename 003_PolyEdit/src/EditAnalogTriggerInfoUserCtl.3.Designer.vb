Partial Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

End Class
