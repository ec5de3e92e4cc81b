' Reads a fixed-layout binary TCF file into the shared TCF and TcfWriteData structures, then
' derives board types, clock and scan rates, channel counts and a per-board display list from that
' data. For one board at a time, UndoDspStruct decodes the board's 512-word xseg into SmallFolder
' rows (dispatch entries) and StructureFolder rows (action data blocks). RedoDspStruct packs those
' rows back into xseg and re-points the gseg addresses. Nearly all state is global: TCF,
' uiThisDPM, DspType, UiTriggerAction, WordsScanned, TwistedDsp, DickScanRate, savedickscanrate
' and FPSF carry results between calls instead of parameters and return values. ReadTcf must run
' first, then LoadRecorderData and GetGlobalValues, because display-list building and every count
' or time conversion read what those calls leave behind. Most methods log exceptions to sw and
' return the default value of their result type instead of failing.
Imports System.Runtime.InteropServices

Module TCFReaderModule

#Region " TCF File read only "

    ''' <summary>
    ''' Marker for an unset value: InitializeDisplayListData fills unused Mdpm channel ids with it,
    ''' and UndoDspStruct stores it as DspType when prog_index is not one it knows.
    ''' </summary>
    Public Const _UNDEFINED_ As UShort = 9999
    ''' <summary>
    ''' Program type written back into prog_index when UndoDspStruct finds the coupling bit on a
    ''' board whose DspType is still 0.
    ''' </summary>
    Public Const IMPEDANCEDPM As Integer = 3
    ''' <summary>
    ''' Degrees-to-radians factor; FltSequence turns 120 degrees into radians with it.
    ''' </summary>
    Public Const pi_over_180 As Double = Math.PI / 180

    Dim myfile As String = Nothing
    ''' <summary>
    ''' Reads in the tcf file and copies the data to data structures.
    ''' </summary>
    ''' <param name="tcfName">Name of the Tcf file</param>
    ''' <returns>True - success; False - failure</returns>
    ''' <remarks></remarks>
    Public Function ReadTcf(ByVal tcfName As String) As Boolean
        ' The file is read strictly in order, with no header or length check, so each field's
        ' offset follows from the sizes before it. One DSP block is 1152 bytes and the five blocks
        ' end at 5760. The two pseg arrays end at 7808 and the recorder area at 8190, and a CRC
        ' word brings the total to 8192. BinaryReader takes multi-byte values little-endian, low
        ' byte first.
        Dim inputFile As System.IO.FileStream
        Dim fileReader As System.IO.BinaryReader = Nothing
        Dim dspCount As Integer
        Dim intLoopIndex As Integer
        Try
            ' An empty or missing name leaves through Exit Function, so the result is the Boolean
            ' default False and nothing is logged.
            If tcfName Is Nothing OrElse tcfName = "" Then Exit Function
            ' Read in the binary data
            Try
                ' Open failures are logged and return False here, before any reader exists, so the
                ' outer handler never has a reader to close for them.
                inputFile = New System.IO.FileStream(tcfName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Catch ex As Exception
                sw.WriteLine(Now.ToString & " ReadTcf Exception: : " & ex.Message)
                Return (False)
            End Try
            fileReader = New System.IO.BinaryReader(inputFile)

            ' Only element 0 is used, as a one-byte scratch that holds each byte before it is
            ' copied into one or two structures.
            Dim tempByte(32) As Byte

            ' Five DSP blocks, indexes 0 to 4, are read back to back in file order; each array
            ' inside a block is re-sized just before its bytes are read.
            ReDim TCF.dsp(4)
            dspCount = 0
            Do While (dspCount < 5)

                ReDim TCF.dsp(dspCount).dcm_prog(15)
                ReDim TCF.dsp(dspCount).fillers(2)

                TCF.dsp(dspCount).prefault = fileReader.ReadByte() 'read 1 byte
                ' Each of the four fault bytes is kept one less than its value on disk, so 5 on
                ' disk becomes 4. A zero byte would drop below zero, so it is handed to Short2Byte
                ' instead of being decremented.
                If TCF.dsp(dspCount).prefault - 1 < 0 Then TCF.dsp(dspCount).prefault = Short2Byte(TCF.dsp(dspCount).prefault - 1) Else TCF.dsp(dspCount).prefault -= 1
                TCF.dsp(dspCount).postfault = fileReader.ReadByte() 'read 1 byte
                If TCF.dsp(dspCount).postfault - 1 < 0 Then TCF.dsp(dspCount).postfault = Short2Byte(TCF.dsp(dspCount).postfault - 1) Else TCF.dsp(dspCount).postfault -= 1
                TCF.dsp(dspCount).minfault = fileReader.ReadByte() 'read 1 byte
                If TCF.dsp(dspCount).minfault - 1 < 0 Then TCF.dsp(dspCount).minfault = Short2Byte(TCF.dsp(dspCount).minfault - 1) Else TCF.dsp(dspCount).minfault -= 1
                TCF.dsp(dspCount).maxfault = fileReader.ReadByte() 'read 1 byte
                If TCF.dsp(dspCount).maxfault - 1 < 0 Then TCF.dsp(dspCount).maxfault = Short2Byte(TCF.dsp(dspCount).maxfault - 1) Else TCF.dsp(dspCount).maxfault -= 1
                ' The boards byte of block 0 is the board count that LoadRecorderData,
                ' GetBoardBaseAddresses and GetBoardProgramTypes rely on.
                TCF.dsp(dspCount).boards = fileReader.ReadByte() 'read 1 byte
                TCF.dsp(dspCount).cminus1 = fileReader.ReadByte() 'read 1 byte
                ' A zero dpm_addr sets extraLongSegment in GetBoardBaseAddresses. Bit &H400
                ' selects the coupled path in UndoDspStruct, and the high byte is matched against
                ' DspAddresses in UndoScanOrder.
                TCF.dsp(dspCount).dpm_addr = fileReader.ReadUInt16() ' this one read 2 bytes

                ' These 16 bytes are the scan program that UndoScanOrder decodes into TwistedDsp
                ' and WordsScanned.
                For intLoopIndex = 0 To 15
                    TCF.dsp(dspCount).dcm_prog(intLoopIndex) = fileReader.ReadByte() 'read 1 byte
                Next
                ' slowdown feeds the scan-rate divisor in SetScanRate through RotateNum.
                ' prog_index is the board program type that GetBoardProgramTypes counts and
                ' UndoDspStruct rewrites.
                TCF.dsp(dspCount).slowdown = fileReader.ReadByte() 'read 1 byte
                TCF.dsp(dspCount).prog_index = fileReader.ReadByte() 'read 1 byte

                For intLoopIndex = 0 To 2
                    TCF.dsp(dspCount).fillers(intLoopIndex) = fileReader.ReadByte() 'read 1 byte
                Next

                ' The two-byte low word and the one-byte high part form a 24-bit speed:
                ' GetClkSpeed and GetClockSpeed read block 1, and GetDspInstructionSpeed reads
                ' block 2. A high byte of 1 and a low word of &H3880 give &H13880, which is 80000.
                TCF.dsp(dspCount).info.two.SpeedLSW = fileReader.ReadUInt16() 'read 2 bytes
                tempByte(0) = fileReader.ReadByte() 'read 1 byte
                TCF.dsp(dspCount).info.two.SpeedMSB = tempByte(0)

                ' xseg holds 512 words of dispatch entries and action data. Values stored in it
                ' that point back into it are offset by &H600, which UndoDspStruct subtracts and
                ' RedoDspStruct adds back.
                ReDim TCF.dsp(dspCount).xseg(511)
                For intLoopIndex = 0 To 511
                    TCF.dsp(dspCount).xseg(intLoopIndex) = fileReader.ReadUInt16() 'read 2 bytes
                Next
                ReDim TCF.dsp(dspCount).dseg(31)
                For intLoopIndex = 0 To 31
                    TCF.dsp(dspCount).dseg(intLoopIndex) = fileReader.ReadUInt16() 'read 2 bytes
                Next
                ' gseg(4), gseg(6) and gseg(8) are the words RedoDspStruct rewrites with the
                ' dispatch start and result addresses; UndoDspStruct reads gseg(4) to find where
                ' decoding starts.
                ReDim TCF.dsp(dspCount).gseg(15)
                For intLoopIndex = 0 To 15
                    TCF.dsp(dspCount).gseg(intLoopIndex) = fileReader.ReadUInt16() 'read 2 bytes
                Next
                dspCount = dspCount + 1
            Loop

            ' The arrays after the DSP blocks are sized before any of their bytes are read.
            ' TcfWriteData gets its three text arrays here too, because they are filled in the
            ' same pass.
            ReDim TCF.pseg1(511)
            ReDim TCF.pseg2(511)
            ReDim TCF.recorder.dummy1(255)
            ReDim TCF.recorder.dummy2(9)
            ReDim TCF.recorder.station_name(31)
            ReDim TcfWriteData.recorder.station_name(31)
            ReDim TCF.recorder.phone(49)
            ReDim TcfWriteData.recorder.phone(49)
            ReDim TCF.recorder.label(3)
            ReDim TcfWriteData.recorder.label(3)

            ' pseg1 and pseg2 follow the last DSP block directly, 512 words each.
            For intLoopIndex = 0 To 511
                TCF.pseg1(intLoopIndex) = fileReader.ReadUInt16() 'read 2 bytes
            Next
            For intLoopIndex = 0 To 511
                TCF.pseg2(intLoopIndex) = fileReader.ReadUInt16() 'read 2 bytes
            Next
            For intLoopIndex = 0 To 255
                TCF.recorder.dummy1(intLoopIndex) = fileReader.ReadByte() 'read 1 byte
            Next
            ' RTC_Sample_rate, when nonzero, replaces the computed scan rate in SetScanRate.
            TCF.recorder.SCF_Time = fileReader.ReadUInt32() 'read 4 bytes
            TCF.recorder.RTC_Sample_rate = fileReader.ReadUInt16() 'read 2 bytes
            TCF.recorder.RTC_Cable_delay = fileReader.ReadUInt16() 'read 2 bytes
            TCF.recorder.RTC_Glitch_cntr = fileReader.ReadUInt16() 'read 2 bytes
            TCF.recorder.RTC_Irigb_out_shift = fileReader.ReadInt32() 'read 4 bytes

            For intLoopIndex = 0 To 9
                TCF.recorder.dummy2(intLoopIndex) = fileReader.ReadByte() 'read 1 byte
            Next
            TCF.recorder.dummy3 = fileReader.ReadByte() 'read 1 byte
            TCF.recorder.call_and_time = fileReader.ReadByte() 'read 1 byte
            TCF.recorder.portspeeds = fileReader.ReadByte() 'read 1 byte
            TCF.recorder.floppy = fileReader.ReadByte() 'read 1 byte
            TCF.recorder.memory_limit = fileReader.ReadUInt16() 'read 2 bytes
            TCF.recorder.overwrite_mask = fileReader.ReadUInt16() 'read 2 bytes
            For intLoopIndex = 0 To 31
                tempByte(0) = fileReader.ReadByte() 'read 1 byte
                ' ChrW maps byte value n to character code n. TCF keeps the text as characters,
                ' while TcfWriteData keeps the same bytes unchanged for writing out.
                TCF.recorder.station_name(intLoopIndex) = ChrW(tempByte(0))
                TcfWriteData.recorder.station_name(intLoopIndex) = tempByte(0)
                tempByte(0) = 0
            Next
            For intLoopIndex = 0 To 3
                tempByte(0) = fileReader.ReadByte() 'read 1 byte
                TCF.recorder.label(intLoopIndex) = ChrW(tempByte(0))

                TcfWriteData.recorder.label(intLoopIndex) = tempByte(0)
            Next
            For intLoopIndex = 0 To 49
                tempByte(0) = fileReader.ReadByte() 'read 1 byte
                TCF.recorder.phone(intLoopIndex) = ChrW(tempByte(0))
                TcfWriteData.recorder.phone(intLoopIndex) = tempByte(0)
            Next
            TCF.recorder.modem_type = fileReader.ReadByte() 'read 1 byte
            TCF.recorder.overview_compression = fileReader.ReadByte() 'read 1 byte
            Dim temp_shortname As Short
            ' overview_set is read as a signed 16-bit value.
            temp_shortname = fileReader.ReadInt16() 'read 2 bytes
            TCF.recorder.overview_set = temp_shortname

            TCF.recorder.irigb.ost = fileReader.ReadByte() 'read 1 byte
            TCF.recorder.irigb.msk = fileReader.ReadByte() 'read 1 byte
            ' rte is signed. SetScanRate later overwrites it with the scan rate and uses its top
            ' bit as the sign.
            TCF.recorder.irigb.rte = fileReader.ReadInt16() 'read 2 bytes

            ' The fixed data ends at byte 8190, and any bytes left after it are taken as the CRC
            ' word, which also raises CRC_SUM_Flag. The flag is not cleared here when no CRC is
            ' present. A single trailing byte makes ReadUInt16 throw, which lands in the handler
            ' below.
            If fileReader.BaseStream.Position <> fileReader.BaseStream.Length Then   'This is test for EOF
                TCF.crc_sum = fileReader.ReadUInt16()
                CRC_SUM_Flag = True
            End If
            ' Closing the BinaryReader also closes the FileStream under it.
            fileReader.Close()
            Return (True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ReadTcf Exception: : " & ex.Message)
            If fileReader IsNot Nothing Then fileReader.Close()
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Sets the recorder's Board DSP address (FIRST .. FOURTH)(ATg and IMP address)
    ''' </summary>
    ''' <remarks>
    ''' Called by:  ReadSources.LoadRecorderData
    ''' </remarks>
    Public Function GetBoardBaseAddresses()
        Try
            Dim intTempIndex As Integer = 0
            ' Both arrays are rebuilt with five elements and cleared before any check, so callers
            ' see zeros and False even when TCF.dsp is missing or the board count is zero.
            ReDim hardware.BoardProgramType(4)
            ReDim hardware.extraLongSegment(4)
            Dim byt As Byte
            For intTempIndex = 0 To hardware.BoardProgramType.Length - 1
                hardware.BoardProgramType(intTempIndex) = 0
                hardware.extraLongSegment(intTempIndex) = False
            Next
            If TCF.dsp Is Nothing Then Exit Function
            ' The board count comes from block 0 only.
            byt = TCF.dsp(0).boards 'board count in the recorder

            If byt = 0 Then
                MsgBox("This TCF has an error - it says you have NO boards of any type in the Recorder")
                Return Nothing
            End If
            ' A zero dpm_addr marks that board as having an extra-long segment. The checks stop at
            ' the board count, so a count of 2 checks boards 0 and 1. With 4 or more boards,
            ' boards 0 to 3 are checked and element 4 stays False.
            If TCF.dsp(0).dpm_addr = 0 Then hardware.extraLongSegment(0) = True
            If byt = 1 Then Return Nothing
            If TCF.dsp(1).dpm_addr = 0 Then hardware.extraLongSegment(1) = True
            If byt = 2 Then Return Nothing
            If TCF.dsp(2).dpm_addr = 0 Then hardware.extraLongSegment(2) = True
            If byt = 3 Then Return Nothing
            If TCF.dsp(3).dpm_addr = 0 Then hardware.extraLongSegment(3) = True


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GetBoardBaseAddresses Exception: : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Identifies what board type it is
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetBoardProgramTypes()
        Try
            Dim TempIndex As Integer = 0
            If TCF.dsp Is Nothing Then Exit Function
            ' The loop bound is block 0's board count. A count above 5 runs past the five-element
            ' arrays, and the handler below logs the exception.
            Dim still_need_pointer As Byte = TCF.dsp(0).boards 'total number of boards in the recorder
            ' iNumFaults counts prog_index 1 and iNumFreqs counts prog_index 2. Types 5 and 255 go
            ' to local counters, and 3, 4 and 32 pass silently. Any other value raises a message
            ' box but is still stored in BoardProgramType.
            iNumFaults = 0
            iNumFreqs = 0
            Dim num_trigno As Integer = 0 'these variables are not used right now
            Dim num_ao As Integer = 0

            For TempIndex = 0 To still_need_pointer - 1
                hardware.BoardProgramType(TempIndex) = TCF.dsp(TempIndex).prog_index ' prog_index is the board program type
                If TCF.dsp(TempIndex).prog_index = 1 Then
                    iNumFaults = iNumFaults + 1S
                ElseIf TCF.dsp(TempIndex).prog_index = 2 Then
                    iNumFreqs = iNumFreqs + 1S
                ElseIf TCF.dsp(TempIndex).prog_index = 5 Then
                    num_trigno += 1
                ElseIf TCF.dsp(TempIndex).prog_index = 255 Then
                    num_ao += 1
                ElseIf TCF.dsp(TempIndex).prog_index <> 3 AndAlso TCF.dsp(TempIndex).prog_index <> 4 AndAlso TCF.dsp(TempIndex).prog_index <> 32 Then
                    MsgBox(" Found an undetermined board type of " & TCF.dsp(TempIndex).prog_index.ToString)
                End If

            Next TempIndex

            ' first_ForF_board becomes the index of the first board whose type is
            ' BoardProgrammingEnumeration.TCF or TCF1. When none matches, the completed For leaves
            ' TempIndex one past its end, so the value equals the board count.
            ' InitializeDisplayListData compares against it to know when a round of boards has
            ' wrapped.
            first_ForF_board = -1
            For TempIndex = 0 To still_need_pointer - 1
                If hardware.BoardProgramType(TempIndex) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(TempIndex) = BoardProgrammingEnumeration.TCF1 Then Exit For
            Next
            first_ForF_board = CType(TempIndex, Short)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GetBoardProgramTypes Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Extracts the clock speed from two bytes
    ''' </summary>
    ''' <returns></returns>
    Private Function GetClkSpeed() As ULong
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' The value is block 1's high part shifted left 16 plus its low word. It is the same
            ' value as GetClockSpeed but returned as ULong, and it is 0 when TCF.dsp is missing or
            ' an exception is logged.
            reassembler = TCF.dsp(1).info.two.SpeedMSB
            reassembler = reassembler << 16
            reassembler += TCF.dsp(1).info.two.SpeedLSW
            Return reassembler
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GetClkSpeed Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Decodes one board's dcm_prog into a scan order. The low bits of each byte give a digital
    ''' entry and the high nibble gives an analog entry. These are interleaved into FullOrder,
    ''' rotated to start after the entry equal to 19, and written to TwistedDsp with a board slot
    ''' number in the upper bits. WordsScanned gets the entry count, and CheckFltFreq, UntwistDsp,
    ''' ScreenLineToTriggerLine and both folder routines depend on these results.
    ''' </summary>
    Private Function UndoScanOrder(ByVal ThDpm As DSP)
        Try
            Dim Elem, TempWord, AnaChannel, Bottom As UShort
            Dim DigChannel As UShort
            Dim Matched As Boolean = False

            Elem = 0
            Do
                If ThDpm.dcm_prog Is Nothing Then Exit Function
                TempWord = ThDpm.dcm_prog(Elem)
                ' A byte's digital entry goes one slot earlier, wrapping around. Byte 0 lands in
                ' slot 15, because 0 - 1 is -1 and -1 And 15 is 15; byte 1 lands in slot 0.
                DigitalPlace(((Elem - 1) And 15)) = DigTranslate(TempWord And 3)
                RealAnaOrder(Elem) = AnaTranslate(TempWord >> 4)
                ' Bottom tracks how many bytes have been read so far.
                Bottom = CType(Elem + 1, UShort)

                DigChannel = CType(TempWord And 15, UShort)
                ' A low nibble of 9 ends the program after the current byte. Without it all 16
                ' bytes are read and Bottom ends at 16.
                If DigChannel = 9 Then Exit Do
                Elem += 1US
            Loop Until Elem > 15US

            ' On an early stop, byte 0's digital entry, parked in slot 15, moves to the last slot
            ' used. Stopping at byte 3 gives Bottom 4, so slot 3 takes slot 15's value.
            If Bottom < 16 Then DigitalPlace(Bottom - 1) = DigitalPlace(15)
            AnaChannel = 0
            ' Each slot adds its digital entry only when nonzero, then its analog entry. A zero
            ' analog entry ends the list and is not counted. WordsScanned is updated only after a
            ' nonzero analog entry, so if the first analog entry is zero it keeps its earlier
            ' value.
            For Elem = 0 To CType(Bottom - 1, UShort)
                FullOrder(AnaChannel) = DigitalPlace(Elem)
                If FullOrder(AnaChannel) > 0 Then AnaChannel += 1US
                FullOrder(AnaChannel) = RealAnaOrder(Elem)
                If FullOrder(AnaChannel) = 0 Then Exit For
                AnaChannel += 1US
                WordsScanned = AnaChannel

            Next

            ' Rotate array "FullOrder" so digital/analog starts at minus stop...
            ' Find where analog/digital starts...
            For Elem = 0 To CType(WordsScanned - 1, UShort)
                ' Finds the first entry equal to 19; the output starts at the entry after it. With
                ' FullOrder a, 19, b, c and four words, TwistedDsp becomes b, c, a, 19. When no
                ' entry is 19, the start lands past the end, the first copy loop does nothing and
                ' the order stays unrotated.
                If FullOrder(Elem) = 19 Then Exit For
            Next Elem

            Elem += 1US 'start at next word
            AnaChannel = 0

            Do Until Elem >= WordsScanned
                TwistedDsp(AnaChannel) = FullOrder(Elem)
                Elem += 1US

                AnaChannel += 1US
            Loop

            Elem = 0
            Do Until AnaChannel >= WordsScanned
                TwistedDsp(AnaChannel) = FullOrder(Elem)
                Elem += 1US

                AnaChannel += 1US
            Loop

            ' Matches... 
            AnaChannel = 0
            Do
                ' Looks for the first of DspAddresses(0) to (7) whose high byte equals the high
                ' byte of block 0's dpm_addr; its position becomes the board slot. With no match
                ' the loop ends with AnaChannel at 8 and a message box is shown.
                If (DspAddresses(AnaChannel) And 65280) = (TCF.dsp(0).dpm_addr And 65280) Then Matched = True : Exit Do
                AnaChannel += 1US
            Loop Until AnaChannel > 7US

            If Not Matched Then
                MsgBox(9)
            End If
            For TempWord = 0 To CType(WordsScanned - 1, UShort)
                ' The slot number is ORed in from bit 5 upward, so slot 2 and entry 3 give 3 Or 64
                ' = 67.
                TwistedDsp(TempWord) = CType(TwistedDsp(TempWord) Or (AnaChannel << 5), Byte)
            Next TempWord

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UndoScanOrder Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Set dsp scan rate
    ''' </summary>
    ''' <returns></returns>
    Public Function SetScanRate() As Boolean
        Dim tempFreq As UShort
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' The divisor comes from the slowdown byte of first_ForF_board through RotateNum.
            ' packFactor and jumper come from block 0.
            tempFreq = RotateNum(TCF.dsp(first_ForF_board).slowdown)
            BTempone = TCF.dsp(0).info.one.packFactor
            reassembler = TCF.dsp(0).info.one.jumper
            ulTemp = reassembler * tempFreq * BTempone

            FornewValue = GetClockSpeed()      'adjust for slow down:
            ' A zero clock returns False before DSPscanrate, DickScanRate, rte and the output rate
            ' are touched.
            If FornewValue = 0 Then Return False
            ulTemp = CType(ulTemp * FornewValue, ULong)

            ' The scan rate is clock / jumper / divisor, so a clock of 80000, a jumper of 4 and a
            ' divisor of 20 give 1000. A nonzero RTC_Sample_rate replaces the computed rate
            ' outright, and DickScanRate receives whichever value results.
            DSPscanrate = FornewValue
            DSPscanrate = DSPscanrate / TCF.dsp(0).info.one.jumper
            DSPscanrate = DSPscanrate / tempFreq
            If TCF.recorder.RTC_Sample_rate <> 0 Then DSPscanrate = TCF.recorder.RTC_Sample_rate
            DickScanRate = DSPscanrate

            ' Rates above 65535 cannot go through CType to UShort, so they are narrowed with
            ' Single2Ushort.
            If DSPscanrate > UShort.MaxValue Then
                tempFreq = Single2Ushort(DSPscanrate)
            Else
                tempFreq = CType(DSPscanrate, UShort)
            End If
            Dim ijk As Integer = 1
            ' Bit 15 of rte is kept as a sign: if it is set, the new rate is stored negated, so
            ' 1000 becomes -1000.
            If TCF.recorder.irigb.rte And 32768 Then ijk = -1
            TCF.recorder.irigb.rte = CType(UShort2Short(tempFreq) * ijk, Short)
            If DSPscanrate > UShort.MaxValue Then
                ' The output record rate is the scan rate divided by packFactor, so 1000 with a
                ' packFactor of 2 gives 500. It is assigned only when it differs from the current
                ' value.
                tempFreq = Single2Ushort(DSPscanrate / BTempone)
            Else
                tempFreq = CType(DSPscanrate / BTempone, UShort)
            End If
            If dataDescriptor.o_data.rate <> tempFreq Then
                dataDescriptor.o_data.rate = tempFreq
            End If

            ' SavedRate keeps the final rate, including any RTC override.
            SavedRate = DSPscanrate

            Return True

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetScanRate Exception: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Checks the Fault frequency stuff
    ''' </summary>
    ''' <returns></returns>
    Public Function CheckFltFreq() As Short
        Try
            uiTemp = 0US
            ' Returns 1 as soon as one dispatch row decodes as action 13 or 14 and
            ' flt_freq_data.NewValue points at an accepted word of that row's block; otherwise it
            ' returns 0. A WordsScanned of 0 returns 0 at once.
            CheckFltFreq = 0S
            If WordsScanned = 0 Then Exit Function

            For uiTemp = 0US To WordsScanned - 1US
                iFreqChan = 0US
                Do While (iFreqChan < 127US And dataDescriptor.sigrec(iFreqChan).chanl <> TwistedDsp(uiTemp))
                    If iFreqChan = 128US Then Exit Do
                    uiTemp += 1US
                    If uiTemp > TwistedDsp.Length - 1 Then Exit Do
                Loop

                ' Tstruct loads TestStruct from the row's first two SmallFolder columns, and
                ' IsaDispatchx then sets UiTriggerAction from its action word.
                Tstruct(uiTemp, 0)

                If IsaDispatchx(TestStruct) > 0 Then
                    ' Actions 5 and 8 are recognised but change nothing.
                    Select Case UiTriggerAction
                        Case 5 '05		A POS LOW FREQS
                        Case 8 '686	POS HIGH FREQUENCY
                        Case 13 ' 6C3	PHASE LOSS
                            ' Action 13 matches when NewValue is the row's DataBase plus 1.
                            If flt_freq_data.NewValue = TestStruct.DataBase + 1 Then CheckFltFreq = 1S
                        Case 14 ' 64c	NEG HIGH FREQ
                            ' Action 14 accepts DataBase plus 1, 3, 5 or 13. For a DataBase of
                            ' &H640 these are &H641, &H643, &H645 and &H64D.
                            If flt_freq_data.NewValue = TestStruct.DataBase + 1 Or flt_freq_data.NewValue = TestStruct.DataBase + 3 Or flt_freq_data.NewValue = TestStruct.DataBase + 5 Or flt_freq_data.NewValue = TestStruct.DataBase + 13 Then
                                CheckFltFreq = 1
                            End If
                        Case Else
                    End Select
                End If
                ' The first match ends the scan, so later rows are not examined.
                If CheckFltFreq Then Exit For
            Next uiTemp
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ChkFltFreq Exception: : " & ex.Message)
        End Try
    End Function


    Public Function Tstruct(ByVal TempIndex As Integer, ByVal SecondIndex As Integer) As DisPat
        Try
            ' Copies a row's DataBase and Action words from columns SecondIndex and SecondIndex +
            ' 1 into the shared TestStruct, records the row in Small_folder_index, and returns
            ' TestStruct. An index greater than the array length skips the copy and returns an
            ' empty DisPat, leaving TestStruct as it was.
            If TempIndex > SmallFolder.GetLength(0) Or SecondIndex > SmallFolder.GetLength(1) Then Exit Function
            TestStruct.DataBase = SmallFolder(TempIndex, SecondIndex)
            TestStruct.Action = SmallFolder(TempIndex, SecondIndex + 1)
            Small_folder_index = CType(TempIndex, Short)

            Return TestStruct

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Tstruct Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Gets the actual instruction speed of the DSP
    ''' </summary>
    ''' <returns></returns>
    Private Function GetDspInstructionSpeed() As ULong
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' Assembled the same way as GetClkSpeed, but from block 2. MaxDspCyclesUsed divides it
            ' by the scan rate to get the cycles available per scan.
            reassembler = TCF.dsp(2).info.two.SpeedMSB
            reassembler = reassembler << 16
            reassembler += TCF.dsp(2).info.two.SpeedLSW

            Return reassembler
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GetDspInstructionSpeed Exception: : " & ex.Message)
        End Try
    End Function

