Option Explicit On
Option Strict On

Imports System.Math
Imports System.Drawing
Imports System.IO


Module PolyCalibSCFReaderModule

    ''' <summary>reads the scf
    ''' </summary>
    ''' <param name="scfName"></param>
    ''' <returns></returns>
    ''' <remarks>SCF read code with some adapations for reading SC files
    ''' </remarks>
    Public Function ReadScf(ByVal scfName As String) As Boolean
        Dim reader As BinaryReader               'for the file reader (used to read scf)
        Dim k, cnt1, cnt2, Y As Integer
        Dim xbyte As Byte
        Dim xin() As Byte                   'for the file reader (used to read scf)
        Dim FS As FileStream
        Dim tempdata As UInt16

        Try
            ' An empty name returns False without logging anything.
            If scfName = "" Then Exit Try
            Try
                FS = New FileStream(scfName, FileMode.Open, FileAccess.Read)
            Catch ex As Exception
                sw.WriteLine(Now.ToString & ": ReadScf Exception: : " & ex.Message)
                Return False
            End Try

            ' Now we have a reader that is aimed at the SC file and the class that consists of strutures identical to
            ' the SC files
            dataDescriptor.graphname.graphzerospare1 = &H4743     'signature
            dataDescriptor.graphname.graphzerospare2 = &H4144

            reader = New BinaryReader(FS)
            ReDim xin(32)

            '-------------------------------------------------sigrec
            ReDim dataDescriptor.sigrec(127)
            ' WriteData is sized together with dataDescriptor so that WriteScf can use the same
            ' index on both.
            ReDim WriteData.sigrec(127)
            Dim counterA As Integer = 0
            Dim A As Integer = 0
            Dim B As Integer = 0
            For k = 0 To (NUM_ALL_SIGS - 1) '128 times

                dataDescriptor.sigrec(k).chanl = reader.ReadUInt16
                xin(0) = reader.ReadByte
                ' The decoded value goes to dataDescriptor and the untouched byte to WriteData, so
                ' that writing restores the exact byte.
                dataDescriptor.sigrec(k).flags = GetBitsAsUShort(xin(0), 0, 8)
                WriteData.sigrec(k).flags = xin(0)

                ' Stats and flags for the levels of the code and used to draw graphs
                If (dataDescriptor.sigrec(k).flags And 1) <> 0 Then
                    counterA += 1
                ElseIf dataDescriptor.sigrec(k).flags = 2 Then
                    A += 1
                Else
                    B += 1
                End If

                xin(0) = reader.ReadByte
                dataDescriptor.sigrec(k).pwr_flags = GetBitsAsUShort(xin(0), 0, 8)
                WriteData.sigrec(k).pwr_flags = xin(0)
                xin(0) = 0
                ReDim dataDescriptor.sigrec(k).glable(8)
                ReDim WriteData.sigrec(k).glable(8)
                For cnt1 = 0 To 8 ' will be the init at 0 then reach 8
                    xin(0) = reader.ReadByte
                    ' ChrW maps each byte to code point 0-255. The raw byte kept next to it is
                    ' what gets written back.
                    dataDescriptor.sigrec(k).glable(cnt1) = ChrW(xin(0))
                    WriteData.sigrec(k).glable(cnt1) = xin(0)

                Next cnt1

                xin(0) = reader.ReadByte
                dataDescriptor.sigrec(k).IV_pair = GetBitsAsUShort(xin(0), 0, 8)

                WriteData.sigrec(k).IV_pair = xin(0)
                ' The numeric calibration values are kept only in dataDescriptor, and WriteScf
                ' writes them from there.
                dataDescriptor.sigrec(k).vdata.asets.secondary = reader.ReadSingle
                dataDescriptor.sigrec(k).vdata.asets.second = reader.ReadUInt16
                dataDescriptor.sigrec(k).vdata.asets.primary = reader.ReadUInt16

                dataDescriptor.sigrec(k).vdata.asets.calib = reader.ReadSingle

                ReDim dataDescriptor.sigrec(k).vdata.asets.gunits(9)
                ReDim WriteData.sigrec(k).vdata.asets.gunits(9)
                For cnt1 = 0 To 9 ' will be the init at 0 then reach 9
                    xin(0) = reader.ReadByte
                    dataDescriptor.sigrec(k).vdata.asets.gunits(cnt1) = ChrW(xin(0))
                    WriteData.sigrec(k).vdata.asets.gunits(cnt1) = xin(0)
                    xin(0) = 0
                Next cnt1

                '===================================================
                ReDim dataDescriptor.sigrec(k).ident(29)
                ReDim WriteData.sigrec(k).ident(29)
                For cnt1 = 0 To 29 ' will be the init at 0 then reach 29
                    xin(0) = reader.ReadByte
                    dataDescriptor.sigrec(k).ident(cnt1) = ChrW(xin(0))   '
                    WriteData.sigrec(k).ident(cnt1) = xin(0)
                    xin(0) = 0
                Next cnt1

            Next
            '------or as a structure--------------------------------------ODdatadesc
            ' Legacy measures still supported but getting the channles as a whole with ODD & EVEN
            ' The specs say that from a legacy perspective the ODD always FIRST and even 2nd, but 
            ' now we are looking for the individual channel entries

            dataDescriptor.o_data.ccnt = reader.ReadUInt16  'reads the channel counts in table and has bit set for indicating odd or even
            dataDescriptor.o_data.rate = reader.ReadUInt16
            dataDescriptor.o_data.pfcnt = reader.ReadUInt16
            dataDescriptor.o_data.lkcnt = reader.ReadUInt16

            'Chan is just a channel number NOT EVEN OR ODD#################### 						
            ReDim dataDescriptor.o_data.chan(NUM_ALL_SIGS - 1)
            For cnt1 = 0 To (NUM_ALL_SIGS - 1)  ' Init 0 to 127 = 128 times but could rly be just 32 odd even s
                dataDescriptor.o_data.chan(cnt1) = reader.ReadUInt16
                xin(0) = 0
            Next cnt1


            '-------------------------------------------------graph
            ReDim dataDescriptor.tdata(NUM_GRAPHS - 1)
            ReDim WriteData.tdata(NUM_GRAPHS - 1)
            For cnt1 = 0 To (NUM_GRAPHS - 1)    ' Init 0 and reach 11
                xin(0) = 0
                dataDescriptor.tdata(cnt1).count = reader.ReadUInt16
                dataDescriptor.tdata(cnt1).stretch = reader.ReadUInt16
                ReDim dataDescriptor.tdata(cnt1).gtrace(79)
                ReDim WriteData.tdata(cnt1).gtrace(79)

                For cnt2 = 0 To 79  ' init from 0 to 79 so reach 80
                    xin(0) = reader.ReadByte
                    dataDescriptor.tdata(cnt1).gtrace(cnt2).color = ChrW(xin(0))
                    WriteData.tdata(cnt1).gtrace(cnt2).color = xin(0)
                    dataDescriptor.tdata(cnt1).gtrace(cnt2).chan = reader.ReadUInt16
                    dataDescriptor.tdata(cnt1).gtrace(cnt2).width = reader.ReadSingle
                    ' Covers the next two bytes. It reads the first byte, steps back, reads both
                    ' bytes as a little-endian word, steps back one, and reads the second byte,
                    ' for a net advance of 2. Example: bytes 12h and 80h give tempdata 8012h and
                    ' flags_2_16 = 1, while WriteData keeps 12h and 80h.
                    xbyte = reader.ReadByte
                    ' Seeking backwards needs a seekable stream, which a disk FileStream is.
                    reader.BaseStream.Seek(reader.BaseStream.Position - 1, SeekOrigin.Begin)
                    tempdata = reader.ReadUInt16
                    dataDescriptor.tdata(cnt1).gtrace(cnt2).n_a = GetBitsAsUShort(xbyte, 7, 1)
                    WriteData.tdata(cnt1).gtrace(cnt2).n_a = xbyte              ' as read from file
                    dataDescriptor.tdata(cnt1).gtrace(cnt2).flags_2_16 = tempdata >> 15
                    reader.BaseStream.Seek(reader.BaseStream.Position - 1, SeekOrigin.Begin) 'reset position after shift read
                    xbyte = reader.ReadByte          ' read second byte
                    WriteData.tdata(cnt1).gtrace(cnt2).flags_2_16 = xbyte       ' as read from file
                    dataDescriptor.tdata(cnt1).gtrace(cnt2).spare = reader.ReadUInt16
                Next cnt2
            Next cnt1

            '-------------------------------------------------oddcrap  
            dataDescriptor.oddcrap.time_trace = reader.ReadUInt16
            dataDescriptor.oddcrap.time_mask = reader.ReadUInt16
            dataDescriptor.oddcrap.time_high_mark = reader.ReadSByte
            dataDescriptor.oddcrap.trip_mask = reader.ReadUInt16

            xin(0) = reader.ReadByte
            dataDescriptor.oddcrap.num_trip_markers = ChrW(xin(0))
            WriteData.oddcrap.num_trip_markers = xin(0)

            xin(0) = reader.ReadByte
            dataDescriptor.oddcrap.trip_high = ChrW(xin(0))
            WriteData.oddcrap.trip_high = xin(0)

            xin(0) = reader.ReadByte
            dataDescriptor.oddcrap.printer_type = ChrW(xin(0))
            WriteData.oddcrap.printer_type = xin(0)

            xin(0) = reader.ReadByte
            dataDescriptor.oddcrap.printer_mode = ChrW(xin(0))
            WriteData.oddcrap.printer_mode = xin(0)

            dataDescriptor.oddcrap.screen_mode = reader.ReadByte


            xin(0) = reader.ReadByte
            dataDescriptor.oddcrap.graph_mode = ChrW(xin(0))
            WriteData.oddcrap.graph_mode = xin(0)


            dataDescriptor.oddcrap.upper_info_mode = reader.ReadByte
            dataDescriptor.oddcrap.scf_type = reader.ReadByte
            dataDescriptor.oddcrap.active_digitals = reader.ReadUInt16
            dataDescriptor.oddcrap.hrd_pnl = reader.ReadUInt16
            dataDescriptor.oddcrap.hrd_mag = reader.ReadUInt16
            dataDescriptor.oddcrap.hard_graph = reader.ReadUInt16
            dataDescriptor.oddcrap.i_from_end = reader.ReadByte
            dataDescriptor.oddcrap.saved_gnum = reader.ReadByte
            dataDescriptor.oddcrap.init_qtrs = reader.ReadByte
            dataDescriptor.oddcrap.last_qtrs = reader.ReadByte
            dataDescriptor.oddcrap.flags = reader.ReadByte
            dataDescriptor.oddcrap.reservedbits = reader.ReadByte
            dataDescriptor.oddcrap.saved_mag_factor = reader.ReadUInt16
            dataDescriptor.oddcrap.spare1 = reader.ReadUInt16

            '-------------------------------------------------digital
            Y = CInt((reader.BaseStream.Length - reader.BaseStream.Position) / 50)

            ' Y = 0 gives zero-length arrays and the loop is skipped.
            ReDim dataDescriptor.digitalchannel(Y - 1)
            ReDim WriteData.digitalchannel(Y - 1)
            For k = 0 To (Y - 1)
                ' The file order puts filter_time ahead of the label bytes.
                dataDescriptor.digitalchannel(k).chan = reader.ReadUInt16
                dataDescriptor.digitalchannel(k).mask = reader.ReadUInt16
                dataDescriptor.digitalchannel(k).packedBits.packed = reader.ReadUInt16
                dataDescriptor.digitalchannel(k).nomenclature = reader.ReadUInt16
                dataDescriptor.digitalchannel(k).filter_time = reader.ReadUInt16

                ReDim dataDescriptor.digitalchannel(k).glabel(8)
                ReDim WriteData.digitalchannel(k).glabel(8)
                For cnt1 = 0 To 8    ' Init 0 and reach 8
                    xin(0) = reader.ReadByte
                    dataDescriptor.digitalchannel(k).glabel(cnt1) = ChrW(xin(0))
                    WriteData.digitalchannel(k).glabel(cnt1) = xin(0)
                    xin(0) = 0
                Next
                xin(0) = reader.ReadByte
                dataDescriptor.digitalchannel(k).glabel_extension = ChrW(xin(0))
                WriteData.digitalchannel(k).glabel_extension = xin(0)

                ReDim dataDescriptor.digitalchannel(k).ident(29)
                ReDim WriteData.digitalchannel(k).ident(29)
                For cnt1 = 0 To 29    ' Init 0 and reach 29
                    xin(0) = reader.ReadByte
                    dataDescriptor.digitalchannel(k).ident(cnt1) = ChrW(xin(0))
                    WriteData.digitalchannel(k).ident(cnt1) = xin(0)
                    xin(0) = 0
                Next cnt1
            Next k


            '--------no digital section We put a CRC ..Better than nothing and in code configur then will contain 0
            If Not reader.BaseStream.Position = reader.BaseStream.Length Then
                dataDescriptor.AppCRC = reader.ReadInt32 ' handles the additional appentix stuff with 0 until the crc ias in place
                CRC_Flag = True
            End If
            ' Closing the BinaryReader also closes the FileStream it wraps.
            reader.Close()
            Return True

        Catch ex As Exception
            sw.WriteLine(Date.Now.ToString & ": readscf exception: " & ex.Message)
            reader.Close()
            Return False

        End Try
    End Function
End Module
