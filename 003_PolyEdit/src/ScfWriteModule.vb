Option Strict On
Module ScfWriteModule
    ''' <summary>
    ''' Writes the settings to scfName as a flat binary image and returns True on success. The file
    ''' has no field tags, so the order and declared type of each write below fix its layout. Fields
    ''' come from both dataDescriptor and WriteData, and their arrays must be at least as long as
    ''' the loops index, or the write fails and returns False.
    ''' </summary>
    Function WriteScf(ByVal scfName As String) As Boolean
        Dim ss As IO.FileStream = Nothing
        Dim opf As IO.BinaryWriter = Nothing
        Try
            ' A Nothing string also equals "" in VB. Either one jumps to leave with no Return, so
            ' the result is the Boolean default, False.
            If scfName = "" Then GoTo leave
            ' FileMode.Create truncates an existing file, so a failure partway through leaves a
            ' partial file.
            ss = New IO.FileStream(scfName, IO.FileMode.Create, IO.FileAccess.Write)
            opf = New IO.BinaryWriter(CType(ss, System.IO.Stream))
            Dim i As Integer
            ' There are 128 signal blocks. Each block holds the channel, the flags, 9 label
            ' entries, the pair, four scaling values, 10 unit entries and 30 ident entries.
            For i = 0 To 127
                opf.Write(dataDescriptor.sigrec(i).chanl)
                opf.Write(WriteData.sigrec(i).flags)
                opf.Write(WriteData.sigrec(i).pwr_flags)
                Dim ii As Integer
                For ii = 0 To 8
                    opf.Write(WriteData.sigrec(i).glable(ii))
                Next ii
                opf.Write(WriteData.sigrec(i).IV_pair)
                opf.Write(dataDescriptor.sigrec(i).vdata.asets.secondary)
                opf.Write(dataDescriptor.sigrec(i).vdata.asets.second)
                opf.Write(dataDescriptor.sigrec(i).vdata.asets.primary)
                opf.Write(dataDescriptor.sigrec(i).vdata.asets.calib)
                For ii = 0 To 9
                    opf.Write(WriteData.sigrec(i).vdata.asets.gunits(ii))
                Next ii
                For ii = 0 To 29
                    opf.Write(WriteData.sigrec(i).ident(ii))
                Next ii
            Next i
            ' The channel table always has 128 entries, whatever ccnt holds.
            opf.Write(dataDescriptor.o_data.ccnt)
            opf.Write(dataDescriptor.o_data.rate)
            opf.Write(dataDescriptor.o_data.pfcnt)
            opf.Write(dataDescriptor.o_data.lkcnt)
            For i = 0 To 127
                opf.Write(dataDescriptor.o_data.chan(i))
            Next i
            ' There are 12 trace groups of 80 entries each, giving 960 entries of six fields.
            For i = 0 To 11
                opf.Write(dataDescriptor.tdata(i).count)
                opf.Write(dataDescriptor.tdata(i).stretch)
                Dim ii As Integer
                For ii = 0 To 79
                    opf.Write(WriteData.tdata(i).gtrace(ii).color)
                    opf.Write(dataDescriptor.tdata(i).gtrace(ii).chan)
                    opf.Write(dataDescriptor.tdata(i).gtrace(ii).width)
                    opf.Write(WriteData.tdata(i).gtrace(ii).n_a)
                    opf.Write(WriteData.tdata(i).gtrace(ii).flags_2_16)
                    opf.Write(dataDescriptor.tdata(i).gtrace(ii).spare)
                Next ii
            Next i
            opf.Write(dataDescriptor.oddcrap.time_trace)
            opf.Write(dataDescriptor.oddcrap.time_mask)
            opf.Write(WriteData.oddcrap.irig_b)
            opf.Write(dataDescriptor.oddcrap.trip_mask)
            opf.Write(WriteData.oddcrap.num_trip_markers)
            opf.Write(WriteData.oddcrap.trip_high)
            opf.Write(dataDescriptor.oddcrap.timelow)
            opf.Write(WriteData.oddcrap.screen_mode)
            opf.Write(WriteData.oddcrap.graph_mode)
            opf.Write(WriteData.oddcrap.upper_info_mode)
            opf.Write(WriteData.oddcrap.scf_type)
            opf.Write(dataDescriptor.oddcrap.active_digitals)
            opf.Write(dataDescriptor.oddcrap.timehigh)
            opf.Write(dataDescriptor.oddcrap.print_mag)
            opf.Write(dataDescriptor.oddcrap.hard_graph)
            opf.Write(dataDescriptor.oddcrap.whats_it)
            opf.Write(WriteData.oddcrap.init_qtrs)
            opf.Write(WriteData.oddcrap.last_qtrs)
            opf.Write(dataDescriptor.oddcrap.flags)
            opf.Write(dataDescriptor.oddcrap.saved_mag_factor)
            opf.Write(dataDescriptor.oddcrap.spare1)
            Dim j As Integer
            ' The digital channel count comes from the array length, so the file size depends on
            ' it.
            For j = 0 To dataDescriptor.digitalchannel.Length - 1
                opf.Write(dataDescriptor.digitalchannel(j).chan)
                opf.Write(dataDescriptor.digitalchannel(j).mask)
                opf.Write(dataDescriptor.digitalchannel(j).packedBits.packed)
                opf.Write(dataDescriptor.digitalchannel(j).nomenclature)
                opf.Write(dataDescriptor.digitalchannel(j).filter_time)
                For i = 0 To 8
                    opf.Write(WriteData.digitalchannel(j).glabel(i))
                Next i
                opf.Write(WriteData.digitalchannel(j).glabel_extension)
                For i = 0 To 29
                    opf.Write(WriteData.digitalchannel(j).ident(i))
                Next i
            Next j
            ' The checksum is added only when CRC_Flag is set, so the file is one field longer.
            If CRC_Flag Then
                opf.Write(dataDescriptor.AppCRC)
            End If
            opf.Close()
            ss.Close()
            Return True
        Catch ex As Exception
            ' The error is logged through sw with a timestamp. The stream is then closed, and any
            ' failure from that close is ignored so that False is still returned.
            sw.WriteLine(Now.ToString & " Write SCF : " & ex.Message)
            Try
                If ss IsNot Nothing Then ss.Close()
            Catch
            End Try
            Return False
        End Try
' Only the empty-name jump reaches this point.
leave:
    End Function
End Module