#Region "Graphical Display List (displist.pas)"

    ''' <summary>
    ''' Makes list of actual SCF data channels
    ''' </summary>
    ''' <param name="aChannelId">Is actually aSigrecInx</param>
    ''' <param name="ChannelCount"></param>
    ''' <returns></returns>
    Function FindSignalOrder(ByVal aChannelId As UShort, ByVal ChannelCount As Short) As Short
        Try
            Dim ChannelIndex As Short
            ' Linear search over the 76 entries of ChannelInSignalOrder, which
            ' InitializeDisplayListData fills with each sigrec's chanl. The first position whose
            ' id matches is returned, or -1 when none does.
            For ChannelIndex = 0 To 75 ' 75 is max signal ind
                If aChannelId = ChannelInSignalOrder(ChannelIndex) Then Return ChannelIndex
            Next
            Return -1

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FindSignalOrder Exception: : " & ex.Message)
        End Try
    End Function


    Private Function ScreenLineToTriggerLine(ByVal Line As Short) As Short
        Try
            Dim sum As Short
            sum = Line + 3S
            If sum > WordsScanned - 1 Then sum -= WordsScanned ' Next Pre fault when starting at three
            Dim iu As UInteger = 0UI
            Do
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                If dataDescriptor.sigrec(iu).chanl = TwistedDsp(1) Then Exit Do
                iu += 1UI
            Loop Until iu > 127UI
            If dataDescriptor.sigrec(iu).flags Then
                sum = Line + 2 ' If digital move 2 down : See also in Dpmcall & Disp - Opera
                If sum > WordsScanned - 1 Then sum -= WordsScanned
            End If
            Return sum
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ScreenLineToTriggerLine Exception: : " & ex.Message)
        End Try
    End Function


    Function SetSingleDigitalId(ByVal Board As Integer, ByVal Pin As Integer) As UInteger
        Try
            Dim Channel As UInteger

            ' The id is &H8000, plus 32 times the board's rank among First, Second, Third and
            ' Fourth, plus the pin. A board equal to Second with pin 5 gives &H8000 + 32 + 5 =
            ' &H8025. The first matching rank wins, and a board that matches none adds nothing.
            Channel = &H8000UI
            If Board = First Then
                Channel += 0
            ElseIf Board = Second Then
                Channel += 32
            ElseIf Board = Third Then
                Channel += 64
            ElseIf Board = Fourth Then
                Channel += 96
            End If
            Channel += CUInt(Pin)
            SetSingleDigitalId = Channel

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetSingleDigitalId Exception: : " & ex.Message)
        End Try
    End Function

    Function fabs(ByVal d As Double) As Double
        Try
            ' Negative inputs are flipped; NaN compares false and comes back unchanged.
            If d < 0 Then d *= -1
            Return d
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " fabs Exception: : " & ex.Message)

        End Try
    End Function


    ''' <summary>
    ''' Converts a row of digital trigger code from 1 dimension array to DIG structure. 
    '''  SecIndex passed is the first index of that digital DCM
    '''  dt_table()() is the digital trigger information table
    ''' </summary>
    ''' <param name="TrigTableIndex"></param>
    ''' <param name="SecIndex"></param>
    ''' <returns></returns>
    Function SetDigStructFold(ByVal TrigTableIndex As Short, ByVal SecIndex As Integer) As Digits
        Try
            ' Eight consecutive StructureFolder words from column SecIndex fill the shared adidge
            ' fields in this order. The same structure is returned and is overwritten by the next
            ' call.
            adidge.Dflt_Code = StructureFolder(TrigTableIndex, SecIndex)
            adidge.Normals = StructureFolder(TrigTableIndex, SecIndex + 1)
            adidge.Ostate = StructureFolder(TrigTableIndex, SecIndex + 2)
            adidge.Ab_Chg = StructureFolder(TrigTableIndex, SecIndex + 3)
            adidge.Any_Chg = StructureFolder(TrigTableIndex, SecIndex + 4)
            adidge.Bad_State = StructureFolder(TrigTableIndex, SecIndex + 5)
            adidge.Dig_Count.Fbase = StructureFolder(TrigTableIndex, SecIndex + 6)
            adidge.Dig_Count.Fcount = StructureFolder(TrigTableIndex, SecIndex + 7)

            Return adidge
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetDigStructFold Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Sets up dispatch[1-6] in TempDispatX according to index passed
    ''' </summary>
    ''' <param name="DtIndex"></param>
    ''' <param name="SecIndex"></param>
    ''' <returns></returns>
    Function TdispatX(ByVal DtIndex As Short, ByVal SecIndex As Short) As DisPat
        Try
            ' Rows 0 to 31 copy six SmallFolder words into the shared TempDispatX in the order
            ' DataBase, Action, BlockX, BlockY, OpLim0, OpLim. A row above 31 leaves TempDispatX
            ' untouched, and a negative row clears it.
            If DtIndex >= 0 Then
                If DtIndex <= 31 Then
                    TempDispatX.Dispatx1.DataBase = SmallFolder(DtIndex, SecIndex)
                    TempDispatX.Dispatx1.Action = SmallFolder(DtIndex, SecIndex + 1)
                    TempDispatX.BlockX = SmallFolder(DtIndex, SecIndex + 2)
                    TempDispatX.BlockY = SmallFolder(DtIndex, SecIndex + 3)
                    TempDispatX.OpLim0 = SmallFolder(DtIndex, SecIndex + 4)
                    TempDispatX.OpLim = SmallFolder(DtIndex, SecIndex + 5)

                End If
            Else
                TempDispatX.Dispatx1.DataBase = &H0US
                TempDispatX.Dispatx1.Action = &H0US
                TempDispatX.BlockX = &H0US
                TempDispatX.BlockY = &H0US
                TempDispatX.OpLim0 = &H0US
                TempDispatX.OpLim = &H0US

            End If
            ' Only the DataBase and Action pair is returned. Callers that need the other four
            ' words read TempDispatX, and ReverseTdispatX writes two of them back.
            Return TempDispatX.Dispatx1

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TdispatX Exception: : " & ex.Message)
        End Try
    End Function


    Function CountExtract(ByVal TheCount As UShort) As Single
        Try
            ' Counts become milliseconds at savedickscanrate samples per second, so 50 counts at
            ' 1000 give 50. A zero rate returns 0.
            Dim TempInt As Single = CType(TheCount, Single)
            If savedickscanrate = 0 Then Exit Function
            TempInt /= savedickscanrate
            TempInt *= 1000.0

            Return (TempInt)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  CountExtract Exception: : " & ex.Message)
        End Try
    End Function

    Function CountExtractMin(ByVal MinCount As UShort)
        '        Returns a formated single string with 1 digit precision after decimal point
        Try
            ' Same conversion as CountExtract, returned as text with one decimal: 25 counts at
            ' 2000 give "12.5". A zero rate returns Nothing, since the function has no declared
            ' type.
            Dim TempInt1 As Single = CType(MinCount, Single)
            If savedickscanrate = 0 Then Exit Function
            TempInt1 /= savedickscanrate
            TempInt1 *= 1000.0
            Return (TempInt1.ToString("0.0")) '  save a formated single
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  CountExtract Exception: : " & ex.Message)
        End Try
    End Function

    Function GetGlobalValues()
        Try
            ' The speeds are read first because SetScanRate needs the clock. savedickscanrate is
            ' copied only after SetScanRate; if SetScanRate returned early, it copies whatever
            ' DickScanRate held before.
            HostSpeed = GetClkSpeed()
            DSPSpeed = GetDspInstructionSpeed()
            SetScanRate()

            savedickscanrate = DickScanRate
            ' FPSF is pfcnt unless that word is 0 or 65535, in which case 60 is used. Hex2DvBand,
            ' DvBand2hex, Bp and FltSequence divide or scale by it.
            If ((dataDescriptor.o_data.pfcnt <> 65535) And (dataDescriptor.o_data.pfcnt <> 0)) Then
                FPSF = CType(dataDescriptor.o_data.pfcnt, Double)
            Else
                FPSF = CType(60, Double)
            End If


            ' With no fault or frequency board, the signal counters keep their previous values.
            If iNumFaults = 0 And iNumFreqs = 0 Then Exit Function
            iNumAnalogs = 0S 'Run thru signals and count them.
            iNumCounters = 0S
            iNumDigitals = 0S
            AnalogsPerDCM = 0US
            DigitalsPerDCM = 0US
            ' The 128 signal records are classified by flags: 1 is analog, 2 is counter and 0 is
            ' digital group. An analog record with chanl &HFFFF ends the whole walk, while counter
            ' and digital records with that id are only skipped.
            For um As UInteger = 0UI To 127UI 'Max signal index
                BType = CType(dataDescriptor.sigrec(um).flags, Byte)
                Select Case BType
                    Case 1 'Analog - NOT counters...
                        If dataDescriptor.sigrec(um).chanl = &HFFFFUS Then Exit For
                        iNumAnalogs += 1S
                        uiPrimary = dataDescriptor.sigrec(um).vdata.asets.primary
                        uiSecondary = dataDescriptor.sigrec(um).vdata.asets.second
                        ' A zero primary becomes 1, because 0 And 49152 is 0 and Or 1 gives 1;
                        ' bDirty marks the record as changed. A zero secondary is handled the same
                        ' way.
                        If uiPrimary = 0 Then
                            uiPrimary = CType(uiPrimary And 49152, UShort)
                            uiPrimary = CType(uiPrimary Or 1, UShort)
                            dataDescriptor.sigrec(um).vdata.asets.primary = uiPrimary
                            bDirty = True
                        End If
                        If uiSecondary = 0 Then
                            uiSecondary = CType(uiSecondary And 65280, UShort)
                            uiSecondary = CType(uiSecondary Or 1, UShort)
                            dataDescriptor.sigrec(um).vdata.asets.second = uiSecondary
                            bDirty = True
                        End If
                        ' Channels with ids below &H20 are also counted per DCM.
                        If (dataDescriptor.sigrec(um).chanl) < &H20 Then AnalogsPerDCM += 1
                    Case 2 ' counters...
                        If dataDescriptor.sigrec(um).chanl <> &HFFFFUS Then iNumCounters += 1S
                    Case 0 ' Digitals...
                        ' iDigGroupChans records the sigrec index of each digital group, in order.
                        If dataDescriptor.sigrec(um).chanl <> &HFFFFUS Then iNumDigitals += 1S : iDigGroupChans(iNumDigitals - 1) = CType(um, Short)
                        If dataDescriptor.sigrec(um).chanl < &H20 Then DigitalsPerDCM += 1
                End Select
            Next um

            ' A total that differs from ccnt raises a message box, but processing continues.
            If dataDescriptor.o_data.ccnt <> iNumAnalogs + iNumDigitals + iNumCounters Then MsgBox("Error: Total number of channels do not add up to ccnt parameter. Something is wrong with the SCF/TCF.")

            ' Turns the group count into individual inputs at 16 per group, so 2 groups give 32.
            ' InitializeDisplayListData walks one entry per input.
            iNumDigitals *= 16S
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GetGlobalValues Exception: : " & ex.Message)
        End Try
    End Function

    Public Function InitializeDisplayListData()
        Dim EntryCount As Integer
        Dim DpmBoundary As Short
        Dim FirstSig As Short
        Dim SecondSig As Short
        Dim ThirdSig As Short
        Dim DigSigrecIndex As Short
        Dim MatchIndex As Short
        Dim ClosestFolder As Integer
        Dim index As Integer
        Try
            ' Four boards of 51 entries each are rebuilt and filled with _UNDEFINED_ ids and -1
            ' indexes, so any entry not set below can be recognised.
            ReDim Mdpm(3)

            ReDim ChannelInCdataOrder(75)
            ReDim ChannelInSignalOrder(75)
            For index = 0 To 3

                ReDim Mdpm(index).ChannelId(50)
                ReDim Mdpm(index).DigChannelId(50)
                ReDim Mdpm(index).SigrecIndex(50)
                ReDim Mdpm(index).DigrecIndex(50)
                ReDim Mdpm(index).FolderIndex(50)
                ReDim Mdpm(index).ChannelType(50)
                ReDim Mdpm(index).PosnInTypeOrder(50)
                ReDim Mdpm(index).TriggerType(50)
                ReDim Mdpm(index).TriggerSubType(50)

                For secondindex As Integer = 0 To 50
                    Mdpm(index).ChannelId(secondindex) = _UNDEFINED_
                    Mdpm(index).DigChannelId(secondindex) = _UNDEFINED_

                    Mdpm(index).SigrecIndex(secondindex) = -1
                    Mdpm(index).DigrecIndex(secondindex) = -1
                    Mdpm(index).FolderIndex(secondindex) = -1
                    Mdpm(index).ChannelType(secondindex) = -1
                    Mdpm(index).PosnInTypeOrder(secondindex) = -1
                    Mdpm(index).TriggerType(secondindex) = -1
                    Mdpm(index).TriggerSubType(secondindex) = -1
                Next
            Next

            ' With no fault or frequency board, the cleared tables are all that is left.
            If (iNumFaults + iNumFreqs) = 0 Then Exit Function

            ' Boundary is the channel count per fault or frequency board, so a ccnt of 24 over 2
            ' boards gives 12. CType rounds a fractional quotient.
            Boundary = CType(dataDescriptor.o_data.ccnt / (iNumFaults + iNumFreqs), Short)

            ' Takes the first 76 channel ids in data order and in signal order; FindSignalOrder
            ' searches the second list.
            For index = 0 To 75
                ChannelInCdataOrder(index) = dataDescriptor.o_data.chan(index)
                ChannelInSignalOrder(index) = dataDescriptor.sigrec(index).chanl
            Next
            Dim ThisDcm As Short = 0, HoldSignalOrder As Short
            Dim AccessArrayIndex As Short = 0
            Dim ChnlNum As Integer
            ' Looks for ATG dsp programs (DSP DPM Call) and array FirstGautomation 
            ' to get the starting column for each log board and to find the digital gaut
            ' corresponding to a digrec index.
            uiThisDPM = 0
            ' Channels are dealt round-robin over boards of type TCF or TCF1, skipping the others.
            ' AccessArrayIndex moves on only when the walk comes back to first_ForF_board. With
            ' boards 0 and 2 qualifying, channels 0 to 3 go to board 0 entry 0, board 2 entry 0,
            ' board 0 entry 1 and board 2 entry 1.
            For ChnlNum = 0 To dataDescriptor.o_data.ccnt - 1
                Do While Not (hardware.BoardProgramType(uiThisDPM) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(uiThisDPM) = BoardProgrammingEnumeration.TCF1)
                    uiThisDPM += 1
                    If uiThisDPM = ToatalBoardCount Then
                        uiThisDPM = 0
                    End If
                Loop
                Mdpm(uiThisDPM).ChannelId(AccessArrayIndex) = dataDescriptor.o_data.chan(ChnlNum)

                ' Maps the channel id to its sigrec index. A miss stops the whole build after a
                ' message box, and later entries stay unset.
                HoldSignalOrder = FindSignalOrder(dataDescriptor.o_data.chan(ChnlNum), CType(dataDescriptor.o_data.ccnt, Short))
                If HoldSignalOrder < 0 Then
                    MsgBox("FindSignalOrder returned invalid signal index. Something is wrong with Signal ids. Please retry.")
                    Exit Function
                End If

                Mdpm(uiThisDPM).SigrecIndex(AccessArrayIndex) = HoldSignalOrder
                Mdpm(uiThisDPM).ChannelType(AccessArrayIndex) = CType(dataDescriptor.sigrec(HoldSignalOrder).flags, Short)

                Dim SmallFolderIndex As Short
                ' For analog and digital group channels on TCF boards, the xseg of uiThisDPM is
                ' decoded with UndoDspStruct. The entry index is then mapped to its folder row,
                ' and that row's action index is stored as the trigger type.
                If dataDescriptor.sigrec(HoldSignalOrder).flags = ANALOGFLAG Or dataDescriptor.sigrec(HoldSignalOrder).flags = DIGGROUPFLAG Then
                    '                   Fault Channel or Digital channel trigger
                    If hardware.BoardProgramType(uiThisDPM) = BoardProgrammingEnumeration.TCF Then
                        UndoDspStruct()
                        SmallFolderIndex = ScreenLineToTriggerLine(AccessArrayIndex)
                        Mdpm(uiThisDPM).FolderIndex(AccessArrayIndex) = SmallFolderIndex
                        IsaDispatchx(TdispatX(SmallFolderIndex, 0S))
                        Mdpm(uiThisDPM).TriggerType(AccessArrayIndex) = CType(UiTriggerAction, Short)
                    End If
                    If dataDescriptor.sigrec(HoldSignalOrder).flags = DIGGROUPFLAG Then
                        ThisDcm += 1S
                        ' Digital groups are numbered in order of appearance. With 1, 2 or 4
                        ' counters, that many leading groups get DigrecIndex 19 and the rest get
                        ' 35. With 2 counters, groups 1 and 2 get 19 and group 3 gets 35; with 3
                        ' counters, every group gets 35.
                        If (iNumCounters = 4 And (ThisDcm = 1 Or ThisDcm = 2 Or ThisDcm = 3 Or ThisDcm = 4)) Or (iNumCounters = 2 And (ThisDcm = 1 Or ThisDcm = 2)) Or (iNumCounters = 1 And ThisDcm = 1) Then
                            Mdpm(uiThisDPM).DigrecIndex(AccessArrayIndex) = 19S
                        Else
                            Mdpm(uiThisDPM).DigrecIndex(AccessArrayIndex) = 35S
                        End If
                    End If
                End If
                ' Advances to the next TCF or TCF1 board, wrapping to 0 once the index reaches the
                ' board count.
                uiThisDPM += 1
                Do While Not (hardware.BoardProgramType(uiThisDPM) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(uiThisDPM) = BoardProgrammingEnumeration.TCF1)
                    uiThisDPM += 1
                    If uiThisDPM >= ToatalBoardCount Then uiThisDPM = 0
                Loop
                If uiThisDPM = first_ForF_board Then AccessArrayIndex += 1S
            Next ChnlNum
            ' EntriesPerDcm starts as the number of entry rows filled on each board; the
            ' individual digitals add to it below.
            EntriesPerDcm = AccessArrayIndex

            ' For Faults mostly that aren't already in the Ftable...
            For index = 0 To ToatalBoardCount - 1
                If hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF1 Then
                    FirstSig = 0S
                    ThirdSig = 0S
                    SecondSig = 0S
                    DpmBoundary = CType(dataDescriptor.o_data.ccnt / (iNumFaults + iNumFreqs) - 1, Short)
                    ' On each fault or frequency board, analogs, digital groups and counters are
                    ' numbered from 1 separately, so the types A, D, A, C get positions 1, 1, 2,
                    ' 1.
                    For Chan As Integer = 0 To DpmBoundary
                        If Mdpm(index).ChannelType(Chan) = ANALOGFLAG Then
                            ' Analogs digitals counters analogs digitals etc... / analog or digital counters  digitals analogs...
                            FirstSig += 1S : Mdpm(index).PosnInTypeOrder(Chan) = FirstSig
                        ElseIf Mdpm(index).ChannelType(Chan) = DIGGROUPFLAG Then
                            SecondSig += 1S : Mdpm(index).PosnInTypeOrder(Chan) = SecondSig
                        ElseIf Mdpm(index).ChannelType(Chan) = COUNTERFLAG Then
                            ThirdSig += 1S : Mdpm(index).PosnInTypeOrder(Chan) = ThirdSig
                        End If
                    Next Chan
                End If
            Next index

            ' Individual digitals fill entries 19 to 50 of their board, 32 per board, which
            ' exactly uses the rest of the 51-entry arrays. First to Fourth are reset so
            ' SetSingleDigitalId sees only boards assigned in this pass.
            AccessArrayIndex = 19S
            ClosestFolder = -1
            First = -1
            Second = -1
            Third = -1
            Fourth = -1
            For digindex As Integer = 0 To iNumDigitals - 1
                If digindex = 0 Or digindex = 32 Or digindex = 64 Or digindex = 96 Then
                    EntryCount = 0
                    ' Every 32 inputs, the next TCF or TCF1 board after the previous one is chosen
                    ' and recorded as First, Second, Third or Fourth, and EntryCount and the entry
                    ' index restart.
                    Select Case CType(digindex / 32, Short)
                        Case 0
                            For index = 0 To ToatalBoardCount - 1
                                If hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF1 Then Exit For
                            Next
                            ClosestFolder = index
                            First = CType(index, Short)
                        Case 1
                            For index = First + 1 To ToatalBoardCount - 1
                                If hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF1 Then Exit For
                            Next
                            ClosestFolder = index
                            Second = CType(index, Short)
                        Case 2
                            For index = Second + 1 To ToatalBoardCount - 1
                                If hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF1 Then Exit For
                            Next
                            ClosestFolder = index
                            Third = CType(index, Short)
                        Case 3
                            For index = Third + 1 To ToatalBoardCount - 1
                                If hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF Or hardware.BoardProgramType(index) = BoardProgrammingEnumeration.TCF1 Then Exit For
                            Next
                            ClosestFolder = index
                            Fourth = CType(index, Short)
                    End Select
                    AccessArrayIndex = 19S
                End If

                If digindex = 0 Or digindex = 32 Or digindex = 64 Or digindex = 96 Or digindex = 16 Or digindex = 48 Or digindex = 80 Or digindex = 112 Then
                    ' Every 16 inputs the next digital group is located. FirstSig is the wanted
                    ' group's zero-based ordinal, so input 48 wants the fourth group. ThirdSig
                    ' counts digital-group records among the first ccnt signals until it reaches
                    ' that ordinal.
                    FirstSig = CType(digindex / 16, Short)
                    ThirdSig = -1
                    For um As Integer = 0 To dataDescriptor.o_data.ccnt - 1
                        If dataDescriptor.sigrec(um).flags = DIGGROUPFLAG Then
                            ThirdSig += 1S
                            If ThirdSig = FirstSig Then DigSigrecIndex = CType(um, Short) : Exit For
                        End If
                    Next
                End If
                For board As Integer = 0 To 3
                    For index = 0 To Boundary - 1
                        ' MatchIndex becomes the last entry, on any of the four boards, whose
                        ' sigrec index is that group's. If none matches, it keeps its previous
                        ' value.
                        If Mdpm(board).SigrecIndex(index) = DigSigrecIndex Then MatchIndex = CType(index, Short)
                    Next
                Next
                ' Each input entry takes its group's sigrec index and channel id and its own
                ' running input number. It also gets a per-input id from SetSingleDigitalId, with
                ' EntryCount as the pin: input 37 on the Second board gets pin 5 and id &H8025.
                Mdpm(ClosestFolder).SigrecIndex(AccessArrayIndex) = DigSigrecIndex
                Mdpm(ClosestFolder).ChannelId(AccessArrayIndex) = dataDescriptor.sigrec(DigSigrecIndex).chanl
                Mdpm(ClosestFolder).DigrecIndex(AccessArrayIndex) = CType(digindex, Short)
                Mdpm(ClosestFolder).DigChannelId(AccessArrayIndex) = CType(SetSingleDigitalId(ClosestFolder, EntryCount), UShort)

                ' The trigger type is copied from the group's matching entry when the board at
                ' uiThisDPM, as the channel loop left it, is of type TCF.
                If hardware.BoardProgramType(uiThisDPM) = BoardProgrammingEnumeration.TCF Then
                    Mdpm(ClosestFolder).TriggerType(AccessArrayIndex) = Mdpm(ClosestFolder).TriggerType(MatchIndex)
                End If
                ' Positions run from 1 to 32 within each board's block;
                ' IndListBoxIndex_To_MyDpmIndex searches entries 19 to 50 for them.
                Mdpm(ClosestFolder).PosnInTypeOrder(AccessArrayIndex) = CType(EntryCount + 1, Short)
                Mdpm(ClosestFolder).ChannelType(AccessArrayIndex) = INDDIGFLAG
                EntryCount += 1
                AccessArrayIndex += 1S
            Next
            ' EntryCount holds only the inputs of the last 32-input block, and that is what gets
            ' added.
            EntriesPerDcm += EntryCount

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InitializeDisplayListData Exception: : " & ex.Message)
        End Try
    End Function

