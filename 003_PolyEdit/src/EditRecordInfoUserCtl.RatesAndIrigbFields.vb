' Checks and cross-links the rate, speed and IRIG-B fields of the record-info control. Leave and
' KeyPress handlers range-check what the user typed, and each combo box and its text box keep each
' other in step through fixed lookup tables. The software slowdown entry is stored in the DSP
' table, and the scan rate is recomputed from the clock speed, jumper and slowdown. A tab change
' fills only the tab just selected, and a store/restore pair copies six rate values into temp
' fields and back. Every handler catches its own exceptions and writes them to sw with a
' timestamp.
Partial Public Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The typed value becomes the first_ForF_board slowdown, and then both the scan-rate box and
    ''' this box are rebuilt from stored values rather than from the text as typed.
    ''' </summary>
    Private Sub SoftWareTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftWareTextBox.Leave

        Try
            ' An empty box shows old_m_SSRD again and returns early, so the slowdown and the scan
            ' rate are left as they were.
            If (SoftWareTextBox.Text = "") Then
                SoftWareTextBox.Text = old_m_SSRD
                Exit Sub
            End If

            Dim ssrdvalue As UShort

            ' The text is compared as a number, so text that is not numeric throws here and only
            ' reaches the log. Anything above the Long maximum keeps old_m_SSRD and never reaches
            ' Long2UShort.
            If (SoftWareTextBox.Text > 9223372036854775807L) Then
                ssrdvalue = old_m_SSRD
            Else
                ssrdvalue = Long2UShort(SoftWareTextBox.Text)
            End If

            SoftWareTextBox.Text = CStr(ssrdvalue)

            ' old_m_SSRD holds the last accepted value, for use when a later entry is empty, too
            ' large or zero. A zero is not accepted: the last accepted value is shown and stored.
            If (ssrdvalue = 0) Then
                SoftWareTextBox.Text = old_m_SSRD
                ssrdvalue = old_m_SSRD
            Else
                old_m_SSRD = SoftWareTextBox.Text
            End If

            ' The slowdown in place before this edit is kept in old_slowdown before the new one
            ' overwrites it.
            old_slowdown = TCF.dsp(first_ForF_board).slowdown
            ' The value goes through Ushort2Byte and then RotateNum before it is stored. The
            ' scan-rate line applies RotateNum to the stored byte, not to ssrdvalue.
            TCF.dsp(first_ForF_board).slowdown = RotateNum(Ushort2Byte(ssrdvalue))

            ' Scan rate is the ceiling of clock speed / DSP 0's jumper / RotateNum(slowdown). For
            ' example, with a clock of 1000, a jumper of 3 and a RotateNum result of 7, 1000/3/7
            ' is about 47.6, which is shown as 48.
            ScanRateTextBox.Text = Math.Ceiling(GetClockSpeed() / TCF.dsp(0).info.one.jumper / RotateNum(TCF.dsp(first_ForF_board).slowdown))
            ' The text is refilled from the stored slowdown, so the box shows the value after the
            ' byte conversion, read from DSP 0's entry.
            SoftWareTextBox.Text = RotateNum(TCF.dsp(0).slowdown)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SoftWareTextBox_Leave exception" + ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' A tab's fields are filled only when that tab becomes selected. A Nothing sender is ignored,
    ''' and tabs not listed here do nothing.
    ''' </summary>
    Private Sub RecordInfoTabCtl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecordInfoTabCtl.SelectedIndexChanged
        Try
            If (sender Is Nothing) Then
                Exit Sub
            End If

            Dim control As TabControl = sender

            If ((control.SelectedTab Is RecorderInfoTab)) Then
                PopulateRecorderInfo()
            ElseIf ((control.SelectedTab Is ModemsettingsTab)) Then
                PopulateModemSettings()

            ElseIf ((control.SelectedTab Is MemSettingsTab)) Then
                PopulateMemorySettings()


            ElseIf ((control.SelectedTab Is RatesSpeedsTab)) Then
                PopUpRatesAndSpeeds()
                ' When cancelflag is set, old_host is put into the host speed box once the rates
                ' tab has been filled.
                If (cancelflag) Then
                    HostSpeedTextBox.Text = old_host
                End If


            ElseIf ((control.SelectedTab Is IRIGBsettingsTab)) Then
                PopulateIrigB()

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RecordInfoTabCtl_SelectedIndexChanged Exception: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the trip mask, host speed, DSP 0 slowdown and jumper, DSP speed and pfcnt into the
    ''' temp fields. RestoreOriginalDataValues writes these same six back, so this must run first
    ''' for a restore to return real values.
    ''' </summary>
    Function StoreRatesandspeedOriginalDataValues()
        Try

            temp_tripmask = dataDescriptor.oddcrap.trip_mask
            temp_hostspeed = Host_Speed
            temp_slowdown = TCF.dsp(0).slowdown
            temp_jumper = TCF.dsp(0).info.one.jumper
            temp_dspspeed = DSP_Speed
            temp_system_freq = dataDescriptor.o_data.pfcnt

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " StoreRatesandspeedOriginalDataValues Exception: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The exact reverse of StoreRatesandspeedOriginalDataValues, field for field, so any field
    ''' added to one must be added to the other.
    ''' </summary>
    Function RestoreOriginalDataValues()
        Try

            dataDescriptor.oddcrap.trip_mask = temp_tripmask
            Host_Speed = temp_hostspeed
            TCF.dsp(0).slowdown = temp_slowdown
            TCF.dsp(0).info.one.jumper = temp_jumper
            DSP_Speed = temp_dspspeed
            dataDescriptor.o_data.pfcnt = temp_system_freq

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RestoreOriginalDataValues Exception: " + ex.Message)
        End Try

    End Function

    Private Sub IRIGOffsetTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles IRIGOffsetTextBox.Leave
        Try
            ' Assigning the text to an Integer converts it implicitly, so non-numeric text throws
            ' and is only logged, with the box left unchanged.
            Dim scanoffset As Integer = IRIGOffsetTextBox.Text

            ' Only offsets from 1 to 254 pass. Any other value, including 0 and 255, resets the
            ' box to 0 and shows the message.
            If (scanoffset > 0 And scanoffset < 255) Then
                ' The lookup also reads the mask box, so that box must hold a number as well, or
                ' CInt throws.
                allchannellist2_box_index = FindIndividualDigitalIndexNumber(CInt(IRIGOffsetTextBox.Text), CInt(IRIGMaskTextBox.Text))
                If (allchannellist2_box_index = -1) Then
                    IrigbIndDigLvItem.SelectedIndices.Clear()
                Else
                    ' Add selects the item without clearing any existing selection. It also raises
                    ' the list's SelectedIndexChanged, whose handler reloads both boxes from
                    ' SelectedItems(0).
                    IrigbIndDigLvItem.SelectedIndices.Add(allchannellist2_box_index)
                End If

            Else
                IRIGOffsetTextBox.Text = 0
                MsgBox("Integer 0 to 255")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " IRIGOffsetTextBox_Leave Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub IrigMaskComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IrigMaskComboBox.SelectedIndexChanged
        Try
            ' Index 0 means mask 0, and indexes 1 to 8 give the single bit 1 << (index - 1); index
            ' 5, for example, gives 16. Any other index, including -1 for a cleared selection,
            ' gives 0.
            If (IrigMaskComboBox.SelectedIndex = 0) Then
                IRIGMaskTextBox.Text = 0
            ElseIf (IrigMaskComboBox.SelectedIndex = 1) Then
                IRIGMaskTextBox.Text = 1
            ElseIf (IrigMaskComboBox.SelectedIndex = 2) Then
                IRIGMaskTextBox.Text = 2
            ElseIf (IrigMaskComboBox.SelectedIndex = 3) Then
                IRIGMaskTextBox.Text = 4
            ElseIf (IrigMaskComboBox.SelectedIndex = 4) Then
                IRIGMaskTextBox.Text = 8
            ElseIf (IrigMaskComboBox.SelectedIndex = 5) Then
                IRIGMaskTextBox.Text = 16
            ElseIf (IrigMaskComboBox.SelectedIndex = 6) Then
                IRIGMaskTextBox.Text = 32
            ElseIf (IrigMaskComboBox.SelectedIndex = 7) Then
                IRIGMaskTextBox.Text = 64
            ElseIf (IrigMaskComboBox.SelectedIndex = 8) Then
                IRIGMaskTextBox.Text = 128
            Else
                IRIGMaskTextBox.Text = 0
            End If
            allchannellist2_box_index = FindIndividualDigitalIndexNumber(CInt(IRIGOffsetTextBox.Text), CInt(IRIGMaskTextBox.Text))
            ' Unlike the two text-box handlers, a failed lookup here leaves the list selection as
            ' it is rather than clearing it.
            If (allchannellist2_box_index = -1) Then Exit Sub
            IrigbIndDigLvItem.SelectedIndices.Add(allchannellist2_box_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " IrigMaskComboBox_SelectedIndexChanged Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub IRIGMaskTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles IRIGMaskTextBox.Leave
        Try
            Dim mask As Integer = CInt(IRIGMaskTextBox.Text)
            ' Masks from 0 to 254 pass. Any other value resets the box to 0 with a message, but
            ' the combo below is still matched against the value as typed.
            If (mask >= 0 And mask < 255) Then
                allchannellist2_box_index = FindIndividualDigitalIndexNumber(CInt(IRIGOffsetTextBox.Text), CInt(IRIGMaskTextBox.Text))
                If (allchannellist2_box_index = -1) Then
                    IrigbIndDigLvItem.SelectedIndices.Clear()
                Else
                    IrigbIndDigLvItem.SelectedIndices.Add(allchannellist2_box_index)
                End If

            Else
                IRIGMaskTextBox.Text = 0
                MsgBox("Integer 0 to 255")
            End If

            ' This is the inverse of the combo handler's table. A change of SelectedIndex fires
            ' that handler, which rewrites this box and repeats the lookup. A mask such as 3
            ' clears a combo that had a selection, and the handler's Else branch then writes 0
            ' into the box.
            If mask = 0 Then
                IrigMaskComboBox.SelectedIndex = 0
            ElseIf mask = 1 Then
                IrigMaskComboBox.SelectedIndex = 1
            ElseIf mask = 2 Then
                IrigMaskComboBox.SelectedIndex = 2
            ElseIf mask = 4 Then
                IrigMaskComboBox.SelectedIndex = 3
            ElseIf mask = 8 Then
                IrigMaskComboBox.SelectedIndex = 4
            ElseIf mask = 16 Then
                IrigMaskComboBox.SelectedIndex = 5
            ElseIf mask = 32 Then
                IrigMaskComboBox.SelectedIndex = 6
            ElseIf mask = 64 Then
                IrigMaskComboBox.SelectedIndex = 7
            ElseIf mask = 128 Then
                IrigMaskComboBox.SelectedIndex = 8
            Else
                IrigMaskComboBox.SelectedIndex = -1 ' the selection is cleared.
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " IRIGMaskTextBox_Leave Exception: " + ex.Message)
        End Try

    End Sub

    Private Sub SamplePerSecond_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SamplePerSecond.Leave
        Try
            ' A negative entry cannot convert to UInt64 and only reaches the log. CLng also rounds
            ' a decimal entry, so 1.6 is checked as 2.
            Dim samplepersec As UInt64 = CLng(SamplePerSecond.Text)

            ' Values from 0 to 65534 are kept. Anything larger resets the text to 0 with a
            ' message, but the combo match below still uses the value that was typed.
            If (samplepersec >= 0 And samplepersec < 65535) Then
            Else
                SamplePerSecond.Text = 0

                MsgBox("Integer 0 to 65535")
            End If

            ' Each nonzero entry is a multiple of 960, and its combo index is value / 960 - 1; for
            ' example, 4800 / 960 = 5 gives index 4. Any other value clears the combo. A change of
            ' index fires the combo's handler, which rewrites this box from its own table.
            If (samplepersec = 0) Then
                RTCSampleRateCmbBox.SelectedIndex = 0
            ElseIf (samplepersec = 1920) Then
                RTCSampleRateCmbBox.SelectedIndex = 1
            ElseIf (samplepersec = 2880) Then
                RTCSampleRateCmbBox.SelectedIndex = 2
            ElseIf (samplepersec = 3840) Then
                RTCSampleRateCmbBox.SelectedIndex = 3
            ElseIf (samplepersec = 4800) Then
                RTCSampleRateCmbBox.SelectedIndex = 4
            ElseIf (samplepersec = 5760) Then
                RTCSampleRateCmbBox.SelectedIndex = 5
            ElseIf (samplepersec = 6720) Then
                RTCSampleRateCmbBox.SelectedIndex = 6
            ElseIf (samplepersec = 7680) Then
                RTCSampleRateCmbBox.SelectedIndex = 7
            ElseIf (samplepersec = 8640) Then
                RTCSampleRateCmbBox.SelectedIndex = 8
            Else
                RTCSampleRateCmbBox.SelectedIndex = -1
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SamplePerSecond_Leave Exception: " + ex.Message)
        End Try

    End Sub

    Private Sub RTCSampleRateCmbBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTCSampleRateCmbBox.SelectedIndexChanged
        Try
            ' This is the inverse of the table in SamplePerSecond_Leave. Index n from 1 to 8 gives
            ' 960 * (n + 1), so 3 gives 3840. Index 0, or any index outside the table, gives 0.
            If (RTCSampleRateCmbBox.SelectedIndex = 0) Then
                SamplePerSecond.Text = 0
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 1) Then
                SamplePerSecond.Text = 1920
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 2) Then
                SamplePerSecond.Text = 2880
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 3) Then
                SamplePerSecond.Text = 3840
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 4) Then
                SamplePerSecond.Text = 4800
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 5) Then
                SamplePerSecond.Text = 5760
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 6) Then
                SamplePerSecond.Text = 6720
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 7) Then
                SamplePerSecond.Text = 7680
            ElseIf (RTCSampleRateCmbBox.SelectedIndex = 8) Then
                SamplePerSecond.Text = 8640
            Else
                SamplePerSecond.Text = 0
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCSampleRateCmbBox_SelectedIndexChanged Exception: " + ex.Message)
        End Try


    End Sub

    Private Sub IrigbIndDigLvItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IrigbIndDigLvItem.SelectedIndexChanged
        Try
            ' A change of selection can briefly leave nothing selected; that case returns early
            ' and the boxes keep their values.
            If IrigbIndDigLvItem.SelectedIndices.Count = 0 Then Exit Sub
            Dim index As Integer = IrigbIndDigLvItem.SelectedItems(0).Index
            ' m_wordmask and m_scanoffset are indexed by list position, so both arrays must follow
            ' the list's item order.
            IRIGMaskTextBox.Text = m_wordmask(index)
            ' The offset is set before the combo, so the lookup in the combo's handler finds this
            ' item and does not select another one.
            IRIGOffsetTextBox.Text = m_scanoffset(index)
            ' Setting the combo index also fires IrigMaskComboBox_SelectedIndexChanged, which
            ' rewrites IRIGMaskTextBox from its own table, so the mask shown ends up coming from
            ' the combo. List item 0 gives combo index 8, which maps to mask 128, and item 7 gives
            ' index 1, which maps to mask 1: input n of a group has mask &H8000 >> n, as
            ' DisplayOneAllChannelListBoxLine takes it, so this is m_wordmask(index).
            IrigMaskComboBox.SelectedIndex = 8 - (index Mod 8)

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " IrigbIndDigLvItem_SelectedIndexChanged Exception: " + ex.Message)
        End Try

    End Sub

    Private Sub RTCIrigbOut_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTCIrigbOut.Leave
        Try
            ' Text that is not a number, such as a lone '-', throws in CLng and is only logged,
            ' with the text left as it is.
            Dim value As Long = CLng(RTCIrigbOut.Text)

            ' Values from -500000 to 499999 are kept. Anything outside that range is replaced by
            ' -5, and then the message is shown.
            If (value < -500000 Or value > 499999) Then
                RTCIrigbOut.Text = -5

                MsgBox("Integer -500000 to 499999")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCIrigbOut_Leave Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub RTCCableDelay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RTCCableDelay.KeyPress

        Try
            ' Digits, '.' (46) and backspace reach the box. Any other key is swallowed and
            ' triggers a message box, so the Leave handler only has to deal with numeric text.
            If ((Char.IsDigit(e.KeyChar)) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8)) Then    '8 is for backspace
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCCableDelay_KeyPress Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub RTCGlitchCounter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RTCGlitchCounter.KeyPress
        Try
            ' This uses the same key filter as the cable delay box: digits, '.' and backspace
            ' pass, and other keys are blocked with a message.
            If ((Char.IsDigit(e.KeyChar)) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8)) Then    '8 is for backspace
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCGlitchCounter_KeyPress Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub RTCIrigbOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RTCIrigbOut.KeyPress
        Try
            ' This uses the cable delay box's key filter and also lets '-' (45) through, as the
            ' value may be negative.
            If ((Char.IsDigit(e.KeyChar)) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Or (Asc(e.KeyChar) = 45)) Then    '8 is for backspace
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCIrigbOut_KeyPress Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub SamplePerSecond_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SamplePerSecond.KeyPress
        Try
            ' This key filter is the same as the cable delay one, so '.' can be typed here even
            ' though the Leave handler converts the text to a whole number.
            If ((Char.IsDigit(e.KeyChar)) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8)) Then    '8 is for backspace
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SamplePerSecond_KeyPress Exception: " + ex.Message)
        End Try

    End Sub

    Private Sub RTCGlitchCounter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTCGlitchCounter.Leave
        Try
            Dim value As Long = CLng(RTCGlitchCounter.Text)

            ' Counts from 0 to 65534 are kept. Any other value, including 65535, resets the box to
            ' 2 and shows the message.
            If (value >= 0 And value < 65535) Then
            Else
                RTCGlitchCounter.Text = 2

                MsgBox("Integer 0 to 65535")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCGlitchCounter_Leave Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub RTCCableDelay_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTCCableDelay.Leave
        Try
            Dim value As Long = CLng(RTCCableDelay.Text)

            ' Delays from 0 to 65534 are kept. Any other value resets the box to 0, and CLng
            ' rounds a decimal entry before this check.
            If (value >= 0 And value < 65535) Then
            Else
                RTCCableDelay.Text = 0


                MsgBox("Integer 0 to 65535")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RTCCableDelay_Leave Exception: " + ex.Message)
        End Try
    End Sub


End Class
