' Handles the digital trigger editor for the current DPM. Combo boxes flip one channel's bit in
' the Ab_Chg, Any_Chg and Bad_State masks of adidge, and turning one of those bits on clears the
' same bit in the other two. Text boxes turn typed limits into counts with CountMake, held in
' TempDispatX or adidge.Dig_Count. The Reverse routines copy those working structures back into
' rows of the StructureFolder and SmallFolder tables. Most edits read the tables first (TdispatX,
' UndoDspStruct), change a working structure, write it back and then call RedoDspStruct. The
' old_index_* fields and the isFirstTime flag are state shared by the combo handlers.
Partial Public Class EditDigitalTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    Public Delegate Sub SetSelectedDigitalGroupIndexCallBack(ByVal ind As Integer)
    Public Delegate Sub SetSelectedDigitalIndexCallBack(ByVal ind As Integer)
#End Region

#Region "New Code"

    ''' <summary>
    ''' Rewrites the action word in column 1 of the SmallFolder row for the trigger at position
    ''' some_index, encoding it as FltActionList(trig_type) + 64000. Trigger types 3 and 12 keep the
    ''' previous column 1 value in column 0 of the matching StructureFolder row, so it can be put
    ''' back later.
    ''' </summary>
    Public Function SetNewTriggerActionInDispatchList(ByVal some_index As Short, ByVal old_action As Short)
        Try
            ' UndoDspStruct runs before the Mdpm check, so it runs even when the method then exits
            ' at once.
            UndoDspStruct()
            If Mdpm Is Nothing Then Exit Function

            ' Both indices come from the same FolderIndex entry, so the dispatch row and the
            ' trigger table row have the same number here.
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(some_index)
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(some_index)
            TdispatX(dispatchtableindex, 0)

            Dim trig_type As Integer = Mdpm(iCurrentDPM).TriggerType(some_index)

            If old_action = 3 Or old_action = 12 Then
                SmallFolder(dispatchtableindex, 1) = StructureFolder(trigger_table_index, 0)
            End If

            ' For example, a FltActionList entry of 5 gives 64005. The conversion to UInt16 raises
            ' OverflowException when the sum passes 65535 (an entry above 1535). The handler below
            ' catches it, and the lines after that point do not run.
            If Not (trig_type = 3) And Not (trig_type = 12) Then
                SmallFolder(dispatchtableindex, 1) = CType(FltActionList(trig_type) + 64000, UInt16)
            Else
                StructureFolder(trigger_table_index, 0) = SmallFolder(dispatchtableindex, 1)
                SmallFolder(dispatchtableindex, 1) = CType(FltActionList(trig_type) + 64000, UInt16)
            End If

            ' The signal record index is refreshed for the same trigger position before the tables
            ' are rebuilt.
            group_sig_index = Mdpm(iCurrentDPM).SigrecIndex(some_index)
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " SetNewTriggerActionInDispatchList Exception: " + ex.Message)
        End Try
    End Function
#End Region

