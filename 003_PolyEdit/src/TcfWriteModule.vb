' Serializes the shared TCF structure (five dsp records, the pseg1 and pseg2 arrays and the
' recorder block) into a binary file in a fixed field order, then seals it with a checksum. The
' file is written once in full, closed, and reopened to read back bytes 0 to 8189. A bit-serial
' 16-bit shift register with feedback value &H1021 runs over those bytes. The result goes to
' offsets 8190 and 8191. Any exception is logged to sw and makes the function return False.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module TcfWriteModule


    'this function will write the TCF data to a TCF file for A2D (AUX) IRIG-B
    '********************************************************************************
    Public Function WriteTcf(ByVal tcfName As String) As Boolean
        ' Both stream variables are declared outside the Try so the Catch block can close
        ' whichever one is still open.
        Dim TcfStream As System.IO.FileStream = Nothing
        Dim TesStream As System.IO.FileStream = Nothing
        ' The file is opened with OpenOrCreate, which does not truncate an existing file, so bytes
        ' past the newly written data stay as they were.
        Try

            ' An empty name returns the default value False without touching any file.
            If tcfName = "" Then
                Exit Function
            End If
            'open the file to write to
            'open the disk file
            TcfStream = New System.IO.FileStream(tcfName, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
            'create a binary writer on the file stream
            Dim TesWriter As New System.IO.BinaryWriter(TcfStream)
            Dim count, count1 As Integer
            ' The write order of the fields in each of the five dsp entries defines the file
            ' layout, so it must not be reordered.
            For count = 0 To 4
                ' The stored value is one more than the edited value. TCF is restored after the
                ' write, so each call adds one only once.
                Dim savedPre = TCF.dsp(count).prefault
                Dim savedPost = TCF.dsp(count).postfault
                Dim savedMin = TCF.dsp(count).minfault
                Dim savedMax = TCF.dsp(count).maxfault
                ' Only an incremented value above 255 goes through Short2Byte; for example, 254 is
                ' stored as 255 directly, while 255 becomes 256 and is passed to Short2Byte.
                If (TCF.dsp(count).prefault + 1 > 255) Then
                    TCF.dsp(count).prefault = Short2Byte(TCF.dsp(count).prefault + 1)
                Else
                    TCF.dsp(count).prefault = TCF.dsp(count).prefault + 1
                End If

                If (TCF.dsp(count).postfault + 1 > 255) Then
                    TCF.dsp(count).postfault = Short2Byte(TCF.dsp(count).postfault + 1)
                Else
                    TCF.dsp(count).postfault = TCF.dsp(count).postfault + 1
                End If

                If (TCF.dsp(count).minfault + 1 > 255) Then
                    TCF.dsp(count).minfault = Short2Byte(TCF.dsp(count).minfault + 1)
                Else
                    TCF.dsp(count).minfault = TCF.dsp(count).minfault + 1
                End If

                If (TCF.dsp(count).maxfault + 1 > 255) Then
                    TCF.dsp(count).maxfault = Short2Byte(TCF.dsp(count).maxfault + 1)
                Else
                    TCF.dsp(count).maxfault = TCF.dsp(count).maxfault + 1
                End If

                ' These four writes emit the incremented values, not the edited ones.
                TesWriter.Write(TCF.dsp(count).prefault)

                TesWriter.Write(TCF.dsp(count).postfault)

                TesWriter.Write(TCF.dsp(count).minfault)

                TesWriter.Write(TCF.dsp(count).maxfault)

                ' The saved values are restored after writing, so repeated saves never add one
                ' more than once.
                TCF.dsp(count).prefault = savedPre
                TCF.dsp(count).postfault = savedPost
                TCF.dsp(count).minfault = savedMin
                TCF.dsp(count).maxfault = savedMax

                TesWriter.Write(TCF.dsp(count).boards)

                TesWriter.Write(TCF.dsp(count).cminus1)

                TesWriter.Write(TCF.dsp(count).dpm_addr)

                For count1 = 0 To 15
                    TesWriter.Write(TCF.dsp(count).dcm_prog(count1)) '8 - 23
                Next
                TesWriter.Write(TCF.dsp(count).slowdown) '24

                TesWriter.Write(TCF.dsp(count).prog_index) '25

                For count1 = 0 To 2
                    TesWriter.Write(TCF.dsp(count).fillers(count1)) '30
                Next

                Dim buf2(32) As Byte
                TesWriter.Write(TCF.dsp(count).info.two.SpeedLSW) '32
                TesWriter.Write(TCF.dsp(count).info.two.SpeedMSB) '34

                For count1 = 0 To 511 'xseg
                    TesWriter.Write(TCF.dsp(count).xseg(count1))
                Next

                For count1 = 0 To 31 'dseg
                    TesWriter.Write(TCF.dsp(count).dseg(count1))
                Next

                For count1 = 0 To 15 'gseg
                    TesWriter.Write(TCF.dsp(count).gseg(count1))
                Next

            Next

            ' Both pseg arrays, 512 entries each, follow all five dsp records.
            For count = 0 To 511
                TesWriter.Write(TCF.pseg1(count))
            Next

            For count = 0 To 511
                TesWriter.Write(TCF.pseg2(count))
            Next


            For count = 0 To 255
                TesWriter.Write(TCF.recorder.dummy1(count))
            Next
            TesWriter.Write(TCF.recorder.SCF_Time)
            TesWriter.Write(TCF.recorder.RTC_Sample_rate)
            TesWriter.Write(TCF.recorder.RTC_Cable_delay)
            TesWriter.Write(TCF.recorder.RTC_Glitch_cntr)
            TesWriter.Write(TCF.recorder.RTC_Irigb_out_shift)
            For count = 0 To 9
                TesWriter.Write(TCF.recorder.dummy2(count))
            Next
            TesWriter.Write(TCF.recorder.dummy3)
            TesWriter.Write(TCF.recorder.call_and_time)
            TesWriter.Write(TCF.recorder.portspeeds)
            TesWriter.Write(TCF.recorder.floppy)
            TesWriter.Write(TCF.recorder.memory_limit)
            TesWriter.Write(TCF.recorder.overwrite_mask)
            For count = 0 To 31
                ' The station name, label and phone fields are taken from TcfWriteData, while
                ' every other recorder field comes from TCF.
                TesWriter.Write(TcfWriteData.recorder.station_name(count))
            Next
            For count = 0 To 3
                TesWriter.Write(TcfWriteData.recorder.label(count))
            Next
            For count = 0 To 49
                TesWriter.Write(TcfWriteData.recorder.phone(count))
            Next
            TesWriter.Write(TCF.recorder.modem_type)
            TesWriter.Write(TCF.recorder.overview_compression)
            TesWriter.Write(TCF.recorder.overview_set)
            TesWriter.Write(TCF.recorder.irigb.ost)
            TesWriter.Write(TCF.recorder.irigb.msk)
            TesWriter.Write(TCF.recorder.irigb.rte)

            'close the stream
            TesWriter.Close()
            ' The stream is closed before the read-back so all written data is flushed and visible
            ' to the checksum reader.
            TcfStream.Close()


            'refigure checksum

            TesStream = New System.IO.FileStream(tcfName, IO.FileMode.Open)
            Dim TesReader As New System.IO.BinaryReader(TesStream)
            Dim disk As UShort = 0 'checksum value
            Dim dataWord, temp As UShort
            Dim byteIndex, bitIndex As UShort
            ' Bytes 0 to 8189 are the 8190 bytes before the two checksum bytes. A shorter file
            ' makes ReadByte throw, and that exception is handled by the Catch block.
            For byteIndex = 0 To 8189
                dataWord = CUShort(TesReader.ReadByte)
                For bitIndex = 0 To 7
                    ' Each byte is fed in most significant bit first; only bit 7 is tested after
                    ' each left shift.
                    temp = dataWord And &H80US
                    dataWord = dataWord << 1
                    'carry from shift
                    Dim carry As UShort = disk And 32768US
                    disk = disk << 1
                    ' The data bit enters the low bit, which the shift has just cleared, so the
                    ' addition cannot overflow.
                    If temp <> 0 Then
                        disk = disk + &H1US
                    End If
                    ' Worked example: if disk is &H8000 and the data bit is 1, the shift gives 0,
                    ' adding one gives 1, and the XOR with &H1021 gives &H1020.
                    If carry <> 0 Then
                        disk = disk Xor &H1021US
                    End If
                Next
            Next

            TesReader.Close()
            TesStream.Close()

            ' FileMode.Open with write access keeps the existing contents, so seeking and writing
            ' changes only the two checksum bytes.
            TcfStream = New System.IO.FileStream(tcfName, IO.FileMode.Open, IO.FileAccess.Write)
            'create a binary writer on the file stream
            TesWriter = New System.IO.BinaryWriter(TcfStream)
            'seek to checksum
            TesWriter.Seek(8190, System.IO.SeekOrigin.Begin)
            'write value
            TesWriter.Write(Ushort2Byte(disk And 255US))
            ' The low byte is written before the high byte, so the checksum is stored least
            ' significant byte first.
            TesWriter.Write(Ushort2Byte(disk >> 8))

            'close the stream
            TesWriter.Close()
            TcfStream.Close()

            WriteTcf = True

        Catch e As Exception
            ' The failure is logged with a timestamp, and the function then returns False.
            sw.WriteLine(Now.ToString & " Write TCF : : " & e.Message)
            ' TesStream is still Nothing if the failure happened before the checksum pass.
            If TesStream IsNot Nothing Then TesStream.Close()
            If TcfStream IsNot Nothing Then TcfStream.Close()
            WriteTcf = False
        End Try

    End Function


End Module
