' Decodes a binary SCF file into the shared dataDescriptor structure, copies the raw value of each
' byte-wide field into WriteData, and reports success as a Boolean. ReadScf reads the layout
' strictly in order with a BinaryReader: 128 signal records, an output block of 128 channel words,
' 12 trace groups of 80 traces, a block of assorted settings, then as many 50-byte digital-channel
' records as the remaining length allows, and finally an optional 32-bit checksum. Each array in
' both structures is re-created on every call, so earlier contents are discarded. A failure
' partway through can leave both structures partly filled.
Imports System.IO

Module ScfReaderModule

    ''' <summary>
    ''' Returns False for a Nothing name (the Nothing literal converts to False), when the file
    ''' cannot be opened, or when any read throws, such as an EndOfStreamException on a short file;
    ''' it returns True only after every section has been read.
    ''' </summary>
    Function ReadScf(ByVal scfName As String) As Boolean
        Dim br As BinaryReader
        Try
            If scfName Is Nothing Then
                Return Nothing
            End If
            Dim TempByte() As Byte
            Dim ByteCount, ChCount, pwrfail, On_state, Cntr As Integer
            Dim fs As FileStream
            Dim NumDigital As Integer

            Try
                ' Open failures are shown in a message box rather than logged, and the function
                ' returns before the reader is created.
                fs = New FileStream(scfName, FileMode.Open, FileAccess.Read)
            Catch ex As Exception
                MsgBox("ReadScf Exception: : " & ex.Message)
                Return False
            End Try

            br = New BinaryReader(fs)

            ReDim TempByte(32)
            ' ReDim without Preserve replaces both arrays with 128 fresh elements (indices 0 to
            ' 127); WriteData mirrors only the byte-wide fields, while multi-byte numbers such as
            ' chanl and calib go to dataDescriptor alone.
            ReDim dataDescriptor.sigrec(127)
            ReDim WriteData.sigrec(127)
            pwrfail = 0
            On_state = 0
            Cntr = 0

            ' Each signal record is 66 bytes (chanl 2, flags 1, pwr_flags 1, glable 9, IV_pair 1,
            ' secondary 4, second 2, primary 2, calib 4, gunits 10, ident 30), so the 128 records
            ' span 8448 bytes.
            For ByteCount = 0 To 127

                dataDescriptor.sigrec(ByteCount).chanl = br.ReadUInt16
                TempByte(0) = br.ReadByte
                dataDescriptor.sigrec(ByteCount).flags = GetBitsAsUShort(TempByte(0), 0, 8)
                WriteData.sigrec(ByteCount).flags = TempByte(0)
                ' The tests run in order, so bit 0 wins: flags 3 counts as pwrfail, exactly 2
                ' counts as On_state, and values such as 6 or 0 fall through to Cntr.
                If ((dataDescriptor.sigrec(ByteCount).flags And 1) <> 0) Then
                    pwrfail = pwrfail + 1
                ElseIf (dataDescriptor.sigrec(ByteCount).flags = 2) Then
                    On_state = On_state + 1
                Else
                    Cntr = Cntr + 1
                End If
                TempByte(0) = br.ReadByte
                dataDescriptor.sigrec(ByteCount).pwr_flags = GetBitsAsUShort(TempByte(0), 0, 8)
                WriteData.sigrec(ByteCount).pwr_flags = TempByte(0)
                TempByte(0) = 0
                ReDim dataDescriptor.sigrec(ByteCount).glable(8)
                ReDim WriteData.sigrec(ByteCount).glable(8)
                For ChCount = 0 To 8
                    TempByte(0) = br.ReadByte
                    ' ChrW turns each raw byte into the character with the same code, so text
                    ' fields are taken as one byte per character with no terminator handling.
                    dataDescriptor.sigrec(ByteCount).glable(ChCount) = ChrW(TempByte(0))
                    WriteData.sigrec(ByteCount).glable(ChCount) = TempByte(0)
                Next ChCount
                TempByte(0) = br.ReadByte
                dataDescriptor.sigrec(ByteCount).IV_pair = GetBitsAsUShort(TempByte(0), 0, 8)
                WriteData.sigrec(ByteCount).IV_pair = TempByte(0)
                dataDescriptor.sigrec(ByteCount).vdata.asets.secondary = br.ReadSingle
                dataDescriptor.sigrec(ByteCount).vdata.asets.second = br.ReadUInt16
                dataDescriptor.sigrec(ByteCount).vdata.asets.primary = br.ReadUInt16
                dataDescriptor.sigrec(ByteCount).vdata.asets.calib = br.ReadSingle
                ReDim dataDescriptor.sigrec(ByteCount).vdata.asets.gunits(9)
                ReDim WriteData.sigrec(ByteCount).vdata.asets.gunits(9)
                For ChCount = 0 To 9
                    TempByte(0) = br.ReadByte
                    dataDescriptor.sigrec(ByteCount).vdata.asets.gunits(ChCount) = ChrW(TempByte(0))
                    WriteData.sigrec(ByteCount).vdata.asets.gunits(ChCount) = TempByte(0)
                    TempByte(0) = 0
                Next ChCount
                ReDim dataDescriptor.sigrec(ByteCount).ident(29)
                ReDim WriteData.sigrec(ByteCount).ident(29)
                For ChCount = 0 To 29
                    TempByte(0) = br.ReadByte
                    dataDescriptor.sigrec(ByteCount).ident(ChCount) = ChrW(TempByte(0))
                    WriteData.sigrec(ByteCount).ident(ChCount) = TempByte(0)
                    TempByte(0) = 0
                Next ChCount
            Next ByteCount

            ' The output block is four counters followed by 128 channel words, 264 bytes in all.
            dataDescriptor.o_data.ccnt = br.ReadUInt16
            dataDescriptor.o_data.rate = br.ReadUInt16
            dataDescriptor.o_data.pfcnt = br.ReadUInt16
            dataDescriptor.o_data.lkcnt = br.ReadUInt16
            ReDim dataDescriptor.o_data.chan(127)
            For ByteCount = 0 To 127
                dataDescriptor.o_data.chan(ByteCount) = br.ReadUInt16
                TempByte(0) = 0
            Next ByteCount

            ReDim dataDescriptor.tdata(11)
            ReDim WriteData.tdata(11)
            ' The trace section has twelve groups, each a 4-byte header and 80 traces of 11 bytes,
            ' which makes 884 bytes per group.
            For ByteCount = 0 To 11
                TempByte(0) = 0
                dataDescriptor.tdata(ByteCount).count = br.ReadUInt16
                dataDescriptor.tdata(ByteCount).stretch = br.ReadUInt16
                ReDim dataDescriptor.tdata(ByteCount).gtrace(79)
                ReDim WriteData.tdata(ByteCount).gtrace(79)
                For ChCount = 0 To 79
                    TempByte(0) = br.ReadByte
                    dataDescriptor.tdata(ByteCount).gtrace(ChCount).color = ChrW(TempByte(0))
                    WriteData.tdata(ByteCount).gtrace(ChCount).color = TempByte(0)
                    dataDescriptor.tdata(ByteCount).gtrace(ChCount).chan = br.ReadUInt16
                    dataDescriptor.tdata(ByteCount).gtrace(ChCount).width = br.ReadSingle
                    Dim flagByte As Byte
                    Dim flagWord As UInt16
                    ' The two flag bytes are read twice: first the low byte alone, then, after a
                    ' seek back of one byte, as a 16-bit word covering the same two bytes.
                    flagByte = br.ReadByte
                    br.BaseStream.Seek(br.BaseStream.Position - 1, SeekOrigin.Begin)
                    flagWord = br.ReadUInt16
                    dataDescriptor.tdata(ByteCount).gtrace(ChCount).n_a = GetBitsAsUShort(flagByte, 7, 1)
                    WriteData.tdata(ByteCount).gtrace(ChCount).n_a = flagByte
                    ' BinaryReader is little-endian, so shifting the word right by 15 keeps bit 7
                    ' of the second flag byte; for example, bytes 01 80 give flagWord &H8001 and a
                    ' result of 1.
                    dataDescriptor.tdata(ByteCount).gtrace(ChCount).flags_2_16 = (flagWord >> 15)
                    ' After the word read, the stream sits two bytes past the start of the flags;
                    ' stepping back one byte re-reads the second byte as WriteData's raw copy and
                    ' leaves the position just after the flags, ready for spare.
                    br.BaseStream.Seek(br.BaseStream.Position - 1, SeekOrigin.Begin)
                    flagByte = br.ReadByte
                    WriteData.tdata(ByteCount).gtrace(ChCount).flags_2_16 = flagByte
                    dataDescriptor.tdata(ByteCount).gtrace(ChCount).spare = br.ReadUInt16
                Next ChCount
            Next ByteCount

            ' This settings block is 33 bytes, which brings the fixed part of the file to 19353
            ' bytes before the digital records.
            dataDescriptor.oddcrap.time_trace = br.ReadUInt16
            dataDescriptor.oddcrap.time_mask = br.ReadUInt16
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.irig_b = ChrW(TempByte(0))
            WriteData.oddcrap.irig_b = TempByte(0)
            dataDescriptor.oddcrap.trip_mask = br.ReadUInt16
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.num_trip_markers = ChrW(TempByte(0))
            WriteData.oddcrap.num_trip_markers = TempByte(0)
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.trip_high = ChrW(TempByte(0))
            WriteData.oddcrap.trip_high = TempByte(0)
            dataDescriptor.oddcrap.timelow = br.ReadUInt16
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.screen_mode = ChrW(TempByte(0))
            WriteData.oddcrap.screen_mode = TempByte(0)
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.graph_mode = ChrW(TempByte(0))
            WriteData.oddcrap.graph_mode = TempByte(0)
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.upper_info_mode = ChrW(TempByte(0))
            WriteData.oddcrap.upper_info_mode = TempByte(0)
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.scf_type = ChrW(TempByte(0))
            WriteData.oddcrap.scf_type = TempByte(0)
            dataDescriptor.oddcrap.active_digitals = br.ReadUInt16
            dataDescriptor.oddcrap.timehigh = br.ReadUInt16
            dataDescriptor.oddcrap.print_mag = br.ReadUInt16
            dataDescriptor.oddcrap.hard_graph = br.ReadUInt16
            dataDescriptor.oddcrap.whats_it = br.ReadUInt16
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.init_qtrs = ChrW(TempByte(0))
            WriteData.oddcrap.init_qtrs = TempByte(0)
            TempByte(0) = br.ReadByte
            dataDescriptor.oddcrap.last_qtrs = ChrW(TempByte(0))
            WriteData.oddcrap.last_qtrs = TempByte(0)
            dataDescriptor.oddcrap.flags = br.ReadUInt16
            dataDescriptor.oddcrap.saved_mag_factor = br.ReadUInt16
            dataDescriptor.oddcrap.spare1 = br.ReadUInt16

            ' The / operator yields a Double that is rounded to the nearest Integer; with 104
            ' bytes left, 104 / 50 = 2.08 gives two records and leaves 4 bytes for the checksum,
            ' and with nothing left the arrays become empty and the loop is skipped.
            NumDigital = (br.BaseStream.Length - br.BaseStream.Position) / 50
            ReDim dataDescriptor.digitalchannel(NumDigital - 1)
            ReDim WriteData.digitalchannel(NumDigital - 1)
            ' Each digital record is 50 bytes: five 16-bit words, a 9-byte glabel, one extension
            ' byte and a 30-byte ident.
            For ChCount = 0 To NumDigital - 1
                dataDescriptor.digitalchannel(ChCount).chan = br.ReadUInt16
                dataDescriptor.digitalchannel(ChCount).mask = br.ReadUInt16
                dataDescriptor.digitalchannel(ChCount).packedBits.packed = br.ReadUInt16
                dataDescriptor.digitalchannel(ChCount).nomenclature = br.ReadUInt16
                dataDescriptor.digitalchannel(ChCount).filter_time = br.ReadUInt16
                ReDim dataDescriptor.digitalchannel(ChCount).glabel(8)
                ReDim WriteData.digitalchannel(ChCount).glabel(8)
                For ByteCount = 0 To 8
                    TempByte(0) = br.ReadByte
                    dataDescriptor.digitalchannel(ChCount).glabel(ByteCount) = ChrW(TempByte(0))
                    WriteData.digitalchannel(ChCount).glabel(ByteCount) = TempByte(0)
                    TempByte(0) = 0
                Next ByteCount
                TempByte(0) = br.ReadByte
                dataDescriptor.digitalchannel(ChCount).glabel_extension = ChrW(TempByte(0))
                WriteData.digitalchannel(ChCount).glabel_extension = TempByte(0)
                ReDim dataDescriptor.digitalchannel(ChCount).ident(29)
                ReDim WriteData.digitalchannel(ChCount).ident(29)
                For ByteCount = 0 To 29
                    TempByte(0) = br.ReadByte
                    dataDescriptor.digitalchannel(ChCount).ident(ByteCount) = ChrW(TempByte(0))
                    WriteData.digitalchannel(ChCount).ident(ByteCount) = TempByte(0)
                    TempByte(0) = 0
                Next ByteCount
            Next ChCount

            ' Any bytes left after the last full digital record are read as a 32-bit checksum, and
            ' CRC_Flag records whether one was present.
            CRC_Flag = False
            If br.BaseStream.Position <> br.BaseStream.Length Then
                dataDescriptor.AppCRC = br.ReadInt32
                CRC_Flag = True
            End If

            ' Closing the reader also closes the underlying FileStream.
            br.Close()
            Return True
        Catch eski As Exception
            ' Read errors after the file is open are passed to sw.WriteLine, prefixed with the
            ' current time, instead of being shown in a message box.
            sw.WriteLine(Now.ToString & " SCF Read: : " & eski.Message)
            br.Close()
            Return False
        End Try
    End Function

End Module
