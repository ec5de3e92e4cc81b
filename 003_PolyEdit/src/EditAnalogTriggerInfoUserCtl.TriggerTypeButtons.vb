' Handles the analog trigger controls for one channel of the current board: the nine trigger-type
' radio buttons, the next-board button and the board frequency trigger button. A radio click goes
' to OnChangeRadioBtn. It maps the checked button's position to a trigger action code, checks the
' three-phase rules through TestForNo3PhaseOnAB, TestForLegal3Phase and DoGroupTest, and stores
' the code in the triggerType table of Mdpm. SetNewTriggerActionInDispatchList then turns that
' code into dispatch action values in SmallFolder and StructureFolder. The methods share fields
' rather than parameters (sig_index, my_dpm_index, iCurrentDPM, m_CurrentRadioButton and the A/B/C
' phase indexes), and OnChangeRadioBtn and TestForLegal3Phase borrow sig_index as a loop variable
' and set it back before they finish. OnSetBft either updates an existing frequency trigger or
' builds one from the channel's voltage trigger settings, then refreshes the status text boxes.
Partial Public Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Computes (f32 / DickScanRate) / seconds and converts it to UShort; for example, if f32 /
    ''' DickScanRate is 1000 and seconds is 0.5, the result is 2000. Zero seconds returns 0, and a
    ''' zero DickScanRate leaves through Exit Function, which also gives 0, the UShort default. A
    ''' quotient above 65535 or below zero makes Convert throw; the catch logs it and the function
    ''' returns 0.
    ''' </summary>
    Public Function MakeTimeConstant(ByVal seconds As Double) As UShort

        Try
            If (seconds <> 0) Then
                If (DickScanRate = 0) Then
                    Exit Function
                End If
                Dim num As Double
                num = f32 / DickScanRate
                If (seconds = 0) Then
                    Exit Function
                End If
                ' Convert.ToUInt16 rounds to the nearest whole number and sends halves to the even
                ' neighbour, so 2.5 gives 2 and 3.5 gives 4.
                Return Convert.ToUInt16(num / seconds)
            Else
                Return 0
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MakeTimeConstant Exception: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Steps to the next board and wraps around; with four boards, iCurrentDPM goes 3 to 4 and is
    ''' reset to 0. TCF boards get FinishBoardInfo before the labels are filled again.
    ''' </summary>
    Private Sub AnalogNextDpmBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnalogNextDpmBtn.Click

        Try
            If sender Is Nothing Then Return

            iCurrentDPM = CShort(iCurrentDPM + 1)

            If iCurrentDPM = ToatalBoardCount Then
                iCurrentDPM = 0
            End If

            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()

            End If


            PopulateAnalogTriggerglabel()

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogNextDpmBtn_Click  exception: " + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Runs on every trigger-type radio click. It records the old state, reads the new button,
    ''' rolls back if a three-phase rule fails, and otherwise writes the new action into the trigger
    ''' table, the DC-volts bit, the phase partner entries and the dispatch folders before
    ''' refreshing the display.
    ''' </summary>
    Public Function OnChangeRadioBtn()

        Try

            saveflag = True
            ' Makes sure row 0 is selected so that SelectedIndices.Item(0) below has an entry; the
            ' row found here is selected again at the end.
            If AnalogTriggerLV.SelectedItems.Count = 0 Then AnalogTriggerLV.SelectedIndices.Add(0)

            Dim index As Integer
            index = AnalogTriggerLV.SelectedIndices.Item(0)

            ' Positions 2, 3 and 6 are the three-phase buttons (VOLTS3, VOLTS3X, AMPS3). This must
            ' be read before m_CurrentRadioButton is overwritten, because the group reset below
            ' and SetNewTriggerActionInDispatchList both depend on it.
            If m_CurrentRadioButton = 2 Or m_CurrentRadioButton = 3 Or m_CurrentRadioButton = 6 Then
                was_a_3phase_before = True
            Else
                was_a_3phase_before = False
            End If

            If m_CurrentRadioButton = 8 Then
                was_a_lose_bo_before = True
            Else
                was_a_lose_bo_before = False
            End If

            Dim OldRadioButton As Short
            OldRadioButton = m_CurrentRadioButton
            Dim oldtriggeraction As Short
            ' The old action is captured now so that SetNewTriggerActionInDispatchList can tell
            ' whether the old slot held a trigger-off value that has to be restored.
            oldtriggeraction = RadioButtonToTriggerAction(OldRadioButton)
            Dim DspcyclesText As String
            Dim DspcyclesValue As String
            Dim DspcyclesText1 As String
            Dim DspcyclesValue1 As String
            Dim DspcyclesText2 As String

            ' Uses each button's TabIndex as its position, so TabIndex must match the 0 to 8 order
            ' used by ShowCurrentRadioButton and RadioButtonToTriggerAction.
            If VOLTS1RadioBtn.Checked Then
                m_CurrentRadioButton = VOLTS1RadioBtn.TabIndex
            ElseIf VOLTS1XRadioBtn.Checked Then
                m_CurrentRadioButton = VOLTS1XRadioBtn.TabIndex
            ElseIf VOLTS3RadioBtn.Checked Then
                m_CurrentRadioButton = VOLTS3RadioBtn.TabIndex
            ElseIf VOLTS3XRadioBtn.Checked Then
                m_CurrentRadioButton = VOLTS3XRadioBtn.TabIndex
            ElseIf DCVOLTSXRadioBtn.Checked Then
                m_CurrentRadioButton = DCVOLTSXRadioBtn.TabIndex
            ElseIf AMPS1RadioBtn.Checked Then
                m_CurrentRadioButton = AMPS1RadioBtn.TabIndex
            ElseIf AMPS3RadioBtn.Checked Then
                m_CurrentRadioButton = AMPS3RadioBtn.TabIndex
            ElseIf TriggerOffSaveSettingsRadioBtn.Checked Then
                m_CurrentRadioButton = TriggerOffSaveSettingsRadioBtn.TabIndex
            ElseIf TriggerOffLoseBlockingRadioBtn.Checked Then
                m_CurrentRadioButton = TriggerOffLoseBlockingRadioBtn.TabIndex
            End If


            ' -1 means no position is set, so there is nothing to change.
            If m_CurrentRadioButton = -1 Then Return Nothing

            'Check for the existence of the third phase before letting the user put a 3 phase trigger on
            If TestForNo3PhaseOnAB() = False Then
                m_CurrentRadioButton = OldRadioButton
                ShowCurrentRadioButton()
                Return Nothing
            End If
            'If you are setting a PowerPhace Fault make sure you have phases
            'A b and C with the same group number
            If (dataDescriptor.sigrec(sig_index).pwr_flags And 3) = 3 Then
                If TestForLegal3Phase() = FALSE Then
                    m_CurrentRadioButton = OldRadioButton
                    ' With no earlier button to return to, every button is unchecked instead.
                    If m_CurrentRadioButton = -1 Then
                        VOLTS1XRadioBtn.Checked = FALSE
                        VOLTS3RadioBtn.Checked = FALSE
                        VOLTS3XRadioBtn.Checked = FALSE
                        DCVOLTSXRadioBtn.Checked = FALSE
                        AMPS1RadioBtn.Checked = FALSE
                        AMPS3RadioBtn.Checked = FALSE
                        TriggerOffSaveSettingsRadioBtn.Checked = FALSE
                        TriggerOffLoseBlockingRadioBtn.Checked = FALSE
                        VOLTS1RadioBtn.Checked = FALSE

                    Else
                        ShowCurrentRadioButton()
                    End If

                    Return Nothing
                End If

            End If

            Dim NewTriggerAction As Short

            NewTriggerAction = RadioButtonToTriggerAction(m_CurrentRadioButton)

            Mdpm(iCurrentDPM).triggerType(my_dpm_index) = NewTriggerAction    ' actually fix our little table


            'set trigger action internally
            If NewTriggerAction = 9 Then
                If Not (dataDescriptor.sigrec(sig_index).vdata.asets.primary And 32768) Then
                    dataDescriptor.sigrec(sig_index).vdata.asets.primary = (dataDescriptor.sigrec(sig_index).vdata.asets.primary Or 32768)
                End If
            Else
                If (dataDescriptor.sigrec(sig_index).vdata.asets.primary And 32768) <> 0 Then
                    dataDescriptor.sigrec(sig_index).vdata.asets.primary = dataDescriptor.sigrec(sig_index).vdata.asets.primary And 32767
                End If
            End If

            ' Actions 7, 8 and 14 are the three-phase triggers, and they are only reachable on a C
            ' phase channel that passed TestForLegal3Phase, so the A and B indexes used here are
            ' already set. Both partners are given type 6.
            If NewTriggerAction = 7 Or NewTriggerAction = 8 Or NewTriggerAction = 14 Then
                Mdpm(iCurrentDPM).triggerType(Aphase_index) = 6
                Mdpm(iCurrentDPM).triggerType(Bphase_index) = 6
            End If

            'If you have to get rid of the trigger off option you need to remove the A and B reset constants.
            If was_a_3phase_before And Not (NewTriggerAction = 7) And Not (NewTriggerAction = 8) And Not (NewTriggerAction = 14) Then
                Dim grp As Short

                ' The group number is pwr_flags shifted right by 4; for example, pwr_flags 35
                ' gives group 2 and phase bits 3.
                grp = (dataDescriptor.sigrec(sig_index).pwr_flags >> 4)

                Dim k As Short
                For k = 0 To Boundary - 1

                    ' sig_index is reused as the loop variable here. It is restored after the loop
                    ' because SetNewTriggerActionInDispatchList reads it to find this channel's
                    ' group.
                    sig_index = Mdpm(iCurrentDPM).sigrecIndex(k)
                    Dim gr As Short

                    gr = (dataDescriptor.sigrec(sig_index).pwr_flags >> 4)

                    If gr = grp Then

                        If Mdpm(iCurrentDPM).triggerType(k) = 6 Then
                            Mdpm(iCurrentDPM).triggerType(k) = 12
                        End If

                    End If
                Next

                sig_index = Mdpm(iCurrentDPM).sigrecIndex(my_dpm_index)
            End If

            AnalogRadioBtnClicked = True

            ' Must run after triggerType has been updated, because it reads the new type from Mdpm
            ' and takes the old one as old_action.
            SetNewTriggerActionInDispatchList(my_dpm_index, oldtriggeraction)

            UndoDspStruct()
            InitTriggerBoxDisplay(trigger_list_box_index)    ' reset time constant in IO boxes
            OldRadioButton = -1
            MaxDspCyclesUsed()


            ' Builds text such as "DSP Cycles Used: 120  Out of: 400 Cycles" from columns 0 and 1
            ' of cycles for the current board, read after MaxDspCyclesUsed runs.
            DspcyclesText = "DSP Cycles Used: "
            DspcyclesValue = cycles(iCurrentDPM, 0)

            DspcyclesText1 = "  Out of: "
            DspcyclesValue1 = cycles(iCurrentDPM, 1)

            DspcyclesText2 = " Cycles"
            DspcyclesTextbox.Text = DspcyclesText + DspcyclesValue + DspcyclesText1 + DspcyclesValue1 + DspcyclesText2

            ' Selects the row captured at the start again, so the list selection survives the
            ' refresh.
            AnalogTriggerLV.Items.Item(index).Selected = True

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " OnChangeRadioBtn exception: " + ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Turns the trigger type stored for some_index into a dispatch action in column 1 of
    ''' SmallFolder, calculated as FltActionList(type) + 64000; an entry of 12 would give 64012.
    ''' Trigger-off types 3 and 12 first save the slot's previous value in column 0 of
    ''' StructureFolder, and leaving those types copies it back. The same function also writes the
    ''' fixed partner and group actions.
    ''' </summary>
    Public Function SetNewTriggerActionInDispatchList(ByVal some_index As Short, ByVal old_action As Short)
        Try

            'get current first
            UndoDspStruct()

            Dim temp As Short
            If Mdpm Is Nothing Then Exit Function

            ' Both indexes take the same FolderIndex value, so the SmallFolder and StructureFolder
            ' rows line up.
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(some_index)
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(some_index)

            TdispatX(dispatchtableindex, 0)  ' get current fault contained in tracking index

            temp = Mdpm(iCurrentDPM).triggerType(some_index)
            'get rid of the rest of the slot so it does not screw up our convert back
            If old_action = 3 Or old_action = 12 Then
                SmallFolder(dispatchtableindex, 1) = StructureFolder(trigger_table_index, 0)
            End If
            If temp <> 3 And temp <> 12 Then
                SmallFolder(dispatchtableindex, 1) = FltActionList(temp) + 64000
            Else
                StructureFolder(trigger_table_index, 0) = SmallFolder(dispatchtableindex, 1)
                SmallFolder(dispatchtableindex, 1) = FltActionList(temp) + 64000
            End If
            TempDispatX.dispatx1.Action = SmallFolder(dispatchtableindex, 1) 'less time


            'This loads up A and B phases for a reset when a 3 phase edge trigger is set
            If temp = 7 Or temp = 8 Or temp = 14 Then
                dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(Aphase_index)
                TdispatX(dispatchtableindex, 0)  ' get current fault contained in tracking index
                TempDispatX.dispatx1.Action = 64496  ' PHASES A AND B POINT TO THIS, PERMANENT
                SmallFolder(dispatchtableindex, 1) = TempDispatX.dispatx1.Action

                dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(Bphase_index)
                TdispatX(dispatchtableindex, 0)  ' get current fault contained in tracking index

                TempDispatX.dispatx1.Action = 64496 ' PHASES A AND B POINT TO THIS, PERMANENT
                SmallFolder(dispatchtableindex, 1) = TempDispatX.dispatx1.Action
            End If
            '      Any trigger of type 12 in the same group gets its action reset
            If was_a_3phase_before = TRUE And Not (temp = 7) And Not (temp = 8) And Not (temp = 14) Then
                Dim grp As Short
                Dim k As Integer
                grp = (dataDescriptor.sigrec(sig_index).pwr_flags >> 4)

                For k = 0 To Boundary - 1
                    If Mdpm(iCurrentDPM).triggerType(k) = 12 Then
                        Dim idx As Short
                        idx = Mdpm(iCurrentDPM).sigrecIndex(k)
                        Dim gr As Short
                        gr = (dataDescriptor.sigrec(idx).pwr_flags >> 4)
                        If gr = grp Then
                            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(k)
                            TdispatX(dispatchtableindex, 0) 'get current fault contained in tracking index
                            TempDispatX.dispatx1.Action = 64272
                            SmallFolder(dispatchtableindex, 1) = TempDispatX.dispatx1.Action
                        End If
                    End If
                Next

            End If

            ' Sets sigindex, a separate field from sig_index, using MyDpmIndex.
            sigindex = Mdpm(iCurrentDPM).sigrecIndex(MyDpmIndex)

            ' Three RedoDspStruct calls in a row, the same pattern OnSetBft uses around its own
            ' changes.
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SetNewTriggerActionInDispatchList exception: " + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Acts only when index is 2; it then copies the current TempDispatX action into the column
    ''' after whatspot. Any other index changes nothing.
    ''' </summary>
    Public Function Rsmallfolder(ByVal index As Integer, ByVal whatspot As Integer)
        Try

            If index = 2 Then
                SmallFolder(index, whatspot + 1) = TempDispatX.dispatx1.Action
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Rsmallfolder exception: " + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Checks the button at position m_CurrentRadioButton (0 VOLTS1 to 8 OFF/LOSE B&amp;O); any other
    ''' value changes nothing.
    ''' </summary>
    Private Sub ShowCurrentRadioButton()
        If m_CurrentRadioButton = 0 Then
            VOLTS1RadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 1 Then
            VOLTS1XRadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 2 Then
            VOLTS3RadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 3 Then
            VOLTS3XRadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 4 Then
            DCVOLTSXRadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 5 Then
            AMPS1RadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 6 Then
            AMPS3RadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 7 Then
            TriggerOffSaveSettingsRadioBtn.Checked = True
        ElseIf m_CurrentRadioButton = 8 Then
            TriggerOffLoseBlockingRadioBtn.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Maps button positions to action codes: 0 to 5, 1 to 13, 2 to 8, 3 to 14, 4 to 9, 5 to 4, 6
    ''' to 7, 7 to 3 and 8 to 12. Any other value gives -1. For example, VOLTS3X at position 3 gives
    ''' 14, which OnSetBft accepts as a three-phase voltage trigger.
    ''' </summary>
    Public Function RadioButtonToTriggerAction(ByVal button As Short) As Short
        Try

            If button = 0 Then
                Return 5
            ElseIf button = 1 Then
                Return 13
            ElseIf button = 2 Then
                Return 8
            ElseIf button = 3 Then
                Return 14
            ElseIf button = 4 Then
                Return 9
            ElseIf button = 5 Then
                Return 4
            ElseIf button = 6 Then
                Return 7
            ElseIf button = 7 Then
                Return 3
            ElseIf button = 8 Then
                Return 12
            Else
                Return -1

            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " RadioButtonToTriggerAction Exception: " + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the channel is not a C phase channel (phase bits not 3) and the
    ''' selected button is a three-phase one (2, 3 or 6); the user is told why in that case. A
    ''' missing sigrec array also gives False, which stops the change.
    ''' </summary>
    Public Function TestForNo3PhaseOnAB() As Boolean
        Try

            Dim my_boo As Boolean = False     ' default to NO 3rd phase

            If dataDescriptor.sigrec Is Nothing Then Return False

            If (dataDescriptor.sigrec(sig_index).pwr_flags And 3) = 3 Then my_boo = True ' is 3rd phase

            If Not my_boo Then
                If (m_CurrentRadioButton = 2 Or m_CurrentRadioButton = 3 Or m_CurrentRadioButton = 6) Then
                    MsgBox("Three phase Triggers must be set on the C phase channel of this group")
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TestForNo3PhaseOnAB Exception: " + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Returns -1 (True) when the three channels that DoGroupTest gathered cover phases A, B and C,
    ''' and FALSE otherwise. It also records which board position holds each phase. sig_index is
    ''' used as scratch and is reset to this channel before both returns.
    ''' </summary>
    Public Function TestForLegal3Phase() As Short
        Try

            Dim j As Short
            Dim my_grp As Short
            Dim a_found As Boolean = False, b_found As Boolean = False, c_found As Boolean = False

            If DoGroupTest() = FALSE Then
                Return FALSE
            End If
            ' Cleared first, so a phase that is not found stays -1 instead of keeping an index
            ' from an earlier check.
            Aphase_index = -1
            Bphase_index = -1
            Cphase_index = -1

            For j = 0 To 2
                sig_index = Mdpm(iCurrentDPM).sigrecIndex(temp_my_dpm_index(j))
                ' Phase bits of 0 match no case, so such a channel counts as no phase.
                my_grp = (dataDescriptor.sigrec(sig_index).pwr_flags And 3)
                Select Case my_grp
                    Case 1
                        a_found = True
                        Aphase_index = temp_my_dpm_index(j) ' get the A index
                    Case 2
                        b_found = True
                        Bphase_index = temp_my_dpm_index(j) ' get the B index
                    Case 3
                        c_found = True
                        Cphase_index = temp_my_dpm_index(j) ' get the C index
                End Select

            Next

            ' For example, three channels with phase bits 1, 1 and 3 leave b_found False, so the
            ' check fails.
            If a_found = FALSE Or b_found = FALSE Or c_found = FALSE Then
                sig_index = Mdpm(iCurrentDPM).sigrecIndex(my_dpm_index)
                Return FALSE
            End If

            sig_index = Mdpm(iCurrentDPM).sigrecIndex(my_dpm_index)
            Return -1

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TestForLegal3Phase Exception: " + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Collects the first three positions on the current board whose group number and bit 4 both
    ''' match this channel, counting the channel itself, and stores them in temp_my_dpm_index. It
    ''' returns the group number on success, and FALSE (0) when the group is 0, fewer than three
    ''' channels match, or sigrec is missing.
    ''' </summary>
    Public Function DoGroupTest() As Short
        Try

            Dim grp As Short
            Dim i As Short
            Dim j As Short
            Dim my_index As Short
            Dim my_grp As Short
            Dim my_control_bit As Short
            Dim control_bit As Short

            If dataDescriptor.sigrec Is Nothing Then Return False

            grp = dataDescriptor.sigrec(sig_index).pwr_flags >> 4
            If grp = 0 Then
                MsgBox("Set the Group number first")
                Return FALSE
            End If

            ' Bit value 4 must match as well, so channels in the same group with and without this
            ' bit are kept apart.
            control_bit = (dataDescriptor.sigrec(sig_index).pwr_flags And 4)

            j = 0
            For i = 0 To Boundary - 1
                my_index = Mdpm(iCurrentDPM).sigrecIndex(i)
                my_grp = (dataDescriptor.sigrec(my_index).pwr_flags >> 4)
                my_control_bit = (dataDescriptor.sigrec(my_index).pwr_flags And 4)
                If (my_grp = grp) And (my_control_bit = control_bit) Then
                    temp_my_dpm_index(j) = i
                    j = j + 1
                    ' Stops at three, so in a group of four only the three lowest positions are
                    ' checked.
                    If j = 3 Then Exit For
                End If
            Next

            If (j <> 3) Then
                MsgBox("You need to give phases A, B and C the same GROUP NUMBER")
                Return FALSE
            End If

            Return grp

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DoGroupTest Exception: " + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Asks for confirmation, then either sets action 64181 on the existing frequency trigger
    ''' channel or builds a new one (action 64013) from this channel's voltage trigger. It then runs
    ''' the DSP rebuild sequence again and refreshes the frequency and cycle text boxes.
    ''' </summary>
    Public Function OnSetBft()

        Try

            saveflag = True

            Dim Message As String
            Message = "Setting a Frequency Trigger CANNOT be undone once the Configuration is Saved! " & _
            "   Press Cancel to Exit or Ok to continue"
            Dim Title As String
            Title = "Set Frequency Trigger Warning"
            Dim Mystyle As MsgBoxStyle
            ' DefaultButton2 makes Cancel the default, because Cancel is the second button of
            ' OkCancel.
            Mystyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2

            If (MsgBox(Message, Mystyle, Title)) = MsgBoxResult.Cancel Then
                Return Nothing
            End If

            Dim temp As Short
            Dim ii As Short
            Dim fault_type As Short
            Dim myText1 As String
            Dim myText2 As String
            Dim myText3 As String
            Dim myText4 As String
            Dim mytext5 As String

            ' Three Redo calls and one Undo before each FindFltFreqChannel lookup; the same
            ' sequence runs again after the change below.
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            UndoDspStruct()

            ii = FindFltFreqChannel()
            ' ii is a sigrec index, or -1 when no channel is set as the frequency trigger.
            If ii <> -1 Then
                flt_freq_ops.dispatx1.Action = 64181
            Else
                If Mdpm Is Nothing Then Exit Function

                fault_type = Mdpm(iCurrentDPM).triggerType(my_dpm_index)
                ' Only the voltage actions 5, 13, 8 and 14 (buttons 0 to 3) may carry a frequency
                ' trigger.
                If fault_type <> 5 And fault_type <> 13 And fault_type <> 8 And fault_type <> 14 Then
                    MsgBox("You can only Set a Board Frequency Trigger to VOLTS1,VOLTS1X,VOLTS3 or VOLTS3X")
                    Return Nothing
                Else
                    If Mdpm Is Nothing Then Exit Function

                    Dim folder_index As Short
                    folder_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
                    trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)

                    TdispatX(folder_index, 0) ' this part is all we really need

                    'puts threshhold only setting in flt freq struct for call to add or change
                    temp = Mdpm(iCurrentDPM).triggerType(my_dpm_index)
                    ' Single-phase types add 1 to DataBase and three-phase types add 13; for
                    ' example, a DataBase of 100 gives 101 or 113. The fault code drops by 3 or by
                    ' 4 to match.
                    If temp = 5 Or temp = 13 Then
                        flt_freq_data.NewValue = TempDispatX.dispatx1.DataBase + 1
                        flt_freq_data.FfltCode = StructureFolder(trigger_table_index, 0) - 3
                    ElseIf temp = 8 Or temp = 14 Then
                        flt_freq_data.NewValue = TempDispatX.dispatx1.DataBase + 13
                        flt_freq_data.FfltCode = StructureFolder(trigger_table_index, 0) - 4 ' We need the phase 1 value don't forget code is off by 1
                    End If

                    flt_freq_ops.dispatx1.Action = 64013
                End If
            End If

            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            UndoDspStruct()

            ii = FindFltFreqChannel()
            If ii <> -1 Then
                myText1 = "Board Frequency Trigger: "
                myText2 = dataDescriptor.sigrec(ii).glable
                BoardfreTriggerTxtbox.Text = myText1 + myText2
            Else
                BoardfreTriggerTxtbox.Text = "Board Frequency Trigger Disabled "
            End If

            ' This second lookup writes the box again, so its wording, with two spaces after the
            ' colon, is what is shown.
            ii = FindFltFreqChannel()
            If ii <> -1 Then
                myText1 = "Board Frequency Trigger :"
                myText2 = dataDescriptor.sigrec(ii).glable
                BoardfreTriggerTxtbox.Text = myText1 + "  " + myText2
            Else
                myText1 = "Board Frequency Trigger Disabled "
                BoardfreTriggerTxtbox.Text = myText1
            End If

            MaxDspCyclesUsed()

            myText1 = "DSP Cycles Used: "
            myText2 = cycles(iCurrentDPM, 0)

            myText3 = "  Out of: "
            myText4 = cycles(iCurrentDPM, 1)

            mytext5 = " Cycles"
            DspcyclesTextbox.Text = myText1 + myText2 + myText3 + myText4 + mytext5


        Catch ex As Exception
            sw.WriteLine(Now.ToString + " OnSetBft Exception: " + ex.Message)

        End Try
    End Function

    Private Sub AnalogSetFreqBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnalogSetFreqBtn.Click
        OnSetBft()
    End Sub

    ''' <summary>
    ''' The nine radio buttons use Click rather than CheckedChanged, so setting Checked in code
    ''' during a rollback does not start OnChangeRadioBtn again.
    ''' </summary>
    Private Sub VOLTS1RadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VOLTS1RadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub VOLTS1XRadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VOLTS1XRadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub VOLTS3RadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VOLTS3RadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub VOLTS3XRadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VOLTS3XRadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub DCVOLTSXRadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCVOLTSXRadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub AMPS1RadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AMPS1RadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub AMPS3RadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AMPS3RadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub TriggerOffSaveSettingsRadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TriggerOffSaveSettingsRadioBtn.Click
        OnChangeRadioBtn()

    End Sub

    Private Sub TriggerOffLoseBlockingRadioBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TriggerOffLoseBlockingRadioBtn.Click
        OnChangeRadioBtn()

    End Sub

#Region "Display Control"

    ''' <summary>
    ''' Shows the CountExtract result for the stored frequency limit with one decimal place; a value
    ''' of 2 shows as "2.0".
    ''' </summary>
    Public Function DisplayMinDuration()
        Try

            MinDurationTextBox.Text = CountExtract(flt_freq_data.Flimit.Count.Fbase).ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayMinDuration :: " + ex.Message)

        End Try
    End Function

#End Region


End Class ' end user control
