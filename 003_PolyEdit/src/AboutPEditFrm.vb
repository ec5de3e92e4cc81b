''' <summary>
''' The About dialog: the program's name and version.
''' </summary>
Public Class AboutPEditFrm

End Class
