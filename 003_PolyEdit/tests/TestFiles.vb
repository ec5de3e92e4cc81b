Imports System.Text

''' <summary>
''' Builds an SCF and the TCF beside it from scratch: one fault board (a counter, three analogs and a
''' digital group of 16 inputs, with VOLTS1, DIGITAL, AMPS1 and OFF-LOSE B&amp;O triggers; the analogs
''' are phases A, B and C of group 1, and VOLTS1 feeds the board frequency trigger) and a second, CDC
''' board.
''' </summary>
Module TestFiles
    Public Const ClockHz As Integer = 1920000
    Public Const ScanRate As Integer = 6000

    Private Sub PutU16(b() As Byte, pos As Integer, v As Integer)
        b(pos) = CByte(v And 255) : b(pos + 1) = CByte((v >> 8) And 255)
    End Sub

    Private Sub PutText(b() As Byte, pos As Integer, s As String)
        Encoding.ASCII.GetBytes(s, 0, s.Length, b, pos)
    End Sub

    Public Function MakeScf() As Byte()
        Dim b(128 * 66 + 264 + 10608 + 33 + 16 * 50 + 4 - 1) As Byte
        ' channel order of the fault board: analog 3, counter 19, analog 1, digital group 18, analog 2
        Dim chans() As Integer = {3, 19, 1, 18, 2}
        Dim flags() As Byte = {1, 2, 1, 0, 1}
        Dim phases() As Byte = {&H17, 0, &H15, 0, &H16}    ' group 1, type V, phases C, A, B
        Dim labels() As String = {"VC", "CNT", "VA", "DIG1", "IA"}
        Dim idents() As String = {"Phase C", "Counter", "Bus A volts", "Breakers", "Line A amps"}
        For i = 0 To 127
            Dim p = i * 66
            PutU16(b, p, If(i < 5, chans(i), &HFFFF))
            b(p + 2) = If(i < 5, flags(i), CByte(1))
            If i < 5 Then
                b(p + 3) = phases(i)
                PutText(b, p + 4, labels(i))
                BitConverter.GetBytes(120.0F).CopyTo(b, p + 14)
                PutU16(b, p + 18, 5)
                PutU16(b, p + 20, 1000)
                BitConverter.GetBytes(1.0F).CopyTo(b, p + 22)
                PutText(b, p + 26, "V")
                PutText(b, p + 36, idents(i))
            End If
        Next
        Dim o = 128 * 66
        PutU16(b, o, 5) : PutU16(b, o + 2, ScanRate \ 4) : PutU16(b, o + 4, 60)
        For i = 0 To 127
            PutU16(b, o + 8 + 2 * i, If(i < 5, chans(i), &HFFFF))
        Next
        Dim d = o + 264 + 10608 + 33
        For i = 0 To 15
            PutU16(b, d + i * 50 + 2, &H8000 >> i)              ' mask: input 0 is the word's top bit
            PutText(b, d + i * 50 + 10, "D" & i)
            PutText(b, d + i * 50 + 20, "Input " & i)
        Next
        PutU16(b, b.Length - 4, &H1234)
        Return b
    End Function

    Public Function MakeTcf() As Byte()
        Dim b(8191) As Byte
        ' board 0: fault board, times stored one higher than shown
        b(0) = 11 : b(1) = 21 : b(2) = 6 : b(3) = 31 : b(4) = 2
        PutU16(b, 6, &H71FE)
        b(8) = &HC0 : b(9) = &H83 : b(10) = &H9        ' scan order: analog 1, digital 18, analog 2, analog 3, 19
        b(24) = &H20                                   ' slowdown: RotateNum(4)
        b(25) = 1
        b(30) = 80 : b(31) = 4                         ' jumper, pack factor
        ' board 1: CDC board holding the clock; board 2 holds the DSP speed
        PutU16(b, 1152 + 6, &HF1FE) : b(1152 + 25) = 5
        PutU16(b, 1152 + 29, ClockHz And &HFFFF) : b(1152 + 31) = CByte(ClockHz >> 16)
        PutU16(b, 2304 + 29, &H9680) : b(2304 + 31) = &H98
        PutU16(b, 1056 + 2 * 21, 1000)                 ' dseg(21): band-pass time constant
        PutU16(b, 1056 + 2 * 19, &H101B) : PutU16(b, 1056 + 2 * 20, &H2CF6) ' dseg(19, 20): 60 Hz base frequency
        PutU16(b, 1056 + 2 * 22, 2) : PutU16(b, 1056 + 2 * 23, 4)           ' dseg(22, 23): VUP, VDN
        ' xseg of board 0 (words at DSP address &H600 + index), packed as the program packs it:
        ' data blocks, the 12-word frequency record, the list head, the entries, the restart word.
        Dim x = Sub(i As Integer, v As Integer) PutU16(b, 32 + 2 * i, v)
        x(0, &HC087) : x(3, 1000) : x(10, 60) : x(11, 60) : x(15, 1000) : x(16, 30) : x(17, 30) : x(18, 2000) ' VOLTS1
        x(19, &HC048) : x(25, 60) : x(26, 60)                                                     ' DIGITAL
        x(27, &HC08F) : x(30, 3000) : x(31, 60) : x(32, 60)                                       ' AMPS1
        x(33, &HC084) : x(34, &H600 + 1)                                    ' board frequency trigger on VOLTS1
        x(45, &H600 + 33) : x(46, &HFA0D) : x(49, 60) : x(50, 60)                                 ' list head
        Dim blocks() As Integer = {0, 19, 27}
        Dim acts() As Integer = {&H57, &H129, &H15B}
        For r = 0 To 2
            x(51 + 6 * r, &H600 + blocks(r)) : x(52 + 6 * r, &HFA00 Or acts(r))
            x(55 + 6 * r, 60) : x(56 + 6 * r, 60)
        Next
        x(69, &H600 + 33) : x(70, &HFB10)                                                         ' DUMMY, no block
        x(71, &H600 + 73) : x(72, &HFA00) : x(73, &H600 + 45)                                     ' end of scan
        PutU16(b, 1120 + 8, &H600 + 51) : PutU16(b, 1120 + 12, &H61) : PutU16(b, 1120 + 16, &H600 + 21) ' gseg 4, 6, 8
        ' recorder
        Dim r0 = 5760 + 2048 + 256
        BitConverter.GetBytes(1700000000UI).CopyTo(b, r0)  ' SCF time, as the recorder stamps it
        b(r0 + 26) = &H63 : PutU16(b, r0 + 28, 100)
        PutText(b, r0 + 32, "SUBSTATION ONE")
        PutText(b, r0 + 64, "LAB1")
        PutText(b, r0 + 68, "5551234")
        PutU16(b, r0 + 124, ScanRate)
        PutU16(b, 8190, Crc(b))
        Return b
    End Function

    ''' <summary>CRC-16, polynomial &H1021, over the first 8190 bytes, as the recorder checks it.</summary>
    Public Function Crc(b() As Byte) As Integer
        Dim reg As Integer = 0
        For i = 0 To 8189
            For bit = 7 To 0 Step -1
                Dim carry = (reg And &H8000) <> 0
                reg = ((reg << 1) Or ((b(i) >> bit) And 1)) And &HFFFF
                If carry Then reg = reg Xor &H1021
            Next
        Next
        Return reg
    End Function

    ''' <summary>Writes site.scf and site.tcf to a new temp folder, removed when the tests end, and returns the SCF path.</summary>
    Public Function WriteFiles(Optional withTcf As Boolean = True) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "polyedit-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Directory.Delete(dir, True)
        Dim scf = Path.Combine(dir, "site.scf")
        File.WriteAllBytes(scf, MakeScf())
        If withTcf Then File.WriteAllBytes(Path.ChangeExtension(scf, ".tcf"), MakeTcf())
        Return scf
    End Function
End Module
