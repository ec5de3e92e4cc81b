Imports System.Text

Partial Public Class EditDigitalTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    Private Sub DigitalNextDpmBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DigitalNextDpmBtn.Click
        Try
            ' needed to advance the displayed dpm
            iCurrentDPM += 1s
            ' Wraps to the first board after the last one. With ToatalBoardCount 4, index 3
            ' becomes 4 and then 0.
            If (iCurrentDPM = ToatalBoardCount) Then
                iCurrentDPM = 0s
            End If

            ' The board index has already advanced here, so the labels are rebuilt before an early
            ' return.
            If hardware.BoardProgramType Is Nothing Then
                PopulateDigitalTriggerglabel()
                Return
            End If

            ' Only boards of the TCF programming type go through FinishBoardInfo before the labels
            ' are redrawn.
            If (hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF) Then
                FinishBoardInfo()
            End If

            PopulateDigitalTriggerglabel()

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " DigitalNextDpmBtn_Click :: " & ex.Message)
        End Try
    End Sub

    Private Sub IndividualPrevChBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndividualPrevChBtn.Click
        Try
            If (sender Is Nothing) Then
                Return
            End If

            Dim curIndex As Integer
            ' SelectedIndices.Item(0) throws when nothing is selected. The exception is caught and
            ' logged, so the button does nothing.
            curIndex = Me.DigitalLV1.SelectedIndices.Item(0)

            ' Stops at the first row, so curIndex - 1 never goes below 0.
            If curIndex = 0 Then
                Return
            End If

            Me.DigitalLV1.Items(curIndex - 1).Selected = True

            ' Called only after the selection has moved.
            EditDigitalFreq(True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " IndividualPrevChBtn_Click Exception: " & ex.Message)
        End Try
    End Sub

    Private Sub IndividualNextChBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndividualNextChBtn.Click
        Try
            If (sender Is Nothing) Then
                Return
            End If

            Dim curIndex As Integer
            curIndex = Me.DigitalLV1.SelectedItems.Item(0).Index

            ' The last item's Index is Items.Count - 1, so this stops at the bottom row before
            ' curIndex + 1 can run past it.
            If curIndex = Me.DigitalLV1.Items(Me.DigitalLV1.Items.Count - 1).Index Then
                Return
            End If

            Me.DigitalLV1.Items(curIndex + 1).Selected = True

            EditDigitalFreq(True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " IndividualNextChBtn_Click Exception: " & ex.Message)
        End Try
    End Sub

    Private Sub EditGroupTriggerApplyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditGroupTriggerApplyBtn.Click
        Try
            If Me.DigitalLV.Items.Count = 0 Then
                Return
            End If

            ' Throws when no row is selected. The exception is caught below, and nothing is
            ' applied.
            Dim temp As ListViewItem = (Me.DigitalLV.SelectedItems.Item(0))
            temp.SubItems.Item(0).Text = Me.SelectedDigitalLVTxtBox.Text
            temp.SubItems.Item(4).Text = Me.OpLimitTextBox.Text
            temp.SubItems.Item(5).Text = Me.WhileAbnormalTextBox.Text

            ' The row Tag is indexed late-bound: element 0 is the trigger code index (also used as
            ' the home list row), and element 1 is the table index used by the Reverse* calls.
            Dim TriggerCodeIndex As Short = CType(temp.Tag(0s), Short)
            Dim triggerTblNdx As Integer = CInt(temp.Tag(1s)) 'TriggerListView tag value that indexes into trigger dispatch tables. 

            ' The text box is written to the data records before the while-abnormal and op limit
            ' values are committed.
            EditGroupInputInputDescription(TriggerCodeIndex) '4-13-04
            EditGroupDisplayInputDescription()

            'Edit digital channels while abnormal control
            If Not Xdig_Flag Then
                EditGroupTriggerInputWhileAbnormal()
            End If

            ' Writes TempDispatX and calls ReverseTdispatX and RedoDspStruct. Its Boolean result
            ' (true for a near-zero limit) is not used here.
            EditGroupTriggerInputOpLimiter(triggerTblNdx)

            ReverseStructureFolder(CShort(triggerTblNdx), 0s)

            RedoDspStruct()
            RedoDspStruct()
            PolyEditMainFrm.UpdataHomeListview()

            saveflag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerApplyBtn_Click Exception: " & ex.Message)
        End Try
    End Sub

    Public Function EditGroupTriggerInputWhileAbnormal()
        Try
            ' On an empty box Fbase and Fcount are left unchanged.
            If Me.WhileAbnormalTextBox.Text = "" Then Exit Function 'Will exit the subroutine if the WhileAbnormalTextBox is empty. 

            ' CSng parses the text at single precision and throws on non-numeric input. That lands
            ' in the Catch, so both counts stay unchanged.
            Dim tempFlt As Double = CSng(Me.WhileAbnormalTextBox.Text)

            adidge.Dig_Count.Fbase = CountMake(tempFlt)
            ' Fcount starts equal to Fbase, so both hold the same count after an edit.
            adidge.Dig_Count.Fcount = adidge.Dig_Count.Fbase
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerInputWhileAbnormal Exception: " & ex.Message)
        End Try
    End Function

    Public Function EditGroupTriggerInputOpLimiter(ByVal triggerTblIndx As Integer) As Boolean
        Try
            ' On an empty box the Boolean default False is returned and TempDispatX is left alone.
            If Me.OpLimitTextBox.Text = "" Then
                Exit Function
            End If

            Dim tempFlt As Double = CSng(Me.OpLimitTextBox.Text)

            TempDispatX.OpLim0 = CountMake(tempFlt)
            TempDispatX.OpLim = TempDispatX.OpLim0
            ' Pushes the updated TempDispatX into the dispatch table at triggerTblIndx, then
            ' redraws the DSP structure.
            ReverseTdispatX(CShort(triggerTblIndx), 0S)
            RedoDspStruct()
            ''this part of the function needed for digital triggers
            If (tempFlt < 0.000001) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerInputOpLimiter Exception: " & ex.Message)
        End Try
    End Function

    Public Function EditGroupTriggerDisplayWhileAbnormal()
        Try
            If (Me.DigitalLV.SelectedItems.Count > 0) Then
                ' Loads the selected row's table entry first (Tag element 1), so the box shows
                ' that entry's count. With no selection, the box shows whatever adidge already
                ' holds.
                SetDigStructFold(CType(Me.DigitalLV.SelectedItems.Item(0).Tag(1s), Short), 0S)
            End If
            ' Converts the stored count back with CountExtract and shows one decimal place, for
            ' example "2.0".
            Me.WhileAbnormalTextBox.Text = CountExtract(adidge.Dig_Count.Fbase).ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerDisplayWhileAbnormal Exception: " & ex.Message)
        End Try
    End Function

    Public Function EditGroupTriggerKeyOpLimiter()
        Try
            ' Captured before EditGroupInputOpLimiter runs. A No answer writes it back into
            ' TempDispatX.OpLim0 and TempDispatX.OpLim.
            Dim original As UShort = TempDispatX.OpLim0
            ' Both fields are saved because EditGroupInputOpLimiter overwrites both from the text
            ' box.
            Dim originalLim As UShort = TempDispatX.OpLim
            ' True means the entered limit is near zero, so the user confirms it with a Yes/No
            ' prompt.
            If (EditGroupInputOpLimiter()) Then

                Dim result As Short
                ''need to display no or yes options.. yes means opLim = 0, no means do nothing
                result = CShort(MsgBox("Yes or No", MsgBoxStyle.YesNo))

                ' No restores both saved values, which cancels the zero limit. Yes keeps the new
                ' value.
                If result = CShort(MsgBoxResult.No) Then
                    TempDispatX.OpLim0 = original
                    TempDispatX.OpLim = originalLim
                ElseIf result = CShort(MsgBoxResult.Yes) Then
                    EnableZeroOpLimMessage()
                End If
            Else
                DisableZeroOpLimMessage()
            End If

            ' Reloads the box from TempDispatX.OpLim0, so after a No the box shows the restored
            ' limit again.
            EditGroupDisplayOpLimiter()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupTriggerKeyOpLimiter Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same parse and zero test as EditGroupTriggerInputOpLimiter, but it only updates TempDispatX
    ''' and does not push it into the dispatch table. Empty or unparsable text returns False.
    ''' </summary>
    Public Function EditGroupInputOpLimiter() As Boolean
        Try
            If Me.OpLimitTextBox.Text = "" Then
                Exit Function
            End If

            Dim tempFlt As Double = CSng(Me.OpLimitTextBox.Text)

            TempDispatX.OpLim0 = CountMake(tempFlt)
            TempDispatX.OpLim = TempDispatX.OpLim0

            If (tempFlt < 0.000001) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupInputOpLimiter Exception: " & ex.Message)
        End Try
    End Function

    Public Function EnableZeroOpLimMessage()
    End Function

    Public Function DisableZeroOpLimMessage()
    End Function

    Public Function EditGroupDisplayOpLimiter() As Boolean
        Try
            Dim tempFlt As Double = 0
            If (Me.DigitalLV.Items.Count = 0) Then Return False

            Dim triggerCodeIndex As Short = CType(Me.DigitalLV.SelectedItems.Item(0).Tag(0s), Short)
            Dim listboxIndex As Integer = Me.DigitalLV.SelectedItems.Item(0s).Index

            ' When the trigger type is 12 (the value RadioButtonToTriggerAction gives for button
            ' 4), the box is cleared. tempFlt then stays 0, so the function returns True.
            If Not Mdpm(iCurrentDPM).TriggerType(triggerCodeIndex) = 12 Then 'this is not a trigger off...since trigger off has no op lim

                tempFlt = CountExtract(TempDispatX.OpLim0)
                ' Shown with two decimals, for example 1.5 becomes "1.50".
                Me.OpLimitTextBox.Text = tempFlt.ToString("0.00")
            Else
                Me.OpLimitTextBox.Text = ""
            End If

            If (tempFlt < 0.000001) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupDisplayOpLimiter Exception: " & ex.Message)
        End Try
    End Function

    Public Function EditGroupInputInputDescription(ByVal homeIndex As Short)
        Try
            If (homeIndex < 0s) Then Exit Function

            If Mdpm Is Nothing Then Exit Function

            ' The same text goes to three places: the descriptor record, the home list row at
            ' homeIndex, and the WriteData byte record. homeIndex is both the home list row and
            ' the SigrecIndex key.
            dataDescriptor.sigrec(Mdpm(iCurrentDPM).SigrecIndex(homeIndex)).ident = Me.SelectedDigitalLVTxtBox.Text
            PolyEditMainFrm.HomeListView.Items(homeIndex).Text = Me.SelectedDigitalLVTxtBox.Text
            WriteData.sigrec(Mdpm(iCurrentDPM).SigrecIndex(homeIndex)).ident = System.Text.Encoding.ASCII.GetBytes(Me.SelectedDigitalLVTxtBox.Text)
            ' Fixes the byte array at 30 elements (0 to 29). Longer text is cut off, and shorter
            ' text is padded with zero bytes. For example, "PUMP" gives 4 bytes followed by 26
            ' zeros.
            ReDim Preserve WriteData.sigrec(Mdpm(iCurrentDPM).SigrecIndex(homeIndex)).ident(29)
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditGroupInputInputDescription Exception: " & ex.Message)
        End Try
    End Function

    Public Function EditGroupDisplayInputDescription()

    End Function

    Private Sub DigitalChnlDescTxtBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DigitalChnlDescTxtBox.KeyDown
    End Sub

    Public Function EditIndividualInputInputDescription()
        Try
            If (Me.DigitalLV1.Items.Count = 0) Then Exit Function

            Dim hndx As Integer = Me.DigitalLV1.SelectedIndices.Item(0)
            ' The list row is offset by 19 in DigrecIndex, so row 0 uses entry 19. sig_index is a
            ' shared field that ProcessTriggerData reassigns later.
            sig_index = Mdpm(iCurrentDPM).DigrecIndex(hndx + 19s)
            Dim temp As String = Me.DigitalChnlDescTxtBox.Text

            dataDescriptor.digitalchannel(sig_index).ident = Me.DigitalChnlDescTxtBox.Text
            WriteData.digitalchannel(sig_index).ident = System.Text.Encoding.ASCII.GetBytes(Me.DigitalChnlDescTxtBox.Text)
            ' Same 30-byte truncate-or-pad rule as the group description.
            ReDim Preserve WriteData.digitalchannel(sig_index).ident(29)
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditIndividualInputInputDescription Exception: " & ex.Message)
        End Try
    End Function

    Public Function EditIndividualDisplayInputDescription()
        Try
            If (Me.DigitalLV1.Items.Count = 0) Then Exit Function

            Dim hndx As Integer = Me.DigitalLV1.SelectedItems.Item(0).Index
            sig_index = Mdpm(iCurrentDPM).DigrecIndex(hndx + 19s)
            ' Reloads the box from the stored descriptor, so after an input call it shows the text
            ' as it was kept.
            Me.DigitalChnlDescTxtBox.Text = New String(dataDescriptor.digitalchannel(sig_index).ident)
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " EditIndividualDisplayInputDescription Exception: " & ex.Message)
        End Try
    End Function

    Private Sub EditIndividualApplyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditIndividualApplyBtn.Click
        ProcessTriggerData()
    End Sub

    Public Function ProcessTriggerData()
        Try
            ' The description is stored and redisplayed before the trigger bits, even when the
            ' list is empty and the rest is skipped.
            EditIndividualInputInputDescription()
            EditIndividualDisplayInputDescription()

            'Update trigger data
            If (Me.DigitalLV1.Items.Count = 0) Then Exit Function

            Dim TriggerOption As Short

            'Get Current listview index
            Dim listboxIndex As Integer = Me.DigitalLV1.SelectedIndices.Item(0)
            ' sig_index is replaced here with IndListBoxIndex_To_MyDpmIndex's result, which is
            ' then passed through DigrecIndex in the lines below.
            sig_index = CShort(IndListBoxIndex_To_MyDpmIndex(listboxIndex))

            ' The combo index encodes three settings. Bit 0 (odd options) sets norm bit 0, options
            ' 4 to 7 set norm bit 4, and options 2, 3, 6 and 7 set nomenclature to 1. For example,
            ' option 6 gives bit 0 False, bit 4 True and nomenclature 1.
            TriggerOption = CType(Me.NormalComboBox.SelectedIndex, Short)

            'TriggerOption = 0: Normal is 0
            'TriggerOption = 1: Normal is 1
            Dim temp1 As New BitArray(System.BitConverter.GetBytes(dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).packedBits.norm_bits))
            ' A SelectedIndex of -1 (no selection) matches no branch, so the bits and nomenclature
            ' stay as they were.
            If TriggerOption = 0 Then
                'Normal is 0
                temp1(0) = False 'Normal is 0
                temp1(4) = False

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 0
            ElseIf TriggerOption = 1 Then
                'Normal is 1
                temp1(0) = True
                temp1(4) = False

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 0
            ElseIf TriggerOption = 2 Then
                'Normal is 0
                temp1(0) = False
                temp1(4) = False

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 1
            ElseIf TriggerOption = 3 Then
                'Normal is 1
                temp1(0) = True
                temp1(4) = False

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 1
            ElseIf TriggerOption = 4 Then
                'Normal is 0
                temp1(0) = False
                temp1(4) = True

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 0
            ElseIf TriggerOption = 5 Then
                'Normal is 1
                temp1(0) = True
                temp1(4) = True

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 0
            ElseIf TriggerOption = 6 Then
                'Normal is 0
                temp1(0) = False
                temp1(4) = True

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 1
            ElseIf TriggerOption = 7 Then
                'Normal is 1
                temp1(0) = True
                temp1(4) = True

                dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature = 1
            End If

            'Flip the masked normal bit when it does not match the selected normal state
            Dim maskedNormals As Double = adidge.Normals And mask
            Dim normals As UShort = adidge.Normals

            ' Options 0, 2, 4 and 6 require the masked bits of Normals to be zero, and the odd
            ' options require them to be set. XOR with mask flips them only when they disagree.
            ' For example, option 1 with a masked value of 0 sets them.
            If (Not (maskedNormals = 0.0) And (TriggerOption = 0 Or TriggerOption = 2 Or TriggerOption = 4 Or TriggerOption = 6)) Then
                adidge.Normals = normals Xor mask

            ElseIf (maskedNormals = 0.0 And (TriggerOption = 1 Or TriggerOption = 3 Or TriggerOption = 5 Or TriggerOption = 7)) Then
                adidge.Normals = normals Xor mask
            End If

            'The following code updates the Dig listview with new information.
            listboxIndex = DigitalLV1.SelectedIndices.Item(0)
            With DigitalLV1.Items.Item(listboxIndex)
                .SubItems.Item(3).Text = Me.NormalComboBox.Text 'Trigger Condition
                .SubItems.Item(4).Text = Me.ChangeAbnormalComboBox.Text ' Abort on change
                .SubItems.Item(5).Text = Me.AnyChangeComboBox.Text 'Abort while abnormal & mark on change while abnormal/return to normal
                .SubItems.Item(6).Text = Me.WhileAbnormalComboBox.Text 'Mark while abnormal 
            End With

            ' BitArray.CopyTo packs the bits into bytes starting at bit 0. ToUInt16 then reads
            ' back the first two bytes, which rebuilds norm_bits with bits 0 and 4 changed.
            Dim bytes(15) As Byte
            temp1.CopyTo(bytes, 0)

            dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).packedBits.norm_bits = System.BitConverter.ToUInt16(bytes, 0)

            If Me.DigitalLV1.SelectedItems.Count > 0 Then
                ' The structure folder call runs only with a selected row, but the DSP redraws
                ' below run either way.
                ReverseNormalStructureFolder(CType(Me.DigitalLV1.SelectedItems.Item(0).Tag(1s), Short), 0S)
            End If
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            saveflag = True
            UndoDspStruct()
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ProcessTriggerData Exception: " & ex.Message)
        End Try
    End Function

    Private Function ResetToPrevActionRadioBtn()
        ' These numbers match the button numbering RadioButtonToTriggerAction accepts. A
        ' previous_radio_button of -1 or any other value leaves all buttons unchanged.
        Dim DIGITAL_RADIO As Short = 0
        Dim X_DIGITAL_RADIO As Short = 1
        Dim Z_DIGITAL_RADIO As Short = 2
        Dim TRIGGER_OFF_RADIO As Short = 3
        Dim TRIGGER_OFF_LOSE_RADIO As Short = 4
        Try
            Select Case previous_radio_button
                Case DIGITAL_RADIO
                    Me.DigitalRadioBtn.Checked = True
                Case X_DIGITAL_RADIO
                    Me.XDigitalRadioBtn.Checked = True
                Case Z_DIGITAL_RADIO
                    Me.ZDigitalRadioBtn.Checked = True
                Case TRIGGER_OFF_RADIO
                    Me.TriggerOffRadioBtn.Checked = True
                Case TRIGGER_OFF_LOSE_RADIO
                    Me.TriggerOffLoseRadioBtn.Checked = True
            End Select

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " ResetToPrevActionRadioBtn exception: " & ex.Message)
        End Try
    End Function


    Public Function OnChangeDigitalRadioBtn()
        Try
            saveflag = True
            isDigitalRadioBtnPressed = True

            ' -1 is the starting value, treated as the first button (digital), so prevAction
            ' resolves to 2.
            If previous_radio_button = -1 Then
                previous_radio_button = 0
            End If

            If (Me.DigitalLV.SelectedIndices.Count = 0) Then
                ' Selects the first group when none is selected, so the later check fires only if
                ' the selection is still empty.
                Me.DigitalLV.SelectedIndices.Add(0)
            End If

            ' Taken before m_CurrentRadioButton changes, so the dispatch update can see both the
            ' old and the new action.
            Dim prevAction As Short = RadioButtonToTriggerAction(previous_radio_button)

            'set current_radio_button to true button that was clicked on. check click tells which one is true
            If DigitalRadioBtn.Checked = True Then
                ' The TabIndex is used as the button number, so each button's TabIndex must be 0
                ' to 4 for RadioButtonToTriggerAction to return a real action rather than -1.
                m_CurrentRadioButton = DigitalRadioBtn.TabIndex
            ElseIf XDigitalRadioBtn.Checked = True Then
                m_CurrentRadioButton = XDigitalRadioBtn.TabIndex
            ElseIf ZDigitalRadioBtn.Checked = True Then
                m_CurrentRadioButton = ZDigitalRadioBtn.TabIndex
            ElseIf TriggerOffRadioBtn.Checked = True Then
                m_CurrentRadioButton = TriggerOffRadioBtn.TabIndex
            ElseIf TriggerOffLoseRadioBtn.Checked = True Then
                m_CurrentRadioButton = TriggerOffLoseRadioBtn.TabIndex
            End If

            Dim newAction As Integer
            newAction = RadioButtonToTriggerAction(CShort(m_CurrentRadioButton))

            If Mdpm Is Nothing Then Exit Function

            'Set TriggerCode for current dpm
            Mdpm(iCurrentDPM).TriggerType(my_group_dpm_index) = CShort(newAction)

            If (Me.DigitalLV.SelectedItems.Count = 0) Then
                'Clicked on group when no group was actually selected
                ResetToPrevActionRadioBtn()

                MsgBox("Please select a digital group before changing trigger action")
                Exit Function
            End If
            group_list_box_index = CShort(Me.DigitalLV.SelectedItems.Item(0s).Index)

            'Set each channel trigger code to new code
            Dim startHomeIndx As Integer
            ' Group row 0 covers home channels 19 to 34, and any other row covers 35 to 50. The
            ' loop end is inclusive, giving 16 channels.
            If (group_list_box_index = 0S) Then
                startHomeIndx = 19
            Else
                startHomeIndx = 35
            End If

            For chan As Integer = startHomeIndx To startHomeIndx + 15s
                Mdpm(iCurrentDPM).TriggerType(chan) = CShort(newAction)
            Next

            'Set trigger for dispatching structure
            SetNewTriggerActionInDispatchList(my_group_dpm_index, prevAction)

            'Redraw Digital Left and right listview after a trigger action has been changed
            UndoDspStruct()
            ' Both views are cleared and rebuilt, so the selection is lost here and restored at
            ' the end from selectedDigitalsListView.
            Me.DigitalLV.Items.Clear()
            Me.DigitalLV1.Items.Clear()
            DigitalTriggerListView1(group_list_box_index)
            DigitalTriggerListView2(0)

            'display dsp cycles used

            MaxDspCyclesUsed()

            Dim dspCyclesUsed As String
            Dim dspIntab As String
            Dim dspCyclesAvail As String
            Dim dspCycles As String
            Dim dspCyclesEnd As String

            dspCycles = "DSP Cycles Used: "
            ' For example, cycles of 120 and 500 display "DSP Cycles Used: 120  Out of: 500
            ' Cycles".
            dspCyclesUsed = CStr(CUInt(cycles(iCurrentDPM, 0)))
            dspIntab = "  Out of: "
            dspCyclesAvail = CStr(CUInt(cycles(iCurrentDPM, 1)))
            dspCyclesEnd = " Cycles"
            Me.DSPcycTxt.Text = dspCycles & dspCyclesUsed & dspIntab & dspCyclesAvail & dspCyclesEnd

            'Return selected indices to previously selected digital groups
            previous_radio_button = CShort(m_CurrentRadioButton)
            SetSelectedDigitalListView()


        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " OnChangeDigitalRadioBtn Exception: " & ex.Message)
        End Try
    End Function

    Public Function SetSelectedDigitalListView()
        Try
            If (selectedDigitalsListView Is Nothing) Then Exit Function

            ' Replaces the current selection with the saved index list. A Nothing list leaves the
            ' selection untouched.
            Me.DigitalLV.SelectedIndices.Clear()

            For x As Integer = 0 To selectedDigitalsListView.Length - 1
                Me.DigitalLV.SelectedIndices.Add(selectedDigitalsListView(x))
            Next

        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " SetSelectedDigitalListView Exception: " & ex.Message)
        End Try
    End Function

    Public Function RadioButtonToTriggerAction(ByVal button As Short) As Short
        Try
            ' Buttons 0 to 4 map to actions 2, 10, 11, 3 and 12. Any other number gives -1.
            If (button = 0S) Then
                Return 2
            ElseIf (button = 1s) Then
                Return 10
            ElseIf button = 2s Then
                Return 11
            ElseIf button = 3s Then
                Return 3
            ElseIf button = 4s Then
                Return 12
            End If

            Return -1
        Catch ex As Exception
            sw.WriteLine(Now.ToString() & " RadioButtonToTriggerAction Exception: " & ex.Message)
        End Try
    End Function

End Class
