' Loads a recorder configuration held in TCF into this editor control and converts raw DSP
' register words into engineering values. The Populate methods decode packed bit fields into combo
' box indices and text, and the memory and IRIG-B loaders snapshot the incoming values so that the
' matching restore methods can write them back after edits are abandoned.
' InitIndividualDigitalListBox builds the digital channel list one row at a time through
' DisplayOneAllChannelListBoxLine, which also fills the m_scanoffset and m_wordmask tables that
' FindIndividualDigitalIndexNumber later searches. Every method catches its own exceptions and
' writes a timestamped line to sw instead of rethrowing, so a failed call returns Nothing, or 0
' for the numeric functions.
Imports System.Math
Imports System.Convert
Partial Public Class EditRecordInfoUserCtl
    Inherits UserControl

    ''' <summary>
    ''' Decodes modem, port, dial-out, floppy and overview fields into the controls. Each combo
    ''' index comes from masking one bit group out of a packed byte. For example, modem_type
    ''' &amp;HC5 (197) gives 197 And 224 = 192 (type index 0), 197 And 7 = 5 (host port index 2) and
    ''' 197 And 24 = 0 (modem port index 0).
    ''' </summary>
    Public Function PopulateModemSettings()
        Dim temp As Int16
        Dim mem As Int16
        Dim loop_index As Integer
        Dim temp_string As String
        Dim phone_number As String

        Try
            ' Leaving here means none of the controls below are updated either, so they keep
            ' whatever they showed before.
            If TCF.recorder.phone Is Nothing Then Exit Function
            ' Copies at most the characters up to index 15. A NUL in the first position is stepped
            ' over by bumping the loop index; NULs further on are copied as they are. phone_number
            ' starts as Nothing, which String.Concat treats as empty.
            For loop_index = 0 To (TCF.recorder.phone.Length - 1)
                If AscW(TCF.recorder.phone(loop_index)) = 0 Then
                    If loop_index = 0 Then loop_index += 1
                End If
                temp_string = TCF.recorder.phone(loop_index)
                phone_number = String.Concat(phone_number, temp_string)
                If loop_index = 15 Then Exit For
            Next
            PhoneNumberTextBox.Text = phone_number

            'Modem type
            '192 = Haves smartmodem
            '128 = DTC (transparent to the DSP)
            'Type in the SMART modem to program it

            mem = TCF.recorder.modem_type And 224
            ' Bits 5 to 7 (mask 224). The five listed codes map to combo indices out of numeric
            ' order, and the other combinations (96, 160, 224) fall back to index 0.
            If mem = 192 Then
                temp = 0
            ElseIf mem = 128 Then
                temp = 3
            ElseIf mem = 64 Then
                temp = 2
            ElseIf mem = 0 Then
                temp = 1
            ElseIf mem = 32 Then
                temp = 4
            Else
                temp = 0
            End If
            ModemTypeComboBox.SelectedIndex = temp

            'Modem host port
            '1-->modem
            '3-->par
            '4-->exp
            '5-->com3
            mem = TCF.recorder.modem_type And 7
            ' Low three bits. Codes 5, 4, 1 and 0 map to indices 2, 3, 0 and 1, and every other
            ' code falls back to index 0.
            If mem = 5 Then
                temp = 2
            ElseIf mem = 4 Then
                temp = 3
            ElseIf mem = 1 Then
                temp = 0
            ElseIf mem = 0 Then
                temp = 1
            Else
                temp = 0
            End If
            HostPortComboBox.SelectedIndex = temp

            'Modem Host Port Reset Disable
            '1-->no reset
            '3-->reset
            '4-->reset
            '5-->reset
            mem = TCF.recorder.modem_type And 24
            ' Bits 3 and 4 (mask 24) give exactly four values, and each one has its own index.
            If mem = 0 Then temp = 0
            If mem = 8 Then temp = 1
            If mem = 16 Then temp = 2
            If mem = 24 Then temp = 3
            ModemPortComboBox.SelectedIndex = temp


            ' Low nibble of portspeeds, where 0 is read as 6. The codes 12, 6, 3, 2 and 1 map to
            ' indices 0 to 4; for example, portspeeds &H3C gives 12, which is index 0.
            mem = TCF.recorder.portspeeds And 15
            If mem = 0 Then mem = 6
            If mem = 12 Then temp = 0
            If mem = 6 Then temp = 1
            If mem = 3 Then temp = 2
            If mem = 2 Then temp = 3
            If mem = 1 Then temp = 4
            COM1CmbBox.SelectedIndex = temp


            ' Same mapping for the high nibble. For &H3C it is 3, so the recorder port gets index
            ' 2.
            mem = (TCF.recorder.portspeeds >> 4) And 15
            If mem = 0 Then mem = 6
            If mem = 12 Then temp = 0
            If mem = 6 Then temp = 1
            If mem = 3 Then temp = 2
            If mem = 2 Then temp = 3
            If mem = 1 Then temp = 4
            RecorderCOMComboBox.SelectedIndex = temp

            ' Bits 4 and 5 of call_and_time. Bit 1 of the same byte is read separately in
            ' PopulateIrigB.
            mem = (TCF.recorder.call_and_time And 48)
            If mem = 0 Then temp = 0
            If mem = 16 Then temp = 1
            If mem = 32 Then temp = 2
            If mem = 48 Then temp = 3
            DialOutComboBox.SelectedIndex = temp

            ' Only the exact value 64 selects index 1. Zero and every other value select index 0.
            If TCF.recorder.floppy = 0 Then
                temp = 0
            ElseIf TCF.recorder.floppy = 64 Then
                temp = 1
            Else
                temp = 0
            End If
            FloppyDiskComboBox.SelectedIndex = temp

            ' Out-of-range values go through UShort2Short first. Both branches show the magnitude,
            ' so any sign is lost in the text box.
            If TCF.recorder.overview_set < Short.MinValue Or TCF.recorder.overview_set > Short.MaxValue Then
                OverViewTextBox.Text = Abs(UShort2Short(TCF.recorder.overview_set))
            Else
                OverViewTextBox.Text = Abs(TCF.recorder.overview_set)
            End If

            If TCF.recorder.overview_compression = 0 Then
                OverViewCompressionTextBox.Text = "Automatic"
            Else
                temp = TCF.recorder.overview_compression
                ' Reads the byte as two's complement. Byte.MaxValue \ 2 is 127, so 250 becomes
                ' (256 - 250) * -1 = -6, while 100 stays 100.
                If temp > Byte.MaxValue \ 2 Then temp = (Byte.MaxValue + 1 - temp) * -1
                OverViewCompressionTextBox.Text = temp.ToString
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateModemSettings Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns early when TCF.dsp is Nothing. The fault sizes and packing factor all come from
    ''' dsp(0), and the memory limit comes from the recorder block.
    ''' </summary>
    Public Function PopulateMemorySettings()
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' The snapshot is taken before the text boxes are filled, so ReStoreOriginalValues
            ' writes back exactly the values that were loaded here.
            StoreOriginalValues()
            PrefaultTextBox.Text = CType(TCF.dsp(0).prefault, Int16)
            PostFaultTextBox.Text = CType(TCF.dsp(0).postfault, Int16)
            MinFaultTextBox.Text = CType(TCF.dsp(0).minfault, Int16)
            MaxFaultTextBox.Text = CType(TCF.dsp(0).maxfault, Int16)

            MemoryLimitTextBox.Text = CType(TCF.recorder.memory_limit, UInt32)
            PackingFactorTextBox.Text = CType(TCF.dsp(0).info.one.packFactor, Int16)
            ' The Update calls derive their displayed times from the values just placed in the
            ' fault text boxes, so they must follow those assignments.
            UpdatePrefaultTimeAndCycles()
            UpdateMinfaultTimeAndCycles()
            UpdateMaxfaultTimeAndCycles()
            UpdatePostfaultTimeAndCycles()
            UpdateMegabytesStorage() 'Gotta call after the prefault, min fault, etc. is updated

            ' Runs last, once every memory field is populated.
            PopUpMemoryOverwrite()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateMemorySettings Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies the dsp(0) fault sizes, the packing factor and the recorder memory limit into fields
    ''' that ReStoreOriginalValues later reads.
    ''' </summary>
    Public Function StoreOriginalValues()
        Try
            Prefault = TCF.dsp(0).prefault
            PostFault = TCF.dsp(0).postfault
            MinFault = TCF.dsp(0).minfault
            MaxFault = TCF.dsp(0).maxfault

            MemLimit = TCF.recorder.memory_limit

            PackFactor = TCF.dsp(0).info.one.packFactor

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " StoreOriginalValues Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Exact inverse of StoreOriginalValues. It writes the snapshot fields back into dsp(0) and the
    ''' recorder block without touching the controls.
    ''' </summary>
    Public Function ReStoreOriginalValues()
        Try
            TCF.dsp(0).prefault = Prefault
            TCF.dsp(0).postfault = PostFault
            TCF.dsp(0).minfault = MinFault
            TCF.dsp(0).maxfault = MaxFault

            TCF.recorder.memory_limit = MemLimit

            TCF.dsp(0).info.one.packFactor = PackFactor
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ReStoreOriginalValues Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds the exception logging around PopUpRatesAndSpeeds.
    ''' </summary>
    Public Function PopulateRatesSpeeds()
        Try
            PopUpRatesAndSpeeds()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateRatesSpeeds Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when every step succeeds. On an exception it logs and returns Nothing, so
    ''' callers can tell the two cases apart.
    ''' </summary>
    Public Function PopulateIrigB() As Object
        'Populate the Irig B data here and keep track of
        'what the used has changed

        Dim state_index As Short
        Dim temp As Int16
        Try
            IRIGOffsetTextBox.Text = CType(TCF.recorder.irigb.ost, Int16)
            IRIGMaskTextBox.Text = CType(TCF.recorder.irigb.msk, Int16)
            ScfTime.Text = TCF.recorder.SCF_Time
            SamplePerSecond.Text = TCF.recorder.RTC_Sample_rate
            RTCCableDelay.Text = TCF.recorder.RTC_Cable_delay
            RTCGlitchCounter.Text = TCF.recorder.RTC_Glitch_cntr
            RTCIrigbOut.Text = CType(TCF.recorder.RTC_Irigb_out_shift, Int16)

            ' Bit 15 of rte carries the sign, and bit 1 of call_and_time marks FAST. Sign set with
            ' FAST gives index 2, sign set without it gives 0, sign clear with it gives 1, and
            ' sign clear without it gives 3. For example, rte = -100 with call_and_time = 2 gives
            ' index 2.
            temp = TCF.recorder.irigb.rte
            ' &H8000 is an Integer literal, so the Int16 is widened with its sign first. Any
            ' negative rte leaves 32768 here and a positive one leaves 0.
            Dim negative As Long = (temp And &H8000)
            If (temp And &H8000) Then temp = -temp
            If (negative) Then
                If (TCF.recorder.call_and_time And &H2) Then
                    state_index = 2 '(-FAST)
                Else
                    state_index = 0 ' (-AUTO) 
                End If
            Else
                If (TCF.recorder.call_and_time And &H2) Then
                    state_index = 1 'FAST
                Else
                    state_index = 3 'AUTO
                End If
            End If

            ' The index is also kept in old_state_index, so a later selection can be compared
            ' against the loaded state.
            old_state_index = state_index
            IRIGStateComboBox.SelectedIndex = old_state_index 'Set it to the proper value

            'Store the original values over here
            IrigBStoreOriginalDataValues()

            ' Only zero or a single set bit from 1 to 128 is accepted, and they map to indices 0
            ' to 8. A combination of bits shows the message and resets both controls to 0, but
            ' irigb.msk itself is left unchanged.
            If TCF.recorder.irigb.msk = 0 Then 'ALL
                IrigMaskComboBox.SelectedIndex = 0
            ElseIf TCF.recorder.irigb.msk = 1 Then ' SEC16 = 1;
                IrigMaskComboBox.SelectedIndex = 1
            ElseIf TCF.recorder.irigb.msk = 2 Then 'MIN20=2
                IrigMaskComboBox.SelectedIndex = 2
            ElseIf TCF.recorder.irigb.msk = 4 Then ' HR24= 4 
                IrigMaskComboBox.SelectedIndex = 3
            ElseIf TCF.recorder.irigb.msk = 8 Then ' DOY25 = 8 
                IrigMaskComboBox.SelectedIndex = 4
            ElseIf TCF.recorder.irigb.msk = 16 Then ' YR26 = 16 
                IrigMaskComboBox.SelectedIndex = 5
            ElseIf TCF.recorder.irigb.msk = 32 Then ' BC27 = 32 
                IrigMaskComboBox.SelectedIndex = 6
            ElseIf TCF.recorder.irigb.msk = 64 Then ' FRAC30 = 64 
                IrigMaskComboBox.SelectedIndex = 7
            ElseIf TCF.recorder.irigb.msk = 128 Then ' CF58_73 = 128 
                IrigMaskComboBox.SelectedIndex = 8
            Else
                MsgBox("Illegal IRIG-B Mask of " & IRIGMaskTextBox.Text & ".  Defaulting to zero")
                IrigMaskComboBox.SelectedIndex = 0
                IRIGMaskTextBox.Text = 0
            End If
            ' Accepted rates are 0 and multiples of 960 from 1920 to 8640. For a nonzero rate the
            ' index is rate / 960 - 1; for example, 2880 / 960 = 3 gives index 2. Any other rate
            ' resets the controls to 0 and leaves RTC_Sample_rate unchanged.
            If TCF.recorder.RTC_Sample_rate = 0 Then 'Ext IRIGB
                RTCSampleRateCmbBox.SelectedIndex = 0
            ElseIf TCF.recorder.RTC_Sample_rate = 1920 Then 'Int IRIGB
                RTCSampleRateCmbBox.SelectedIndex = 1
            ElseIf TCF.recorder.RTC_Sample_rate = 2880 Then '45Hz
                RTCSampleRateCmbBox.SelectedIndex = 2
            ElseIf TCF.recorder.RTC_Sample_rate = 3840 Then '60Hz
                RTCSampleRateCmbBox.SelectedIndex = 3
            ElseIf TCF.recorder.RTC_Sample_rate = 4800 Then '75Hz
                RTCSampleRateCmbBox.SelectedIndex = 4
            ElseIf TCF.recorder.RTC_Sample_rate = 5760 Then '90Hz
                RTCSampleRateCmbBox.SelectedIndex = 5
            ElseIf TCF.recorder.RTC_Sample_rate = 6720 Then '105Hz
                RTCSampleRateCmbBox.SelectedIndex = 6
            ElseIf TCF.recorder.RTC_Sample_rate = 7680 Then '120Hz
                RTCSampleRateCmbBox.SelectedIndex = 7
            ElseIf TCF.recorder.RTC_Sample_rate = 8640 Then '135Hz
                RTCSampleRateCmbBox.SelectedIndex = 8
            Else
                MsgBox("Illegal Sample Rate of " & SamplePerSecond.Text & ".  Defaulting to zero")
                RTCSampleRateCmbBox.SelectedIndex = 0
                SamplePerSecond.Text = 0
            End If
            ' InitIndividualDigitalListBox only appends rows, so without this clear a repeated
            ' call would duplicate the list.
            IrigbIndDigLvItem.Items.Clear()
            InitIndividualDigitalListBox() 'Ok Populate the listbox for teh individual digitals

            Return True

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateIrigB:  " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds 32 rows (channel slots 19 to 50) for each of the iNumFaults DPMs. It then looks up the
    ''' current offset and mask in the tables those rows filled and selects the matching row. The
    ''' lookup must come after all rows are added, or the tables and the item positions would not
    ''' yet exist.
    ''' </summary>
    Public Function InitIndividualDigitalListBox()
        Dim dpmid As Integer
        Dim index_num As Integer
        Dim indexg As Integer
        'Check out the old_irig,msk values, and populate the listview using the 
        'findindividualdigitalindex function
        Try
            For dpmid = 0 To iNumFaults - 1
                index_num = 19
                For indexg = 19 To 50
                    DisplayOneAllChannelListBoxLine(indexg, index_num, dpmid)
                    index_num += 1
                Next
            Next
            ' Both text box strings are converted to Integer implicitly. Non-numeric text throws
            ' here and is logged, and no row is selected.
            allchannellist2_box_index = FindIndividualDigitalIndexNumber(IRIGOffsetTextBox.Text, IRIGMaskTextBox.Text)

            'take care of individual digitals here
            If allchannellist2_box_index = -1 Then GoTo skip_individual
            ' The table position found by the search is used directly as the list item position.
            IrigbIndDigLvItem.SelectedIndices.Add(allchannellist2_box_index)
skip_individual:

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InitIndividualDigitalListBox:  " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Linear search of the first 256 table entries. An entry matches only when both its offset and
    ''' its mask are equal, and the first match wins. When no entry matches, the For loop ends with
    ''' indexg at 256, which becomes -1.
    ''' </summary>
    Public Function FindIndividualDigitalIndexNumber(ByVal byteoffset As Integer, ByVal bitmask As Integer) As Integer
        Dim indexg As Integer
        Try
            For indexg = 0 To 255
                If m_scanoffset(indexg) = byteoffset And m_wordmask(indexg) = bitmask Then
                    Exit For
                End If
            Next
            If indexg >= 256 Then indexg = -1
            Return indexg
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FindIndividualDigitalIndexNumber:  " & ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Adds one row for slot from_i and records scan data for that channel. Slots below Boundary
    ''' use the analog sigrec entry, slots from Boundary to 18 get only a "Not available" subitem,
    ''' and slots 19 and up use the digitalchannel entry.
    ''' </summary>
    Public Function DisplayOneAllChannelListBoxLine(ByVal from_i As Integer, ByVal to_j As Integer, ByVal DPMNumber As Integer)

        Dim counter As Integer
        Dim index_t As Integer
        Dim m_chan_id_temp_holder As Short
        Dim j As Integer
        Dim DigChannelId As UShort
        Dim sigrec_index As Integer
        Dim digrec_index As Integer
        Dim FolderIndex As Short
        Dim ChanType As Short
        Dim TypeOrderPosn As Short
        Dim TriggerType As Short
        Dim TriggerSubType As Short
        Dim indext As Integer
        Dim ChanId As UShort

        'In this routine we'll be working with the folder index rather than the
        'type or the subtype.
        'Also we'll be giving it a chan_id and be asked if this chan_id is included
        'in the list or not.

        Try

            Dim templvi As System.Windows.Forms.ListViewItem = New ListViewItem
            If from_i < Boundary Then
                index_t = Mdpm(DPMNumber).SigrecIndex(from_i)

                templvi.Text = New String(dataDescriptor.sigrec(index_t).ident)
                templvi.SubItems.Add(New String(dataDescriptor.sigrec(index_t).glable))
            ElseIf from_i >= Boundary And from_i < 19 Then
                templvi.SubItems.Add("Not available")
            Else
                index_t = Mdpm(DPMNumber).DigrecIndex(from_i)
                templvi.Text = New String(dataDescriptor.digitalchannel(index_t).ident)
                templvi.SubItems.Add(New String(dataDescriptor.digitalchannel(index_t).glabel))
            End If
            ' Suspends list repainting while the single item is added.
            IrigbIndDigLvItem.BeginUpdate()
            IrigbIndDigLvItem.Items.Add(templvi)
            IrigbIndDigLvItem.EndUpdate()
            templvi = Nothing


            m_chan_id_temp_holder = Mdpm(DPMNumber).ChannelId(from_i)
            DigChannelId = Mdpm(DPMNumber).DigChannelId(from_i)
            sigrec_index = Mdpm(DPMNumber).SigrecIndex(from_i)
            digrec_index = Mdpm(DPMNumber).DigrecIndex(from_i)
            FolderIndex = Mdpm(DPMNumber).FolderIndex(from_i)
            ChanType = Mdpm(DPMNumber).ChannelType(from_i)
            TypeOrderPosn = Mdpm(DPMNumber).PosnInTypeOrder(from_i)
            TriggerType = Mdpm(DPMNumber).TriggerType(from_i)
            TriggerSubType = Mdpm(DPMNumber).TriggerSubType(from_i)
            ChanId = dataDescriptor.o_data.chan(from_i)
            indext = dataDescriptor.o_data.ccnt

            j = dataDescriptor.digitalchannel(index_t).mask

            ' Searches the first ccnt entries of the channel list for this slot's channel id. The
            ' position where it is found becomes the scan offset.
            For counter = 0 To dataDescriptor.o_data.ccnt - 1
                If Mdpm(DPMNumber).ChannelId(from_i) = dataDescriptor.o_data.chan(counter) Then
                    'Here the scan offset

                    m_Dname(index_t) = New String(dataDescriptor.sigrec(index_t).ident) + New String(dataDescriptor.sigrec(index_t).glable)
                    m_chanid(index_t) = Mdpm(DPMNumber).ChannelId(from_i)
                    ' Bit 3 of the table index picks which half of the word the channel's digitals
                    ' use. Set: offset counter * 2 with the low mask byte. Clear: offset counter *
                    ' 2 + 1 with the high byte shifted down. For example, a match at counter 3
                    ' with mask &H1200 and bit 3 clear stores offset 7 and mask &H12.
                    If index_t And 8 Then
                        m_scanoffset(index_t) = CUInt(counter * 2)
                        'the line below is for all channels
                        m_wordmask(index_t) = CUInt(dataDescriptor.digitalchannel(index_t).mask And 255)
                        'Both status and new masks are always less than 2^8
                        'All status and mask less than lower 8 bits.
                        Exit For
                    Else
                        m_scanoffset(index_t) = CUInt(counter * 2 + 1)

                        'the line below is for all channels
                        m_wordmask(index_t) = dataDescriptor.digitalchannel(index_t).mask >> 8 ' word mask
                        Exit For
                    End If

                End If
            Next counter
            counter = counter
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayOneAllChannelListBoxLine:  " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Saves the IRIG-B and RTC fields that IrigBRestoreOriginalDataValues writes back.
    ''' PopulateIrigB calls it after deriving the state index and before validating the mask and
    ''' rate.
    ''' </summary>
    Public Function IrigBStoreOriginalDataValues()
        Try
            Irig_temp_ost = TCF.recorder.irigb.ost
            Irig_temp_msk = TCF.recorder.irigb.msk
            Irig_temp_rte = TCF.recorder.irigb.rte
            Irig_temp_speed = TCF.recorder.RTC_Sample_rate
            Irig_temp_cable = TCF.recorder.RTC_Cable_delay
            Irig_temp_glitch = TCF.recorder.RTC_Glitch_cntr
            Irig_temp_out_shift = TCF.recorder.RTC_Irigb_out_shift

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IrigBStoreOriginalDataValues Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the IRIG-B snapshot back into the recorder block. The controls are not refreshed.
    ''' </summary>
    Public Function IrigBRestoreOriginalDataValues()
        Try
            TCF.recorder.irigb.ost = Irig_temp_ost
            TCF.recorder.irigb.msk = Irig_temp_msk
            TCF.recorder.irigb.rte = Irig_temp_rte
            TCF.recorder.RTC_Sample_rate = Irig_temp_speed
            TCF.recorder.RTC_Cable_delay = Irig_temp_cable
            TCF.recorder.RTC_Glitch_cntr = Irig_temp_glitch
            TCF.recorder.RTC_Irigb_out_shift = Irig_temp_out_shift
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IrigBRestoreOriginalDataValues Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Splits HostSpeed into dsp(1).info.two. UInt2uShort called with False, then narrowed by
    ''' Ushort2Byte, fills SpeedMSB; called with True it fills SpeedLSW.
    ''' </summary>
    Public Function SetClkSpeed()
        ' Fix CPU speed
        Dim clk_sp As UInt32

        Try

            clk_sp = HostSpeed

            ' HostSpeed has already been read, but nothing is written when there is no dsp array.
            If TCF.dsp Is Nothing Then Exit Function
            TCF.dsp(1).info.two.SpeedMSB = Ushort2Byte(UInt2uShort(clk_sp, False))
            TCF.dsp(1).info.two.SpeedLSW = UInt2uShort(clk_sp, True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetClkSpeed Exception: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Same split as SetClkSpeed, applied to DSP_Speed and dsp(2).info.three. There is no Nothing
    ''' check, so a missing dsp array throws and is only logged.
    ''' </summary>
    Public Function set_dsp_instruction_speed()
        Dim spd_int As UInt64

        Try
            spd_int = DSP_Speed

            TCF.dsp(2).info.three.SpeedMSB = Ushort2Byte(UInt2uShort(spd_int, False))
            TCF.dsp(2).info.three.SpeedLSW = UInt2uShort(spd_int, True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " set_dsp_instruction_speed Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' On an exception the Double default of 0 is returned. The caller cannot tell this apart from
    ''' a zero determinant.
    ''' </summary>
    Public Function get_q_value() As Double
        Dim rl As Double
        Dim ii As Double
        Dim ir As Double
        Dim temp As Double

        Try
            ' Determinant of the 2x2 register matrix [Crr Cri; Cir Cii], each entry a signed word
            ' scaled by 1/f32k.
            rl = UShort2Short(FltDegLocs.Crr) / f32k
            ii = UShort2Short(FltDegLocs.Cri)
            ii = ii / f32k
            ir = UShort2Short(FltDegLocs.Cir)
            ir = ir / f32k
            temp = UShort2Short(FltDegLocs.Cii)
            temp = temp / f32k
            Return ((rl * temp) - (ii * ir))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  get_q_value exception: " & ex.Message)
        End Try
    End Function

    Public Function UndoFltFreq12() As Double
        'Turns unsigned integer value (mhz) to HZ,
        'Then to radians. 
        'Then to nyquist
        Dim temp As cplx

        Try
            ' Freq1 goes into the imaginary half and Freq2 into the real half. The combined lng
            ' value read below is built from this pair.
            temp.imag = UShort2Short(FltDegLocs.Freq1)

            ' A Freq2 outside Int16 range goes through UShort2Short, while an in-range value is
            ' narrowed directly.
            If (FltDegLocs.Freq2 > 32767 Or FltDegLocs.Freq2 < -32768) Then
                temp.real = UShort2Short(FltDegLocs.Freq2)
            Else
                temp.real = CType(FltDegLocs.Freq2, Int16)
            End If

            Dim CurrentScanRate As Double = savedickscanrate
            Dim dbldfre1 As Double
            Dim dbldfre2 As Double

            ' A zero register pair returns 0.0 without calling Atan. Otherwise the result is
            ' atan(lng / 2^32) * scan rate / Two_PI. A ratio of 1 gives atan = pi/4, so
            ' the result is scan rate / 8, e.g. 240 for a scan rate of 1920.
            If temp.lng Then 'fault flag = 0
                dbldfre2 = temp.lng / 4294967296.0 '2^32 
                ' Round-tripping through formatted strings rounds the atan argument to 15 decimal
                ' places and the angle to 14, and the final Return rounds the frequency to 12.
                ' Each string is converted back to Double implicitly.
                dbldfre1 = Atan(dbldfre2.ToString(".000000000000000")) 'bloody dbls can't handel this many figures past the decimal. grrr
                dbldfre2 = dbldfre1.ToString(".00000000000000")
                dbldfre2 *= CurrentScanRate 'Old: TCF.dsp(0).info.one.scanrate
                dbldfre2 = dbldfre2 / Two_PI
                Return dbldfre2.ToString(".000000000000")

            Else
                Return 0.0
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UndoFltFreq12 Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A zero count skips the division and returns the Single default of 0. Otherwise the result is
    ''' f32 / scan rate / count, so doubling the count halves the time.
    ''' </summary>
    Public Function UndoTimeConstant(ByVal binary As UShort) As Single
        'Converts dsp tc values (a small count) to
        'miliseconds.

        Dim temp As Double
        Dim TimeConst As Single


        Try
            temp = binary
            If binary Then
                TimeConst = f32 / savedickscanrate / temp
                Return TimeConst
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UndoTimeConstant Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 when FPSF is zero. Otherwise the scan rate is divided by FPSF, halved, and used as
    ''' the exponent. For example, a scan rate of 1920 with FPSF 4 gives paf 480 and exponent 240,
    ''' and a dv_band_hex of 0 always returns 0.
    ''' </summary>
    Public Function Hex2DvBand(ByVal dv_band_hex As Short) As Single
        '09apr02
        'New, untrivial, accounts for forced paf.

        Dim paf As Double
        Dim paf_dsp As Double

        Try
            paf = savedickscanrate
            If FPSF Then '09apr02 (already!)
                paf = paf / FPSF 'forced paf (ie 2 or 4)
                paf_dsp = paf / 2
                Return (1 - (1 - (dv_band_hex / f32k)) ^ paf_dsp)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Hex2DvBand Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Result is 1000 * smallnum / (counter * scan rate). For example, smallnum 3, counter 2 and
    ''' scan rate 1920 give 3 / 3840 * 1000 = 0.78125 ms.
    ''' </summary>
    Public Function FromSlowCount(ByVal smallnum As UShort, ByVal counter As UShort) As Single
        'Converts slow counter value into miliseconds.
        'Uses samples per cycle, and total possible samples
        '[1000 * smallnum / (counter * dickscanrate]
        'which could move the decimal point to the left by
        '2^smallnum (assuming a binary point all the way to
        'the right. (really!)

        Dim temp_val As Single
        Dim FinalVal As Single

        Try
            temp_val = counter * savedickscanrate
            ' A zero counter or zero scan rate returns 0 instead of dividing by zero.
            If temp_val = 0 Then Exit Function
            temp_val = smallnum / temp_val
            FinalVal = temp_val * 1000 'convert to miliseconds
            Return (FinalVal)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FromSlowCount Exception: " & ex.Message)
        End Try
    End Function

End Class
