''' <summary>
''' The About dialog: the program's name and version.
''' </summary>
Public Class AboutPEditFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button

    Public Sub New()
        NameLabel = New System.Windows.Forms.Label
        VersionLabel = New System.Windows.Forms.Label
        OKButton = New System.Windows.Forms.Button
        NameLabel.SetBounds(12, 12, 260, 20)
        NameLabel.Text = My.Application.Info.ProductName
        VersionLabel.SetBounds(12, 40, 260, 20)
        VersionLabel.Text = "Version " & My.Application.Info.Version.ToString
        OKButton.SetBounds(197, 72, 75, 23)
        OKButton.Text = "OK"
        OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Controls.AddRange(New System.Windows.Forms.Control() {NameLabel, VersionLabel, OKButton})
        Me.AcceptButton = OKButton
        Me.ClientSize = New System.Drawing.Size(284, 107)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About " & My.Application.Info.Title
    End Sub
End Class
