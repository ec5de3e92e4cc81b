' Fills two list views for the board selected by iCurrentDPM and drives the editing controls from
' them: DigitalLV gets one row per group trigger and DigitalLV1 one row per individual digital
' input. Each row's Tag is a two-element Integer array of the Mdpm slot and its folder (trigger
' table) index, which the selection handlers read back. The methods talk through shared fields
' rather than return values: the phrase helpers write GlobalPhrase, while EditDigitalFreq sets
' adidge and mask before the display_* methods read them. Every method catches its own exceptions
' and logs them to sw with a timestamp.
Option Strict Off
Option Explicit On

#Region "Imports"
Imports PolyEdit.DeclarationsModule
Imports PolyEdit.TCFReaderModule
#End Region
Partial Public Class EditDigitalTriggerInfoUserCtl
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' Adds one DigitalLV row for Mdpm slot from_i. The text is the signal ident, then the subitems
	''' are: 1 the abbreviated action, 2 and 3 BlockX and BlockY in hex, 4 the OpLim0 count, and 5
	''' the digital count. SetTriggerRadioBtn reads column 1 and EditGroupTrigger reads columns 4
	''' and 5, so the column order must stay as it is. If Mdpm is Nothing, no row is added.
	''' </summary>
	Function DisplayListView1(ByVal from_i As Short) As Object
		Try
			Dim rowcount, j As Short
			Dim li As New ListViewItem
			If Mdpm Is Nothing Then : Exit Function : End If

			' SigrecIndex maps the Mdpm slot to its entry in dataDescriptor.sigrec, which supplies
			' the row label.
			rowcount = Mdpm(iCurrentDPM).SigrecIndex(from_i)
			li.Text = dataDescriptor.sigrec(rowcount).ident

			'DIGITAL SUBITEMS
			TriggerActionToAbrevGlobalPhrase(Mdpm(iCurrentDPM).TriggerType(from_i))
			li.SubItems.Add(GlobalPhrase)

			' trigger_table_index is a shared field, so this also leaves the last displayed folder
			' index visible to other code.
			trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(from_i)
			j = Mdpm(iCurrentDPM).FolderIndex(from_i)
			' Tag(0) is the Mdpm slot, which SetSelectedDigitalGroupIndex matches against, and
			' Tag(1) is the folder index.
			Dim int_array(1) As Integer

			int_array(0) = from_i
			int_array(1) = trigger_table_index
			li.Tag = int_array

			' Type 12 (shown as OFFLOSE) leaves columns 2 to 4 blank. Any other type calls
			' TdispatX with the folder index and then reads TempDispatX. Hex gives uppercase
			' digits with no prefix, so 255 shows as FF.
			If Mdpm(iCurrentDPM).TriggerType(from_i) <> 12 Then
				TdispatX(j, 0)
				li.SubItems.Add(Hex(TempDispatX.BlockX))
				li.SubItems.Add(Hex(TempDispatX.BlockY))
			Else
				li.SubItems.Add("")
				li.SubItems.Add("")
			End If

			If Mdpm(iCurrentDPM).TriggerType(from_i) <> 12 Then
				Dim fbase As Double
				' Formatted to two decimals, so a value of 1.5 shows as 1.50.
				fbase = CountExtract(TempDispatX.OpLim0)
				li.SubItems.Add(fbase.ToString("0.00"))
			Else
				li.SubItems.Add("")
			End If

            ' Only type 2 (DIGITAL) fills column 5, using the structure returned for the folder.
            ' EditGroupTrigger treats a blank column 5 as the sign of an X or Z digital trigger.
            If Mdpm(iCurrentDPM).TriggerType(from_i) = 2 Then
                adidge = SetDigStructFold(trigger_table_index, 0)
                li.SubItems.Add(CountExtract(adidge.Dig_Count.fbase).ToString("0.0"))
            Else : li.SubItems.Add("")
            End If

            ' BeginUpdate and EndUpdate bracket the Add so the list view repaints once.
            DigitalLV.BeginUpdate()
            DigitalLV.Items.Add(li)
            DigitalLV.EndUpdate()
        Catch excep As Exception
            ' The log label differs from the method name, so search the log for this text.
            sw.WriteLine(Now.ToString & " DisplayOneGroupListBoxLine Exception: " & excep.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts a position among group rows into an Mdpm slot by counting only slots whose
    ''' ChannelType is DIGGROUPFLAG. For example, if the flagged slots are 1, 4 and 6, then
    ''' this_index 1 returns 4. If the position is beyond the last flagged slot, it returns -1.
    ''' </summary>
    Function EdListBoxIndexToMyDpmIndex(ByVal this_index As Short) As Short
        Try
            Dim m As Short
            Dim index As Short = -1
            If Boundary = 0 Then : Exit Function : End If
            For m = 0 To Boundary - 1
                If Mdpm Is Nothing Then : Exit Function : End If
                If Mdpm(iCurrentDPM).ChannelType(m) = DIGGROUPFLAG Then
                    index = index + 1
                    If index = this_index Then EdListBoxIndexToMyDpmIndex = m : Exit Function
                End If
            Next
            EdListBoxIndexToMyDpmIndex = -1
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " EdListBoxIndexToMyDpmIndex Exception: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds one DigitalLV1 row for input slot from_i, with to_j as its bit position. The subitems
    ''' are: 1 the one-based digital record number, 2 the abbreviated action, 3 the normal state as
    ''' "label:gate", and 4 to 6 the change-to-abnormal, any-change and while-abnormal flags.
    ''' EditDigitalFreq reads columns 2 and 4 to 6 by these positions. If the slot has no digital
    ''' record (-1), no row is added.
    ''' </summary>
    Function DisplayListView2(ByVal from_i As Short, ByVal to_j As Short) As Object
        Try

            Dim li As New ListViewItem
            Dim j As Integer
            j = 2

            If Mdpm Is Nothing Then : Exit Function : End If

            indv_dig_index = Mdpm(iCurrentDPM).DigrecIndex(from_i)
            If indv_dig_index = -1 Then : Exit Function : End If
            li.Text = dataDescriptor.digitalchannel(indv_dig_index).glabel
            li.SubItems.Add(indv_dig_index + 1)
            'DIGITAL SUBITEMS
            TriggerActionToAbrevGlobalPhrase(Mdpm(iCurrentDPM).TriggerType(from_i))
            li.SubItems.Add(GlobalPhrase)

            ' Bit 0 of norm_bits gives the base state and bit 4 inverts it. For example, bit 0 set
            ' and bit 4 set gives j = 0, while bit 0 set and bit 4 clear gives j = 1. j then picks
            ' the DIG_STATE text for this channel's nomenclature.
            Dim normbitarray As New BitArray(BitConverter.GetBytes(dataDescriptor.digitalchannel(indv_dig_index).packedBits.norm_bits))
            j = 2
            If normbitarray.Item(0) Then
                j = 1
            Else
                j = 0
            End If

            If normbitarray.Item(4) Then
                j = j Xor 1
            End If
            Dim y As String = DIG_STATE(dataDescriptor.digitalchannel(indv_dig_index).nomenclature, j)

            ' The gate shown after the colon is raw bit 0, without the bit-4 inversion, so the two
            ' parts of the text can differ.
            Dim gatebit As UInt32 = 0
            If normbitarray.Item(0) Then
                gatebit = 1
            Else
                gatebit = 0
            End If

            Dim z As String = gatebit.ToString()
            Dim temp_str As String = y & ":" & z
            li.SubItems.Add(temp_str)

            Dim offset As Integer

            ' Slots 19 to 34 use 19 as the search key and all others use 35. The loop keeps the
            ' folder index of the last slot whose DigrecIndex equals that key. If no slot matches,
            ' trigger_table_index keeps whatever value it already had.
            If from_i >= 19 And from_i < 35 Then
                offset = 19
            Else
                offset = 35
            End If
            For i As Integer = 0 To Boundary - 1
                If Mdpm(iCurrentDPM).DigrecIndex(i) = offset Then
                    trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(i)
                End If
            Next i
            Dim temp_bytearray(1) As Integer
            temp_bytearray(0) = from_i
            temp_bytearray(1) = trigger_table_index

            li.Tag = temp_bytearray

            ' The returned structure is not stored here; the flag tests below read adidge.
            SetDigStructFold(trigger_table_index, 0)
            ' The mask selects one bit of a 16-bit word, counting from the top. For example, to_j
            ' 3 gives &H1000, and to_j 18 wraps to 2, giving &H2000.
            mask = &H8000
            If to_j < 16 Then
                mask = mask >> to_j
            Else
                mask = mask >> (to_j - 16)
            End If
            ' Change-to-abnormal and any-change only apply to types 2 and 10. j ends as 0 or 1,
            ' which picks DigTrig(0) or DigTrig(1).
            If Mdpm(iCurrentDPM).TriggerType(from_i) = 2 Or Mdpm(iCurrentDPM).TriggerType(from_i) = 10 Then
                j = 0
                If (adidge.Ab_Chg And mask) <> 0 Then
                    j = j + 1
                End If
                If j < 2 Then
                    li.SubItems.Add(DigTrig(j))
                Else
                    li.SubItems.Add("")
                End If
            Else
                li.SubItems.Add("")

            End If

            If Mdpm(iCurrentDPM).TriggerType(from_i) = 2 Or Mdpm(iCurrentDPM).TriggerType(from_i) = 10 Then
                j = 0
                If (adidge.Any_Chg And mask) <> 0 Then
                    j = j + 1
                End If
                If j < 2 Then
                    li.SubItems.Add(DigTrig(j))
                Else
                    li.SubItems.Add("")
                End If
            Else
                li.SubItems.Add("")
            End If
            ' While-abnormal only applies to type 2, so XDIGITAL rows leave column 6 blank. A
            ' blank column hides the matching combo box in EditDigitalFreq.
            If Mdpm(iCurrentDPM).TriggerType(from_i) = 2 Then
                j = 0
                If (adidge.Bad_State And mask) <> 0 Then
                    j = j + 1
                End If
                If j < 2 Then
                    li.SubItems.Add(DigTrig(j))
                Else
                    li.SubItems.Add("")
                End If
            Else
                li.SubItems.Add("")
            End If
            DigitalLV1.BeginUpdate()
            DigitalLV1.Items.Add(li)
            DigitalLV1.EndUpdate()
        Catch origExcep As Exception
            sw.WriteLine(Now.ToString() & " DisplayOneIndividualListBoxLine Exception: " & origExcep.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the full action name into GlobalPhrase and returns nothing. Codes 2, 10, 11, 3 and 12
    ''' are named; any other code clears the phrase to an empty string.
    ''' </summary>
    Function EdTriggerActionToGlobalPhrase(ByVal action As Short) As Object
        Try
            If action = 2 Then
                GlobalPhrase = "DIGITAL"
            ElseIf action = 10 Then
                GlobalPhrase = "XDIGITAL"
            ElseIf action = 11 Then
                GlobalPhrase = "ZDIGITAL"
            ElseIf action = 3 Then
                GlobalPhrase = "OFF_SAVEALL"
            ElseIf action = 12 Then
                GlobalPhrase = "OFF/LOSEB_O"
            Else : GlobalPhrase = ""
            End If
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " TriggerActionToGlobalPhrase Exception: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same codes as EdTriggerActionToGlobalPhrase, but gives short names, and a single space for
    ''' unknown codes. The list-view columns hold these exact strings, and SetTriggerRadioBtn and
    ''' EditDigitalFreq compare against them, so the spellings must match.
    ''' </summary>
    Function TriggerActionToAbrevGlobalPhrase(ByVal action As Short) As Object
        Try
            If action = 2 Then
                GlobalPhrase = "DIGITAL"
            ElseIf action = 10 Then
                GlobalPhrase = "XDIGITAL"
            ElseIf action = 11 Then
                GlobalPhrase = "ZDIGITAL"
            ElseIf action = 3 Then
                GlobalPhrase = "OFFSAVE"
            ElseIf action = 12 Then
                GlobalPhrase = "OFFLOSE"
            Else : GlobalPhrase = " "
            End If
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " TriggerActionToAbrevGlobalPhrase Exception: " & e.Message)
        End Try
    End Function

	''' <summary>
	''' Refreshes the editors, then copies the current selection into selectedDigitalsListView. With
	''' nothing selected, ReDim to -1 leaves an empty array.
	''' </summary>
	Private Sub DigitalLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DigitalLV.SelectedIndexChanged
		If Not sender Is Nothing Then
			EditDigitalFreq(True)
			ReDim selectedDigitalsListView(DigitalLV.SelectedIndices.Count - 1)
			For i As Integer = 0 To DigitalLV.SelectedIndices.Count - 1
				selectedDigitalsListView(i) = DigitalLV.SelectedIndices(i)
			Next i
		End If
	End Sub

#Region "Digital Trigger"

	''' <summary>
	''' When called off the UI thread, it re-invokes itself through the delegate and returns, so the
	''' body runs on the UI thread. It selects the first row whose Tag(0) equals ind; if no row
	''' matches, the selection stays cleared.
	''' </summary>
	Public Function SetSelectedDigitalGroupIndex(ByVal ind As Integer)
		Try
			If DigitalLV.InvokeRequired Then
				Dim h As New SetSelectedDigitalGroupIndexCallBack(AddressOf SetSelectedDigitalGroupIndex)
				Invoke(h, New Object() {ind})
				Exit Function
			End If
			DigitalLV.SelectedIndices.Clear()
			For i As Integer = 0 To DigitalLV.Items.Count - 1
				If DigitalLV.Items(i).Tag(0) = ind Then
					DigitalLV.SelectedIndices.Add(i)
					Exit For
				End If
			Next i
		Catch e As Exception
			sw.WriteLine(Now.ToString & " SetSelectedDigitalGroupIndex Exception: " & e.Message)
		End Try
	End Function

	''' <summary>
	''' Uses the same marshalling as SetSelectedDigitalGroupIndex, but ind is a row position rather
	''' than a Tag value.
	''' </summary>
	Public Function SetSelectedDigitalIndex(ByVal ind As Integer)
		Try
			If DigitalLV1.InvokeRequired Then
				Dim h As New SetSelectedDigitalIndexCallBack(AddressOf SetSelectedDigitalIndex)
				Invoke(h, New Object() {ind})
				Exit Function
			End If
			DigitalLV1.SelectedIndices.Clear()
			DigitalLV1.SelectedIndices.Add(ind)
		Catch e As Exception
			sw.WriteLine(Now.ToString & " SetSelectedDigitalIndex Exception: " & e.Message)
		End Try
	End Function

	''' <summary>
	''' Loads the editing controls for the selected DigitalLV1 row. If the ignoreThisCall flag (set
	''' by DigitalLV_Click) is set, this call only clears it and returns.
	''' </summary>
	Function EditDigitalFreq(ByVal FlipTab As Boolean) As Object
		Try
			Dim i As Integer
			Dim j As Short
			Dim l_bit, m_bit As Integer
			Dim norm_value As Short

			If ignoreThisCall = True Then
				ignoreThisCall = False
				Exit Function
			End If
			BoardsTxtbox.Text = Boardtxtbox.Text
			DisplayInputDescription()
			' This reads DigitalLV1.SelectedIndices(0) before the empty-selection guard further
			' down, so with no selection it throws and the catch logs the error.
			sig_index = IndListBoxIndex_To_MyDpmIndex(DigitalLV1.SelectedIndices(0))
			Dim normbitarray As New BitArray(BitConverter.GetBytes(dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).packedBits.norm_bits))

			l_bit = 0 : If normbitarray.Item(0) Then l_bit = 1
			m_bit = 0 : If normbitarray.Item(4) Then m_bit = 1
			j = dataDescriptor.digitalchannel(Mdpm(iCurrentDPM).DigrecIndex(sig_index)).nomenclature

			' This chain works out to l_bit + 2 * nomenclature + 4 * m_bit when nomenclature is 0
			' or 1. For example, l 1, m 1, j 0 gives 5. Any other nomenclature gives 0. The result
			' is the index into NormalComboBox.
			If l_bit = 0 And m_bit = 0 And j = 0 Then
				norm_value = 0
			ElseIf l_bit = 1 And m_bit = 0 And j = 0 Then
				norm_value = 1
			ElseIf l_bit = 0 And m_bit = 0 And j = 1 Then
				norm_value = 2
			ElseIf l_bit = 1 And m_bit = 0 And j = 1 Then
				norm_value = 3
			ElseIf l_bit = 0 And m_bit = 1 And j = 0 Then
				norm_value = 4
			ElseIf l_bit = 1 And m_bit = 1 And j = 0 Then
				norm_value = 5
			ElseIf l_bit = 0 And m_bit = 1 And j = 1 Then
				norm_value = 6
			ElseIf l_bit = 1 And m_bit = 1 And j = 1 Then
				norm_value = 7
			Else : norm_value = 0
			End If

            NormalComboBox.SelectedIndex = norm_value
            UndoDspStruct()
            adidge = New Digits
            ' Tag(1) is the folder index stored by DisplayListView2. If it is not numeric, the
            ' method stops after resetting adidge to a new Digits.
            If IsNumeric(DigitalLV1.SelectedItems(0).Tag(1)) = False Then : Exit Function : End If

            Dim dig_table_index, digit_index As Short
            ' adidge is loaded only when the signal's channel id appears in a slot up to Boundary;
            ' otherwise it stays the fresh Digits from above.
            For i = 0 To Boundary - 1
                If dataDescriptor.sigrec(Mdpm(iCurrentDPM).SigrecIndex(sig_index)).chanl = Mdpm(iCurrentDPM).ChannelId(i) Then
                    adidge = SetDigStructFold(DigitalLV1.SelectedItems(0).Tag(1), 0)
                    Exit For
                End If
            Next i
            ' Reverses the 19 and 35 bases. For example, Tag(0) 22 gives digit 3 and a mask of
            ' &H1000. These three display calls depend on mask and adidge being set first.
            dig_table_index = DigitalLV1.SelectedItems(0).Tag(0)
            If dig_table_index <= 34 Then
                digit_index = dig_table_index - 19
            Else
                digit_index = dig_table_index - 35
            End If
            mask = &H8000
            mask = mask >> digit_index
            display_change2abnormal()
            display_anychange()
            display_whileabnormal()

            If DigitalLV1.SelectedIndices.Count = 0 Then
                DigitalLV1.SelectedIndices.Add(0)
            End If
            ' The display calls above set the combo indexes from the bits, and the text copied
            ' from columns 4 to 6 below then overwrites them. The old_index_* values saved by
            ' those calls still reflect the bits.
            Dim index As Short = DigitalLV1.SelectedIndices(0)
            Dim change_ab, any_ch, while_ab As String
            change_ab = DigitalLV1.SelectedItems(0).SubItems(4).Text
            any_ch = DigitalLV1.SelectedItems(0).SubItems(5).Text
            while_ab = DigitalLV1.SelectedItems(0).SubItems(6).Text

            ' The off actions have no normal state, so the normal-state combo is hidden for them.
            If DigitalLV1.SelectedItems(0).SubItems(2).Text = "OFFSAVE" Or DigitalLV1.SelectedItems(0).SubItems(2).Text = "OFFLOSE" Then
                NormalStateLabel.Visible = False : NormalComboBox.Visible = False
            Else : NormalStateLabel.Visible = True : NormalComboBox.Visible = True
            End If

            ' A column left blank by DisplayListView2 means the flag does not apply to that
            ' action, so its label and combo are hidden.
            If DigitalLV1.SelectedItems(0).SubItems(4).Text = "" Then
                Changetoabnormal.Visible = False : ChangeAbnormalComboBox.Visible = False
            Else : Changetoabnormal.Visible = True : ChangeAbnormalComboBox.Visible = True
            End If

            If DigitalLV1.SelectedItems(0).SubItems(5).Text = "" Then
                AnychangeLbl.Visible = False : AnyChangeComboBox.Visible = False
            Else : AnychangeLbl.Visible = True : AnyChangeComboBox.Visible = True
            End If

            If DigitalLV1.SelectedItems(0).SubItems(6).Text = "" Then
                Whileabnormal.Visible = False : WhileAbnormalComboBox.Visible = False
            Else : Whileabnormal.Visible = True : WhileAbnormalComboBox.Visible = True
            End If
            ChangeAbnormalComboBox.Text = change_ab
            AnyChangeComboBox.Text = any_ch
            WhileAbnormalComboBox.Text = while_ab
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " EditDigitalFreq :: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shows the ident of the digital record at the Mdpm slot equal to the selected row plus 19.
    ''' For example, row 0 reads slot 19. It also overwrites the shared sig_index, and selects row 0
    ''' if nothing is selected.
    ''' </summary>
    Function DisplayInputDescription() As Object
        Try
            Dim temp_index As Integer
            If DigitalLV1.SelectedIndices.Count = 0 Then
                DigitalLV1.SelectedIndices.Add(0)
            End If
            temp_index = DigitalLV1.SelectedIndices(0)
            sig_index = Mdpm(iCurrentDPM).DigrecIndex(temp_index + 19)

            DigitalChnlDescTxtBox.Text = dataDescriptor.digitalchannel(sig_index).ident
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " DisplayInputDescription :: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets the combo to 1 when the masked Ab_Chg bit is set and to 0 otherwise, and keeps that
    ''' index in old_index_change2abnormal.
    ''' </summary>
    Function display_change2abnormal() As Object
        Try
            old_index_change2abnormal = 0
            If (adidge.Ab_Chg And mask) <> 0 Then
                old_index_change2abnormal = old_index_change2abnormal + 1
            End If
            ChangeAbnormalComboBox.SelectedIndex = old_index_change2abnormal
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " display_change2abnormal :: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as display_change2abnormal, but uses the Any_Chg bits and old_index_anychange.
    ''' </summary>
    Function display_anychange() As Object
        Try
            old_index_anychange = 0
            If (adidge.Any_Chg And mask) <> 0 Then
                old_index_anychange = old_index_anychange + 1
            End If
            AnyChangeComboBox.SelectedIndex = old_index_anychange
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " display_anychange :: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as display_change2abnormal, but uses the Bad_State bits and old_index_whileabnormal.
    ''' </summary>
    Function display_whileabnormal() As Object
        Try
            old_index_whileabnormal = 0
            If (adidge.Bad_State And mask) <> 0 Then
                old_index_whileabnormal = old_index_whileabnormal + 1
            End If
            WhileAbnormalComboBox.SelectedIndex = old_index_whileabnormal
        Catch e As Exception
            sw.WriteLine(Now.ToString() & " display_whileabnormal :: " & e.Message)
        End Try
    End Function

	''' <summary>
	''' Sets ignoreThisCall so the next EditDigitalFreq call returns early. It then syncs the radio
	''' buttons and records the selected group's Mdpm slot and signal index.
	''' </summary>
	Private Sub DigitalLV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DigitalLV.Click
		ignoreThisCall = True
		SetTriggerRadioBtn()
		If DigitalLV.Items.Count = 0 Then : Exit Sub : End If
		my_group_dpm_index = GroupListBoxIndexToMyDpmIndex(DigitalLV.SelectedIndices(0))
		group_sig_index = Mdpm(iCurrentDPM).SigrecIndex(my_group_dpm_index)
	End Sub

	''' <summary>
	''' Maps the action text in column 1 to a radio button, and records its position 0 to 4 in
	''' previous_radio_button. A blank or unknown action leaves both unchanged.
	''' </summary>
	Private Function SetTriggerRadioBtn()
		Try

			If DigitalLV.SelectedItems.Count = 0 Then : Exit Function : End If
			Select Case DigitalLV.SelectedItems(0).SubItems(1).Text 'SubItems "action"
				Case "DIGITAL"
					DigitalRadioBtn.Checked = True
					previous_radio_button = 0
				Case "XDIGITAL"
					XDigitalRadioBtn.Checked = True
					previous_radio_button = 1
				Case "ZDIGITAL"
					ZDigitalRadioBtn.Checked = True
					previous_radio_button = 2
				Case "OFFSAVE"
					TriggerOffRadioBtn.Checked = True
					previous_radio_button = 3
				Case "OFFLOSE"
					TriggerOffLoseRadioBtn.Checked = True
					previous_radio_button = 4
			End Select
		Catch e As Exception
			sw.WriteLine(Now.ToString() & " SetTriggerRadioBtn Exception: " & e.Message)
		End Try
	End Function

	''' <summary>
	''' Both the button and a double-click on a group row open the group editor.
	''' </summary>
	Private Sub EditGroupTriggerBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditGroupTriggerBtn.Click, DigitalLV.DoubleClick
        Try
            EditGroupTrigger()
        Catch excep As Exception
            sw.WriteLine(Now.ToString & " EditGroupTriggerBtn_Click :: " & excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An X or Z digital trigger with a blank column 5 sets Xdig_Flag and hides the while-abnormal
    ''' timer. DIGITAL clears the flag and shows the timer. The off actions return before the tab is
    ''' switched. The chosen row's name and its columns 5 and 4 are then copied into the text boxes.
    ''' </summary>
    Public Function EditGroupTrigger() As Object
        Try
            If DigitalLV.SelectedIndices.Count = 0 Then : DigitalLV.SelectedIndices.Add(0) : End If
            If DigitalLV.SelectedItems(0).SubItems(5).Text = "" And (XDigitalRadioBtn.Checked = True Or _
                                ZDigitalRadioBtn.Checked = True) Then
                Xdig_Flag = True
                WhileAbnormalTimerlabel.Visible = False
                WhileAbnormalTextBox.Visible = False
            ElseIf DigitalRadioBtn.Checked = True Then
                Xdig_Flag = False
                WhileAbnormalTimerlabel.Visible = True
                WhileAbnormalTextBox.Visible = True
            ElseIf TriggerOffRadioBtn.Checked = True Or TriggerOffLoseRadioBtn.Checked = True Then
                Exit Function
            End If
            ToEditIndividualDigitalTabCtl.SelectedIndex = 1
            If DigitalLV.Items.Count = 0 Then : Exit Function : End If
            SelectedDigitalLVTxtBox.Text = DigitalLV.SelectedItems(0).Text
            WhileAbnormalTextBox.Text = DigitalLV.SelectedItems(0).SubItems(5).Text
            OpLimitTextBox.Text = DigitalLV.SelectedItems(0).SubItems(4).Text
        Catch e As Exception
            sw.WriteLine(Now.ToString() + " EditGroupTrigger: " + e.Message)
        End Try
    End Function
    ''' <summary>
    ''' Steps to the previous board, wrapping from 0 to the last one. If board types are known and
    ''' this board is TCF, FinishBoardInfo runs before the labels are repopulated. If no board types
    ''' are known, only the repopulate runs.
    ''' </summary>
    Private Sub DigitalPrevDpmBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DigitalPrevDpmBtn.Click
        Try
            iCurrentDPM = iCurrentDPM - 1
            If iCurrentDPM = -1 Then : iCurrentDPM = ToatalBoardCount - 1 : End If
            If hardware.BoardProgramType Is Nothing Then : PopulateDigitalTriggerglabel() : Exit Sub : End If
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()
            End If
            PopulateDigitalTriggerglabel()
        Catch excep As Exception
            sw.WriteLine(Now.ToString & " DigitalPrevDpmBtn_Click :: " & excep.Message)
        End Try
    End Sub
#End Region

End Class