#Region "Digital Group Events"

    ' Function : DigitalRadioBtn_Click
    ' Process an on click of the group radio buttons
    Private Sub DigitalRadioBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalRadioBtn.Click
        ' All five radio buttons call the same OnChangeDigitalRadioBtn. The handlers differ only
        ' in the name they put in the log line.
        Try
            If sender Is Nothing Then Exit Sub
            OnChangeDigitalRadioBtn()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " DigitalRadioBtn_Click Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub XDigitalRadioBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XDigitalRadioBtn.Click
        Try
            If sender Is Nothing Then Exit Sub
            OnChangeDigitalRadioBtn()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " XDigitalRadioBtn_Click Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub ZDigitalRadioBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZDigitalRadioBtn.Click
        Try
            If sender Is Nothing Then Exit Sub
            OnChangeDigitalRadioBtn()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ZDigitalRadioBtn_Click Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub TriggerOffRadioBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TriggerOffRadioBtn.Click
        Try
            If sender Is Nothing Then Exit Sub
            OnChangeDigitalRadioBtn()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " TriggerOffRadioBtn_Click Exception: " + ex.Message)
        End Try
    End Sub

    Private Sub TriggerOffLoseRadioBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TriggerOffLoseRadioBtn.Click
        Try
            If sender Is Nothing Then Exit Sub
            OnChangeDigitalRadioBtn()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " TriggerOffLoseRadioBtn_Click Exception: " + ex.Message)
        End Try
    End Sub


    ' Function : ChangeAbnormalComboBox_SelectedIndexChanged
    ' Edit the change abnormal for a selected channel
    Private Sub ChangeAbnormalComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeAbnormalComboBox.SelectedIndexChanged
        Try

            ' While isFirstTime is set, every change of selection is ignored, and
            ' old_index_change2abnormal is not updated either.
            If (isFirstTime) Then
                Return
            End If

            Dim SubItemIndex As Integer = 0

            ' When no row of DigitalLV1 is selected, channel 0 is used.
            If DigitalLV1.SelectedIndices.Count > 0 Then
                SubItemIndex = DigitalLV1.SelectedIndices.Item(0)
            End If

            Dim lItemsIndex As Integer = SubItemIndex

            ' The channel number becomes one bit counted from the top. Item 3 gives &H8000 >> 3 =
            ' &H1000. Item 19 gives 19 - 16 = 3, so it also gives &H1000. Items 0–15 and 16–31
            ' therefore map onto the same 16-bit positions.
            mask = &H8000

            If lItemsIndex < 16 Then
                mask = mask >> (lItemsIndex And &HF)
            Else
                mask = mask >> ((lItemsIndex - 16) And &HF)
            End If

            new_index_change2abnormal = ChangeAbnormalComboBox.SelectedIndex

            ' Selecting the entry that is already current changes nothing, so the bit is not
            ' toggled a second time.
            If old_index_change2abnormal = new_index_change2abnormal Then Exit Sub

            ' XOR flips only this channel's bit. The stored bit follows the combo only if each
            ' real change of selection is one toggle away from the previous state.
            adidge.Ab_Chg = adidge.Ab_Chg Xor mask    'go invert just this bit

            ' Once Ab_Chg is set for the channel, the same bit is cleared in Any_Chg and
            ' Bad_State. Both displays are then refreshed, whether or not a bit was cleared.
            If (adidge.Ab_Chg And mask) <> 0 Then
                If (adidge.Any_Chg And mask) <> 0 Then
                    adidge.Any_Chg = adidge.Any_Chg Xor mask
                End If
                display_anychange()

                If (adidge.Bad_State And mask) <> 0 Then
                    adidge.Bad_State = adidge.Bad_State Xor mask
                End If

                display_whileabnormal()

            End If

            old_index_change2abnormal = new_index_change2abnormal
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ChangeAbnormalComboBox_SelectedIndexChanged Exception: " & ex.Message)
        End Try
    End Sub

    ' Function : AnyChangeComboBox_SelectedIndexChanged
    ' Edit the change any change info for a selected channel
    Private Sub AnyChangeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnyChangeComboBox.SelectedIndexChanged
        ' Follows the same pattern as the change-to-abnormal handler, with Any_Chg as the bit that
        ' is toggled.
        Try

            If (isFirstTime) Then
                Return
            End If

            Dim SubItemIndex As Integer = 0

            If DigitalLV1.SelectedIndices.Count > 0 Then
                SubItemIndex = DigitalLV1.SelectedIndices.Item(0)
            End If

            Dim lItemsIndex As Integer = SubItemIndex

            mask = &H8000

            If lItemsIndex < 16 Then
                mask = mask >> (lItemsIndex And &HF)
            Else
                mask = mask >> ((lItemsIndex - 16) And &HF)
            End If

            new_index_anychange = AnyChangeComboBox.SelectedIndex

            If old_index_anychange <> new_index_anychange Then

                adidge.Any_Chg = adidge.Any_Chg Xor mask    'go invert just this bit

                ' Turning Any_Chg on clears the bit in Ab_Chg and Bad_State. A display is
                ' refreshed only for a mask that actually changed.
                If (adidge.Any_Chg And mask) <> 0 Then
                    If (adidge.Ab_Chg And mask) <> 0 Then
                        adidge.Ab_Chg = adidge.Ab_Chg Xor mask
                        display_change2abnormal()
                    End If

                    If (adidge.Bad_State And mask) <> 0 Then
                        adidge.Bad_State = adidge.Bad_State Xor mask
                        display_whileabnormal()
                    End If
                End If

            End If

            old_index_anychange = new_index_anychange
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " AnyChangeComboBox_SelectedIndexChanged Exception: " & ex.Message)
        End Try
    End Sub


    ' Function : WhileAbnormalComboBox_SelectedIndexChanged
    ' Edit the while abnormal info for a selected channel
    Private Sub WhileAbnormalComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WhileAbnormalComboBox.SelectedIndexChanged

        ' Follows the same pattern with Bad_State as the toggled bit. Setting it clears the
        ' matching Ab_Chg and Any_Chg bits.
        Try

            If (isFirstTime) Then
                Return
            End If

            Dim SubItemIndex As Integer = 0


            If DigitalLV1.SelectedIndices.Count > 0 Then
                SubItemIndex = DigitalLV1.SelectedIndices.Item(0)
            End If

            Dim lItemsIndex As Integer = SubItemIndex

            mask = &H8000
            If lItemsIndex < 16 Then
                mask = mask >> (lItemsIndex And &HF)
            Else
                mask = mask >> ((lItemsIndex - 16) And &HF)
            End If

            new_index_whileabnormal = WhileAbnormalComboBox.SelectedIndex

            If old_index_whileabnormal <> new_index_whileabnormal Then
                adidge.Bad_State = adidge.Bad_State Xor mask  'go invert just this bit

                ' A cleared Bad_State bit leaves the other two masks as they are, so switching a
                ' channel off never switches another mode on.
                If (adidge.Bad_State And mask) <> 0 Then
                    If (adidge.Ab_Chg And mask) <> 0 Then
                        adidge.Ab_Chg = adidge.Ab_Chg Xor mask
                        display_change2abnormal()
                    End If

                    If (adidge.Any_Chg And mask) <> 0 Then
                        adidge.Any_Chg = adidge.Any_Chg Xor mask
                        display_anychange()
                    End If
                End If

            End If

            old_index_whileabnormal = new_index_whileabnormal
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " WhileAbnormalComboBox_SelectedIndexChanged Exception: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Display the individual trigger info"

    ' Function : ToEditIndividualDigitalTabCtl_SelectedIndexChanged
    ' Switch tabs between group and individual digital info
    Private Sub ToEditIndividualDigitalTabCtl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToEditIndividualDigitalTabCtl.SelectedIndexChanged
        Try
            If sender Is Nothing Then
                Exit Sub
            ElseIf CType(sender, TabControl).SelectedTab Is DigTrigInfoTab Then
                ' no code for this page
            ElseIf CType(sender, TabControl).SelectedTab Is EdGroupTriginfoTab Then
                ' Row 0 is selected when no row is, so EditGroupTrigger starts with a selected
                ' group row.
                If (DigitalLV.SelectedIndices.Count = 0) Then
                    DigitalLV.SelectedIndices.Add(0)
                End If
                Call EditGroupTrigger()
            ElseIf CType(sender, TabControl).SelectedTab Is EdIndividualDigTrigInfoTab Then
                ' In the same way, EditDigitalFreq(True) starts with a selected channel row in
                ' DigitalLV1.
                If (DigitalLV1.SelectedIndices.Count = 0) Then
                    DigitalLV1.SelectedIndices.Add(0)
                End If
                Call EditDigitalFreq(True)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ToEditIndividualDigitalTabCtl_SelectedIndexChanged Exception: " + ex.Message)
        End Try
    End Sub

