' Drives the digital trigger editor: it moves between the pages of ToEditIndividualDigitalTabCtl,
' filters keystrokes in numeric text boxes, returns to the main form's home view, and fills the
' editor from the Mdpm entry selected by iCurrentDPM. PopulateDigitalTriggerglabel is the loading
' path. It sets the board label and maps list index 0 to a group slot and an individual slot
' through the two lookup functions. It then turns the group's TriggerType into a radio button
' choice, refreshes the DSP cycle text and refills both list views. Results are kept in shared
' fields such as my_group_dpm_index, group_sig_index and indv_dig_index, so later handlers read
' what the last population left behind. Each handler writes exceptions to sw with a timestamp and
' does not rethrow them.
Option Strict Off
Option Explicit On

Imports System.String
Imports System.Object
Imports System.EventArgs
Imports System.Windows.Forms
Partial Public Class EditDigitalTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

#Region "Global Variable Declarations"
#End Region
#Region "Control Events"
    ''' <summary>
    ''' Bound to both the button click and a double-click on DigitalLV1. If no row is selected, row
    ''' 0 is selected first so there is a current row when page 2 opens and EditDigitalFreq(True)
    ''' runs.
    ''' </summary>
    Private Sub ToEditGroupTriggerSettingBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToEditGroupTriggerSettingBtn.Click, DigitalLV1.DoubleClick
        Try
            If sender Is Nothing Then
                Exit Sub
            End If
            If DigitalLV1.SelectedIndices.Count = 0 Then
                DigitalLV1.SelectedIndices.Add(0)
            End If
            ToEditIndividualDigitalTabCtl.SelectedIndex = 2
            EditDigitalFreq(True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToEditGroupTriggerSettingBtn exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same work as the handler above but calls EditDigitalFreq(True) before switching to
    ''' page 2, and it does not force a selection.
    ''' </summary>
    Private Sub ToEditIndividualDigitalBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender Is Nothing Then
                Exit Sub
            End If
            EditDigitalFreq(True)
            ToEditIndividualDigitalTabCtl.SelectedIndex = 2
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToEditIndividualDigitalBtn exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Cancelling the group trigger page returns to page 0 and sets Xdig_Flag back to False.
    ''' </summary>
    Private Sub EditGroupTriggerCancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditGroupTriggerCancelBtn.Click
        Try
            ToEditIndividualDigitalTabCtl.SelectedIndex = 0
            Xdig_Flag = False
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditGroupTriggerCancelBtn exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Hides all four edit user controls on the main form, marks the home button with its highlight
    ''' colour and shows the home list again, so the main form is back in its home state.
    ''' </summary>
    Private Sub DigitalTriggerInfoCancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalTriggerInfoCancelBtn.Click
        Try

            PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditChannelInfoUserCtl1.Visible = False

            PolyEditMainFrm.ButtonColorEmpty()
            PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff
            PolyEditMainFrm.CheckScrollbar()
            PolyEditMainFrm.HomeListView.Visible = True
            PolyEditMainFrm.SetDPMBtnVisibility(True)


            ' Rebuilds the home title and channel list by board program type: 1 is FAULT, 2 is
            ' FREQUENCY, 5 is CDC and 255 is OSCILLATOR. Any other value leaves the home list and
            ' title as they were. Only the FAULT case calls FinishBoardInfo first. For example,
            ' with iCurrentDPM = 2 and type 2 the title becomes the station name, then " 3", then
            ' " - FREQUENCY  DPM", because the shown board number is iCurrentDPM + 1.
            Select Case hardware.BoardProgramType(iCurrentDPM)

                Case 1
                    FinishBoardInfo()
                    PolyEditMainFrm.HomeListView.Items.Clear()
                    PolyEditMainFrm.StationNameTxt.Text = ""
                    ' Builds the title text from the recorder's station_name characters; the lines
                    ' after it append to this text.
                    PolyEditMainFrm.StationNameTxt.Text = New String(TCF.recorder.station_name)
                    PolyEditMainFrm.StationNameTxt.Text = PolyEditMainFrm.StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    PolyEditMainFrm.StationNameTxt.Text &= " - FAULT DPM"
                    PolyEditMainFrm.DisplayAllChannelsPerDPM()
                Case 2
                    PolyEditMainFrm.HomeListView.Items.Clear()
                    PolyEditMainFrm.StationNameTxt.Text = ""
                    PolyEditMainFrm.StationNameTxt.Text = New String(TCF.recorder.station_name)
                    PolyEditMainFrm.StationNameTxt.Text = PolyEditMainFrm.StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    PolyEditMainFrm.StationNameTxt.Text &= " - FREQUENCY  DPM"
                    PolyEditMainFrm.DisplayAllChannelsPerDPM()
                Case 5
                    PolyEditMainFrm.HomeListView.Items.Clear()
                    PolyEditMainFrm.StationNameTxt.Text = ""
                    PolyEditMainFrm.StationNameTxt.Text = New String(TCF.recorder.station_name)
                    PolyEditMainFrm.StationNameTxt.Text = PolyEditMainFrm.StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    PolyEditMainFrm.StationNameTxt.Text &= " - CDC DPM"
                    PolyEditMainFrm.DisplayAllChannelsPerDPM()
                Case 255
                    PolyEditMainFrm.HomeListView.Items.Clear()
                    PolyEditMainFrm.StationNameTxt.Text = ""
                    PolyEditMainFrm.StationNameTxt.Text = New String(TCF.recorder.station_name)
                    PolyEditMainFrm.StationNameTxt.Text = PolyEditMainFrm.StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    PolyEditMainFrm.StationNameTxt.Text &= " - OSCILLATOR DPM"
                    PolyEditMainFrm.DisplayAllChannelsPerDPM()
            End Select

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DigitalTriggerInfoCancelBtn exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other cancel buttons, this one goes back to page 1, not page 0.
    ''' </summary>
    Private Sub EditBlockCancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ToEditIndividualDigitalTabCtl.SelectedIndex = 1
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlockCancelBtn exception: " & ex.Message)
        End Try
    End Sub
    Private Sub IndividualDigitalCancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IndividualDigitalCancelBtn.Click
        Try
            ToEditIndividualDigitalTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IndividualDigitalCancelBtn exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts digits, code 46 (the period) and code 8 (backspace). Any other key is blocked by
    ''' setting Handled to True, and a message box is shown. The Or operators evaluate every test,
    ''' which is harmless here.
    ''' </summary>
    Private Sub WhileAbnormalTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WhileAbnormalTextBox.KeyPress
        Try
            If e Is Nothing Then
                Exit Sub
            End If
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " WhileAbnormalTextBox exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same digit, period and backspace filter; here the warning text starts with the
    ''' current time.
    ''' </summary>
    Private Sub OpLimitTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OpLimitTextBox.KeyPress

        Try
            If e Is Nothing Then
                Exit Sub
            End If
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox(Now.ToString & " Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OpLimitTextBox exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same numeric key filter as the other text boxes; it has no Handles clause in this
    ''' file.
    ''' </summary>
    Private Sub DIG1Text_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DIG1Text exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same numeric key filter as DIG1Text_KeyPress.
    ''' </summary>
    Private Sub Dig2Txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Dig2Txt exception: " & ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Loads the editor for the current board. It returns True only after both list views are
    ''' filled; every early Exit Function leaves the Boolean result at its default of False. The
    ''' board label maps iCurrentDPM values 0 to 3 to BOARD 1 to 4, and any other value, including a
    ''' negative one, shows BOARD 5.
    ''' </summary>
    Public Function PopulateDigitalTriggerglabel() As Boolean
        Try
            If (iCurrentDPM = 0) Then
                Boardtxtbox.Text = "BOARD 1"
            ElseIf (iCurrentDPM = 1) Then
                Boardtxtbox.Text = "BOARD 2"
            ElseIf (iCurrentDPM = 2) Then
                Boardtxtbox.Text = "BOARD 3"
            ElseIf (iCurrentDPM = 3) Then
                Boardtxtbox.Text = "BOARD 4"
            Else
                Boardtxtbox.Text = "BOARD 5"
            End If


            'need to grab the group & indiv selected from the listboxes
            group_list_box_index = 0 's/b getting last selected item from group listbox
            ' List index 0 is the first digital group in type order. A result of -1 (Boundary is
            ' 0, iCurrentDPM is above 3, or no group matches) empties both list views and stops
            ' loading.
            my_group_dpm_index = GroupListBoxIndexToMyDpmIndex(group_list_box_index)
            If my_group_dpm_index = -1 Then
                DigitalLV1.Items.Clear()
                DigitalLV.Items.Clear()
                Exit Function
            End If

            If Mdpm Is Nothing Then
                Exit Function
            End If

            ' A group slot with no signal record (-1) also empties both lists and stops, before
            ' any radio button or cycle text is touched.
            group_sig_index = Mdpm(iCurrentDPM).SigrecIndex(my_group_dpm_index)

            If group_sig_index = -1 Then
                DigitalLV1.Items.Clear()
                DigitalLV.Items.Clear()
                Exit Function
            End If
            'need to find first "my_dpm_index" that corresponds to a digital input
            's/b getting last selected item from indv listbox
            indv_list_box_index = 0
            my_indv_dpm_index = IndListBoxIndexToMyDpmIndex(indv_list_box_index)
            ' my_indv_dpm_index is -1 when no slot from 19 to 50 matches, and the lookup is then
            ' skipped.
            If my_indv_dpm_index <> -1 Then
                ' indv_dig_index keeps its earlier value when no individual slot matches.
                indv_dig_index = Mdpm(iCurrentDPM).DigrecIndex(my_indv_dpm_index)
            End If

            ' Clears the remembered radio choice before the current one is worked out from the
            ' group's trigger type.
            previous_radio_button = -1
            ' A trigger type with no mapping gives -1, and the chain below then leaves every radio
            ' button in its current state.
            m_CurrRadioButton = EdTriggerActionToRadioButton(Mdpm(iCurrentDPM).TriggerType(my_group_dpm_index))

            'check appropriate radio button
            If m_CurrRadioButton = 0 Then
                DigitalRadioBtn.Checked = True
            ElseIf m_CurrRadioButton = 1 Then
                XDigitalRadioBtn.Checked = True
            ElseIf m_CurrRadioButton = 2 Then
                ZDigitalRadioBtn.Checked = True
            ElseIf m_CurrRadioButton = 3 Then
                TriggerOffRadioBtn.Checked = True
            ElseIf m_CurrRadioButton = 4 Then
                TriggerOffLoseRadioBtn.Checked = True
            End If

            ' UndoDspStruct and MaxDspCyclesUsed run before the cycles array is read. Column 0 of
            ' the current DPM's row is shown as cycles used and column 1 as the total available.
            UndoDspStruct()
            MaxDspCyclesUsed() 's/b only when perform checksum.
            DSPcycTxt.Text = "DSP Cycles Used: " & CStr(cycles(iCurrentDPM, 0)) & _
                "  Out of: " & CStr(cycles(iCurrentDPM, 1)) & " Cycles"

            ' Both lists are cleared first because the fill routines add rows without clearing.
            DigitalLV.Items.Clear()
            DigitalLV1.Items.Clear()
            DigitalTriggerListView1(0)
            DigitalTriggerListView2(0)
            Return (True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EdOnInitDialog Exception: " & ex.Message)
            Exit Function
        End Try

    End Function
    ' for call from From GroupListBoxIndexToMyDpmIndex
    Public Function GroupListBoxIndexToMyDpmIndex(ByVal this_index As Short) As Short
        ' Turns a 0-based group list position into an Mdpm slot. It scans slots 0 to Boundary - 1
        ' for the first DIGGROUPFLAG channel whose 1-based PosnInTypeOrder equals this_index + 1.
        ' For example, this_index 0 finds the group slot at position 1. It returns -1 when
        ' Boundary is 0, when iCurrentDPM is above 3, or when nothing matches.
        Try
            '
            '   input is group dpm listbox index
            '   returns mydpm_index
            '       MY_DPM_DIG_1,2,3,4
            '       MY_D... inputs are in group order in list box
            Dim my_index As Short
            If Boundary = 0 Then
                Return (-1)
            End If
            'will not set trigger level if dpm type is oscillator
            If iCurrentDPM > 3 Then
                Return (-1)
            End If


            For my_index = 0 To Boundary - 1
                If (Mdpm(iCurrentDPM).ChannelType(my_index) = DIGGROUPFLAG) Then
                    If (Mdpm(iCurrentDPM).PosnInTypeOrder(my_index) = this_index + 1) Then
                        Return (my_index)
                    End If
                End If
            Next my_index
            Return (-1)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GroupListBoxIndexToMyDpmIndex Exception: " & ex.Message)

        End Try
    End Function
    ' Converts individual listbox current index and converts to the mydpm_index.
    Public Function IndListBoxIndexToMyDpmIndex(ByVal this_index As Short) As Short
        ' Turns a 0-based individual list position into an Mdpm slot by searching the fixed range
        ' 19 to 50, whatever Boundary is. The first slot whose PosnInTypeOrder equals this_index +
        ' 1 wins; if none does, the result is -1.
        Try
            Dim my_dpm_index As Short
            Dim my_return_index As Short
            '
            my_return_index = -1
            For my_dpm_index = 19 To 50
                If Mdpm Is Nothing Then
                    Exit Function
                End If
                If (Mdpm(iCurrentDPM).PosnInTypeOrder(my_dpm_index) = this_index + 1) Then
                    my_return_index = my_dpm_index
                    Exit For
                End If
            Next my_dpm_index
            Return (my_return_index)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IndListBoxIndexToMyDpmIndex Exception: " & ex.Message)

        End Try
    End Function
    ' Use in InitIndvDig & EdInitIndvRadButtons.
    ' Convert trigger_action in my_dpm struct to our RadioButton number (0,1,..).
    Public Function EdTriggerActionToRadioButton(ByVal action As Short) As Short
        ' Maps a stored trigger action to a radio button index in the order checked in
        ' PopulateDigitalTriggerglabel: 2 gives 0 (Digital), 10 gives 1 (XDigital), 11 gives 2
        ' (ZDigital), 3 gives 3 (TriggerOff) and 12 gives 4 (TriggerOffLose). Any other action
        ' gives -1.
        Try
            If (action = 2) Then
                Return (0)
            ElseIf (action = 10) Then
                Return (1)
            ElseIf action = 11 Then
                Return (2)
            ElseIf action = 3 Then
                Return (3)
            ElseIf action = 12 Then
                Return (4)
            Else
                Return (-1)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EdTriggerActionToRadioButton Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Adds one DigitalLV1 row, through DisplayListView1, for each slot below Boundary whose
    ''' channel type is DIGGROUPFLAG, in slot order. It then stores line as the group list index and
    ''' reloads my_group_dpm_index and group_sig_index for that line. Its Object result is never
    ''' assigned, so callers get Nothing.
    ''' </summary>
    Public Function DigitalTriggerListView1(ByVal line As Short) As Object
        Dim row As Short
        Dim group_list_pos As Short
        Try
            'unescape
            UndoDspStruct()
            'reset for each screen
            group_list_pos = 0
            If Boundary = 0 Then
                Exit Function
            Else
                For row = 0 To Boundary - 1
                    If Mdpm Is Nothing Then
                        Exit Function
                    End If
                    If (Mdpm(iCurrentDPM).ChannelType(row) = DIGGROUPFLAG) Then
                        DisplayListView1(row)
                        group_list_pos = group_list_pos + 1
                    End If
                Next row
            End If


            ' The group slot is looked up through EdListBoxIndexToMyDpmIndex, not
            ' GroupListBoxIndexToMyDpmIndex, and group_sig_index is overwritten with the value for
            ' that slot.
            group_list_box_index = line
            my_group_dpm_index = EdListBoxIndexToMyDpmIndex(group_list_box_index)

            If Mdpm Is Nothing Then
                Exit Function
            End If
            group_sig_index = Mdpm(iCurrentDPM).SigrecIndex(my_group_dpm_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InitGroupBoxDisplay Exception: " & ex.Message)
            Exit Function
        End Try
    End Function
    Public Function DigitalTriggerListView2(ByVal this_line As Short) As Object
        Dim row As Short
        Dim line As Short
        Try


            line = 0
            For row = 19 To 50
                DisplayListView2(row, line)
                line = line + 1
            Next
            ' isFirstTime is cleared once the first full fill has finished, so code that reads it
            ' afterwards sees False.
            If (isFirstTime = True) Then
                isFirstTime = False
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DigitalTriggerListView2 Exception: " & ex.Message)
        End Try
    End Function
End Class