#End Region

#Region "Struct.pas TCF file DSP"

    ''' <summary>
    ''' Matches an Action word against the action list for the current DspType and leaves the
    ''' matching list index in UiTriggerAction. The result is the number of extra words that follow
    ''' the entry's DataBase and Action pair. UndoDspStruct and RedoDspStruct add 2 to it to size
    ''' each SmallFolder row, and many callers read UiTriggerAction afterwards instead of the
    ''' result.
    ''' </summary>
    Public Function IsaDispatchx(ByVal TestStruct As DisPat) As Short
        Dim Checkitem As UShort
        Try
            Dim DispattrT As Short
            DispattrT = 0S

            ' DspType values with no case here, such as 5, 6 or 255, leave UiTriggerAction
            ' unchanged and return 0.
            Select Case DspType
                Case &H2US '   FREQ
                    UiTriggerAction = 0US
                    Do
                        ' The frequency search stops at index 6. Reaching 6 without a match
                        ' returns 0 with UiTriggerAction left at 6.
                        If UiTriggerAction = 6US Then IsaDispatchx = DispattrT : Exit Function
                        ' A list value matches when, ORed with 64000 (&HFA00), it equals the
                        ' action word, so a list value of 5 matches action 64005.
                        Checkitem = FreqActionList(UiTriggerAction) Or 64000US
                        If Checkitem = TestStruct.Action Then Exit Do
                        UiTriggerAction += 1US
                    Loop Until UiTriggerAction > 14US
                    If UiTriggerAction > 14US Then Exit Function
                    If FreqDispatchxList(UiTriggerAction) Then DispattrT = 6S
                Case &H1US '   FAULTS

                    ' The fault search tries indexes 0 to 14. Without a match, the loop leaves
                    ' UiTriggerAction at 15 and the result is 0.
                    For UiTriggerAction = 0US To 14US  ' FLTS Only
                        Checkitem = FltActionList(UiTriggerAction)
                        Checkitem = Checkitem Or 64000US
                        If Checkitem = TestStruct.Action Then Exit For
                    Next UiTriggerAction
                    If UiTriggerAction = 15US OrElse UiTriggerAction > 14US Then
                        Exit Function
                    Else
                        ' On a fault match the result is 4 when FltDispatchListx flags that
                        ' action, and 0 otherwise. A result of 4 makes the entry six words long,
                        ' matching the six columns TdispatX reads.
                        If FltDispatchListx(UiTriggerAction) Then DispattrT = 4S
                        IsaDispatchx = DispattrT
                    End If

                Case &H8US
                    For UiTriggerAction = 0US To 14US
                        If UiTriggerAction = 1 And TestStruct.DataBase < 1536US Then
                            UiTriggerAction = UiTriggerAction + 1US
                            Checkitem = ImpActionList(UiTriggerAction) Or 64000US
                        End If
                    Next UiTriggerAction
                    If Not IMPDISPATCHXLIST(UiTriggerAction) Then Exit Function
                    DispattrT = 3S
            End Select

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FltDispatch Exception: : " & ex.Message)

        End Try
    End Function

#End Region

#Region "Disp.pas, PROCESSOR FOLDER"

    Function FinishBoardInfo()
        Try
            ' Selects the board named by iCurrentDPM and the type recorded for it before decoding.
            uiThisDPM = CType(iCurrentDPM, UShort)
            DspType = CType(Dtype(uiThisDPM), UShort)

            ' All three dseg views are filled from this board's words whatever its type; each view
            ' gives the same dseg positions different names.
            SetDSegMemory(1, uiThisDPM)
            SetDSegMemory(2, uiThisDPM)
            SetDSegMemory(3, uiThisDPM)

            ' UndoDspStruct then decodes this board's xseg, using the uiThisDPM set above, and
            ' derives DspType again from prog_index.
            UndoDspStruct()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FinishBoardInfo Exception: : " & ex.Message)
        End Try
    End Function


    Public Function SetDSegMemory(ByVal structMode As Integer, ByVal dpmIndex As UInteger)
        Try

            ' Mode 1 names dseg words 0 to 26 for frequency boards, mode 2 names words 0 to 26 for
            ' impedance boards, and mode 3 names words 0 to 29 for fault boards. Every index stays
            ' inside the 32-word dseg, and any other mode does nothing.
            Select Case structMode
                Case 1
                    If TCF.dsp Is Nothing Then Exit Function
                    FrqDegLocs.SIGN = TCF.dsp(CType(dpmIndex, Integer)).dseg(0)
                    FrqDegLocs.FFAULT = TCF.dsp(CType(dpmIndex, Integer)).dseg(1)
                    FrqDegLocs.ZERO = TCF.dsp(CType(dpmIndex, Integer)).dseg(2)
                    FrqDegLocs.FFF0 = TCF.dsp(CType(dpmIndex, Integer)).dseg(3)
                    FrqDegLocs.ALL_ONES = TCF.dsp(CType(dpmIndex, Integer)).dseg(4)
                    FrqDegLocs.INDATA = TCF.dsp(CType(dpmIndex, Integer)).dseg(5)
                    FrqDegLocs.COS = TCF.dsp(CType(dpmIndex, Integer)).dseg(6)
                    FrqDegLocs.VOLTS = TCF.dsp(CType(dpmIndex, Integer)).dseg(7)
                    FrqDegLocs.SEQR = TCF.dsp(CType(dpmIndex, Integer)).dseg(8)
                    FrqDegLocs.SEQI = TCF.dsp(CType(dpmIndex, Integer)).dseg(9)
                    FrqDegLocs.Crr = TCF.dsp(CType(dpmIndex, Integer)).dseg(10)
                    FrqDegLocs.Cri = TCF.dsp(CType(dpmIndex, Integer)).dseg(11)
                    FrqDegLocs.Crd = TCF.dsp(CType(dpmIndex, Integer)).dseg(12)
                    FrqDegLocs.Cir = TCF.dsp(CType(dpmIndex, Integer)).dseg(13)
                    FrqDegLocs.Cii = TCF.dsp(CType(dpmIndex, Integer)).dseg(14)
                    FrqDegLocs.Cid = TCF.dsp(CType(dpmIndex, Integer)).dseg(15)
                    FrqDegLocs.COSLIM = TCF.dsp(CType(dpmIndex, Integer)).dseg(16)
                    FrqDegLocs.FREQ0 = TCF.dsp(CType(dpmIndex, Integer)).dseg(17)
                    FrqDegLocs.FREQ_SHIFT = TCF.dsp(CType(dpmIndex, Integer)).dseg(18)
                    FrqDegLocs.FREQ_UP = TCF.dsp(CType(dpmIndex, Integer)).dseg(19)
                    FrqDegLocs.FREQ_DOWN = TCF.dsp(CType(dpmIndex, Integer)).dseg(20)
                    FrqDegLocs.Waste2 = TCF.dsp(CType(dpmIndex, Integer)).dseg(21)
                    FrqDegLocs.Vfct2 = TCF.dsp(CType(dpmIndex, Integer)).dseg(22)
                    FrqDegLocs.VUP = TCF.dsp(CType(dpmIndex, Integer)).dseg(23)
                    FrqDegLocs.VDN = TCF.dsp(CType(dpmIndex, Integer)).dseg(24)
                    FrqDegLocs.ATD_Bias = TCF.dsp(CType(dpmIndex, Integer)).dseg(25)
                    FrqDegLocs.DELTA_UP = TCF.dsp(CType(dpmIndex, Integer)).dseg(26)
                Case 2
                    If TCF.dsp Is Nothing Then Exit Function
                    ImpDegLocs.ZERO = TCF.dsp(CType(dpmIndex, Integer)).dseg(0)
                    ImpDegLocs.ALL_ONES = TCF.dsp(CType(dpmIndex, Integer)).dseg(1)
                    ImpDegLocs.ON_MASL = TCF.dsp(CType(dpmIndex, Integer)).dseg(2)
                    ImpDegLocs.BIG_Y = TCF.dsp(CType(dpmIndex, Integer)).dseg(3)
                    ImpDegLocs.SIGN = TCF.dsp(CType(dpmIndex, Integer)).dseg(4)
                    ImpDegLocs.FFF0 = TCF.dsp(CType(dpmIndex, Integer)).dseg(5)
                    ImpDegLocs.Crr = TCF.dsp(CType(dpmIndex, Integer)).dseg(6)
                    ImpDegLocs.Cri = TCF.dsp(CType(dpmIndex, Integer)).dseg(7)
                    ImpDegLocs.Crd = TCF.dsp(CType(dpmIndex, Integer)).dseg(8)
                    ImpDegLocs.Cir = TCF.dsp(CType(dpmIndex, Integer)).dseg(9)
                    ImpDegLocs.Cii = TCF.dsp(CType(dpmIndex, Integer)).dseg(10)
                    ImpDegLocs.Cid = TCF.dsp(CType(dpmIndex, Integer)).dseg(11)
                    ImpDegLocs.VOLTS = TCF.dsp(CType(dpmIndex, Integer)).dseg(12)
                    ImpDegLocs.SEQR = TCF.dsp(CType(dpmIndex, Integer)).dseg(13)
                    ImpDegLocs.SEQI = TCF.dsp(CType(dpmIndex, Integer)).dseg(14)
                    ImpDegLocs.TEMP = TCF.dsp(CType(dpmIndex, Integer)).dseg(15)
                    ImpDegLocs.IFAULT = TCF.dsp(CType(dpmIndex, Integer)).dseg(16)
                    ImpDegLocs.uPower = TCF.dsp(CType(dpmIndex, Integer)).dseg(17)
                    ImpDegLocs.uImped = TCF.dsp(CType(dpmIndex, Integer)).dseg(18)
                    ImpDegLocs.PDN = TCF.dsp(CType(dpmIndex, Integer)).dseg(19)
                    ImpDegLocs.PUP = TCF.dsp(CType(dpmIndex, Integer)).dseg(20)
                    ImpDegLocs.YDN = TCF.dsp(CType(dpmIndex, Integer)).dseg(21)
                    ImpDegLocs.YUP = TCF.dsp(CType(dpmIndex, Integer)).dseg(22)
                    ImpDegLocs.POWERUP = TCF.dsp(CType(dpmIndex, Integer)).dseg(23)
                    ImpDegLocs.IMPEDDOWN = TCF.dsp(CType(dpmIndex, Integer)).dseg(24)
                    ImpDegLocs.IWRITE = TCF.dsp(CType(dpmIndex, Integer)).dseg(25)
                    ImpDegLocs.ATD_Bias = TCF.dsp(CType(dpmIndex, Integer)).dseg(26)

                Case 3
                    If TCF.dsp Is Nothing Then Exit Function
                    FltDegLocs.SIGN = TCF.dsp(CType(dpmIndex, Integer)).dseg(0)
                    FltDegLocs.ZERO = TCF.dsp(CType(dpmIndex, Integer)).dseg(1)
                    FltDegLocs.FFF0 = TCF.dsp(CType(dpmIndex, Integer)).dseg(2)
                    FltDegLocs.ALL_ONES = TCF.dsp(CType(dpmIndex, Integer)).dseg(3)
                    FltDegLocs.Crr = TCF.dsp(CType(dpmIndex, Integer)).dseg(4)
                    FltDegLocs.Cri = TCF.dsp(CType(dpmIndex, Integer)).dseg(5)
                    FltDegLocs.Crd = TCF.dsp(CType(dpmIndex, Integer)).dseg(6)
                    FltDegLocs.Cir = TCF.dsp(CType(dpmIndex, Integer)).dseg(7)
                    FltDegLocs.Cii = TCF.dsp(CType(dpmIndex, Integer)).dseg(8)
                    FltDegLocs.Cid = TCF.dsp(CType(dpmIndex, Integer)).dseg(9)
                    FltDegLocs.seq0 = TCF.dsp(CType(dpmIndex, Integer)).dseg(10)
                    FltDegLocs.seq1 = TCF.dsp(CType(dpmIndex, Integer)).dseg(11)
                    FltDegLocs.seq2 = TCF.dsp(CType(dpmIndex, Integer)).dseg(12)
                    FltDegLocs.seq3 = TCF.dsp(CType(dpmIndex, Integer)).dseg(13)
                    FltDegLocs.seq4 = TCF.dsp(CType(dpmIndex, Integer)).dseg(14)
                    FltDegLocs.seq5 = TCF.dsp(CType(dpmIndex, Integer)).dseg(15)
                    FltDegLocs.THIRD = TCF.dsp(CType(dpmIndex, Integer)).dseg(16)
                    FltDegLocs.COSLIM = TCF.dsp(CType(dpmIndex, Integer)).dseg(17)
                    FltDegLocs.Fshift = TCF.dsp(CType(dpmIndex, Integer)).dseg(18)
                    FltDegLocs.Freq1 = TCF.dsp(CType(dpmIndex, Integer)).dseg(19)
                    FltDegLocs.Freq2 = TCF.dsp(CType(dpmIndex, Integer)).dseg(20)
                    FltDegLocs.Ffact = TCF.dsp(CType(dpmIndex, Integer)).dseg(21)
                    FltDegLocs.VUP = TCF.dsp(CType(dpmIndex, Integer)).dseg(22)
                    FltDegLocs.VDN = TCF.dsp(CType(dpmIndex, Integer)).dseg(23)
                    FltDegLocs.VOLTS = TCF.dsp(CType(dpmIndex, Integer)).dseg(24)
                    FltDegLocs.FAULT0 = TCF.dsp(CType(dpmIndex, Integer)).dseg(25)
                    FltDegLocs.INDATA = TCF.dsp(CType(dpmIndex, Integer)).dseg(26)
                    FltDegLocs.COS = TCF.dsp(CType(dpmIndex, Integer)).dseg(27)
                    FltDegLocs.BIAS = TCF.dsp(CType(dpmIndex, Integer)).dseg(28)
                    FltDegLocs.PhB = TCF.dsp(CType(dpmIndex, Integer)).dseg(29)

            End Select

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetDSegMemory Exception: : " & ex.Message)
        End Try

    End Function


    Function SetXSegMemory(ByVal uiThisDPM As Integer, ByVal x_off As UInteger) As DisPat
        Try
            If TCF.dsp Is Nothing Then Exit Function
            Dim TD As DisPat
            ' Returns the two consecutive xseg words at x_off as DataBase and Action, the pair
            ' IsaDispatchx needs. At x_off 511 the second read is past the 512 words, so the
            ' exception is logged and an empty DisPat comes back.
            TD.DataBase = TCF.dsp(uiThisDPM).xseg(x_off)
            TD.Action = TCF.dsp(uiThisDPM).xseg(x_off + 1)
            Return TD
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetXSegMemory Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Undoes the damage done by PolyEdit.axe in the tcf file
    ''' It rearranges xseg
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UndoDspStruct() As Boolean
        ' Decodes the board at uiThisDPM. It finds the dispatch start from gseg(4) and follows
        ' entries until a terminating entry leads to the dispatch list address. It reads the fault
        ' block there, then copies each dispatch entry into a SmallFolder row and each entry's
        ' data block into the matching StructureFolder row. RedoDspStruct writes the same layout
        ' back, so the two must change together.
        Dim dpmSub, CouplingVar, OtherIndex, ActionStorage, SavedAction, SSindex, XSegOffvar As UShort
        Dim ISAE As Char = Chr(&H0)

        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' Scan order comes first because WordsScanned decides how many StructureFolder and
            ' SmallFolder rows are cleared below, and CheckFltFreq reads TwistedDsp at the end.
            UndoScanOrder(TCF.dsp(CType(uiThisDPM, Integer)))

            ' SecondProcessor becomes 1 only when the coupling bit is set on a board with a
            ' nonzero type.
            SecondProcessor = 0 'Structure folder corresponds to the Dpm Index and is an array of dispatch lists.Second index is Action word's sub index

            ' Only the first WordsScanned rows are cleared, 64 StructureFolder words and 12
            ' SmallFolder words each.
            For SSindex = 0US To CType(WordsScanned - 1, UShort)
                For XSegOffvar = 0US To 63US
                    StructureFolder(SSindex, XSegOffvar) = &H0US
                    If XSegOffvar <= 11US Then SmallFolder(SSindex, XSegOffvar) = &H0US
                Next
            Next

            DspType = 0US
            ' prog_index becomes DspType: 1 is fault and 2 is frequency, 3 maps to 8, and 5 and
            ' 255 keep their values. Anything else shows a message and gets _UNDEFINED_. Dtype
            ' keeps the value for each board.
            Select Case CType(TCF.dsp(CType(uiThisDPM, Integer)).prog_index, UShort)
                Case &H1US
                    DspType = &H1US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                Case &H2US
                    DspType = &H2US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                Case &H3US
                    DspType = &H8US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                Case &H5US
                    DspType = &H5US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                Case &HFFUS
                    DspType = &HFFUS
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                Case Else
                    MsgBox("UNKNOWN BOARD TYPE")
                    DspType = _UNDEFINED_
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
            End Select
            ' With bit &H400 of dpm_addr set, a nonzero type gains &H4 and is written back to
            ' prog_index, so 1 becomes 5 and 2 becomes 6. A zero type becomes impedance, with
            ' DspType 8 and prog_index 3.
            If TCF.dsp(CType(uiThisDPM, Integer)).dpm_addr And &H400 Then
                CouplingVar = TCF.dsp(CType(uiThisDPM, Integer)).dpm_addr And (Not &H400US)
                For dpmSub = 0US To 7US
                    If (TCF.dsp(dpmSub).dpm_addr And &HFF00US) <> (CouplingVar And &HFF00US) AndAlso dpmSub = 8US Then Exit For
                Next
                If DspType <> 0US Then
                    DspType = DspType Or &H4US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                    TCF.dsp(CType(uiThisDPM, Integer)).prog_index = Convert.ToByte(DspType)
                    SecondProcessor = 1
                Else
                    DspType = &H8US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                    TCF.dsp(CType(uiThisDPM, Integer)).prog_index = Convert.ToByte(IMPEDANCEDPM)
                End If

                UndoScanOrder(TCF.dsp(CType(uiThisDPM, Integer)))
            Else
                ' Without the coupling bit, every type other than 1 becomes frequency, with
                ' DspType 2 and prog_index 2. So a prog_index of 3 stays impedance only when the
                ' coupling bit is set.
                If DspType <> 1 Then
                    DspType = &H2US
                    Dtype(CType(uiThisDPM, Integer)) = CType(DspType, Short)
                    TCF.dsp(CType(uiThisDPM, Integer)).prog_index = Convert.ToByte(2)
                End If
                UndoScanOrder(TCF.dsp(CType(uiThisDPM, Integer)))
            End If
            ' Bits &H8, &H2 and &H1 are tested in that order to choose the Words2Move table, so 5
            ' uses the fault table and 6 uses the frequency table. DispStartAddress is gseg(4)
            ' less &H600, so &H680 gives index &H80.
            If DspType And &H8US Then	'For action records:
                Xseg = &H600US
                DispStartAddress = TCF.dsp(CType(uiThisDPM, Integer)).gseg(4) - &H600US  'Set global start address register
                For dpmSub = 0 To 14
                    Words2Move(dpmSub) = ImpWords2Move(dpmSub)
                Next
            ElseIf DspType And &H2US Then
                Xseg = &H600US
                DispStartAddress = TCF.dsp(CType(uiThisDPM, Integer)).gseg(4) - &H600US 'Set global start address register
                For dpmSub = 0 To 14
                    If dpmSub >= FrqWords2Move.Length Then Exit For
                    Words2Move(dpmSub) = FrqWords2Move(dpmSub)
                Next
            ElseIf DspType And &H1US Then
                Xseg = &H600US
                DispStartAddress = TCF.dsp(CType(uiThisDPM, Integer)).gseg(4) - &H600US  'Set global start address register
                For dpmSub = 0 To 14
                    Words2Move(dpmSub) = FltWords2Move(dpmSub)
                Next
            End If
            ' Walks the dispatch entries from DispStartAddress. Each step moves over the entry's
            ' extra words and then the two explicit increments, so a six-word fault entry advances
            ' by six.
            For dpmSub = DispStartAddress To &H1FFUS
                dpmSub = CType(dpmSub + IsaDispatchx(SetXSegMemory(CType(uiThisDPM, Integer), dpmSub)), UShort)
                ' An entry decoding as action 0 ends the walk. The word at the current position,
                ' less &H600, indexes a word that, less &H600 again, is the dispatch list address.
                ' A zero there ends the decode with False; RedoDspStruct writes this chain as its
                ' last word.
                If UiTriggerAction = 0US Then
                    RestartAddress = TCF.dsp(CType(uiThisDPM, Integer)).xseg(dpmSub) - Xseg
                    If TCF.dsp(CType(uiThisDPM, Integer)).xseg(RestartAddress) > 0US Then
                        DispatchListAddress = TCF.dsp(CType(uiThisDPM, Integer)).xseg(RestartAddress) - Xseg
                        Exit For
                    End If
                    Exit Function
                End If
                dpmSub += 1US
            Next dpmSub
            ' An address past the segment ends the decode with False.
            If DispatchListAddress > TCF.dsp(CType(uiThisDPM, Integer)).xseg.Length Then Exit Function
            ' The first word of the dispatch list is kept as HoldOffCounter, which RedoDspStruct
            ' writes back.
            HoldOffCounter = TCF.dsp(CType(uiThisDPM, Integer)).xseg(DispatchListAddress)
            If DspType And &H1 Then
                dpmSub = &H6US
                ' Fault boards read a six-word block here in TdispatX order. Its first word is the
                ' same slot that HoldOffCounter was read from.
                flt_freq_ops.Dispatx1.DataBase = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(DispatchListAddress, Integer))
                flt_freq_ops.Dispatx1.Action = TCF.dsp(CType(uiThisDPM, Integer)).xseg(DispatchListAddress + 1S)
                flt_freq_ops.BlockX = TCF.dsp(CType(uiThisDPM, Integer)).xseg(DispatchListAddress + 2S)
                flt_freq_ops.BlockY = TCF.dsp(CType(uiThisDPM, Integer)).xseg(DispatchListAddress + 3S)
                flt_freq_ops.OpLim0 = TCF.dsp(CType(uiThisDPM, Integer)).xseg(DispatchListAddress + 4S)
                flt_freq_ops.OpLim = TCF.dsp(CType(uiThisDPM, Integer)).xseg(DispatchListAddress + 5S)

                ' DispatchListAddress moves to the block's last word, five past its start.
                DispatchListAddress = CType(DispatchListAddress + (dpmSub - 1S), UShort)

                If flt_freq_ops.Dispatx1.DataBase - 1536 < 0 Then Exit Function
                ' The block's DataBase less 1536 (&H600) indexes the 12-word flt_freq_data record,
                ' so &H640 gives words 64 to 75. RedoDspStruct writes these twelve fields in the
                ' same order.
                fr_loc = CType(flt_freq_ops.Dispatx1.DataBase - 1536, UShort)
                If fr_loc > TCF.dsp(CType(uiThisDPM, Integer)).xseg.Length Then Exit Function

                flt_freq_data.FfltCode = TCF.dsp(CType(uiThisDPM, Integer)).xseg(fr_loc)
                flt_freq_data.NewValue = TCF.dsp(CType(uiThisDPM, Integer)).xseg(fr_loc + 1US)
                flt_freq_data.DeadFreq = CType(TCF.dsp(CType(uiThisDPM, Integer)).xseg(fr_loc + 2US), Short)
                flt_freq_data.Fact.Fbase = TCF.dsp(CType(uiThisDPM, Integer)).xseg(fr_loc + 3US)
                flt_freq_data.Fact.Fcount = TCF.dsp(CType(uiThisDPM, Integer)).xseg(fr_loc + 4US)
                flt_freq_data.OldValue.real = CType(TCF.dsp(CType(uiThisDPM, Integer)).xseg(fr_loc + 5US), Short)
                flt_freq_data.OldValue.imag = CType(TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(fr_loc + 6US, Integer)), Short)
                flt_freq_data.OldFreq11 = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(fr_loc + 7US, Integer))
                flt_freq_data.OldFreq12 = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(fr_loc + 8US, Integer))
                flt_freq_data.Flimit.level = CType(TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(fr_loc + 9US, Integer)), Short)
                flt_freq_data.Flimit.Count.Fbase = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(fr_loc + 10, UShort))
                flt_freq_data.Flimit.Count.Fcount = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(fr_loc + 11, UShort))

                ' Dispatch entries start right after the block and fill SmallFolder from row 0.
                dpmSub = DispatchListAddress + 1US
                SSindex = 0US
            End If
            Do While dpmSub < TCF.dsp(CType(uiThisDPM, Integer)).xseg.Length
                ' An entry is 2 words plus IsaDispatchx's extra words, at most 8 in all, so the
                ' copy below uses columns 0 to 7 and leaves 8 to 10 for bookkeeping.
                OtherIndex = CType(2US + IsaDispatchx(SetXSegMemory(CType(uiThisDPM, Integer), dpmSub)), UShort)
                ' Original problem
                SmallFolder(SSindex, 9) = dpmSub + Xseg
                ' END OF Original problem
                ActionStorage = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(dpmSub, Integer))
                ' Column 9 keeps the entry's own DSP address (its index plus &H600) and column 10
                ' keeps its first word. Column 8 is set to 8 on the entry at DispStartAddress,
                ' which is how RedoDspStruct finds the new start.
                SmallFolder(SSindex, 10) = ActionStorage
                If dpmSub = DispStartAddress Then SmallFolder(SSindex, 8) = 8US

                ' The data block is copied only when the entry has a nonzero action and its first
                ' word points inside xseg, from &H600 to &H600 plus 512. And works bitwise here:
                ' True becomes -1 and leaves the action index intact, and any False makes the
                ' whole expression 0.
                If UiTriggerAction And (ActionStorage >= Xseg) And (ActionStorage <= Xseg + TCF.dsp(0).xseg.Length) Then
                    ActionStorage = ActionStorage - Xseg
                    SavedAction = UiTriggerAction
                    ISAE = "0"c
                    ' For fault actions 3 and 12, and frequency actions 5 and 2, the block's first
                    ' word is itself an action word, and its list index sets how many words are
                    ' copied. If it matches nothing, ISAE notes "1", the copied block's first word
                    ' is zeroed, and the outer action is restored.
                    If DspType And &H1 And (UiTriggerAction = 3 Or UiTriggerAction = 12) Then
                        SavedAction = UiTriggerAction
                        UiTriggerAction = 0US
                        Do 'ATG command not "AT GOOD"
                            If (&HFA00US Or FltActionList(UiTriggerAction)) = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(ActionStorage, Integer)) Then Exit Do
                            UiTriggerAction += 1US
                        Loop Until UiTriggerAction > 14US
                        If UiTriggerAction > 14 Then
                            ISAE = "1"c
                            UiTriggerAction = SavedAction ' Must set to AT_GOOD
                        End If

                    ElseIf DspType And &H2 And (UiTriggerAction = 5 Or UiTriggerAction = 2) Then
                        SavedAction = UiTriggerAction
                        UiTriggerAction = 0US
                        Do
                            If (&HFA00US Or FreqActionList(UiTriggerAction)) = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(ActionStorage, Integer)) Then Exit Do
                            UiTriggerAction += 1US
                        Loop Until UiTriggerAction > 14US
                        If UiTriggerAction > 14 Then
                            ISAE = "1"c
                            UiTriggerAction = SavedAction
                        End If
                    End If

                    ' Words2Move(action) words are copied from the block start into the row; an
                    ' action listed with 0 words copies nothing.
                    If Words2Move(UiTriggerAction) Then
                        For XSegOffvar = 0US To CType(Words2Move(UiTriggerAction) - 1, UShort)
                            StructureFolder(SSindex, XSegOffvar) = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(ActionStorage, Integer))
                            ActionStorage += 1US
                        Next
                    End If
                    If ISAE = "1" Then StructureFolder(SSindex, 0) = &H0US
                    ' The outer action is restored so the entry's own length decides the
                    ' SmallFolder copy below.
                    UiTriggerAction = SavedAction
                    ' For impedance action 4, the row is unpacked into imp_amperage_ptr. Its Findt
                    ' field, less &H600, locates four words that are read into trigno_ptr and
                    ' copied into TrigStuff.
                    If DspType And &H8 And (UiTriggerAction = 4) Then

                        SetstructureFolder(CType(SSindex, UInteger), 0)
                        ActionStorage = imp_amperage_ptr.Findt - Xseg
                        Setxsegmem(CType(uiThisDPM, Integer), ActionStorage)

                        imp_amperage_ptr.TrigStuff.Cosine = trigno_ptr.Cosine
                        imp_amperage_ptr.TrigStuff.Sine = trigno_ptr.Sine
                        imp_amperage_ptr.TrigStuff.MinVolt = trigno_ptr.MinVolt
                        imp_amperage_ptr.TrigStuff.MinAmps = trigno_ptr.MinAmps
                    End If
                End If
                ' Copies the entry's words into the row and moves dpmSub past the entry.
                XSegOffvar = 0US
                Do While OtherIndex > 0US
                    SmallFolder(SSindex, XSegOffvar) = TCF.dsp(CType(uiThisDPM, Integer)).xseg(CType(dpmSub, Integer))
                    OtherIndex -= 1US
                    dpmSub += 1US
                    XSegOffvar += 1US
                Loop
                SSindex += 1US
                ' The entry decoding as action 0 is the last one copied.
                If UiTriggerAction = 0 Then Exit Do
            Loop
            ' Fault boards then run CheckFltFreq, which also sets UiTriggerAction; its result is
            ' not used here.
            If DspType And &H1 Then CheckFltFreq()
            Return True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  UndoDspStruct Exception : : " & ex.Message)
            Return False
        End Try
    End Function


    Private Function Setxsegmem(ByVal uiiThisDPM As Integer, ByVal databaseadd As UInteger)
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' Reads four consecutive xseg words at databaseadd into trigno_ptr as Cosine, Sine,
            ' MinVolt and MinAmps.
            trigno_ptr.Cosine = TCF.dsp(uiiThisDPM).xseg(CType(databaseadd, Integer))
            trigno_ptr.Sine = TCF.dsp(uiiThisDPM).xseg(CType(databaseadd + 1, Integer))
            trigno_ptr.MinVolt = TCF.dsp(uiiThisDPM).xseg(CType(databaseadd + 2, Integer))
            trigno_ptr.MinAmps = TCF.dsp(uiiThisDPM).xseg(CType(databaseadd + 3, Integer))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Setxsegmem Exception: " & ex.Message)
        End Try
    End Function


    Public Function SetstructureFolder(ByVal whtline As UInteger, ByVal secindx As Integer)
        Try
            ' Unpacks 29 consecutive StructureFolder words, secindx to secindx + 28, into the
            ' shared imp_amperage_ptr. Findt, at +1, is the DSP address of the four trigno words
            ' that UndoDspStruct reads and RedoDspStruct re-points.
            imp_amperage_ptr.Findv = StructureFolder(CType(whtline, Integer), secindx)
            imp_amperage_ptr.Findt = StructureFolder(CType(whtline, Integer), secindx + 1)
            imp_amperage_ptr.Lvalue.real = CType(StructureFolder(CType(whtline, Integer), secindx + 2), Short)
            imp_amperage_ptr.Lvalue.imag = CType(StructureFolder(CType(whtline, Integer), secindx + 3), Short)
            imp_amperage_ptr.Yr = StructureFolder(CType(whtline, Integer), secindx + 4)
            imp_amperage_ptr.Yr2 = StructureFolder(CType(whtline, Integer), secindx + 5)
            imp_amperage_ptr.Yi = StructureFolder(CType(whtline, Integer), secindx + 6)
            imp_amperage_ptr.Yi2 = StructureFolder(CType(whtline, Integer), secindx + 7)
            imp_amperage_ptr.Yband1 = CType(StructureFolder(CType(whtline, Integer), secindx + 8), Short)
            imp_amperage_ptr.Yband2 = CType(StructureFolder(CType(whtline, Integer), secindx + 9), Short)
            imp_amperage_ptr.YCount.Sbase = StructureFolder(CType(whtline, Integer), secindx + 10)
            imp_amperage_ptr.YCount.Scount = StructureFolder(CType(whtline, Integer), secindx + 11)
            imp_amperage_ptr.YCount.ShySter = StructureFolder(CType(whtline, Integer), secindx + 12)
            imp_amperage_ptr.Power = StructureFolder(CType(whtline, Integer), secindx + 13)
            imp_amperage_ptr.Power2 = StructureFolder(CType(whtline, Integer), secindx + 14)
            imp_amperage_ptr.Plim = StructureFolder(CType(whtline, Integer), secindx + 15)
            imp_amperage_ptr.PCount.Sbase = StructureFolder(CType(whtline, Integer), secindx + 16)
            imp_amperage_ptr.PCount.Scount = StructureFolder(CType(whtline, Integer), secindx + 17)
            imp_amperage_ptr.PCount.ShySter = StructureFolder(CType(whtline, Integer), secindx + 18)
            imp_amperage_ptr.Vars = StructureFolder(CType(whtline, Integer), secindx + 19)
            imp_amperage_ptr.Vars2 = StructureFolder(CType(whtline, Integer), secindx + 20)
            imp_amperage_ptr.Vlim = StructureFolder(CType(whtline, Integer), secindx + 21)
            imp_amperage_ptr.VCount.Sbase = StructureFolder(CType(whtline, Integer), secindx + 22)
            imp_amperage_ptr.VCount.Scount = StructureFolder(CType(whtline, Integer), secindx + 23)
            imp_amperage_ptr.VCount.ShySter = StructureFolder(CType(whtline, Integer), secindx + 24)
            imp_amperage_ptr.TrigStuff.Cosine = StructureFolder(CType(whtline, Integer), secindx + 25)
            imp_amperage_ptr.TrigStuff.Sine = StructureFolder(CType(whtline, Integer), secindx + 26)
            imp_amperage_ptr.TrigStuff.MinVolt = StructureFolder(CType(whtline, Integer), secindx + 27)
            imp_amperage_ptr.TrigStuff.MinAmps = StructureFolder(CType(whtline, Integer), secindx + 28)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Setstructure Folder Exception: " & ex.Message)
        End Try
    End Function


    Public Function SetStructFold(ByVal StrMode As Integer, ByVal WtLn As UShort)
        Try
            ' StrMode picks a layout of consecutive StructureFolder words from column 0: mode 1
            ' reads 2 words, 2 reads 34, 3 reads 19, 203 reads 13, 4 reads 31, 347 reads 6, 504
            ' reads 18, 508 reads 25 and 362 reads 10. Any other mode changes nothing.
            Select Case StrMode
                Case 1
                    imp_voltage_ptr.Vr = StructureFolder(CType(WtLn, Integer), 0) 'Set structure for reading what was set in recorder
                    imp_voltage_ptr.Vi = StructureFolder(CType(WtLn, Integer), 1) 'Set structure for reading what was set in recorder

                Case 2
                    frq_svolts_ptr.SVolts1.Flt_Code = StructureFolder(CType(WtLn, Integer), 0)
                    frq_svolts_ptr.SVolts1.Value.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    frq_svolts_ptr.SVolts1.Value.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    frq_svolts_ptr.DvFct = StructureFolder(CType(WtLn, Integer), 3)
                    frq_svolts_ptr.OurValue = StructureFolder(CType(WtLn, Integer), 4)
                    frq_svolts_ptr.ZeroVolts = StructureFolder(CType(WtLn, Integer), 5)
                    frq_svolts_ptr.FirstDv = StructureFolder(CType(WtLn, Integer), 6)
                    frq_svolts_ptr.FirstDv2 = StructureFolder(CType(WtLn, Integer), 7)
                    frq_svolts_ptr.SecondDv = StructureFolder(CType(WtLn, Integer), 8)
                    frq_svolts_ptr.SecondDv2 = StructureFolder(CType(WtLn, Integer), 9)
                    frq_svolts_ptr.DvBand = StructureFolder(CType(WtLn, Integer), 10)
                    frq_svolts_ptr.DvCount.Sbase = StructureFolder(CType(WtLn, Integer), 11)
                    frq_svolts_ptr.DvCount.Scount = StructureFolder(CType(WtLn, Integer), 12)
                    frq_svolts_ptr.DvCount.ShySter = StructureFolder(CType(WtLn, Integer), 13)
                    frq_svolts_ptr.OldValue.real = CType(StructureFolder(CType(WtLn, Integer), 14), Short)
                    frq_svolts_ptr.OldValue.imag = CType(StructureFolder(CType(WtLn, Integer), 15), Short)
                    frq_svolts_ptr.FreqFact = StructureFolder(CType(WtLn, Integer), 16)
                    frq_svolts_ptr.Freq0 = StructureFolder(CType(WtLn, Integer), 17)
                    frq_svolts_ptr.Freq02 = StructureFolder(CType(WtLn, Integer), 18)
                    frq_svolts_ptr.Freq1 = StructureFolder(CType(WtLn, Integer), 19)
                    frq_svolts_ptr.Freq11 = StructureFolder(CType(WtLn, Integer), 20)
                    frq_svolts_ptr.Freq2 = StructureFolder(CType(WtLn, Integer), 21)
                    frq_svolts_ptr.Freq12 = StructureFolder(CType(WtLn, Integer), 22)
                    frq_svolts_ptr.FreqLim = StructureFolder(CType(WtLn, Integer), 23)
                    frq_svolts_ptr.SlowFreq = StructureFolder(CType(WtLn, Integer), 24)
                    frq_svolts_ptr.SlowCnt.Sbase = StructureFolder(CType(WtLn, Integer), 25)
                    frq_svolts_ptr.SlowCnt.Scount = StructureFolder(CType(WtLn, Integer), 26)
                    frq_svolts_ptr.SlowCnt.ShySter = StructureFolder(CType(WtLn, Integer), 27)
                    frq_svolts_ptr.FastFct = StructureFolder(CType(WtLn, Integer), 28)
                    frq_svolts_ptr.OnlyFast = StructureFolder(CType(WtLn, Integer), 29)
                    frq_svolts_ptr.OnlyFast2 = StructureFolder(CType(WtLn, Integer), 30)
                    frq_svolts_ptr.FastFreq = StructureFolder(CType(WtLn, Integer), 31)
                    frq_svolts_ptr.FastCnt.Fbase = StructureFolder(CType(WtLn, Integer), 32)
                    frq_svolts_ptr.FastCnt.Fcount = StructureFolder(CType(WtLn, Integer), 33)

                Case 3
                    avolts_1.volts_one.Flt_Code = StructureFolder(CType(WtLn, Integer), 0)
                    avolts_1.volts_one.Value.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    avolts_1.volts_one.Value.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    avolts_1.v1test.dv_factor = CType(StructureFolder(CType(WtLn, Integer), 3), Short)
                    ' A word above 32767 would overflow CType to Short, so it goes through
                    ' Integer2Short instead.
                    If StructureFolder(CType(WtLn, Integer), 4) > Short.MaxValue Then
                        avolts_1.v1test.deadvolts = Integer2Short(StructureFolder(CType(WtLn, Integer), 4))
                    Else : avolts_1.v1test.deadvolts = CType(StructureFolder(CType(WtLn, Integer), 4), Short)
                    End If
                    avolts_1.v1test.dv_accum11 = StructureFolder(CType(WtLn, Integer), 5)
                    avolts_1.v1test.dv_accum12 = StructureFolder(CType(WtLn, Integer), 6)
                    avolts_1.v1test.dv_accum21 = StructureFolder(CType(WtLn, Integer), 7)
                    avolts_1.v1test.dv_accum22 = StructureFolder(CType(WtLn, Integer), 8)
                    avolts_1.v1test.dv_band = StructureFolder(CType(WtLn, Integer), 9)
                    avolts_1.v1test.Vact.Fbase = StructureFolder(CType(WtLn, Integer), 10)
                    avolts_1.v1test.Vact.Fcount = StructureFolder(CType(WtLn, Integer), 11)
                    avolts_1.v1test.dv_count.Sbase = StructureFolder(CType(WtLn, Integer), 12)
                    avolts_1.v1test.dv_count.Scount = StructureFolder(CType(WtLn, Integer), 13)
                    avolts_1.v1test.dv_count.ShySter = StructureFolder(CType(WtLn, Integer), 14)
                    avolts_1.v1test.low_volt = CType(StructureFolder(CType(WtLn, Integer), 15), Short)
                    avolts_1.v1test.low_count.Fbase = StructureFolder(CType(WtLn, Integer), 16)
                    avolts_1.v1test.low_count.Fcount = StructureFolder(CType(WtLn, Integer), 17)
                    avolts_1.v1test.hi_volt = CType(StructureFolder(CType(WtLn, Integer), 18), Short)

                Case 203 'Processor station voltage new template
                    avolts_1x.volts_one.Flt_Code = StructureFolder(CType(WtLn, Integer), 0)
                    avolts_1x.volts_one.Value.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    avolts_1x.volts_one.Value.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    avolts_1x.v1test.dv_factor = CType(StructureFolder(CType(WtLn, Integer), 3), Short)
                    If StructureFolder(CType(WtLn, Integer), 4) > Short.MaxValue Then
                        avolts_1x.v1test.deadvolts = Integer2Short(StructureFolder(CType(WtLn, Integer), 4))
                    Else : avolts_1x.v1test.deadvolts = CType(StructureFolder(CType(WtLn, Integer), 4), Short)
                    End If
                    avolts_1x.v1test.dv_accum11 = StructureFolder(CType(WtLn, Integer), 5)
                    avolts_1x.v1test.dv_accum12 = StructureFolder(CType(WtLn, Integer), 6)
                    avolts_1x.v1test.Vact.Fbase = StructureFolder(CType(WtLn, Integer), 7)
                    avolts_1x.v1test.Vact.Fcount = StructureFolder(CType(WtLn, Integer), 8)
                    avolts_1x.v1test.low_volt = CType(StructureFolder(CType(WtLn, Integer), 9), Short)
                    avolts_1x.v1test.low_count.Fbase = StructureFolder(CType(WtLn, Integer), 10)
                    avolts_1x.v1test.low_count.Fcount = StructureFolder(CType(WtLn, Integer), 11)
                    avolts_1x.v1test.hi_volt = CType(StructureFolder(CType(WtLn, Integer), 12), Short)

                Case 4
                    avolts_3.volts_three.flt_code = StructureFolder(CType(WtLn, Integer), 0)
                    avolts_3.volts_three.phaseC.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    avolts_3.volts_three.phaseC.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    avolts_3.volts_three.phaseB.real = CType(StructureFolder(CType(WtLn, Integer), 3), Short)
                    avolts_3.volts_three.phaseB.imag = CType(StructureFolder(CType(WtLn, Integer), 4), Short)
                    avolts_3.volts_three.phaseA.real = CType(StructureFolder(CType(WtLn, Integer), 5), Short)
                    avolts_3.volts_three.phaseA.imag = CType(StructureFolder(CType(WtLn, Integer), 6), Short)
                    avolts_3.volts_three.seq_zer.level = CType(StructureFolder(CType(WtLn, Integer), 7), Short)
                    avolts_3.volts_three.seq_zer.Count.Fbase = StructureFolder(CType(WtLn, Integer), 8)
                    avolts_3.volts_three.seq_zer.Count.Fcount = StructureFolder(CType(WtLn, Integer), 9)
                    avolts_3.volts_three.seq_neg.level = CType(StructureFolder(CType(WtLn, Integer), 10), Short)
                    avolts_3.volts_three.seq_neg.Count.Fbase = StructureFolder(CType(WtLn, Integer), 11)
                    avolts_3.volts_three.seq_neg.Count.Fcount = StructureFolder(CType(WtLn, Integer), 12)
                    avolts_3.volts_three.pos_seq.real = CType(StructureFolder(CType(WtLn, Integer), 13), Short)
                    avolts_3.volts_three.pos_seq.imag = CType(StructureFolder(CType(WtLn, Integer), 14), Short)
                    avolts_3.v3test.dv_factor = CType(StructureFolder(CType(WtLn, Integer), 15), Short)
                    avolts_3.v3test.deadvolts = CType(StructureFolder(CType(WtLn, Integer), 16), Short)
                    avolts_3.v3test.dv_accum11 = StructureFolder(CType(WtLn, Integer), 17)
                    avolts_3.v3test.dv_accum12 = StructureFolder(CType(WtLn, Integer), 18)
                    avolts_3.v3test.dv_accum21 = StructureFolder(CType(WtLn, Integer), 19)
                    avolts_3.v3test.dv_accum22 = StructureFolder(CType(WtLn, Integer), 20)
                    avolts_3.v3test.dv_band = StructureFolder(CType(WtLn, Integer), 21)
                    avolts_3.v3test.Vact.Fbase = StructureFolder(CType(WtLn, Integer), 22)
                    avolts_3.v3test.Vact.Fcount = StructureFolder(CType(WtLn, Integer), 23)
                    avolts_3.v3test.dv_count.Sbase = StructureFolder(CType(WtLn, Integer), 24)
                    avolts_3.v3test.dv_count.Scount = StructureFolder(CType(WtLn, Integer), 25)
                    avolts_3.v3test.dv_count.ShySter = StructureFolder(CType(WtLn, Integer), 26)
                    avolts_3.v3test.low_volt = CType(StructureFolder(CType(WtLn, Integer), 27), Short)
                    avolts_3.v3test.low_count.Fbase = StructureFolder(CType(WtLn, Integer), 28)
                    avolts_3.v3test.low_count.Fcount = StructureFolder(CType(WtLn, Integer), 29)
                    avolts_3.v3test.hi_volt = CType(StructureFolder(CType(WtLn, Integer), 30), Short)

                Case 347 ' Faults
                    amp1.amps_one.Flt_Code = StructureFolder(CType(WtLn, Integer), 0)
                    amp1.amps_one.Value.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    amp1.amps_one.Value.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    amp1.i1test.highi.level = CType(StructureFolder(CType(WtLn, Integer), 3), Short)
                    amp1.i1test.highi.Count.Fbase = StructureFolder(CType(WtLn, Integer), 4)
                    amp1.i1test.highi.Count.Fcount = StructureFolder(CType(WtLn, Integer), 5)  'New vars

                Case 504
                    'AMP3 Fault information
                    Amp3.amps_three.flt_code = StructureFolder(CType(WtLn, Integer), 0)
                    Amp3.amps_three.phaseC.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    Amp3.amps_three.phaseC.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    Amp3.amps_three.phaseB.real = CType(StructureFolder(CType(WtLn, Integer), 3), Short)
                    Amp3.amps_three.phaseB.imag = CType(StructureFolder(CType(WtLn, Integer), 4), Short)
                    Amp3.amps_three.phaseA.real = CType(StructureFolder(CType(WtLn, Integer), 5), Short)
                    Amp3.amps_three.phaseA.imag = CType(StructureFolder(CType(WtLn, Integer), 6), Short)
                    Amp3.amps_three.seq_zer.level = CType(StructureFolder(CType(WtLn, Integer), 7), Short)
                    Amp3.amps_three.seq_zer.Count.Fbase = StructureFolder(CType(WtLn, Integer), 8)
                    Amp3.amps_three.seq_zer.Count.Fcount = StructureFolder(CType(WtLn, Integer), 9)
                    Amp3.amps_three.seq_neg.level = CType(StructureFolder(CType(WtLn, Integer), 10), Short)
                    Amp3.amps_three.seq_neg.Count.Fbase = StructureFolder(CType(WtLn, Integer), 11)
                    Amp3.amps_three.seq_neg.Count.Fcount = StructureFolder(CType(WtLn, Integer), 12)
                    Amp3.amps_three.pos_seq.real = CType(StructureFolder(CType(WtLn, Integer), 13), Short)
                    Amp3.amps_three.pos_seq.imag = CType(StructureFolder(CType(WtLn, Integer), 14), Short)
                    Amp3.i3test.highi.level = CType(StructureFolder(CType(WtLn, Integer), 15), Short)
                    Amp3.i3test.highi.Count.Fbase = StructureFolder(CType(WtLn, Integer), 16)
                    Amp3.i3test.highi.Count.Fcount = StructureFolder(CType(WtLn, Integer), 17)

                Case 508
                    'Volt3x information
                    volt3x.volts_three.flt_code = StructureFolder(CType(WtLn, Integer), 0)
                    volt3x.volts_three.phaseC.real = CType(StructureFolder(CType(WtLn, Integer), 1), Short)
                    volt3x.volts_three.phaseC.imag = CType(StructureFolder(CType(WtLn, Integer), 2), Short)
                    volt3x.volts_three.phaseB.real = CType(StructureFolder(CType(WtLn, Integer), 3), Short)
                    volt3x.volts_three.phaseB.imag = CType(StructureFolder(CType(WtLn, Integer), 4), Short)
                    volt3x.volts_three.phaseA.real = CType(StructureFolder(CType(WtLn, Integer), 5), Short)
                    volt3x.volts_three.phaseA.imag = CType(StructureFolder(CType(WtLn, Integer), 6), Short)
                    volt3x.volts_three.seq_zer.level = CType(StructureFolder(CType(WtLn, Integer), 7), Short)
                    volt3x.volts_three.seq_zer.Count.Fbase = StructureFolder(CType(WtLn, Integer), 8)
                    volt3x.volts_three.seq_zer.Count.Fcount = StructureFolder(CType(WtLn, Integer), 9)
                    volt3x.volts_three.seq_neg.level = CType(StructureFolder(CType(WtLn, Integer), 10), Short)
                    volt3x.volts_three.seq_neg.Count.Fbase = StructureFolder(CType(WtLn, Integer), 11)
                    volt3x.volts_three.seq_neg.Count.Fcount = StructureFolder(CType(WtLn, Integer), 12)
                    volt3x.volts_three.pos_seq.real = CType(StructureFolder(CType(WtLn, Integer), 13), Short)
                    volt3x.volts_three.pos_seq.imag = CType(StructureFolder(CType(WtLn, Integer), 14), Short)
                    volt3x.v3test.dv_factor = CType(StructureFolder(CType(WtLn, Integer), 15), Short)
                    volt3x.v3test.deadvolts = CType(StructureFolder(CType(WtLn, Integer), 16), Short)
                    volt3x.v3test.dv_accum11 = StructureFolder(CType(WtLn, Integer), 17)
                    volt3x.v3test.dv_accum12 = StructureFolder(CType(WtLn, Integer), 18)
                    volt3x.v3test.Vact.Fbase = StructureFolder(CType(WtLn, Integer), 19)
                    volt3x.v3test.Vact.Fcount = StructureFolder(CType(WtLn, Integer), 20)
                    volt3x.v3test.low_volt = CType(StructureFolder(CType(WtLn, Integer), 21), Short)
                    volt3x.v3test.low_count.Fbase = StructureFolder(CType(WtLn, Integer), 22)
                    volt3x.v3test.low_count.Fcount = StructureFolder(CType(WtLn, Integer), 23)
                    volt3x.v3test.hi_volt = CType(StructureFolder(CType(WtLn, Integer), 24), Short)
                Case 362
                    DcxVolt.DCxflt_code = StructureFolder(CType(WtLn, Integer), 0)
                    DcxVolt.DCxfct = StructureFolder(CType(WtLn, Integer), 1)
                    DcxVolt.DCxvalue11 = StructureFolder(CType(WtLn, Integer), 2)
                    DcxVolt.DCxvalue12 = StructureFolder(CType(WtLn, Integer), 3)
                    If StructureFolder(CType(WtLn, Integer), 4) > Short.MaxValue Then
                        DcxVolt.DCxlow.level = Integer2Short(StructureFolder(CType(WtLn, Integer), 4))
                    Else : DcxVolt.DCxlow.level = CType(StructureFolder(CType(WtLn, Integer), 4), Short)
                    End If
                    DcxVolt.DCxlow.Count.Fbase = StructureFolder(CType(WtLn, Integer), 5)
                    DcxVolt.DCxlow.Count.Fcount = StructureFolder(CType(WtLn, Integer), 6)
                    DcxVolt.DCxhigh.level = CType(StructureFolder(CType(WtLn, Integer), 7), Short)
                    DcxVolt.DCxhigh.Count.Fbase = StructureFolder(CType(WtLn, Integer), 8)
                    DcxVolt.DCxhigh.Count.Fcount = StructureFolder(CType(WtLn, Integer), 9)
            End Select

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetStructFold Exception: " & ex.Message)
        End Try
    End Function