#End Region

#Region "Digital Group Trigger Code"

    Private Sub DigitalChnlDescTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalChnlDescTxtBox.Leave
    End Sub

    Private Sub OpLimitTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpLimitTextBox.Leave

        Try
            ' The selected group's limits are loaded and kept before OplimitOnchange overwrites
            ' them, so that No can restore OpLim0 and OpLim.
            If DigitalLV.SelectedItems.Count > 0 Then TdispatX(CShort(DigitalLV.SelectedItems(0).Tag(1)), 0)
            ' Both counts are copied before OplimitOnchange writes the new value into TempDispatX.
            Dim temp_opLim As UInt16 = TempDispatX.OpLim0
            Dim temp_opLimCount As UInt16 = TempDispatX.OpLim
            Dim result As Short

            ' True means the typed limit is below 0.000001. For example, "0" brings up the
            ' warning, while "0.5" goes straight to DisableZeroOpLimMessage.
            If OplimitOnchange() Then

                result = MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", _
                    "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                ' Choosing No restores only TempDispatX. The text box keeps what was typed until
                ' EditGroupDisplayOpLimiter redisplays it.
                If result = DialogResult.No Then
                    TempDispatX.OpLim0 = temp_opLim
                    TempDispatX.OpLim = temp_opLimCount
                ElseIf result = DialogResult.Yes Then
                    EnableZeroOpLimMessage()
                End If
            Else
                DisableZeroOpLimMessage()
            End If

            ' The op-limit display is refreshed in every case, including after No and after the
            ' plain non-zero path.
            EditGroupDisplayOpLimiter()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " WhileAbnormalTextBox_Leave Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the text as Single; text that is not a number raises an exception, which is caught
    ''' and logged. The value goes through CountMake into OpLim0, and OpLim is set to the same
    ''' count. Empty text leaves TempDispatX unchanged and the result unassigned, which the caller's
    ''' If treats as False.
    ''' </summary>
    Public Function OplimitOnchange()
        Try
            If OpLimitTextBox.Text <> "" Then
                Dim current_op_limit As Double = CType(OpLimitTextBox.Text, Single)

                ' The count is stored before the zero test, so a zero limit is written to
                ' TempDispatX even though the caller may later restore the old one.
                TempDispatX.OpLim0 = CountMake(current_op_limit)
                TempDispatX.OpLim = TempDispatX.OpLim0
                ' Any value below the threshold returns True, including negative ones. For
                ' example, "-1" returns True just as "0" does.
                If current_op_limit < 0.000001 Then
                    OplimitOnchange = True
                    Exit Function
                End If

                OplimitOnchange = False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerInputOpLimiter Exception: " & ex.Message)
        End Try
    End Function


    Private Sub WhileAbnormalTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles WhileAbnormalTextBox.Leave

        Try

            ' The value is stored first and then displayed, so the display shows the stored count
            ' and not the raw text.
            Call EditGroupInputWhileAbnormalOnChange()
            Call EditGroupTriggerDisplayWhileAbnormal()

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " WhileAbnormalTextBox_Leave Exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Converts the typed value with CountMake and sets both Fbase and Fcount to that count. If a
    ''' group row is selected, it copies them into that row's trigger table entry (row number from
    ''' Tag(1)) and rebuilds. With no row selected, only adidge changes.
    ''' </summary>
    Public Function EditGroupInputWhileAbnormalOnChange()
        Try
            If WhileAbnormalTextBox.Text <> "" Then
                Dim current_op_limit As Double = CType(WhileAbnormalTextBox.Text, Single)

                adidge.Dig_Count.Fbase = CountMake(current_op_limit)
                adidge.Dig_Count.Fcount = adidge.Dig_Count.Fbase

                If DigitalLV.SelectedItems.Count > 0 Then
                    ReverseStructureFolder(CShort(DigitalLV.SelectedItems(0).Tag(1)), 0)
                    RedoDspStruct()
                End If
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerInputWhileAbnormal Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' With SecIndex 0, as called above, Fbase goes to column 6 and Fcount to column 7 of the
    ''' trigger table row.
    ''' </summary>
    Public Function ReverseStructureFolder(ByVal TrigTableIndex As Short, ByVal SecIndex As Integer)
        Try
            StructureFolder(TrigTableIndex, SecIndex + 6) = adidge.Dig_Count.Fbase
            StructureFolder(TrigTableIndex, SecIndex + 7) = adidge.Dig_Count.Fcount
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ReverseStructureFolder Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the six per-group state words to columns SecIndex to SecIndex+5. With SecIndex 0 this
    ''' fills columns 0–5, next to the counts that ReverseStructureFolder writes to columns 6–7.
    ''' </summary>
    Public Function ReverseNormalStructureFolder(ByVal TrigTableIndex As Short, ByVal SecIndex As Integer)
        Try
            StructureFolder(TrigTableIndex, SecIndex) = adidge.Dflt_Code        'Default channel state code
            StructureFolder(TrigTableIndex, SecIndex + 1) = adidge.Normals
            StructureFolder(TrigTableIndex, SecIndex + 2) = adidge.Ostate
            StructureFolder(TrigTableIndex, SecIndex + 3) = adidge.Ab_Chg
            StructureFolder(TrigTableIndex, SecIndex + 4) = adidge.Any_Chg
            StructureFolder(TrigTableIndex, SecIndex + 5) = adidge.Bad_State
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ReverseStructureFolder Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Rows 0–31 receive OpLim0 and OpLim at SecIndex+4 and SecIndex+5. A row index above 31 writes
    ''' nothing. A negative index writes nothing and clears every field of TempDispatX instead.
    ''' </summary>
    Public Function ReverseTdispatX(ByVal DtIndex As Short, ByVal SecIndex As Short)
        Try
            ' This subroutine works on SmallFolder which will eventually be put in DispatX
            ' The data here is whatever the trigger table index is, since the action part is always
            ' significant, when it is 0 we are dealing with item 1 in DispatX
            ' When action is zero, save the trigger table index in trigger_table_index
            ' ALL of the changes are in SmallFolder, not only the trigger table index part

            If DtIndex >= 0 Then
                If DtIndex <= 31 Then     ' dispatchtableindex for dispatX is always 0 for the command processor
                    SmallFolder(DtIndex, SecIndex + 4) = TempDispatX.OpLim0      'copy the new dispatch data.
                    SmallFolder(DtIndex, SecIndex + 5) = TempDispatX.OpLim
                End If
            Else
                TempDispatX.Dispatx1.DataBase = 0
                TempDispatX.Dispatx1.Action = 0
                TempDispatX.BlockX = 0
                TempDispatX.BlockY = 0
                TempDispatX.OpLim0 = 0
                TempDispatX.OpLim = 0
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " TdispatX Exception: : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Hides the four editor controls and brings back the home list. The home button colour and DPM
    ''' buttons are set so the main form shows its start view.
    ''' </summary>
    Private Sub IndividualDigitalOkBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IndividualDigitalOkBtn.Click
        Try

            PolyEditMainFrm.ButtonColorEmpty()
            PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditChannelInfoUserCtl1.Visible = False

            PolyEditMainFrm.HomeListView.Visible = True
            PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff
            PolyEditMainFrm.CheckScrollbar()
            PolyEditMainFrm.SetDPMBtnVisibility(True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the selected group's edits through OnEditDigGroupData; any exception is dropped
    ''' without a log line.
    ''' </summary>
    Private Sub DigitalApply_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            Call OnEditDigGroupData()

        Catch ex As Exception

        End Try

    End Sub

    'test function
    Public Function Selection()

        Try
            ' Maps the selected group row to its DPM position. It then loads that trigger's signal
            ' record index and the radio button that matches its trigger type. When the list has
            ' items but none is selected, SelectedItems(0) raises an exception, which is logged.
            If DigitalLV.Items.Count <> 0 Then
                group_list_box_index = DigitalLV.SelectedItems(0).Index

                my_group_dpm_index = GroupListBoxIndexToMyDpmIndex(group_list_box_index)
                group_sig_index = Mdpm(iCurrentDPM).SigrecIndex(my_group_dpm_index)
                m_CurrRadioButton = EdTriggerActionToRadioButton(Mdpm(iCurrentDPM).TriggerType(my_group_dpm_index))
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " Selection Exception: : " & ex.Message)
        End Try

    End Function
    Public Function OnEditDigGroupData()

        Try
            If DigitalLV.Items.Count <> 0 Then
                ' Tag(0) holds the DPM position and Tag(1) the trigger table index, so the list box
                ' index is the row's own index.
                group_list_box_index = DigitalLV.SelectedItems(0).Index

                my_group_dpm_index = GroupListBoxIndexToMyDpmIndex(group_list_box_index)

                ' UndoDspStruct runs before the type checks and RedoDspStruct runs after them. A
                ' final UndoDspStruct comes before DisplayListView1 redraws the list for this DPM
                ' position.
                UndoDspStruct()

                If Mdpm(iCurrentDPM).TriggerType(my_group_dpm_index) = 2 Then ' on change from abnormal
                ElseIf Mdpm(iCurrentDPM).TriggerType(my_group_dpm_index) = 10 _
                        Or Mdpm(iCurrentDPM).TriggerType(my_group_dpm_index) = 11 Then

                End If

                RedoDspStruct()
                RedoDspStruct()
                RedoDspStruct()

                UndoDspStruct()
                DisplayListView1(my_group_dpm_index)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " OnEditDigGroupData Exception: : " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Matches ReverseTdispatX but writes BlockX and BlockY to SecIndex+2 and SecIndex+3. Between
    ''' them, the two routines fill columns SecIndex+2 to SecIndex+5 of a SmallFolder row. A
    ''' negative index clears the same TempDispatX fields.
    ''' </summary>
    Public Function ReverseTdispatX1(ByVal DtIndex As Short, ByVal SecIndex As Short)
        Try
            ' This subroutine works on SmallFolder which will eventually be put in DispatX
            ' The data here is whatever the trigger table index is, since the action part is always
            ' significant, when it is 0 we are dealing with item 1 in DispatX
            ' When action is zero, save the trigger table index in trigger_table_index
            ' ALL of the changes are in SmallFolder, not only the trigger table index part

            If DtIndex >= 0 Then
                If DtIndex <= 31 Then     ' dispatchtableindex for dispatX is always 0 for the command processor
                    SmallFolder(DtIndex, SecIndex + 2) = TempDispatX.BlockX      'copy the new dispatch data.
                    SmallFolder(DtIndex, SecIndex + 3) = TempDispatX.BlockY
                End If
            Else
                TempDispatX.Dispatx1.DataBase = 0
                TempDispatX.Dispatx1.Action = 0
                TempDispatX.BlockX = 0
                TempDispatX.BlockY = 0
                TempDispatX.OpLim0 = 0
                TempDispatX.OpLim = 0
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " TdispatX Exception: : " & ex.Message)
        End Try
    End Function

#End Region

#Region "Individual Digital Trigger Blocking"

    Private Sub EditDigitalBlockingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDigitalBlockingButton.Click
        ' The blocking dialog is shown modally with this control as its owner and is disposed once
        ' it closes.
        x = New DigitalBlockingDialog()
        x.ShowDialog(Me)
        x.Dispose()
    End Sub

    Private Sub ToEditBlockingBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditBlockingBtn.Click
        ' Selecting the third tab raises ToEditIndividualDigitalTabCtl_SelectedIndexChanged, but
        ' only when the index actually changes.
        ToEditIndividualDigitalTabCtl.SelectedIndex = 2
    End Sub
#End Region

    Private Sub EditDigitalTriggerInfoUserCtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is attached only if it exists in the startup folder. Otherwise
        ' HelpNamespace is left as it was.
        If IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
            HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
        End If
    End Sub
End Class
