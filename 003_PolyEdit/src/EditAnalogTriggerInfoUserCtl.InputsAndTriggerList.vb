' Edits the analog and frequency trigger settings of one board at a time and shows that board's
' analog channels in a list. Apply reads the frequency-trigger text boxes into flt_freq_data and
' flt_freq_ops, copies the new base counts into the working counts, then rebuilds the DSP
' structures and checks them. PopulateAnalogTriggerglabel redraws the page in a fixed order: board
' labels, the first trigger's radio button, the frequency-trigger label, the DSP cycle text and
' then the list. Shared values such as iCurrentDPM, Mdpm, TempDispatX, GlobalPhrase and the cycles
' table link the routines. Each routine catches its own exceptions and writes them to the log
' writer sw instead of rethrowing them.
Imports System.IO

Partial Public Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl


#Region "User Methods"

    ''' <summary>
    ''' The Input routines must run first because the two assignments below copy the Fbase values
    ''' they have just set into the working Fcount fields.
    ''' </summary>
    Private Sub ApplyFreqBtn_Click(sender As System.Object, e As System.EventArgs) Handles ApplyFreqBtn.Click
        Try
            InputOpLimiter()
            InputDBUL()
            InputRecloseHoldoff()
            InputDeviation()
            InputMinDuration()

            flt_freq_data.Fact.Fcount = flt_freq_data.Fact.Fbase

            flt_freq_data.Flimit.Count.Fcount = flt_freq_data.Flimit.Count.Fbase

            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            UndoDspStruct()

            CheckFltFreq()

            ' Because the whole handler is one Try block, an exception in any step above skips the
            ' home list refresh and leaves saveflag unchanged. The exception is only logged.
            PolyEditMainFrm.UpdataHomeListview()

            saveflag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ApplyFreqBtn_Click :: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' An empty box is written back as 0 before the implicit conversion to Double. Non-numeric text
    ''' throws, is logged, leaves OpLim0 and OpLim unchanged and returns the default False. It
    ''' returns True when the limiter is below 1e-6, negatives included, which matches the list
    ''' showing "DISABLED" for near-zero limiters.
    ''' </summary>
    Function InputOpLimiter() As Boolean
        Try
            If OperationLimiterTextBox.Text = "" Then OperationLimiterTextBox.Text = 0

            Dim op_lim As Double = OperationLimiterTextBox.Text

            flt_freq_ops.OpLim0 = CountMake(op_lim)
            flt_freq_ops.OpLim = flt_freq_ops.OpLim0
            If op_lim < 0.000001 Then Return True
            Return False
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputOpLimiter : " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The dead band in engineering units is turned into a raw value for the frequency channel's
    ''' signal record and then read as signed 16-bit. The text box is normalised before the sigrec
    ''' check, so a missing descriptor still leaves "0" in an empty box but keeps DeadFreq as it
    ''' was.
    ''' </summary>
    Function InputDBUL()
        Try
            If DeadBandTextBox.Text = "" Then DeadBandTextBox.Text = 0

            Dim dbul As Single = DeadBandTextBox.Text
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            flt_freq_data.DeadFreq = UShort2Short(eunits2hex(dbul, dataDescriptor.sigrec(freq_channel).chanl))
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputDBUL :: " + ex.Message)
        End Try
    End Function

    Function InputRecloseHoldoff()
        Try
            If RecloseHoldOffTextBox.Text = "" Then RecloseHoldOffTextBox.Text = 0

            ' CSng rounds the entry to single precision before it is widened to Double, so the
            ' stored count follows the Single value.
            Dim rec_holdoff As Double = CSng(RecloseHoldOffTextBox.Text)
            flt_freq_data.Fact.Fbase = CountMake(rec_holdoff)


        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputRecloseHoldoff :: " + ex.Message)
        End Try
    End Function

    Function InputDeviation()
        Try
            If DiviationForTriggerTextBox.Text = "" Then DiviationForTriggerTextBox.Text = 0

            ' MakeFltFreqLim returns an unsigned 16-bit value. Values above 32767 must go through
            ' UShort2Short because CShort would overflow. For example, 40000 is reinterpreted
            ' instead of throwing.
            Dim dev_for_flt_trig As UInt16 = MakeFltFreqLim(CSng(DiviationForTriggerTextBox.Text))
            If dev_for_flt_trig > Short.MaxValue Then
                flt_freq_data.Flimit.level = UShort2Short(dev_for_flt_trig)
            Else
                flt_freq_data.Flimit.level = CShort(dev_for_flt_trig)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputDeviation :: " + ex.Message)
        End Try
    End Function

    Function InputMinDuration()
        Try
            If MinDurationTextBox.Text = "" Then MinDurationTextBox.Text = 0

            ' When the parsed value exceeds Double.MaxValue, the box is restored from the stored
            ' base count, formatted to one decimal, and no new count is stored.
            If CDbl(MinDurationTextBox.Text) > Double.MaxValue Then
                MinDurationTextBox.Text = CountExtract(flt_freq_data.Flimit.Count.Fbase).ToString("0.0")
                Exit Function
            End If

            Dim min_dur As Double = MinDurationTextBox.Text
            flt_freq_data.Flimit.Count.Fbase = CountMake(min_dur)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputMinDuration :: " + ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Converts both raw values to engineering units on the given channel and returns the square
    ''' root of the difference of their squares. For example, 5 and 3 units give sqrt(25 - 9) = 4.
    ''' If the second magnitude is larger the result is NaN, and an exception returns the default 0.
    ''' </summary>
    Function square_root_of_difference(ByVal first_value As Int16, ByVal second_value As Int16, ByVal channel_id As UInt16) As Double

        Try
            Dim mag_sq As Single
            Dim mag_current_sq As Single
            Dim current_mag As Single

            current_mag = hex2eunits(CUShort(first_value), CShort(channel_id))
            mag_sq = current_mag * current_mag

            current_mag = hex2eunits(CUShort(second_value), CShort(channel_id))
            mag_current_sq = current_mag * current_mag

            Return Math.Sqrt(mag_sq - mag_current_sq)

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " square_root_of_difference Exception: " + ex.Message)
        End Try

    End Function

    Private Sub EditAnalogTriggerInfoUserCtl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' The help namespace is set only when the compiled help file sits beside the
            ' executable, so a missing file leaves help unset.
            If File.Exists(Application.StartupPath + "\POLYEDIT Help.chm") Then HelpProvider1.HelpNamespace = Application.StartupPath + "\POLYEDIT Help.chm"

            AnalogTriggerBoardSelect()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditAnalogTriggerInfoUserCtl_Load exception: " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sets all three board labels from iCurrentDPM. Indexes 0 to 3 show BOARD 1 to BOARD 4, and
    ''' any other value, including a negative one, shows BOARD 5.
    ''' </summary>
    Function AnalogTriggerBoardSelect()

        Try
            If iCurrentDPM = 0 Then
                BoarddisplayTextbox.Text = "BOARD 1"
                BoardTxt.Text = "BOARD 1"
                BoardinfodispTxt.Text = "BOARD 1"
            ElseIf iCurrentDPM = 1 Then
                BoarddisplayTextbox.Text = "BOARD 2"
                BoardTxt.Text = "BOARD 2"
                BoardinfodispTxt.Text = "BOARD 2"
            ElseIf iCurrentDPM = 2 Then
                BoarddisplayTextbox.Text = "BOARD 3"
                BoardTxt.Text = "BOARD 3"
                BoardinfodispTxt.Text = "BOARD 3"
            ElseIf iCurrentDPM = 3 Then
                BoarddisplayTextbox.Text = "BOARD 4"
                BoardTxt.Text = "BOARD 4"
                BoardinfodispTxt.Text = "BOARD 4"
            Else
                BoarddisplayTextbox.Text = "BOARD 5"
                BoardTxt.Text = "BOARD 5"
                BoardinfodispTxt.Text = "BOARD 5"

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogTriggerBoardSelect exception: " + ex.Message)
        End Try
    End Function

    Private Sub AnalogPrevDpmBtn_Click(sender As System.Object, e As System.EventArgs) Handles AnalogPrevDpmBtn.Click
        Try
            iCurrentDPM -= 1
            ' The index wraps from the first board to the last. With four boards, 0 becomes -1 and
            ' then 3.
            If iCurrentDPM = -1 Then iCurrentDPM = ToatalBoardCount - 1

            ' Without program types the page is redrawn for the moved index before returning.
            If hardware.BoardProgramType Is Nothing Then PopulateAnalogTriggerglabel() : Exit Sub
            ' FinishBoardInfo runs only for boards programmed as TCF, before the page is redrawn
            ' for the new index.
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()
            End If

            PopulateAnalogTriggerglabel()

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogPrevDpmBtn_Click exception: " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Rows are added in channel order, one for each channel whose type is ANALOGFLAG, so row n
    ''' always stands for the n-th analog channel. ListBoxIndex_To_MyDpmIndex depends on this
    ''' ordering.
    ''' </summary>
    Function InitTriggerBoxDisplay(ByVal where_cursor As Short)
        Dim i As Short
        Dim num_of_triggers As Short
        Try
            AnalogTriggerLV.Items.Clear()
            UndoDspStruct()

            num_of_triggers = 0
            For i = 0 To Boundary - 1
                If Mdpm(iCurrentDPM).ChannelType(i) = ANALOGFLAG Then
                    DisplayOneListBoxLine(i)
                    num_of_triggers += 1
                End If
            Next

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InitTriggerBoxDisplay Exception: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds one row: label, trigger phrase, block X and Y in hex, operation limiter, V or I, the
    ''' high bits of pwr_flags and a remap character. Tag keeps the signal record index.
    ''' </summary>
    Function DisplayOneListBoxLine(ByVal from_i As Short)

        Try
            Dim sig_index As Short
            Dim ListViewItem As New ListViewItem
            Dim tempsingle As Double
            Dim int_remapped As Short
            If Mdpm Is Nothing Then Exit Try
            sig_index = Mdpm(iCurrentDPM).SigrecIndex(from_i)

            ListViewItem.Text = New String(dataDescriptor.sigrec(sig_index).glable)


            ListViewItem.Tag = sig_index


            TriggerActionToGlobalPhrase(Mdpm(iCurrentDPM).TriggerType(from_i))

            ListViewItem.SubItems.Add(GlobalPhrase)

            ' Action codes 6 and 12 get blank dispatch columns. For all other codes TdispatX fills
            ' TempDispatX, and the limiter column below reads that same TempDispatX, so both
            ' conditions must stay identical.
            If (Mdpm(iCurrentDPM).TriggerType(from_i) <> 6) And (Mdpm(iCurrentDPM).TriggerType(from_i) <> 12) Then
                TdispatX(Mdpm(iCurrentDPM).FolderIndex(from_i), 0)
                ListViewItem.SubItems.Add(Hex(TempDispatX.BlockX))
                ListViewItem.SubItems.Add(Hex(TempDispatX.BlockY))

            Else
                'make SubItems empty
                ListViewItem.SubItems.Add(" ")
                ListViewItem.SubItems.Add(" ")
            End If


            'get OPLimiter value
            If (Mdpm(iCurrentDPM).TriggerType(from_i) <> 6) And (Mdpm(iCurrentDPM).TriggerType(from_i) <> 12) Then

                tempsingle = CountExtract(TempDispatX.OpLim0)
                If fabs(tempsingle) < 0.000001 Then
                    ListViewItem.SubItems.Add("DISABLED")
                Else
                    ListViewItem.SubItems.Add(tempsingle.ToString("0.00"))
                End If
            Else
                ListViewItem.SubItems.Add(" ")
            End If


            ' Bit value 4 of pwr_flags selects V, otherwise I.
            If (dataDescriptor.sigrec(sig_index).pwr_flags And 4) Then 'Type
                ListViewItem.SubItems.Add("V")

            Else
                ListViewItem.SubItems.Add("I")
            End If


            ListViewItem.SubItems.Add(CStr(CUInt(dataDescriptor.sigrec(sig_index).pwr_flags >> 4)))

            ' The low two bits choose the character. 0 gives '0' (48). A nonzero value is shifted
            ' by 16 into letters, so 1 gives 'A', and 2 gives 2 + 16 + 48 = 66, which is 'B'.
            int_remapped = dataDescriptor.sigrec(sig_index).pwr_flags And 3
            If int_remapped Then int_remapped += 16
            ListViewItem.SubItems.Add(Convert.ToChar(int_remapped + 48))


            AnalogTriggerLV.BeginUpdate()
            AnalogTriggerLV.Items.Add(ListViewItem)
            AnalogTriggerLV.EndUpdate()

            ListViewItem = Nothing

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayOneListBoxLine Exception: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the phrase into the shared GlobalPhrase instead of returning it, so callers must read
    ''' GlobalPhrase right after calling. Unknown codes give an empty phrase.
    ''' </summary>
    Function TriggerActionToGlobalPhrase(ByVal action As Short)
        Try
            If action = 5 Then
                GlobalPhrase = "VOLTS1"

            ElseIf action = 13 Then
                GlobalPhrase = "VOLTS1X"

            ElseIf action = 8 Then
                GlobalPhrase = "VOLTS3"

            ElseIf action = 14 Then
                GlobalPhrase = "VOLTS3X"

            ElseIf action = 9 Then
                GlobalPhrase = "DCVOLTSX"

            ElseIf action = 4 Then
                GlobalPhrase = "AMPS1"

            ElseIf action = 7 Then
                GlobalPhrase = "AMPS3"

            ElseIf action = 3 Then
                GlobalPhrase = "OFF/SAVEALL"

            ElseIf action = 12 Then
                GlobalPhrase = "OFF/LOSE B&O"

            ElseIf action = 6 Then
                GlobalPhrase = "ALINE"

            Else
                GlobalPhrase = ""
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TriggerActionToGlobalPhrase Exception: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Totals the DSP cycles of every scanned word and compares them with the board's capacity. For
    ''' DSP type 1 each word costs FltActionCycles(UiTriggerAction), read after IsaDispatchx has run
    ''' on that word's dispatch entry. An action of 64013 in the frequency dispatch adds a fixed 110
    ''' cycles.
    ''' </summary>
    Function MaxDspCyclesUsed() As Short
        Dim any_over_range As Short = Nothing
        Dim tst_usage As UShort
        Try
            'returns 1 if any went over range

            any_over_range = 0
            CyclesOfTime = 0
            DspType = CUShort(Dtype(uiThisDPM))

            ' With no scanned words, or with a scan rate near zero, the function returns 0 before
            ' the cycles table is written, so the table keeps its previous values.
            If WordsScanned = 0 Then Exit Function

            For i As UShort = 0 To WordsScanned - 1
                TdispatX(CShort(i), 0)

                'dispatch the dispatchx stuct which stores the dsp information of the signal.
                IsaDispatchx(TempDispatX.Dispatx1)

                If (DspType = 1) Then

                    tst_usage = FltActionCycles(UiTriggerAction)
                End If
                CyclesOfTime += tst_usage
            Next

            If DspType = 1 Then
                If flt_freq_ops.Dispatx1.Action = 64013 Then
                    CyclesOfTime += 110
                End If
            End If

            Maxcycles = GetDspInstructionSpeed()


            If DSPscanrate < 0.000001 Then Return 0
            ' Capacity is instructions per second divided by scan rate. For example, 40,000,000 at
            ' 4000 scans gives 10,000 cycles per scan.
            Maxcycles /= DSPscanrate

            If CyclesOfTime > Maxcycles Then
                any_over_range = 1
            Else
                any_over_range = 0
            End If


            cycles(uiThisDPM, 0) = CyclesOfTime

            ' Capacities above 65535 cannot pass through CUShort, so they are stored through
            ' Single2Ushort.
            If Maxcycles > UShort.MaxValue Then
                cycles(uiThisDPM, 1) = Single2Ushort(Maxcycles)
            Else
                cycles(uiThisDPM, 1) = CUShort(Maxcycles)
            End If

            Return any_over_range
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MaxDspCyclesUsed Exception: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Joins the 16-bit high and low halves of the speed held in dsp entry 2. For example, 0x0262
    ''' shifted left 16 plus 0x5A00 gives 40,000,000. It returns 0 when no DSP table is loaded.
    ''' </summary>
    Function GetDspInstructionSpeed() As ULong

        Try
            If TCF.dsp Is Nothing Then Exit Function
            reassembler = TCF.dsp(2).info.two.SpeedMSB
            reassembler <<= 16
            reassembler += TCF.dsp(2).info.two.SpeedLSW
            Return reassembler
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " GetDspInstructionSpeed Exception: " + ex.Message)
        End Try
    End Function

    Function PopulateAnalogTriggerglabel()
        Try

            AnalogTriggerBoardSelect()

            ' The selection is reset to the first analog channel. If the board has none, the list
            ' is cleared and the remaining labels keep their old text.
            trigger_list_box_index = 0
            my_dpm_index = ListBoxIndex_To_MyDpmIndex(trigger_list_box_index)
            If my_dpm_index = -1 Then
                AnalogTriggerLV.Items.Clear()
                Exit Function
            End If

            If Mdpm Is Nothing Then Exit Function
            sig_index = Mdpm(iCurrentDPM).SigrecIndex(my_dpm_index)
            m_CurrentRadioButton = TriggerActionToRadioButton(Mdpm(iCurrentDPM).TriggerType(my_dpm_index))

            ShowCurrentRadioButton()

            UndoDspStruct()

            Dim freq_index As Short
            freq_index = FindFltFreqChannel()
            If freq_index <> -1 Then
                Dim total_text As String
                Dim model_text As String
                total_text = "Board Frequency Trigger :"
                model_text = New String(dataDescriptor.sigrec(freq_index).glable)
                BoardfreTriggerTxtbox.Text = total_text & "  " & model_text
            Else
                Dim total_text As String
                total_text = "Board Frequency Trigger Disabled :"
                BoardfreTriggerTxtbox.Text = total_text
            End If

            ' The return flag is ignored here. The call matters only for the cycles table it
            ' fills, which the text below reads for the current board.
            MaxDspCyclesUsed()

            Dim cycles_used As String
            Dim cycles_sub As String
            Dim cycles_out As String
            Dim cycles_of_what As String

            cycles_used = "DSP Cycles Used: "
            cycles_sub = CStr(CUInt(cycles(iCurrentDPM, 0)))
            cycles_out = "  Out of: "
            cycles_of_what = CStr(CUInt(cycles(iCurrentDPM, 1)))
            cycles_of_what = cycles_of_what & " Cycles"

            DspcyclesTextbox.Text = cycles_used & cycles_sub & cycles_out & cycles_of_what

            ' The list is rebuilt last, after UndoDspStruct and the cycle count have run.
            AnalogTriggerLV.Items.Clear()
            InitTriggerBoxDisplay(0)

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditAnalogTriggerInfoUserCtl exception: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps the selected row back to its channel through the analog-row ordering. An action without
    ''' a radio button, such as 6, clears every button instead of showing one.
    ''' </summary>
    Function SelectListView()
        Try

            If AnalogTriggerLV.SelectedItems.Count = 0 Then Exit Function
            trigger_list_box_index = CType(AnalogTriggerLV.SelectedItems(0).Index, Short)

            my_dpm_index = ListBoxIndex_To_MyDpmIndex(trigger_list_box_index)


            sig_index = Mdpm(iCurrentDPM).SigrecIndex(my_dpm_index)
            m_CurrentRadioButton = TriggerActionToRadioButton(Mdpm(iCurrentDPM).TriggerType(my_dpm_index))

            If m_CurrentRadioButton = -1 Then

                VOLTS1XRadioBtn.Checked = False
                VOLTS3RadioBtn.Checked = False
                VOLTS3XRadioBtn.Checked = False
                DCVOLTSXRadioBtn.Checked = False
                AMPS1RadioBtn.Checked = False
                AMPS3RadioBtn.Checked = False
                TriggerOffSaveSettingsRadioBtn.Checked = False
                TriggerOffLoseBlockingRadioBtn.Checked = False
                VOLTS1RadioBtn.Checked = False

            Else
                ShowCurrentRadioButton()
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SelectListView exception: " + ex.Message)
        End Try

    End Function

    Function ListBoxIndex_To_MyDpmIndex(ByVal this_index As Short) As Short
        'takes index found in listbox and finds matching index found in my_dpm()
        Try

            ' The count starts at -1 so that the first analog channel matches row 0. For example,
            ' with analog channels at 1 and 4, row 0 gives 1, row 1 gives 4 and row 2 gives -1.
            Dim count_of_triggers As Short = -1
            Dim i As Short
            If Boundary = 0 Then Return -1
            ' Board indexes above 3 return -1, so for a fifth board the page clears its list even
            ' though the label shows BOARD 5.
            If iCurrentDPM > 3 Then Return -1

            For i = 0 To Boundary - 1
                If Mdpm Is Nothing Then Exit Try
                If Mdpm(iCurrentDPM).ChannelType(i) = ANALOGFLAG Then
                    count_of_triggers += 1
                    If count_of_triggers = this_index Then Return i
                End If
            Next
            Return -1

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ListBoxIndex_To_MyDpmIndex exception: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same code order as TriggerActionToGlobalPhrase. Code 6 has a phrase there but no
    ''' button here, so it returns -1.
    ''' </summary>
    Function TriggerActionToRadioButton(ByVal action As Short) As Short


        Try
            If action = 5 Then
                Return 0

            ElseIf action = 13 Then
                Return 1

            ElseIf action = 8 Then
                Return 2

            ElseIf action = 14 Then
                Return 3

            ElseIf action = 9 Then
                Return 4

            ElseIf action = 4 Then
                Return 5

            ElseIf action = 7 Then
                Return 6

            ElseIf action = 3 Then
                Return 7

            ElseIf action = 12 Then
                Return 8

            Else
                'No match was found
                Return -1
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TriggerActionToRadioButton Exception: " + ex.Message)
        End Try
    End Function

#End Region
End Class