#End Region

#Region "Counts.pas"

    Function Hex2DvBand(ByVal dv_band_hex As Short) As Single
        Try
            ' Converts a band word to a fraction: 1 - (1 - hex/f32k) raised to the power rate /
            ' FPSF / 2. At a rate of 1200 and an FPSF of 60 the exponent is 10, so a word of one
            ' tenth of f32k gives 1 - 0.9^10, about 0.651. An FPSF of 0 returns 0.
            Dim temps As Double = savedickscanrate
            Dim temps2 As Double
            If FPSF = 0 Then Exit Function  ' 20 work with 60 atg
            temps /= FPSF
            temps2 = dv_band_hex / f32k
            temps2 = 1 - (1 - temps2) ^ (temps / 2)

            Return (temps2)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Hex2DvBand Exception" & ex.Message)
        End Try
    End Function

    Function FromSlowCount(ByVal smallnum As UShort, ByVal counter As UShort) As Single
        '     returns milliseconds
        Try
            Dim tempfloat As Single
            ' Milliseconds are smallnum / (counter × rate) × 1000, so 600 with a counter of 2 at a
            ' rate of 1200 gives 250. A zero counter or rate returns 0.
            tempfloat = counter
            tempfloat *= savedickscanrate
            If tempfloat = 0 Then Exit Function 'disp.pas
            tempfloat = smallnum / tempfloat

            tempfloat *= 1000
            Return (tempfloat)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FromSlowCount Exception" & ex.Message)
        End Try
    End Function

    Function IntoSlowCount(ByVal abignum As Double, ByVal counter As UShort) As UShort
        Try
            Dim tempfloat As Single
            ' Inverse of FromSlowCount, rounded by adding 0.5 and capped at 65535. 250 ms with a
            ' counter of 2 at a rate of 1200 gives 600.5, which CType turns into 600 because
            ' halves round to even.
            tempfloat = counter
            tempfloat *= DickScanRate
            abignum /= 1000
            tempfloat = CType(tempfloat * abignum + 0.5, Single)
            If tempfloat > UShort.MaxValue Then tempfloat = 65535.0
            Return (CType(tempfloat, UShort))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IntoSlowCount Exception" & ex.Message)
        End Try
    End Function

    Function DvBand2hex(ByVal dv_band_per As Double) As Short
        Try
            ' Inverse of Hex2DvBand, using the exponent 2 / (rate / FPSF) and adding 0.5 for
            ' rounding. At a rate of 1200 and an FPSF of 60, 0.651 gives 1 - 0.349^0.1, about 0.1,
            ' times f32k. It reads DickScanRate where Hex2DvBand reads savedickscanrate;
            ' GetGlobalValues makes the two equal.
            Dim temps As Double = DickScanRate
            If FPSF = 0 Then Exit Function  ' 20 work with 60 atg
            temps /= FPSF
            Return CType(CType(((1 - (1 - dv_band_per) ^ (2 / temps)) * f32k + 0.5), UShort), Short)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DvBand2hex Exception" & ex.Message)
        End Try
    End Function

    Function TestFloatForZero(ByVal fl_value As Single) As Boolean
        Try
            ' True when the magnitude is below 1E-7.
            Dim intemp As Single = fl_value
            If intemp < 0 Then intemp *= -1
            If intemp < 1E-7 Then Return True
            Return False
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TestFloatForZero Exception: " & ex.Message)
        End Try
    End Function

