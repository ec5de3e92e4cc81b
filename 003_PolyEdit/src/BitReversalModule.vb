''' <summary>
''' The TCF keeps the software divisor (slowdown) with its bits in reverse order.
''' </summary>
Module BitReversalModule
    ''' <summary>
    ''' Reverses the 8 bits of a byte; applying it twice gives the byte back.
    ''' </summary>
    Public Function RotateNum(ByVal value As Byte) As Byte
        Dim result As Integer = 0
        For bit As Integer = 0 To 7
            If (value And (1 << bit)) <> 0 Then result = result Or (1 << (7 - bit))
        Next
        Return CByte(result)
    End Function
End Module
