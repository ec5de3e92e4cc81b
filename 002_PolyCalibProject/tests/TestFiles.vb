''' <summary>
''' Builds an SCF and a record file from scratch: record 0 is inactive, record 1 (VA) is an AC
''' channel, record 2 (DC1) a DC channel (bit 32768 of primary); each has secondary 0.25,
''' second 4, primary 1000 and units "kV". Scan rate: rate (240 unless given), ccnt 3, channel
''' table 1, 2, 3. The record file: 3 header scans (3 header scans, hertz Hz (60 unless given),
''' 2011, day 45, 13:14:15), then scans of 3 offset-binary words: 77 * 16, a sine of hertz Hz and
''' peak * 16 (peak 1024 unless given), and a DC of 500 * 16. At the defaults a cycle is 4 samples
''' (0, peak, 0, -peak), and the analysis takes 240 * 10 / 60 = 40 scans.
''' </summary>
Friend Module TestFiles

    Friend Function Make(Optional ByVal dataScans As Integer = 40, Optional ByVal rate As Integer = 240, Optional ByVal hertz As Integer = 60, Optional ByVal peak As Integer = 1024) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "polycalib-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Using w As New BinaryWriter(File.Create(Path.Combine(dir, "test.scf")))
            Sigrec(w, 1, 0, "OFF", 0)
            Sigrec(w, 2, 1, "VA", 1000)
            Sigrec(w, 3, 1, "DC1", 32768 + 1000)
            For k = 3 To 127
                w.Write(New Byte(65) {})
            Next
            For Each v In {3, rate, 0, 0, 1, 2, 3}
                w.Write(CUShort(v))
            Next
            w.Write(New Byte(125 * 2 - 1) {})
            For g = 0 To 11
                w.Write(New Byte(883) {})
            Next
            ' oddcrap, 33 bytes: time_high_mark &H90 and words of &H8000 and more, qtrs 5 and 7
            w.Write(CUShort(1)) : w.Write(CUShort(5)) : w.Write(CByte(&H90)) : w.Write(CUShort(0))
            w.Write(New Byte(7) {})
            For Each v In {&H8001, 0, &HFFFF, &H8000}
                w.Write(CUShort(v))
            Next
            w.Write(New Byte() {0, 0, 5, 7, 0, 0, 0, 0, 0, 0})
            ' one digital record, then the CRC
            For Each v In {9, 1, 0, 0, 0}
                w.Write(CUShort(v))
            Next
            w.Write(New Byte(39) {})
            w.Write(12345)
        End Using
        Using w As New BinaryWriter(File.Create(Path.Combine(dir, "test.x01")))
            For Each v In {3, hertz, 31, 45, 13, 14, 15, 0, 0}
                w.Write(CUShort(v))
            Next
            For k = 0 To dataScans - 1
                w.Write(CUShort(32768 + 16 * 77))
                w.Write(CUShort(32768 + 16 * Math.Round(peak * Math.Sin(2 * Math.PI * k * hertz / rate))))
                w.Write(CUShort(32768 + 16 * 500))
            Next
        End Using
        Return dir
    End Function

    Private Sub Sigrec(ByVal w As BinaryWriter, ByVal chanl As Integer, ByVal flags As Byte, ByVal label As String, ByVal primary As Integer)
        w.Write(CUShort(chanl)) : w.Write(flags) : w.Write(CByte(0))
        w.Write(Bytes(label, 9)) : w.Write(CByte(0))
        w.Write(0.25F) : w.Write(CUShort(4)) : w.Write(CUShort(primary)) : w.Write(0.001F)
        w.Write(Bytes("kV", 10)) : w.Write(Bytes(label & " ident", 30))
    End Sub

    Friend Function Bytes(ByVal s As String, ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Text.Encoding.ASCII.GetBytes(s, 0, s.Length, b, 0)
        Return b
    End Function
End Module