#End Region

#Region "CalcValue.pas"

    Public Function LoadRecorderData()
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' Sets the board count and selects board 0 before the two calls, which fill the
            ' base-address flags, program types, fault and frequency counts and first_ForF_board.
            ' Returns True when done and Nothing when TCF.dsp is missing.
            ToatalBoardCount = TCF.dsp(0).boards 'board count in the recorder
            iCurrentDPM = 0S
            GetBoardBaseAddresses()
            GetBoardProgramTypes()
            Return True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " LoadRecorderData  Exception " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Computes total time needed by each node and compare with the max cycle time allowed
    ''' </summary>
    ''' <returns></returns>
    Function MaxDspCyclesUsed() As Short

        Dim TempCycles As UShort
        Dim LocalFaultsUsed As UShort
        Try
            ' Adds up the cycle cost of each dispatch row's action for the current board. Returns
            ' 1 when the sum exceeds the cycles available per scan, and 0 otherwise.
            MaxDspCyclesUsed = 0S
            CyclesOfTime = 0US
            ' DspType is reloaded from Dtype for the current board, so the cost follows the type
            ' UndoDspStruct recorded.
            DspType = CType(Dtype(uiThisDPM), UShort)
            If WordsScanned = 0 Then Exit Function
            For LocalFaultsUsed = 0US To WordsScanned - 1US
                ' TdispatX loads the row into TempDispatX, and IsaDispatchx sets the
                ' UiTriggerAction that indexes FltActionCycles.
                TdispatX(CType(LocalFaultsUsed, Short), 0)
                IsaDispatchx(TempDispatX.Dispatx1)
                ' Only fault boards have a cost table, so for other types TempCycles stays 0 and
                ' so does the sum.
                If DspType = &H1US Then TempCycles = FltActionCycles(UiTriggerAction)
                CyclesOfTime = CyclesOfTime + TempCycles
            Next LocalFaultsUsed
            ' A fault block whose action word is 64013 adds a fixed 110 cycles.
            If DspType = 1 AndAlso flt_freq_ops.Dispatx1.Action = 64013 Then CyclesOfTime += 110US

            ' Available cycles are the instruction speed divided by the scan rate, so 20,000,000
            ' at 1000 scans per second leaves 20,000. A scan rate below 0.000001 returns 0 before
            ' any division.
            maxcycles = GetDspInstructionSpeed()
            If DSPscanrate < 0.000001 Then Return 0S
            maxcycles /= DSPscanrate
            If CyclesOfTime > maxcycles Then MaxDspCyclesUsed = 1S Else MaxDspCyclesUsed = 0S
            ' cycles keeps the used and available counts for each board, and available counts
            ' above 65535 are narrowed through Single2Ushort.
            cycles(uiThisDPM, 0) = CyclesOfTime
            If maxcycles > UShort.MaxValue Then
                cycles(uiThisDPM, 1) = Single2Ushort(maxcycles)
            Else
                cycles(uiThisDPM, 1) = CType(maxcycles, UShort)
            End If
            Return MaxDspCyclesUsed

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MaxDspCyclesUsed Exception: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns Index of Signal that triggered a Faults recording
    ''' </summary>
    ''' <returns></returns>
    Public Function FindFltFreqChannel() As Short
        Dim XstructIndex As DisPat
        Dim ReturnChannel As Short
        Try
            ' A fault block action word of 64181 returns -1 at once, and a zero Boundary returns
            ' 0.
            If flt_freq_ops.Dispatx1.Action = 64181 Then Return -1S
            If Boundary = 0 Then Exit Function
            ' Searches rows 0 to Boundary - 1 for the one flt_freq_data.NewValue points at, using
            ' the same offsets as CheckFltFreq. The offset is 1 for actions 5 and 13, and 1, 3, 5
            ' or 13 for actions 8 and 14. The row is then mapped to a signal through the current
            ' board's Mdpm FolderIndex entries. When several entries share the row, the last one
            ' wins; when none does, the result is 0.
            For SmallFolderIndex As Short = 0 To Boundary - 1S
                XstructIndex = Tstruct(SmallFolderIndex, 0)
                If IsaDispatchx(XstructIndex) > 0 Then
                    If UiTriggerAction = 5 Or UiTriggerAction = 13 Then
                        If (flt_freq_data.NewValue <> XstructIndex.DataBase + 1) Then Continue For
                        For index As Short = 0 To Boundary - 1S
                            If SmallFolderIndex = Mdpm(iCurrentDPM).FolderIndex(index) Then
                                ReturnChannel = Mdpm(iCurrentDPM).SigrecIndex(index)
                            End If
                        Next
                        Return ReturnChannel
                    ElseIf UiTriggerAction = 8 Or UiTriggerAction = 14 Then
                        If (flt_freq_data.NewValue = XstructIndex.DataBase + 1 Or flt_freq_data.NewValue = XstructIndex.DataBase + 3 Or _
                            flt_freq_data.NewValue = XstructIndex.DataBase + 5 Or flt_freq_data.NewValue = XstructIndex.DataBase + 13) Then
                            For index As Short = 0 To Boundary - 1S
                                If SmallFolderIndex = Mdpm(iCurrentDPM).FolderIndex(index) Then
                                    ReturnChannel = Mdpm(iCurrentDPM).SigrecIndex(index)
                                End If
                            Next
                            Return ReturnChannel
                        End If
                    End If
                End If
            Next
            Return -1S
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FindFltFreqChannel Exception: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns the order in which signals were recorded in the dsp
    ''' </summary>
    ''' <param name="channel_num"> NOTE: order of the actual analog data in binary file</param>
    ''' <returns></returns>
    Function UntwistDsp(ByVal channel_num As UShort) As UShort
        ' 257 serves as the not-found marker, since sigrec indexes only go up to 127.
        Dim TempOne As UShort = 257US
        Dim TempTwo As UShort = 0US
        Try
            ' A scanned entry plus 32 times the board index is the channel id looked up in sigrec,
            ' so entry 5 on board 1 looks for 37. The index of the first matching record is
            ' returned.
            TempTwo = TwistedDsp(channel_num) + uiThisDPM * 32US
            For uiTemp = 0US To 127US
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                If dataDescriptor.sigrec(uiTemp).chanl = TempTwo Then
                    TempOne = uiTemp
                    Exit For
                End If
            Next uiTemp
            If TempOne = 257US Then
                UntwistDsp = CType((-1).ToString, UShort)
            Else
                UntwistDsp = TempOne
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UntwistDsp Exception: " & ex.Message)
        End Try
    End Function


    Public Function RedoDspStruct()
        ' Rebuilds the xseg of board uiThisDPM from SmallFolder and StructureFolder. Data blocks
        ' go first from index 0, then the fault record, the hold-off word or fault block, then the
        ' dispatch entries, and last a word pointing back to the dispatch list. Each row's
        ' DataBase is rewritten with its new address, and gseg(4), gseg(6) and gseg(8) are
        ' re-pointed so UndoDspStruct can read the result back.
        Dim OutputIndex, ActionOutput, Temp, TempBit, TempIndex, index As UShort
        Dim secondIndex As Integer

        Try
            ' The whole segment is zeroed first, so any word not rewritten below ends up 0.
            For index = 0US To 511US
                If TCF.dsp Is Nothing Then Exit Function
                TCF.dsp(uiThisDPM).xseg(index) = 0US
            Next index
            data_base_address = 0US

            ' On fault boards, rows whose action index is 6 get the action word &HFAF0 in
            ' SmallFolder column 1.
            If DspType = 1 Then
                For index = 0US To CType(WordsScanned - 1, UShort)
                    IsaDispatchx(Tstruct(index, 0))
                    If UiTriggerAction = 6 Then
                        TdispatX(CType(index, Short), 0)
                        TempDispatX.Dispatx1.Action = &HFAF0US
                        SmallFolder(index, 1) = TempDispatX.Dispatx1.Action
                        TempDispatX.Dispatx1.DataBase = &H7AUS
                    End If
                Next index
            End If

            For index = 0US To CType(WordsScanned - 1, UShort)
                ' All three IsaDispatchx calls run, because And and Or do not short-circuit. Each
                ' call sets UiTriggerAction from the same row, so the comparisons after it see
                ' that row's action.
                If ((DspType = 1) And (IsaDispatchx(Tstruct(index, 0)) Or (UiTriggerAction = 3) Or (UiTriggerAction = 12))) Or _
                        ((DspType = 3) And (IsaDispatchx(Tstruct(index, 0)) Or Words2Move(UiTriggerAction))) Or _
                        ((DspType = 2) And (IsaDispatchx(Tstruct(index, 0)) Or (UiTriggerAction = 5) Or (UiTriggerAction = 2))) Then
                    TdispatX(CType(index, Short), 0)

                    ' The row's data block starts at the next free index, so its DataBase becomes
                    ' that index plus &H600; the first packed block gets &H600.
                    TempDispatX.Dispatx1.DataBase = data_base_address + Xseg
                    SmallFolder(index, 0) = TempDispatX.Dispatx1.DataBase

                    'Checking for Impedance Volts
                    If DspType = 3 And UiTriggerAction = 3 Then
                        SetStructFold(1, index)
                        imp_voltage_ptr.Vr = 0US
                        imp_voltage_ptr.Vi = 0US
                    End If
                    If DspType = 3 And UiTriggerAction = 4 Then

                        SetstructureFolder(CType(index, UInteger), 0)
                        ' Findt points at the trailing trigno part of the block: DataBase plus
                        ' Words2Move(4), less the size of trigno_ptr in 16-bit words.
                        ' Marshal.SizeOf counts bytes, hence the halving.
                        imp_amperage_ptr.Findt = CType(TempDispatX.Dispatx1.DataBase + Words2Move(4) - Marshal.SizeOf(trigno_ptr) / 2.0, UShort)

                    End If
                    If DspType = 2 And UiTriggerAction = 1 Then
                        SetStructFold(2, index)
                        ' Frequency action 1 gets OurValue one word past the new block address.
                        frq_svolts_ptr.OurValue = CType(data_base_address + &H600US + 1S, UShort)
                    End If
                    If DspType = 1 Then
                        If UiTriggerAction = 5 Then ' POS LOW FREQS
                            SetStructFold(3, index)
                        ElseIf UiTriggerAction = 8 Then '  POS HIGH FREQUENCY
                            SetStructFold(4, index)
                        End If

                        ' For fault actions 7, 8 and 14, every row whose pwr_flags match this
                        ' row's under mask 244 and in bit value 4 is re-pointed into this block.
                        ' Low bits 1 add 5, low bits 2 add 3, and the action word becomes &HFBF0.
                        ' With the block at index 10 and low bits 2, DataBase becomes &H600 + 10 +
                        ' 3 = &H60D.
                        If UiTriggerAction = 7 Or UiTriggerAction = 8 Or UiTriggerAction = 14 Then  '    PHASE LOSS (doesn't read freq bin)
                            '    NEG HIGH FREQ
                            Temp = CType(dataDescriptor.sigrec(UntwistDsp(index)).pwr_flags And 244, UShort)
                            TempBit = CType(dataDescriptor.sigrec(UntwistDsp(index)).pwr_flags And 4, UShort)
                            For secondIndex = 0US To CType(WordsScanned - 1, UShort)
                                If (Temp = (dataDescriptor.sigrec(UntwistDsp(secondIndex)).pwr_flags And 244)) And (TempBit = (dataDescriptor.sigrec(UntwistDsp(secondIndex)).pwr_flags And 4)) Then
                                    TdispatX(CType(secondIndex, Short), 0)
                                    ActionOutput = 0US
                                    If (dataDescriptor.sigrec(UntwistDsp(secondIndex)).pwr_flags And 3) = 1 Then ActionOutput = 5US
                                    If (dataDescriptor.sigrec(UntwistDsp(secondIndex)).pwr_flags And 3) = 2 Then ActionOutput = 3US
                                    If ActionOutput Then
                                        TempDispatX.Dispatx1.Action = &HFBF0US
                                        TempDispatX.Dispatx1.DataBase = data_base_address + &H600US + ActionOutput
                                        SmallFolder(secondIndex, 0) = TempDispatX.Dispatx1.DataBase
                                        SmallFolder(secondIndex, 1) = TempDispatX.Dispatx1.Action
                                    End If
                                End If
                            Next
                        End If
                    End If
                    OutputIndex = UiTriggerAction
                    ' Same nested action lookup as in UndoDspStruct, now against the row's stored
                    ' first word; a word that matches nothing is zeroed in StructureFolder.
                    If DspType = 1 And (UiTriggerAction = 3 Or UiTriggerAction = 12) Then
                        OutputIndex = UiTriggerAction
                        UiTriggerAction = 0US
                        Do
                            If (&HFA00US Or FltActionList(UiTriggerAction)) = StructureFolder(index, 0) Then Exit Do
                            UiTriggerAction += 1US
                        Loop Until UiTriggerAction > 14US
                        If UiTriggerAction > 14US Then
                            StructureFolder(index, 0) = &H0US
                            UiTriggerAction = OutputIndex
                        End If
                    ElseIf DspType = 2 And (UiTriggerAction = 5 Or UiTriggerAction = 2) Then
                        OutputIndex = UiTriggerAction
                        UiTriggerAction = 0US
                        Do
                            If (&HFA00US Or FreqActionList(UiTriggerAction)) = StructureFolder(index, 0) Then Exit Do
                            UiTriggerAction += 1US
                        Loop Until UiTriggerAction > 14US
                        If UiTriggerAction > 14US Then
                            StructureFolder(index, 0) = &H0US
                            UiTriggerAction = OutputIndex
                        End If
                    End If

                    ' Copies Words2Move(action) words of the row's data block into xseg and
                    ' advances data_base_address.
                    secondIndex = CType(Words2Move(UiTriggerAction), Integer) ' number of words for that action
                    TempIndex = 0US
                    Do While secondIndex > 0
                        TCF.dsp(uiThisDPM).xseg(data_base_address) = StructureFolder(index, TempIndex)
                        data_base_address += 1US
                        secondIndex -= 1
                        TempIndex += 1US
                    Loop
                    UiTriggerAction = OutputIndex
                End If
            Next index
            ' Set flt_freq_data for "freqs"
            If DspType = 1 Then
                'flt_freq_ops.dispatx1.database contains a value indicating location in DSP space to place data
                ' we only have one fault and one frequency(That'll change) flt_freq_data is a structure that's copied 
                ' into DSP space at flt_freq_ops.dispatx1.database. We can put a 1536 + data_base_address here because
                ' the below fields are not pointers that have to be converted. 
                flt_freq_ops.Dispatx1.DataBase = data_base_address + &H600US
                ' The twelve record fields go out in the order UndoDspStruct reads them.
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.FfltCode
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.NewValue
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = CType(flt_freq_data.DeadFreq, UShort)
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.Fact.Fbase
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.Fact.Fcount
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = CType(flt_freq_data.OldValue.real, UShort)
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = CType(flt_freq_data.OldValue.imag, UShort)
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.OldFreq11
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.OldFreq12
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = CType(flt_freq_data.Flimit.level, UShort)
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.Flimit.Count.Fbase
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_data.Flimit.Count.Fcount
                data_base_address += 1US
            End If
            ' DispatchListAddress records where the dispatch list begins; the last word written by
            ' this function points back to it.
            DispatchListAddress = data_base_address
            TCF.dsp(uiThisDPM).xseg(data_base_address) = HoldOffCounter
            data_base_address += 1US

            If DspType = 1 Then
                ' On fault boards the fault block overwrites the hold-off slot, just as
                ' UndoDspStruct reads HoldOffCounter and the block's first word from that same
                ' index. CheckFltFreq runs first and updates UiTriggerAction.
                data_base_address -= 1US
                CheckFltFreq()
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_ops.Dispatx1.DataBase
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_ops.Dispatx1.Action
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_ops.BlockX
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_ops.BlockY
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_ops.OpLim0
                data_base_address += 1US
                TCF.dsp(uiThisDPM).xseg(data_base_address) = flt_freq_ops.OpLim
                data_base_address += 1US
            End If
            For index = 0US To CType(WordsScanned - 1, UShort)
                TdispatX(CType(index, Short), 0)
                ' The row marked 8 in column 8 during decoding gives the new dispatch start.
                If SmallFolder(index, 8) = 8US Then DispStartAddress = data_base_address

                ' Each row writes 2 words plus its extra words, the same lengths UndoDspStruct
                ' read.
                OutputIndex = 2US + IsaDispatchx(TempDispatX.Dispatx1)
                TempIndex = 0US
                Do While (OutputIndex > 0)
                    TCF.dsp(uiThisDPM).xseg(data_base_address) = SmallFolder(index, TempIndex)
                    OutputIndex -= 1US
                    data_base_address += 1US
                    TempIndex += 1US
                Loop
            Next

            If DspType = 3 Then  ' impedance
                For index = 0US To CType(WordsScanned - 1, UShort)
                    For secondIndex = 0US To CType(WordsScanned - 1, UShort)
                        IsaDispatchx(Tstruct(index, 0))
                        ' For impedance rows with action 4, a first word equal to some row's old
                        ' DataBase (column 10) is replaced by that row's new DataBase.
                        If UiTriggerAction = 4 And (StructureFolder(index, 0) = SmallFolder(secondIndex, 10)) Then
                            StructureFolder(index, 0) = SmallFolder(secondIndex, 0)
                        End If
                    Next
                Next
            End If

            If DspType = 2 Or DspType = 1 Then
                For index = 0US To CType(WordsScanned - 1, UShort)
                    If IsaDispatchx(Tstruct(index, 0)) Then
                        If Not (DspType = 1 And (UiTriggerAction = 3 Or UiTriggerAction = 12)) Or _
                            (DspType = 2 And (UiTriggerAction = 2 Or UiTriggerAction = 5)) Then
                            ' The row's first StructureFolder word is rebuilt from its scanned
                            ' entry. ((entry - 1) And 15) is shifted left 3, ORed with &B10000111
                            ' for analog or &B1000000 otherwise, and then ORed with &HC000. Analog
                            ' entry 3 gives 16 Or &H87 = &H97, then &HC097.
                            TempIndex = TwistedDsp(index)
                            TempIndex = TempIndex - 1
                            TempIndex = TempIndex And 15
                            TempIndex <<= 3
                            If dataDescriptor.sigrec(UntwistDsp(index)).flags = ANALOGFLAG Then
                                TempIndex = TempIndex Or &B10000111
                            Else
                                TempIndex = TempIndex Or &B1000000
                            End If
                            TempIndex = TempIndex Or &HC000
                            StructureFolder(index, 0) = TempIndex
                        End If
                    End If
                Next
            End If

            If DspType = 1 Then
                ' On fault boards gseg(4) gets the dispatch start plus &H600. gseg(6) and gseg(8)
                ' default to &H61 and take DataBase + 2 of rows with action 2 or 10: odd scanned
                ' entries go to gseg(6) and even ones to gseg(8).
                TCF.dsp(uiThisDPM).gseg(4) = DispStartAddress + &H600US
                TCF.dsp(uiThisDPM).gseg(6) = &H61US '      OFFSET FOR POS LOW FLTS RESULTS
                TCF.dsp(uiThisDPM).gseg(8) = &H61US '      OFFSET FOR NEG HIGH FLTS RESULTS

                For index = 0US To CType(WordsScanned - 1, UShort)
                    If IsaDispatchx(Tstruct(index, 0)) And (UiTriggerAction = 2 Or UiTriggerAction = 10) Then
                        TempIndex = CType(SmallFolder(index, 0) + 2, UShort)
                        If TwistedDsp(index) And 1 Then
                            TCF.dsp(uiThisDPM).gseg(6) = TempIndex
                        Else : TCF.dsp(uiThisDPM).gseg(8) = TempIndex
                        End If
                    End If
                Next
            ElseIf DspType = 3 Or DspType = 2 Then
                ' Frequency and impedance boards get the same kind of gseg(4). Frequency boards
                ' default gseg(6) and gseg(8) to &H62 and use DataBase + 3 of rows with action 3,
                ' split by odd and even entries the same way.
                TCF.dsp(uiThisDPM).gseg(4) = DispStartAddress + Xseg
                If DspType = 2 Then
                    TCF.dsp(uiThisDPM).gseg(6) = &H62US
                    TCF.dsp(uiThisDPM).gseg(8) = &H62US
                    For index = 0US To CType(WordsScanned - 1, UShort)
                        If IsaDispatchx(Tstruct(index, 0)) And (UiTriggerAction = 3) Then
                            TempIndex = CType(SmallFolder(index, 0) + 3, UShort)
                            If TwistedDsp(index) And &H1 Then
                                TCF.dsp(uiThisDPM).gseg(6) = TempIndex
                            Else
                                TCF.dsp(uiThisDPM).gseg(8) = TempIndex
                            End If
                        End If
                    Next
                End If
            Else
                ' For other types, gseg(6) follows a row to its new DataBase when it equals one
                ' past an action-1 row's old DataBase.
                For index = 0US To CType(WordsScanned - 1, UShort)
                    IsaDispatchx(Tstruct(index, 0))
                    If UiTriggerAction = 1 Then TempIndex = CType(SmallFolder(index, 10) + 1, UShort)
                    If TCF.dsp(uiThisDPM).gseg(6) = TempIndex Then TCF.dsp(uiThisDPM).gseg(6) = SmallFolder(index, 0)
                Next
            End If

            For index = 0US To CType(WordsScanned - 1, UShort)
                ' Column 10 takes the new DataBase so the next pass compares against current
                ' addresses.
                SmallFolder(index, 10) = SmallFolder(index, 0)
            Next
            TempDispatX.Dispatx1.DataBase = data_base_address + Xseg
            ' After the loop, index is WordsScanned, so this sets the last row's DataBase to the
            ' final word's address. That word holds the dispatch list address plus &H600, the
            ' chain UndoDspStruct follows from its terminating entry.
            SmallFolder(index - 1, 0) = TempDispatX.Dispatx1.DataBase

            ' Original problem
            TCF.dsp(uiThisDPM).xseg(data_base_address) = DispatchListAddress + Xseg
            ' END OF Original problem

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RedoDspStruct Exception: " & ex.Message)
        End Try
    End Function


    Function Bp(ByVal del2 As Double, Optional ByVal setFlag As Boolean = False)
        ' Routine to compute Butterworth circles for 6 roots of Lp filter
        ' INPUT:  del2 = cutoff frequency (=1.0 @ cutoff)
        ' NOTE:  2 nd order z-domain trans. function used by vb XH routine ZTRANS

        Const twom = 6
        Dim waste, del, sind, cosd, alfa, beta, cinum, ciden, aa, bb, temp As Double, xh(twom) As Double
        Dim ci1 As Double
        Dim FnScanRate As Double

        Try
            ' Samples per cycle are DickScanRate / FPSF, so 1200 / 60 gives 20.
            FnScanRate = DickScanRate / FPSF

            ' 4 × Atan2(1, 0) is 2π, so del is 2π divided by samples per cycle; 20 gives about
            ' 0.314 radians.
            del = 4 * Math.Atan2(1, 0) / FnScanRate
            sind = Math.Sin(del)
            cosd = Math.Cos(del)
            alfa = -Math.Sqrt((1 - del2) * (1 - del2) + 4 * del2 * sind * sind)
            temp = 1.0

            beta = 1.0 + temp * sind
            cinum = 2 * cosd * beta
            ciden = (1 - del2) * (1 - del2) + 4 * del2 * sind * sind + alfa * temp * sind * (1 + del2)

            ' Crr comes from xh(0) and Cri from the negated xh(1). Cir comes from xh(2), Cii from
            ' xh(3), Crd from xh(4) and Cid from xh(5).
            xh(0) = cosd * cosd * (1 + del2 - temp * alfa) / cinum  'cr
            xh(1) = cosd * temp * beta * (1 - del2 - temp * alfa) / cinum  '  ci
            xh(2) = -cosd * temp * beta * (1 - del2 + temp * alfa) / cinum   'dist
            xh(3) = beta * beta * (1 + del2 + temp * alfa) / cinum  '  cir
            xh(4) = Math.Sqrt(ciden / beta)  '   cii
            xh(5) = xh(4) * temp * beta / cosd  '  cid

            aa = (2 * del2 * sind + temp * (alfa - (1 - del2)))
            bb = (1 - del2 + alfa + 2 * del2 * sind * sind + temp * sind * (1 + del2 + alfa))
            waste = Math.Sqrt(aa * aa + bb * bb) ' as a scale factor
            ci1 = aa / waste
            bb /= waste

            ' Coefficients are scaled by f32k and rounded by adding q = 0.5 and flooring. Products
            ' outside 0 to 65535 pass through Double2UShort first.
            Dim q As Single = 0.5
            Dim fu As Double = f32k * xh(0)
            If fu > 65535 Or fu < 0 Then
                FltDegLocs.Crr = CType(Math.Floor(Double2UShort(f32k * xh(0)) + q), UShort)
            Else
                FltDegLocs.Crr = CType(Math.Floor(f32k * xh(0) + q), UShort)
                '  To correct for the double to short cast round problem put q on the left instead of right
            End If
            ' Cri takes the negated xh(1). Outside the unsigned range it is cast to Short and
            ' passed to Short2UShort; inside it, CType rounds halves to even.
            fu = f32k * xh(1) * -1
            If fu > 65535 Or fu < 0 Then
                FltDegLocs.Cri = Short2UShort(CType(fu, Short))
            Else
                FltDegLocs.Cri = CType(fu, UShort)
                '  To correct for the double to short cast round problem put q on the left instead of right
            End If

            fu = f32k * xh(4)
            If fu > 65535 Or fu < 0 Then
                FltDegLocs.Crd = CType(Math.Floor(Double2UShort(f32k * xh(4)) + q), UShort)
            Else
                FltDegLocs.Crd = CType(Math.Floor(f32k * xh(4) + q), UShort)
            End If
            fu = f32k * xh(2)
            If fu > 65535 Or fu < 0 Then
                ' Cir is rounded with Math.Round, which sends halves to even, instead of adding q
                ' and flooring.
                FltDegLocs.Cir = CType(Math.Round(Double2UShort(f32k * xh(2)) + q), UShort)
            Else
                FltDegLocs.Cir = CType(Math.Round(f32k * xh(2)), UShort)
            End If
            fu = f32k * xh(3)
            If fu > 65535 Or fu < 0 Then
                FltDegLocs.Cii = CType(Math.Floor(Double2UShort(f32k * xh(3)) + q), UShort)
            Else
                FltDegLocs.Cii = CType(Math.Floor(f32k * xh(3) + q), UShort)
            End If
            ' To correct for the double to short cast round problem put q on the left instead of right
            Dim d As Double
            ' With setFlag the Cid product is floored first. When Double2UShort(d) gives 0, the
            ' test 0 + 0.5 = 0.5 holds and 0.5 is added to d.
            If setFlag Then
                d = Math.Floor(f32k * xh(5))
                If Double2UShort(d) + q = 0.5 Then d += 0.5
            Else
                d = f32k * xh(5)
                If Double2UShort(d) + q = 0.5 Then d += 0.5
            End If
            If d > 65535 Or d < 0 Then
                FltDegLocs.Cid = CType(Math.Floor(Double2UShort(d) + q), UShort)
            Else
                FltDegLocs.Cid = CType(Math.Floor(d + q), UShort)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Bp Exception : " & ex.Message)
        End Try
    End Function

    Function MakeFltFreq12(ByVal newfreq As Double)
        Dim temp As cplx
        Dim Wrkfreq As UInteger
        Try
            ' A zero frequency leaves Freq1 and Freq2 unchanged.
            If newfreq = 0 Then Exit Function
            ' The frequency becomes tan(2π f / rate) scaled by 2^32, and tangents above
            ' Integer.MaxValue / 2^32, just under 0.5, are capped at Integer.MaxValue. At a rate
            ' of 1000 the cap starts near 73.8 Hz, and 60 Hz gives tan(0.377) ≈ 0.396, about
            ' 1.70e9. The tangent is rounded to 15 decimals through text before scaling.
            If newfreq <= Math.Atan(Integer.MaxValue / (65536.0 * 65536.0)) * savedickscanrate / TWO_PI Then
                Dim q As Double = CDbl(Math.Tan(newfreq * (2 * Math.PI) / DickScanRate).ToString("0.000000000000000")) * 65536 * 65536
                If q > UInteger.MaxValue Or q < 0 Then
                    ' Products outside the UInteger range go through Double2Integer before
                    ' rounding.
                    Wrkfreq = CType(Math.Round(Double2Integer(q) + 0.5), UInteger)
                Else
                    Wrkfreq = CType(Math.Floor(q + 0.5), UInteger)
                End If
            Else
                Wrkfreq = CType(Integer.MaxValue, UInteger)
            End If
            ' The 32-bit result is stored in temp.lng and read back as temp.imag for Freq1 and
            ' temp.real for Freq2, with negatives passed through Short2UShort. MakeFltFreqLim
            ' reassembles them the same way.
            If Wrkfreq > Integer.MaxValue Then
                temp.lng = UInt2Integer(Wrkfreq)
            Else
                temp.lng = CType(Wrkfreq, Integer)
            End If
            If temp.imag < 0 Then
                FltDegLocs.Freq1 = Short2UShort(temp.imag)
            Else
                FltDegLocs.Freq1 = CType(temp.imag, UShort)
            End If
            If temp.real < 0 Then
                FltDegLocs.Freq2 = Short2UShort(temp.real)
            Else
                FltDegLocs.Freq2 = CType(temp.real, UShort)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  MakeFltFreq12 Exception: : " & ex.Message)
        End Try

    End Function


    Function FltSequence()
        Dim temp1 As Double
        Dim holdval As Double
        Dim temp2 As Single
        Dim exception As Double
        Try

            temp1 = 120 * pi_over_180
            temp2 = GetClockSpeed()
            If TCF.dsp Is Nothing Then Exit Function
            ' holdval is 2π × FPSF × jumper / clock, in radians, so an FPSF of 60, a jumper of 4
            ' and a clock of 80000 give about 0.01885.
            holdval = FPSF * 360 / (temp2 / TCF.dsp(0).info.one.jumper) * 1 * (TWO_PI / 360)


            ' Six words are made from f32k times cos and sin of 120° + holdval, of holdval alone,
            ' and of 120° - holdval divided by 3, with the last sine negated. Each gets 0.5 added
            ' before TestForOverflow.
            exception = f32k * Math.Cos(temp1 + holdval) + 0.5
            exception = TestForOverflow(exception)
            ' Positive values below 65535 are floored, larger ones go through Double2UShort, and
            ' negatives above Short.MinValue are rounded and passed to Short2UShort. A value of
            ' exactly 0 or 65535 leaves the field unchanged.
            If exception > UShort.MaxValue Then
                FltDegLocs.seq0 = Double2UShort(exception)
            ElseIf exception < UShort.MaxValue And exception > 0 Then
                FltDegLocs.seq0 = CType(Math.Floor(exception), UShort)
            ElseIf exception < 0 And exception > Short.MinValue Then
                FltDegLocs.seq0 = Short2UShort(CType(Math.Round(exception), Short))
            End If

            exception = f32k * Math.Sin(temp1 + holdval) + 0.5
            exception = TestForOverflow(exception)
            If exception > UShort.MaxValue Then
                FltDegLocs.seq1 = Double2UShort(exception)
            ElseIf exception < UShort.MaxValue And exception > 0 Then
                FltDegLocs.seq1 = CType(Math.Floor(exception), UShort)
            ElseIf exception < 0 And exception > Short.MinValue Then
                FltDegLocs.seq1 = Short2UShort(CType(Math.Round(exception), Short))
            End If

            exception = f32k * Math.Cos(holdval) + 0.5
            exception = TestForOverflow(exception)
            If exception > UShort.MaxValue Then
                FltDegLocs.seq2 = Double2UShort(exception)
            ElseIf exception < UShort.MaxValue And exception > 0 Then
                FltDegLocs.seq2 = CType(Math.Floor(exception), UShort)
            ElseIf exception < 0 And exception > Short.MinValue Then
                FltDegLocs.seq2 = Short2UShort(CType(Math.Round(exception), Short))
            End If

            exception = f32k * Math.Sin(holdval) + 0.5
            exception = TestForOverflow(exception)
            If exception > UShort.MaxValue Then
                FltDegLocs.seq3 = Double2UShort(exception)
            ElseIf exception < UShort.MaxValue And exception > 0 Then
                FltDegLocs.seq3 = CType(Math.Floor(exception), UShort)
            ElseIf exception < 0 And exception > Short.MinValue Then
                FltDegLocs.seq3 = Short2UShort(CType(Math.Round(exception), Short))
            End If

            exception = f32k * Math.Cos(temp1 - holdval) / 3 + 0.5
            exception = TestForOverflow(exception)
            If exception > UShort.MaxValue Then
                FltDegLocs.seq4 = Double2UShort(exception)
            ElseIf exception < UShort.MaxValue And exception > 0 Then
                FltDegLocs.seq4 = CType(Math.Floor(exception), UShort)
            ElseIf exception < 0 And exception > Short.MinValue Then
                ' seq4 and seq5 round negative values with Ceiling instead of Round.
                FltDegLocs.seq4 = Short2UShort(CType(Math.Ceiling(exception), Short))
            End If

            exception = f32k * Math.Sin(temp1 - holdval) / 3 + 0.5
            exception = TestForOverflow(exception)
            ' seq5 is negated after the 0.5 has been added.
            Dim n As Double = -1 * exception
            If n > UShort.MaxValue Then
                FltDegLocs.seq5 = Double2UShort(n)
            ElseIf n < UShort.MaxValue And n > 0 Then
                FltDegLocs.seq5 = CType(Math.Floor(n), UShort)
            ElseIf n < 0 And n > Short.MinValue Then
                FltDegLocs.seq5 = Short2UShort(CType(Math.Ceiling(n), Short))
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FltSequence : " & ex.Message)
        End Try
    End Function


    Public Function TestForOverflow(ByVal initial_value As Double) As Double
        ' Values at or above 32768 lose the 0.5 added for rounding, so 32768.3 becomes 32767.8,
        ' which FltSequence floors to 32767.
        If initial_value >= Short.MaxValue + 1 Then
            Return (initial_value - 0.5)
        Else : Return (initial_value)
        End If

    End Function


    Function GetClockSpeed() As Single
        Try
            ' Same 24-bit value as GetClkSpeed from block 1, returned as Single. With an 8-bit
            ' high part the value stays below 2^24, so a Single holds it exactly.
            If TCF.dsp Is Nothing Then Exit Function
            Dim pqr As UInteger
            pqr = CType(TCF.dsp(1).info.two.SpeedMSB, UInteger) << 16
            Return (pqr + TCF.dsp(1).info.two.SpeedLSW)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GetClockSpeed exception: : " & ex.Message)
        End Try
    End Function


    Function MakeTimeConstant(ByVal seconds As Double) As UShort
        Dim temp As Double
        Dim answer As UShort
        Try
            ' Zero seconds returns 0. Otherwise the word is f32 / rate / seconds, rounded, so 0.5
            ' s at a rate of 1000 gives f32 / 500. Formatting with "0.000" and converting back
            ' leaves the number unchanged.
            If seconds = 0 Then Return (CType("0.000", UShort))
            temp = f32 / DickScanRate / seconds
            If temp > UShort.MaxValue Then
                answer = Double2UShort(temp)
            Else
                answer = CType(Math.Round(temp), UShort)
            End If
            Return (CType(answer.ToString("0.000"), UShort))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MakeTimeConstant Exception: : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Converts milliseconds to counts
    ''' </summary>
    ''' <param name="nowafloat"></param>
    ''' <returns>counts</returns>
    Function CountMake(ByVal nowafloat As Double) As UShort
        Dim temp As Double
        Try
            ' Milliseconds become counts as ms × rate / 1000, capped at 65535. CType rounds halves
            ' to even, so 12.5 ms at 1000 gives 12.
            temp = nowafloat
            temp *= DickScanRate
            temp /= 1000
            If temp > UShort.MaxValue Then temp = UShort.MaxValue
            Return (CType(temp, UShort))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " CountMake Exception: : " & ex.Message)
        End Try
    End Function

    Function hex2eunits(ByVal hexval As UShort, ByVal channel_id As Short) As Single
        Try
            Dim SignalOrderIndex As Short
            SignalOrderIndex = FindSignalOrder(CType(channel_id, UShort), CType(dataDescriptor.o_data.ccnt, Short))
            Dim temp As Single
            ' The engineering value is sqrt(hex / f32k) × 5 / calib, or × 5 / secondary when
            ' display_triggers_in_secondary_units is set. A word of f32k/4 with a calib of 2.5
            ' gives 0.5 × 2 = 1.0, and a zero word gives 0.
            If hexval Then
                If display_triggers_in_secondary_units = False Then
                    temp = CType(Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(SignalOrderIndex).vdata.asets.calib), Single)
                Else
                    temp = CType(Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(SignalOrderIndex).vdata.asets.secondary), Single)
                End If
            Else : temp = 0.0F
            End If
            Return temp
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " hex2eunits exception: " & ex.Message)
        End Try
    End Function

    Function eunits2hex(ByVal eunits As Double, ByVal channel_id As UShort) As UShort
        Try
            Dim temp As Single
            Dim answer As UShort
            Dim SignalOrderIndex As Short
            SignalOrderIndex = FindSignalOrder(channel_id, CType(dataDescriptor.o_data.ccnt, Short))
            If eunits Then
                If display_triggers_in_secondary_units = False Then
                    ' Inverse of hex2eunits: (eunits / 5 × scale)² × f32k, capped at 32767. A
                    ' value of 1.0 with a calib of 2.5 gives 0.25 × f32k.
                    temp = CType(eunits / 5 * dataDescriptor.sigrec(SignalOrderIndex).vdata.asets.calib, Single)
                Else
                    temp = CType(eunits / 5 * dataDescriptor.sigrec(SignalOrderIndex).vdata.asets.secondary, Single)
                End If
                temp *= temp
                temp = CType(temp * f32k, Single)
                If temp > Short.MaxValue Then
                    answer = 32767
                Else
                    answer = CType(temp, UShort)
                End If
            Else : answer = 0
            End If
            Return (answer)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " eunits2hex exception: " & ex.Message)
        End Try
    End Function

    Function d_to_ui_to_d(ByVal value As Double, ByVal channel_id As UShort) As Double
        Try
            ' A round trip through the word form, returning the value as it comes back after
            ' conversion to the stored word.
            Return hex2eunits(eunits2hex(value, channel_id), CType(channel_id, Short))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " d_to_ui_to_d Exception: " & ex.Message)
        End Try
    End Function

    Function SquareRootOfSum(ByVal first_value As Short, ByVal second_value As Short, ByVal channel_id As UShort) As Double
        Try
            Dim temp1 As Single
            Dim temp2 As Single
            Dim temps As Single
            ' Converts both words and returns the root of the sum of their squares, so 3.0 and 4.0
            ' give 5.0.
            temp1 = hex2eunits(CType(first_value, UShort), CType(channel_id, Short))
            temp1 *= temp1
            temp2 = hex2eunits(CType(second_value, UShort), CType(channel_id, Short))
            temp2 *= temp2
            temps = temp1 + temp2
            Return (Math.Sqrt(temps))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfSum Exception: " & ex.Message)
        End Try
    End Function

    Function undo_time_constant(ByVal binary As Short) As Single
        Dim seconds As Double
        Dim temp As Single = 0.0
        Try
            seconds = CType(binary, Double)
            ' Inverse of MakeTimeConstant, using savedickscanrate: at a rate of 1000, a word of
            ' f32 / 500 gives 0.5 seconds. A zero word stays 0.
            If Not binary = 0 Then
                temp = CType(f32 / savedickscanrate / seconds, Single)
            End If
            Return temp
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " undo_time_constant exception : " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns a cplx? 12-bit floating point, not two 12-bit floating points...
    ''' </summary>
    ''' <param name="diff">Is a fraction or percent in 0-1 format..., It's not 100 or more</param>
    ''' <returns></returns>
    Function MakeFltFreqLim(ByVal diff As Double) As UShort
        Dim temp1, temp4 As cplx
        Dim shift As UShort
        Dim UnWrkFreqDouble1, UnWrkFreqDouble2 As Double
        Dim temp2, temp3 As Double
        Try
            ' double to cplx
            If FltDegLocs.Freq1 > Short.MaxValue Then
                temp1.imag = UShort2Short(FltDegLocs.Freq1)
            Else : temp1.imag = CType(FltDegLocs.Freq1, Short)
            End If
            If FltDegLocs.Freq2 > Short.MaxValue Then
                temp1.real = UShort2Short(FltDegLocs.Freq2)
            Else : temp1.real = CType(FltDegLocs.Freq2, Short)
            End If
            If temp1.lng Then
                ' Recovers the frequency as atan(lng / 2^32) × rate / 2π, subtracts diff, and
                ' takes the difference of the two tangents.
                UnWrkFreqDouble1 = Math.Atan(temp1.lng / (65536.0 * 65536.0)) * DickScanRate / TWO_PI
                UnWrkFreqDouble2 = UnWrkFreqDouble1 - diff
                temp2 = Math.Tan((UnWrkFreqDouble1 * TWO_PI) / DickScanRate)
                temp3 = Math.Tan((UnWrkFreqDouble2 * TWO_PI) / DickScanRate)
                temp2 -= temp3
                ' + binds tighter than <<, so the factor is 2 to the power Fshift + 1; an Fshift
                ' of 3 gives 16.
                temp2 *= (1 << FltDegLocs.Fshift + 1)
                temp2 *= 65536
                temp2 *= 65536
                ' Products outside the Integer range go through Double2Integer.
                If temp2 > Integer.MaxValue Or temp2 < Integer.MinValue Then
                    temp4.lng = Double2Integer(temp2)
                Else : temp4.lng = CType(temp2, Integer)
                End If

                ' The value is halved until it is at most f32k, counting the halvings. A value
                ' between 2 and 4 times f32k is shifted twice.
                shift = 0
                Do While (temp4.lng > f32k)
                    temp4.lng >>= 1
                    shift += 1S
                Loop
                ' &HFFFF - &HF is &HFFF0, so the low four bits are replaced by the shift count:
                ' &H7ABC after two shifts becomes &H7AB2.
                temp4.lng = temp4.lng And (&HFFFF - &HF)
                temp4.lng = temp4.lng Or (shift And &HF)
                Return (CType(temp4.lng, UShort))

            End If
            ' A zero frequency word returns 0.
            Return 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MakeFltFreqLim Exception: : " & ex.Message)
        End Try
    End Function

    Function SquareRootOfDifference(ByVal first_value As Short, ByVal second_value As Short, ByVal channel_id As UShort) As Double
        Try
            Dim temp1 As Single
            Dim temp2 As Single
            Dim temps As Single
            temp1 = hex2eunits(CType(first_value, UShort), CType(channel_id, Short))
            temp1 *= temp1
            temp2 = hex2eunits(CType(second_value, UShort), CType(channel_id, Short))
            temp2 *= temp2
            ' Returns the root of the difference of squares. When the second value is larger,
            ' Math.Sqrt returns NaN.
            temps = temp1 - temp2
            Return (Math.Sqrt(temps))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfDifference Exception: : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Puts the values back into the TCF after EditDSPRecorder
    ''' </summary>
    ''' <param name="DtIndex"></param>
    ''' <param name="SecIndex"></param>
    ''' <remarks></remarks>
    Function ReverseTdispatX(ByVal DtIndex As Short, ByVal SecIndex As Short)
        Try
            ' Only OpLim0 and OpLim, in columns SecIndex + 4 and SecIndex + 5, are written back,
            ' for rows 0 to 31. A negative row clears TempDispatX instead.
            If DtIndex >= 0 Then
                If DtIndex <= 31 Then
                    SmallFolder(DtIndex, SecIndex + 4S) = TempDispatX.OpLim0
                    SmallFolder(DtIndex, SecIndex + 5S) = TempDispatX.OpLim
                End If
            Else
                TempDispatX.Dispatx1.DataBase = &H0US
                TempDispatX.Dispatx1.Action = &H0US
                TempDispatX.BlockX = &H0US
                TempDispatX.BlockY = &H0US
                TempDispatX.OpLim0 = &H0US
                TempDispatX.OpLim = &H0US
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TdispatX Exception: : " & ex.Message)
        End Try
    End Function

    Public Function IndListBoxIndex_To_MyDpmIndex(ByVal this_index As Integer) As Integer
        Try
            Dim return_index As Integer = -1
            ' Entries 19 to 50 hold the individual digitals, so list index n matches the first
            ' entry there whose position is n + 1, or -1 if none does. Entries below 19 carry
            ' positions from the per-type numbering, which a search starting at 19 keeps out of
            ' the match.
            For myindex As Integer = 19 To 50
                If Mdpm(iCurrentDPM).PosnInTypeOrder(myindex) = this_index + 1 Then return_index = myindex : Exit For
            Next

            Return (return_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IndListBoxIndex_To_MyDpmIndex :: " & ex.Message)
        End Try

    End Function

#End Region

End Module
