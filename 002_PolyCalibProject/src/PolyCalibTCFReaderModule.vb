''' <summary>
''' Loads a fixed-layout binary file into the shared TCF structure, reading every field in file
''' order with one BinaryReader, so the sequence of reads defines the format. Five dsp records come
''' first, then two 512-word pseg tables, then the recorder block, whose text fields are also copied
''' as raw bytes into TcfWriteData. A trailing crc_sum word is read only when bytes remain, and it
''' sets CRC_SUM_Flag. Any open or read failure is logged to sw and returned as False, which can
''' leave TCF partly filled.
''' </summary>
Module PolyCalibTCFReaderModule
    '   *********  Private declarations:
    Private myfile As String = Nothing

    Public Const _UNDEFINED_ As UInt16 = 9999

    ''' <summary>
    ''' Returns True only when every field up to irigb.rte was read; a shorter file makes a read
    ''' throw EndOfStreamException, which the outer Catch turns into False.
    ''' </summary>
    Function ReadTcf(ByVal tcfName As String) As Boolean
        Dim br As System.IO.BinaryReader = Nothing
        Try
            If (tcfName Is Nothing) OrElse (tcfName = "") Then
                Return False
            End If
            Dim fs As System.IO.FileStream
            Try
                ' An open failure is logged and returned here, before any reader exists that would
                ' need closing.
                fs = New System.IO.FileStream(tcfName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Catch myexc As Exception
                sw.WriteLine(Now.ToString + ": ReadTcf exception: " + myexc.Message)
                Return False
            End Try
            br = New System.IO.BinaryReader(fs)
            Dim ii As Integer
            Dim singlebyte(32) As Byte

            ' An upper bound of 4 gives five records, 0 to 4; each takes 32 header bytes plus 512,
            ' 32 and 16 words, which is 1152 bytes, so all five take 5760 bytes.
            ReDim TCF.dsp(4)
            For i As Integer = 0 To 4
                ReDim TCF.dsp(i).dcm_prog(15)
                ReDim TCF.dsp(i).fillers(2)
                TCF.dsp(i).prefault = br.ReadByte
                TCF.dsp(i).postfault = br.ReadByte
                TCF.dsp(i).minfault = br.ReadByte
                TCF.dsp(i).maxfault = br.ReadByte
                TCF.dsp(i).boards = br.ReadByte
                TCF.dsp(i).cminus1 = br.ReadByte
                TCF.dsp(i).dpm_addr = br.ReadUInt16
                For ii = 0 To 15
                    TCF.dsp(i).dcm_prog(ii) = br.ReadByte
                Next
                TCF.dsp(i).slowdown = br.ReadByte
                TCF.dsp(i).prog_index = br.ReadByte
                For ii = 0 To 2
                    TCF.dsp(i).fillers(ii) = br.ReadByte
                Next
                TCF.dsp(i).info.two.SpeedLSW = br.ReadUInt16
                singlebyte(0) = br.ReadByte
                TCF.dsp(i).info.two.SpeedMSB = singlebyte(0)
                ReDim TCF.dsp(i).xseg(511)
                For ii = 0 To 511
                    TCF.dsp(i).xseg(ii) = br.ReadUInt16
                Next
                ReDim TCF.dsp(i).dseg(31)
                For ii = 0 To 31
                    TCF.dsp(i).dseg(ii) = br.ReadUInt16
                Next
                ReDim TCF.dsp(i).gseg(15)
                For ii = 0 To 15
                    TCF.dsp(i).gseg(ii) = br.ReadUInt16
                Next
            Next
            ReDim TCF.pseg1(511)
            ReDim TCF.pseg2(511)
            ReDim TCF.recorder.dummy2(279)
            ReDim TCF.recorder.station_name(31)
            ReDim TcfWriteData.recorder.station_name(31)
            ReDim TCF.recorder.phone(49)
            ReDim TcfWriteData.recorder.phone(49)
            ReDim TCF.recorder.label(3)
            ReDim TcfWriteData.recorder.label(3)

            For i As Int32 = 0 To 511
                TCF.pseg1(i) = br.ReadUInt16
            Next

            For i As Int32 = 0 To 511
                TCF.pseg2(i) = br.ReadUInt16
            Next

            For i As Int32 = 0 To 279
                TCF.recorder.dummy2(i) = br.ReadByte
            Next
            TCF.recorder.dummy3 = br.ReadByte     ' presently unused
            TCF.recorder.call_and_time = br.ReadByte
            TCF.recorder.portspeeds = br.ReadByte
            TCF.recorder.floppy = br.ReadByte
            TCF.recorder.memory_limit = br.ReadUInt16()
            TCF.recorder.overwrite_mask = br.ReadUInt16
            ' Each text byte is stored twice: widened with ChrW into a Char for TCF, where codes 0
            ' to 255 map one to one, and kept unchanged in TcfWriteData. The file order is station
            ' name, label, phone.
            For i As Integer = 0 To 31
                singlebyte(0) = br.ReadByte
                TCF.recorder.station_name(i) = ChrW(singlebyte(0))
                TcfWriteData.recorder.station_name(i) = singlebyte(0)
                singlebyte(0) = Nothing
            Next
            For i As Integer = 0 To 3
                singlebyte(0) = br.ReadByte
                TCF.recorder.label(i) = ChrW(singlebyte(0))
                TcfWriteData.recorder.label(i) = singlebyte(0)
            Next
            For i As Integer = 0 To 49
                singlebyte(0) = br.ReadByte
                TCF.recorder.phone(i) = ChrW(singlebyte(0))
                TcfWriteData.recorder.phone(i) = singlebyte(0)
            Next
            TCF.recorder.modem_type = br.ReadByte
            TCF.recorder.overview_compression = br.ReadByte
            TCF.recorder.overview_set = br.ReadInt16
            TCF.recorder.irigb.ost = br.ReadByte
            TCF.recorder.irigb.msk = br.ReadByte
            TCF.recorder.irigb.rte = br.ReadInt16

            ' ECT2000.TCF does NOT contain this CRC_SUM field (though this is not a CRC)
            If br.BaseStream.Position <> br.BaseStream.Length Then
                TCF.crc_sum = br.ReadUInt16
                CRC_SUM_Flag = True
            End If

            br.Close()

            Return True
        Catch e As Exception
            sw.WriteLine(Now.ToString + ": ReadTcf exception " + e.Message)
            ' br is still Nothing if the failure came before the reader was created.
            If br IsNot Nothing Then br.Close()
            Return False
        End Try
    End Function
End Module
