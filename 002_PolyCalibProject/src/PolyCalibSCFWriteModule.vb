Option Explicit On
Option Strict On
Imports System.IO


Module PolyCalibScfWriteModule

    Private scfFileName As String
    ''' <summary>
    ''' Writes in exactly the order ReadScf reads, so any field that is added or reordered must
    ''' change in both. FileMode.Create truncates an existing file. Returns False for an empty name
    ''' or on any exception, which is logged to sw.
    ''' </summary>
    Public Function WriteScf(ByVal scfName As String) As Boolean

        Dim k, cnt1, cnt2 As Integer
        Dim FS As FileStream = Nothing
        Dim writer As BinaryWriter = Nothing    ' for the file writer (used to write scf)
        Try

            ' An empty name returns False, and SaveSCF then shows its error message.
            If scfName = "" Then Exit Try
            FS = New FileStream(scfName, FileMode.Create, FileAccess.Write)
            writer = New BinaryWriter(FS)

            '-------------------------------------------------sigrec

            For k = 0 To (NUM_ALL_SIGS - 1)
                ' Multi-byte numbers come from dataDescriptor and single-byte fields from
                ' WriteData, so each width matches what was read.
                writer.Write(dataDescriptor.sigrec(k).chanl)
                ' The Byte overload writes one byte. Writing the UInt16 flags from dataDescriptor
                ' instead would write two and shift everything after it.
                writer.Write(WriteData.sigrec(k).flags)
                writer.Write(WriteData.sigrec(k).pwr_flags)              ' as read from file

                For cnt1 = 0 To 8    ' Init 0 and reach 8
                    writer.Write(WriteData.sigrec(k).glable(cnt1))
                Next

                writer.Write(WriteData.sigrec(k).IV_pair)
                writer.Write(dataDescriptor.sigrec(k).vdata.asets.secondary)
                writer.Write(dataDescriptor.sigrec(k).vdata.asets.second)
                writer.Write(dataDescriptor.sigrec(k).vdata.asets.primary)
                writer.Write(dataDescriptor.sigrec(k).vdata.asets.calib)
                For cnt1 = 0 To 9    ' Init 0 and reach 9
                    ' The WriteData arrays are allocated by ReadScf. If they were never filled,
                    ' indexing throws and the write returns False.
                    writer.Write(WriteData.sigrec(k).vdata.asets.gunits(cnt1))
                Next
                For cnt1 = 0 To 29    ' Init 0 and reach 29
                    writer.Write(WriteData.sigrec(k).ident(cnt1))
                Next

            Next


            '-------------------------------------------------OddData 

            writer.Write(dataDescriptor.o_data.ccnt)
            writer.Write(dataDescriptor.o_data.rate)
            writer.Write(dataDescriptor.o_data.pfcnt)
            writer.Write(dataDescriptor.o_data.lkcnt)
            ' Always 128 entries, matching the reader whatever ccnt holds.
            For cnt1 = 0 To (NUM_ALL_SIGS - 1)  ' Init from 0 and reach 127 so 1 time 128
                writer.Write(dataDescriptor.o_data.chan(cnt1))
            Next cnt1

            '-------------------------------------------------graph
            For cnt1 = 0 To (NUM_GRAPHS - 1) 'changed from 0-12.  draws out correct grahs in trends
                writer.Write(dataDescriptor.tdata(cnt1).count)
                writer.Write(dataDescriptor.tdata(cnt1).stretch)
                For cnt2 = 0 To 79
                    ' 11 bytes per trace. color, n_a and flags_2_16 are the raw bytes kept from
                    ' the read.
                    writer.Write(WriteData.tdata(cnt1).gtrace(cnt2).color)
                    writer.Write(dataDescriptor.tdata(cnt1).gtrace(cnt2).chan)
                    writer.Write(dataDescriptor.tdata(cnt1).gtrace(cnt2).width)
                    writer.Write(WriteData.tdata(cnt1).gtrace(cnt2).n_a)
                    writer.Write(WriteData.tdata(cnt1).gtrace(cnt2).flags_2_16)
                    writer.Write(dataDescriptor.tdata(cnt1).gtrace(cnt2).spare)  ' <<changed from string as it will throw the out going scf read on system entrace
                Next

            Next cnt1

            '-------------------------------------------------oddcrap  
            writer.Write(dataDescriptor.oddcrap.time_trace)             ' current point number on chart (not channel time)  definde as unsigned short
            writer.Write(dataDescriptor.oddcrap.time_mask)              '  this is the graph time base: 5 = 5 minutes
            ' SByte overload, so one byte as on file.
            writer.Write(dataDescriptor.oddcrap.time_high_mark)         'most recent marker time no idea of what it is!
            writer.Write(dataDescriptor.oddcrap.trip_mask)              ' particular time marks selected for display on chart (long not caracter)(UInt16)
            writer.Write(WriteData.oddcrap.num_trip_markers)            'number of time marks in mask above.
            writer.Write(WriteData.oddcrap.trip_high)                   'number of buttons present on a given front panel (1)
            writer.Write(WriteData.oddcrap.printer_type)                '  mode PC type of printer selected  (2)

            ' This code may not be right....it is a keeper of informaoin for avoiding duplications of the mnemonic in the get digital channel...
            'it works but maybe bad code that needs to be diagnosed...
            writer.Write(WriteData.oddcrap.printer_mode)                ' mode Method of output to the printer (3)
            writer.Write(dataDescriptor.oddcrap.screen_mode)            ' mode  14/24 row mode TERM/PC and B/W color mode (4)
            writer.Write(WriteData.oddcrap.graph_mode)                  ' holds which graph is on screen (6)
            writer.Write(dataDescriptor.oddcrap.upper_info_mode)        'mode which sub-pages on chart (adc set) 8
            writer.Write(dataDescriptor.oddcrap.scf_type)               ' byte Note; Some older scfs do not contain this flag associated with
            writer.Write(dataDescriptor.oddcrap.active_digitals)        ' the digital table.
            writer.Write(dataDescriptor.oddcrap.hrd_pnl)                '  Begin of small data section of output until cinching yoking in saveodd_tape.c
            writer.Write(dataDescriptor.oddcrap.hrd_mag)                '  changing the first hrd_pnl to hrd_pnt nobody will notice
            writer.Write(dataDescriptor.oddcrap.hard_graph)
            writer.Write(dataDescriptor.oddcrap.i_from_end)             ' cinching yoking to be changed to saved_num_scfs, goes with next int 32
            writer.Write(dataDescriptor.oddcrap.saved_gnum)             ' this is what is surrounded by black scissors for saving scf numbers (33)
            writer.Write(dataDescriptor.oddcrap.init_qtrs)              'starting quarters for stretch or compress modes (34)
            writer.Write(dataDescriptor.oddcrap.last_qtrs)              'ending quarters for stretch or compress mode 35
            writer.Write(dataDescriptor.oddcrap.flags)                  'sci/eng 100%Yes/No 0line/0box (36)
            writer.Write(dataDescriptor.oddcrap.reservedbits)           'do not change useful for hysteresis as well as isometric in the future
            writer.Write(dataDescriptor.oddcrap.saved_mag_factor)       'dito
            writer.Write(dataDescriptor.oddcrap.spare1)                 'holds the old min/max for now

            '-------------------------------------------------digital
            For k = 0 To (dataDescriptor.digitalchannel.Length - 1)
                writer.Write(dataDescriptor.digitalchannel(k).chan)
                writer.Write(dataDescriptor.digitalchannel(k).mask)
                writer.Write(dataDescriptor.digitalchannel(k).packedBits.packed)
                writer.Write(dataDescriptor.digitalchannel(k).nomenclature)
                writer.Write(dataDescriptor.digitalchannel(k).filter_time)

                For cnt1 = 0 To 8    ' Init 0 and reach 8
                    writer.Write(WriteData.digitalchannel(k).glabel(cnt1))
                Next

                writer.Write(WriteData.digitalchannel(k).glabel_extension)

                For cnt1 = 0 To 29    ' Init 0 and reach 29
                    writer.Write(WriteData.digitalchannel(k).ident(cnt1))
                Next cnt1

            Next k

            ' The CRC goes last, and only when CRC_Flag is set, so the reader finds it as the 4
            ' bytes left after the digital records.
            If CRC_Flag = True Then writer.Write(dataDescriptor.AppCRC)

            ' Closing the writer also closes FS, so the following FS.Close has nothing left to do.
            writer.Close()
            FS.Close()
            Return True

        Catch ex As Exception
            sw.WriteLine(Date.Now.ToString & ": writescf exception: " & ex.Message)
            If writer IsNot Nothing Then
                writer.Close()
            ElseIf FS IsNot Nothing Then
                FS.Close()
            End If
            Return False
        End Try

    End Function

    ''' <summary>Prompts the user to save SCF if necessary and then 
    ''' writes the current record to SCF
    ''' </summary>
    ''' <param name="askUser">true to prompt always, false only if telemetry unit null</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveSCF(ByVal askUser As Boolean) As Object
        Try
            If Check_Flag = False Then Exit Try
            If askUser Or selItem Is Nothing Then
                ' Appends the scf extension when the typed name has none.
                PolyCalibMainFrm.SaveSCFFile.AddExtension = True
                PolyCalibMainFrm.SaveSCFFile.DefaultExt = ".scf"
                If PolyCalibMainFrm.SaveSCFFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                    selItem = PolyCalibMainFrm.SaveSCFFile.FileName
                Else
                    Exit Try
                End If
            End If
            ' On failure the details are already in sw from WriteScf, and the user only gets the
            ' message box.
            If Not WriteScf(selItem) Then
                MsgBox("SaveSCF: Error in Writng SCF. Please try again.")
                Exit Try
            End If
            Saveflag = False

        Catch ex As Exception
            sw.WriteLine(Date.Now.ToString & ": SaveSCF  exception: " & ex.Message)
        End Try
    End Function

End Module
