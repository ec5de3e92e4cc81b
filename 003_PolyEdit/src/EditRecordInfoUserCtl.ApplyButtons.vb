' Apply buttons and field handlers copy user entries from this control's text boxes and combo
' boxes into the shared TCF recorder and per-DSP settings, and into parallel byte-level copies in
' TcfWriteData, dataDescriptor and WriteData. Combo selections go through if/elseif tables into
' bit fields, which are ORed or added into packed values such as modem_type, portspeeds and
' call_and_time. The memory, modem, recorder, rates and IRIG Apply handlers end with the same
' steps: set_dsp_instruction_speed, SetClkSpeed, GetGlobalValues, then, if the current board is
' programmed as TCF, a channel redisplay and saveflag set to True. In the memory and rates
' handlers, changes that affect timing (packing factor, slowdown, host speed, jumper) are counted
' so RedoClockMath runs at most once. Handlers catch every exception and write a timestamped line
' to the shared writer sw instead of showing an error.
Option Strict Off
Option Explicit On
Partial Public Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' An empty box is treated as zero. Option Strict Off lets the text be assigned straight to
    ''' memory_limit, which is then capped at 9999. Non-numeric text throws at the assignment, is
    ''' only logged, and leaves memory_limit unchanged.
    ''' </summary>
    Public Function InputMemoryLimit()
        Try
            ' The "0" is written back into the box so the conversion on the next line succeeds and
            ' the user sees the value that was used.
            If MemoryLimitTextBox.Text = "" Then MemoryLimitTextBox.Text = 0
            TCF.recorder.memory_limit = MemoryLimitTextBox.Text
            If TCF.recorder.memory_limit > 9999 Then TCF.recorder.memory_limit = 9999
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputMemoryLimit Exception : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the buffer sizes and memory limit, then stores the overwrite mask and packing factor
    ''' for board 0. A changed packing factor triggers RedoClockMath before the common clock and
    ''' refresh steps.
    ''' </summary>
    Private Sub MemoryAppButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MemoryAppButton.Click

        Try
            Dim index As Short
            Dim conversion_return_value As Short
            Dim OldPackingFactor As Short
            ' These reads run before the DSP check, so the recorder memory limit is stored even
            ' when no DSPs exist. They also make dsp(0) hold the current entries before max is
            ' raised to min below.
            InputPrefaultBuffers()
            InputPostfaultBuffers()
            InputMinfaultBuffers()
            InputMaxfaultBuffers()
            InputMemoryLimit()
            If TCF.dsp Is Nothing Then Return ' do we have any DSPs for
            ' the first board?  If not - no need to
            ' continue.  Return

            If TCF.dsp(0).Maxfault < TCF.dsp(0).minfault Then TCF.dsp(0).Maxfault = TCF.dsp(0).minfault
            ' Maps overwrite indexes 0 to 7 to mask values. Any other index, such as -1 when
            ' nothing is selected, leaves conversion_return_value at its initial 0, so the mask
            ' becomes 0.
            index = MemoryOverWriteComboBox.SelectedIndex
            If index = 0 Then
                conversion_return_value = 0
            ElseIf index = 1 Then
                conversion_return_value = 256
            ElseIf index = 2 Then
                conversion_return_value = 768
            ElseIf index = 3 Then
                conversion_return_value = 1024
            ElseIf index = 4 Then
                conversion_return_value = 9
            ElseIf index = 5 Then
                conversion_return_value = &H312
            ElseIf index = 6 Then
                conversion_return_value = &HC80
            ElseIf index = 7 Then
                conversion_return_value = &H2
            End If
            TCF.recorder.overwrite_mask = conversion_return_value
            Dim temp_info As String
            ' The previous factor is kept as text so it can be restored when the user enters 0,
            ' and compared after the new value is stored.
            temp_info = TCF.dsp(0).info.one.packFactor
            ' An empty packing box leaves the handler here, so the mask is stored but the clock
            ' and redisplay steps below do not run.
            If PackingFactorTextBox.Text = "" Then Exit Sub
            conversion_return_value = PackingFactorTextBox.Text
            ' Entries are capped at 255, and 0 means keep the previous factor. For example, 300 is
            ' stored as 255, while 0 restores the old value, so the comparison below sees no
            ' change and RedoClockMath is skipped.
            If conversion_return_value > 255 Then conversion_return_value = 255
            If conversion_return_value = 0 Then conversion_return_value = temp_info
            TCF.dsp(0).info.one.packFactor = conversion_return_value
            ' OldPackingFactor starts at 0 and becomes 1 only when the stored factor differs from
            ' the old one.
            If TCF.dsp(0).info.one.packFactor <> CDbl(temp_info) Then OldPackingFactor = OldPackingFactor + 1
            If OldPackingFactor > 0 Then RedoClockMath()

            'Set the clock
            set_dsp_instruction_speed()
            SetClkSpeed()
            GetGlobalValues()
            If DeclarationsModule.hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                PolyEditMainFrm.DisplayAllChannelsPerDPM()
                saveflag = True
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MemoryAppButton_Click Exception : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Packs modem type, host port and modem port into modem_type, and both COM speeds into
    ''' portspeeds. Also stores the phone number, dial-out bits, floppy flag, overview compression
    ''' and overview set.
    ''' </summary>
    Private Sub ModemApplyBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ModemApplyBtn.Click
        Try
            Dim index As Short
            Dim conversion_return_value As Short
            Dim portvalue As UShort

            ' Returns without changes when called with no sender.
            If eventSender Is Nothing Then Exit Sub
            index = ModemTypeComboBox.SelectedIndex
            ' The modem type sets the high bits (&HC0, &H40, &H80, &H20), and the port combos
            ' below OR in lower bits. For example, indexes 0, 0 and 1 give &HC0 Or &H1 Or &H8 =
            ' &HC9.
            If index = 0 Then
                conversion_return_value = &HC0
            ElseIf index = 1 Then
                conversion_return_value = 0
            ElseIf index = 2 Then
                conversion_return_value = &H40
            ElseIf index = 3 Then
                conversion_return_value = &H80
            ElseIf index = 4 Then
                conversion_return_value = &H20
            End If
            TCF.recorder.modem_type = conversion_return_value
            index = HostPortComboBox.SelectedIndex
            If index = 0 Then
                conversion_return_value = &H1
            ElseIf index = 1 Then
                conversion_return_value = &H0
            ElseIf index = 2 Then
                conversion_return_value = &H5
            ElseIf index = 3 Then
                conversion_return_value = &H4
            End If
            TCF.recorder.modem_type = TCF.recorder.modem_type Or conversion_return_value
            index = ModemPortComboBox.SelectedIndex
            If index = 0 Then
                conversion_return_value = 0
            ElseIf index = 1 Then
                conversion_return_value = &H8
            ElseIf index = 2 Then
                conversion_return_value = &H10
            ElseIf index = 3 Then
                conversion_return_value = &H18
            End If
            TCF.recorder.modem_type = TCF.recorder.modem_type Or conversion_return_value
            TCF.recorder.phone = PhoneNumberTextBox.Text
            ' The ASCII encoder turns non-ASCII characters into '?'. The resize below makes the
            ' array exactly 50 bytes (indexes 0 to 49), padding short numbers with zeros and
            ' truncating long ones.
            TcfWriteData.recorder.phone = System.Text.Encoding.ASCII.GetBytes(PhoneNumberTextBox.Text)

            ReDim Preserve TcfWriteData.recorder.phone(49)
            ' Both speed combos use the same table: 12, 6, 3, 2, 1. Host speed goes in the low
            ' nibble and recorder speed, shifted left 4, in the high nibble. For example, host
            ' index 1 and recorder index 0 give 6 Or 192 = 198 (&HC6).
            index = COM1CmbBox.SelectedIndex
            If index = 0 Then
                portvalue = CShort(12)
            ElseIf index = 1 Then
                portvalue = CShort(6)
            ElseIf index = 2 Then
                portvalue = CShort(3)
            ElseIf index = 3 Then
                portvalue = CShort(2)
            ElseIf index = 4 Then
                portvalue = CShort(1)
            End If
            TCF.recorder.portspeeds = portvalue
            index = RecorderCOMComboBox.SelectedIndex
            If index = 0 Then
                portvalue = CShort(12)
            ElseIf index = 1 Then
                portvalue = CShort(6)
            ElseIf index = 2 Then
                portvalue = CShort(3)
            ElseIf index = 3 Then
                portvalue = CShort(2)
            ElseIf index = 4 Then
                portvalue = CShort(1)
            End If
            portvalue = portvalue << 4
            TCF.recorder.portspeeds = TCF.recorder.portspeeds Or portvalue

            index = DialOutComboBox.SelectedIndex
            ' Bit 1 of call_and_time is saved before the dial-out code overwrites it, then added
            ' back. Dial-out codes use bits 4 and 5 only, so the sum equals an OR. For example, an
            ' old value of &H12 with dial index 3 gives &H30 + 2 = &H32.
            Dim old_irigb As String = TCF.recorder.call_and_time And 2

            If index = 0 Then
                conversion_return_value = 0
            ElseIf index = 1 Then
                conversion_return_value = &H10
            ElseIf index = 2 Then
                conversion_return_value = &H20
            ElseIf index = 3 Then
                conversion_return_value = &H30
            End If

            TCF.recorder.call_and_time = conversion_return_value

            TCF.recorder.call_and_time = CByte(TCF.recorder.call_and_time + old_irigb)

            index = FloppyDiskComboBox.SelectedIndex
            If index = 0 Then
                TCF.recorder.floppy = 0
            ElseIf index = 1 Then
                TCF.recorder.floppy = &H40
            Else
                TCF.recorder.floppy = 0
            End If
            ' Non-numeric text selects automatic compression, which is stored as 0, and the box is
            ' relabelled.
            If Not IsNumeric(OverViewCompressionTextBox.Text) Then
                conversion_return_value = 0
                OverViewCompressionTextBox.Text = "Automatic"
            Else
                conversion_return_value = OverViewCompressionTextBox.Text
            End If
            ' Clamps to the signed byte range, then maps negatives to their two's-complement byte.
            ' For example, -1 becomes 255 and -128 becomes 128.
            If conversion_return_value > 127 Then conversion_return_value = 127
            If conversion_return_value < -128 Then conversion_return_value = -128

            If conversion_return_value < 0 Then conversion_return_value = 256 + conversion_return_value
            TCF.recorder.overview_compression = conversion_return_value
            ' The overview entry is stored negated, so typing 100 stores -100 in overview_set.
            conversion_return_value = Integer2Short(OverViewTextBox.Text)
            If conversion_return_value > 32767 Then conversion_return_value = 32767
            conversion_return_value = conversion_return_value * -1
            TCF.recorder.overview_set = conversion_return_value

            set_dsp_instruction_speed()
            SetClkSpeed()
            GetGlobalValues()
            If DeclarationsModule.hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                PolyEditMainFrm.DisplayAllChannelsPerDPM()
                saveflag = True
            End If
        Catch ex As Exception

            sw.WriteLine(Now.ToString & " ModemApplyBtn_Click Exception : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the station name and record label both as strings and as fixed-size ASCII byte
    ''' arrays, then runs the common clock and refresh steps.
    ''' </summary>
    Private Sub RecorderAppBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RecorderAppBtn.Click
        Try

            TcfWriteData.recorder.station_name = System.Text.Encoding.ASCII.GetBytes(StationNameTxtBox.Text)

            TCF.recorder.station_name = StationNameTxtBox.Text
            ' ReDim Preserve to 32 gives 33 bytes (indexes 0 to 32), and the label resize gives 4
            ' bytes. Longer text is cut off and shorter text is zero-padded.
            ReDim Preserve TcfWriteData.recorder.station_name(32)

            TcfWriteData.recorder.label = System.Text.Encoding.ASCII.GetBytes(RecordLabelTextBox.Text)
            TCF.recorder.label = RecordLabelTextBox.Text
            ReDim Preserve TcfWriteData.recorder.label(3)

            set_dsp_instruction_speed()
            SetClkSpeed()
            GetGlobalValues()
            If DeclarationsModule.hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                PolyEditMainFrm.DisplayAllChannelsPerDPM()
                saveflag = True
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RecorderAppBtn_Click  Exception : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies sample rate, trip mask, software slowdown, host speed and hardware jumper. Each
    ''' timing value that differs from its previous value increments TempOldSpeedSoftware, so
    ''' RedoClockMath runs once however many changed.
    ''' </summary>
    Private Sub RatesandSpeedApplyBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RatesandSpeedApplyBtn.Click
        Try

            Dim index As Short

            Dim conversion_return_value As Short
            Dim original_sample_rate As Short
            Dim old_host_speed As Long
            Dim TempOldSpeedSoftware As Short
            Dim iDSPCount As Short

            Dim old_hardware_dongle As String
            If eventSender Is Nothing Then Exit Sub

            ' The text goes through Integer and UInt16 into a Short. Values above 32767 overflow
            ' the Short, throw, and are only logged, so nothing below is applied.
            original_sample_rate = System.Convert.ToUInt16(CInt(SystemFreqCmbBox.Text))
            dataDescriptor.o_data.pfcnt = original_sample_rate
            cancelflag = False
            FPSF = original_sample_rate


            ' A mask above 65535 abandons the whole apply without a message. Writing the stored
            ' mask back normalises the box, for example "007" becomes "7".
            If TripMaskTextBox.Text > 65535 Then Exit Sub
            dataDescriptor.oddcrap.Trip_Mask = System.Convert.ToUInt16(CInt(TripMaskTextBox.Text))
            TripMaskTextBox.Text = dataDescriptor.oddcrap.Trip_Mask
            ' CByte limits the slowdown entry to 0 to 255. The RotateNum result is stored only for
            ' boards from first_ForF_board onward that are programmed as TCF or TCF1; other boards
            ' keep their slowdown.
            For iDSPCount = first_ForF_board To ToatalBoardCount - 1
                If DeclarationsModule.hardware.BoardProgramType(iDSPCount) = BoardProgrammingEnumeration.TCF Or DeclarationsModule.hardware.BoardProgramType(iDSPCount) = BoardProgrammingEnumeration.TCF1 Then
                    TCF.dsp(iDSPCount).Slowdown = RotateNum(CByte(SoftWareTextBox.Text))

                End If
            Next iDSPCount

            ' The first such board's new slowdown is compared with the shared old_slowdown to
            ' decide whether timing changed.
            If TCF.dsp(first_ForF_board).Slowdown <> old_slowdown Then TempOldSpeedSoftware = TempOldSpeedSoftware + 1
            ' A host speed of 0 is rejected by falling back to the previous value.
            old_host_speed = Single2Long(HostSpeed)
            HostSpeed = CLng(HostSpeedTextBox.Text)
            If HostSpeed = 0 Then HostSpeed = old_host_speed

            ' SetClkSpeed runs here with the new host speed, before the jumper is changed, and
            ' runs again after RedoClockMath.
            SetClkSpeed()

            If HostSpeed <> old_host_speed Then TempOldSpeedSoftware = TempOldSpeedSoftware + 1
            ' Jumper indexes 0 to 4 map to 60 to 100 in steps of 10. For example, an old value of
            ' 80 with index 4 stores 100 and counts one change.
            old_hardware_dongle = TCF.dsp(0).info.one.jumper
            index = HardWareComboBox.SelectedIndex
            If index = 0 Then
                conversion_return_value = 60
            ElseIf index = 1 Then
                conversion_return_value = 70
            ElseIf index = 2 Then
                conversion_return_value = 80
            ElseIf index = 3 Then
                conversion_return_value = 90
            ElseIf index = 4 Then
                conversion_return_value = 100
            End If
            TCF.dsp(0).info.one.jumper = System.Convert.ToByte(conversion_return_value)
            If TCF.dsp(0).info.one.jumper <> CDbl(old_hardware_dongle) Then TempOldSpeedSoftware = TempOldSpeedSoftware + 1
            If TempOldSpeedSoftware > 0 Then RedoClockMath()

            'this must be done first because set_dsp_instruction_speed is called
            'and we don't know the scan rate.
            set_dsp_instruction_speed()
            SetClkSpeed()
            GetGlobalValues()
            If DeclarationsModule.hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                PolyEditMainFrm.DisplayAllChannelsPerDPM()
                saveflag = True
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RatesandSpeedApplyBtn_Click :: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the IRIG fields through UpdateStruct, reloads them into the form, then runs the
    ''' common clock and refresh steps.
    ''' </summary>
    Private Sub IrigBApplyBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IrigBApplyBtn.Click
        Try
            If eventSender Is Nothing Then Exit Sub
            UpdateStruct()
            IrigBStoreOriginalDataValues()
            set_dsp_instruction_speed()
            SetClkSpeed()
            GetGlobalValues()
            If DeclarationsModule.hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                PolyEditMainFrm.DisplayAllChannelsPerDPM()
                saveflag = True
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IrigBApplyBtn_Click :: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the IRIG mask and offset into both recorder and descriptor structures. It then
    ''' applies the selected IRIG state to rte's sign, bit 1 of call_and_time and the IRIG_B flag.
    ''' </summary>
    Public Function UpdateStruct()
        Try
            ' Values above 65535 leave the function with nothing changed, and non-numeric text
            ' throws at CDbl and is logged.
            If CDbl(IRIGOffsetTextBox.Text) > 65535 Then Exit Function
            If CDbl(IRIGMaskTextBox.Text) > 65535 Then Exit Function
            TCF.recorder.irigb.msk = Integer2Byte(IRIGMaskTextBox.Text)
            dataDescriptor.oddcrap.TIME_MASK = Integer2Byte(IRIGMaskTextBox.Text)
            TCF.recorder.irigb.ost = Integer2Byte(IRIGOffsetTextBox.Text)
            dataDescriptor.oddcrap.TIME_TRACE = Integer2Byte(IRIGOffsetTextBox.Text)
            Dim temp_state As Integer
            temp_state = IRIGStateComboBox.SelectedIndex
            ' The listed pairs are exactly the moves between neighbouring states in the cycle
            ' 0-1-2-3-0, in either direction, and each one negates rte. Moving to the opposite
            ' state (0 and 2, 1 and 3) or keeping the same state leaves rte's sign alone.
            If (old_state_index = 0 And temp_state = 1) Or (old_state_index = 1 And temp_state = 2) Or (old_state_index = 2 And temp_state = 3) Or (old_state_index = 3 And temp_state = 0) Or (old_state_index = 3 And temp_state = 2) Or (old_state_index = 2 And temp_state = 1) Or (old_state_index = 1 And temp_state = 0) Or (old_state_index = 0 And temp_state = 3) Then
                TCF.recorder.irigb.rte = -TCF.recorder.irigb.rte
            End If
            ' Keeps the dial-out bits (&H30) while the state rewrites bit 1: states 1 and 2 set
            ' it, states 0 and 3 clear it.
            Dim old_irigb As String = TCF.recorder.call_and_time And &H30
            If temp_state = 0 Then

                TCF.recorder.call_and_time = 0
                dataDescriptor.oddcrap.IRIG_B = CChar(CStr(1))
            ElseIf temp_state = 1 Then
                dataDescriptor.oddcrap.IRIG_B = CChar(CStr(0))
                TCF.recorder.call_and_time = 2
            ElseIf temp_state = 2 Then

                dataDescriptor.oddcrap.IRIG_B = CChar(CStr(1))
                TCF.recorder.call_and_time = 2
            ElseIf temp_state = 3 Then
                dataDescriptor.oddcrap.IRIG_B = CChar(CStr(0))

                TCF.recorder.call_and_time = 0
            End If
            ' Copies bit 1 of call_and_time into the character code. Tracing through Val below,
            ' WriteData's IRIG_B becomes 1 for state 0, 2 for state 1 ("0" is code 48, Or 2 is
            ' "2"), 3 for state 2 and 0 for state 3.
            dataDescriptor.oddcrap.IRIG_B = ChrW(AscW(dataDescriptor.oddcrap.IRIG_B) And &HFFFFFFFD)
            dataDescriptor.oddcrap.IRIG_B = ChrW(AscW(dataDescriptor.oddcrap.IRIG_B) Or (TCF.recorder.call_and_time And &H2))
            ' Restores the saved dial-out bits. For example, &H20 plus bit 1 gives &H22.
            TCF.recorder.call_and_time = CByte(TCF.recorder.call_and_time + old_irigb)
            ' Remembered so the next call can tell which state transition happened.
            old_state_index = temp_state
            WriteData.oddcrap.IRIG_B = CByte(Val(dataDescriptor.oddcrap.IRIG_B))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdateStruct exception :: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Refills the IRIG text boxes from the recorder values and selects the combo at
    ''' new_state_index.
    ''' </summary>
    Public Function StoreOriginalDataValues()
        Try
            IRIGMaskTextBox.Text = TCF.recorder.irigb.msk
            IRIGOffsetTextBox.Text = TCF.recorder.irigb.ost
            IRIGStateComboBox.SelectedIndex = new_state_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " StoreOriginalDataValues : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rereads the prefault entry on every key release so the time and cycle display follows
    ''' typing. Errors from partial input are only logged.
    ''' </summary>
    Private Sub PrefaultTextBox_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles PrefaultTextBox.KeyUp
        Try
            InputPrefaultBuffers()
            UpdatePrefaultTimeAndCycles()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PrefaultTextBox_KeyDown exception: " & ex.Message)

        End Try
    End Sub

    Private Sub MinFaultTextBox_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MinFaultTextBox.KeyUp
        Try
            If eventSender Is Nothing Then Exit Sub

            InputMinfaultBuffers()
            ' Min is capped at the current max and redisplayed, so the box shows the capped value.
            ' For example, with max 10, typing 15 shows 10.
            If TCF.dsp(0).minfault > TCF.dsp(0).Maxfault Then TCF.dsp(0).minfault = TCF.dsp(0).Maxfault
            DisplayMinfaultBuffers()
            UpdateMinfaultTimeAndCycles()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MinFaultTextBox_KeyDown exception: " & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Max is read and checked in the LostFocus handler below rather than on each key.
    ''' </summary>
    Private Sub MaxFaultTextBox_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MaxFaultTextBox.KeyUp
    End Sub

    Private Sub PostFaultTextBox_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles PostFaultTextBox.KeyUp
        Try
            InputPostfaultBuffers()
            UpdatePostfaultTimeAndCycles()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PostFaultTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub MemoryLimitTextBox_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MemoryLimitTextBox.KeyUp
        Try
            InputMemoryLimit()
            UpdateMegabytesStorage()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MemoryLimitTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Raises max to min when the entry is lower, then redisplays and updates time and cycles. It
    ''' exits when no DSPs exist.
    ''' </summary>
    Private Sub MaxFaultTextBox_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MaxFaultTextBox.LostFocus
        Try
            InputMaxfaultBuffers()
            If TCF.dsp Is Nothing Then Exit Sub
            If TCF.dsp(0).Maxfault < TCF.dsp(0).minfault Then TCF.dsp(0).Maxfault = TCF.dsp(0).minfault
            DisplayMaxfaultBuffers()
            UpdateMaxfaultTimeAndCycles()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MaxFaultTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the jumper value as soon as the selection changes and previews the scan rate as the
    ''' ceiling of GetClockSpeed / jumper / RotateNum(slowdown). For example, 1000000 / 80 / 3 is
    ''' 4166.67, shown as 4167.
    ''' </summary>
    Private Sub HardWareComboBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HardWareComboBox.SelectedIndexChanged
        Try
            Dim index As Short
            Dim conversion_return_value As Short
            index = HardWareComboBox.SelectedIndex
            If index = 0 Then
                conversion_return_value = 60
            ElseIf index = 1 Then
                conversion_return_value = 70
            ElseIf index = 2 Then
                conversion_return_value = 80
            ElseIf index = 3 Then
                conversion_return_value = 90
            ElseIf index = 4 Then
                conversion_return_value = 100
            End If
            TCF.dsp(0).info.one.jumper = conversion_return_value
            ScanRateTextBox.Text = CStr(System.Math.Ceiling(GetClockSpeed / TCF.dsp(0).info.one.jumper / RotateNum(TCF.dsp(first_ForF_board).Slowdown)))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " HardWareComboBox_SelectedIndexChanged exception: " & ex.Message)
        End Try
    End Sub

    Private Sub RecordLabelTextBox_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RecordLabelTextBox.KeyUp
    End Sub

    ''' <summary>
    ''' Record labels are kept upper case once the field loses focus.
    ''' </summary>
    Private Sub RecordLabelTextBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RecordLabelTextBox.Leave
        RecordLabelTextBox.Text = RecordLabelTextBox.Text.ToUpper()
    End Sub

    ''' <summary>
    ''' When the field loses focus, stores the new host speed, recalculates clocks and previews the
    ''' scan rate. Empty or zero input keeps the previous speed, but SetClkSpeed and RedoClockMath
    ''' run either way.
    ''' </summary>
    Private Sub HostSpeedTextBox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HostSpeedTextBox.Leave
        Try
            Dim new_host_speed As Long
            ' old_host_speed here is the shared field, not the local used in the rates handler.
            old_host_speed = HostSpeed
            If HostSpeedTextBox.Text = "" Then
                new_host_speed = old_host_speed
            Else
                new_host_speed = CLng(HostSpeedTextBox.Text)
            End If
            ' Values above Int32.MaxValue show a message and leave HostSpeed unchanged.
            ' Non-numeric text throws in CLng and is only logged.
            If new_host_speed > Int32.MaxValue Then
                MsgBox("Please enter a reasonable number for Host Speed.")
                Exit Sub
            End If
            If new_host_speed > Int32.MaxValue Then Exit Sub
            HostSpeed = new_host_speed
            If HostSpeed = 0 Then HostSpeed = old_host_speed
            SetClkSpeed()
            RedoClockMath()
            HostSpeedTextBox.Text = CStr(HostSpeed)
            If TCF.dsp Is Nothing Then Exit Sub
            ScanRateTextBox.Text = CStr(System.Math.Ceiling(GetClockSpeed() / TCF.dsp(0).info.one.jumper / RotateNum(TCF.dsp(first_ForF_board).Slowdown)))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SoftWareTextBox_Leave exception" & ex.Message)
        End Try
    End Sub
End Class
