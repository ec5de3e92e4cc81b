' Implements the edit handlers of the analog trigger page and the shared trigger data they change.
' When a text box loses focus, its Input routine parses the text into that data, and the matching
' Display routine then redraws the value from it. The Apply button packs trigger type, group and
' phase into pwr_flags of the current signal record, then copies the same choices into the
' selected list row. Double-clicking the list or pressing Edit opens a modal dialog chosen by the
' stored trigger type. SetSelectedAnalogItemIndex builds a set of dialog instances that the PopUp
' functions show later, and the VOLTS 1X helpers convert between raw values and volts.
Partial Public Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Puts the word "Disabled" in the operation limiter box. It is called after the user confirms
    ''' a limit that disables the trigger.
    ''' </summary>
    Public Function EnableZeroOpLimMessage()
        Try
            OperationLimiterTextBox.Text = "Disabled"
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EnableZeroOpLimMessage :: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Resets the operation limiter box to 0 after InputOpLimiter returns False.
    ''' </summary>
    Public Function DisableZeroOpLimMessage()
        Try
            OperationLimiterTextBox.Text = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EnableZeroOpLimMessage :: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Packs three choices into pwr_flags of sigrec(sig_index). Bit 2 is the OFF flag, bits 4–7
    ''' hold the group and bits 0–1 hold the phase. Each field is cleared with a mask before the new
    ''' bits are ORed in, so the other fields keep their values.
    ''' </summary>
    Public Function ProcessUserInputs()
        Try
            Dim temp_int As UInt16


            'disable signal if type = OFF
            If TypeComboBox.SelectedIndex = 0 Then
                ' Type index 0 sets bit 2 only if it is not already set. Any other type clears it
                ' with &HFB, which keeps bits 0, 1 and 3–7.
                If (dataDescriptor.sigrec(sig_index).pwr_flags And 4) = 0 Then

                    dataDescriptor.sigrec(sig_index).pwr_flags = _
                      dataDescriptor.sigrec(sig_index).pwr_flags Or _
                        4
                End If
            Else
                If dataDescriptor.sigrec(sig_index).pwr_flags And 4 _
                   Then
                    dataDescriptor.sigrec(sig_index).pwr_flags = _
                        dataDescriptor.sigrec(sig_index).pwr_flags And &HFB
                End If
            End If


            'Save the group index#...
            If GroupTextBox.Text <> "" Then
                ' VB converts the text to a number for this comparison. A value above the Long
                ' range falls back to the last stored group. Text that is not numeric throws, and
                ' the catch then skips the phase step below.
                If (GroupTextBox.Text > 9223372036854775807) Then
                    temp_int = old_temp_int
                Else
                    ' Only 4 bits are available, so the group wraps. For example, 18 Mod 16 = 2.
                    temp_int = Long2UShort(GroupTextBox.Text) Mod 16
                End If
                ' Writes the stored group back into the box so it shows the value that was kept,
                ' and remembers it for the overflow fallback above.
                GroupTextBox.Text = temp_int
                old_temp_int = GroupTextBox.Text

                ' Moves the group into bits 4–7. For example, group 2 becomes &H20. Masking with
                ' &HF keeps the phase and OFF bits, and the OR then adds &H20.
                temp_int = (temp_int << 4)
                dataDescriptor.sigrec(sig_index).pwr_flags = _
                   (dataDescriptor.sigrec(sig_index).pwr_flags And &HF)
                dataDescriptor.sigrec(sig_index).pwr_flags = _
                   (dataDescriptor.sigrec(sig_index).pwr_flags Or temp_int)
            End If

            'Save the phase index#...
            temp_int = PhaseComboBox.SelectedIndex
            ' The phase is limited to bits 0–1. For example, flags &H24 with phase index 2 become
            ' (&H24 And &HFC) Or 2 = &H26.
            temp_int = (temp_int And 3)
            dataDescriptor.sigrec(sig_index).pwr_flags = _
               (dataDescriptor.sigrec(sig_index).pwr_flags And &HFC)
            dataDescriptor.sigrec(sig_index).pwr_flags = _
              (dataDescriptor.sigrec(sig_index).pwr_flags Or temp_int)

            ' The phase bits were already ORed in above, so WriteData receives the same flag value
            ' as dataDescriptor.
            WriteData.sigrec(sig_index).pwr_flags = _
                (dataDescriptor.sigrec(sig_index).pwr_flags Or temp_int)


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ProcessUserInputs :: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Text that is not numeric is left as typed and not applied. A value above 32767 resets the
    ''' box to 0. Otherwise the value is parsed into the data first and then redisplayed from it, so
    ''' the box shows the value as stored.
    ''' </summary>
    Private Sub DiviationForTriggerTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiviationForTriggerTextBox.Leave
        Try
            If IsNumeric(DiviationForTriggerTextBox.Text) = False Then Exit Sub

            If CDbl(DiviationForTriggerTextBox.Text) > 32767 Then
                DiviationForTriggerTextBox.Text = 0
            Else
                InputDeviation()
                DisplayDeviation()
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DiviationForTriggerTextBox_KeyUp :: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The flags are saved before the list row is read. If no row is selected, SelectedIndices(0)
    ''' throws, the catch takes over, and pwr_flags and saveflag have already been changed.
    ''' </summary>
    Private Sub EdiTypeGroupApplybtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EdiTypeGroupApplybtn.Click
        Try
            If sender Is Nothing Then
                Exit Sub
            End If

            ProcessUserInputs()
            'saves global var
            saveflag = True


            ' Columns 5–7 of the row show type, group and phase. GroupTextBox already holds the
            ' wrapped value that ProcessUserInputs wrote back.
            Dim ind As Integer = AnalogTriggerLV.SelectedIndices(0)
            Dim lvi As ListViewItem
            lvi = AnalogTriggerLV.Items(ind)
            lvi.SubItems(5).Text = TypeComboBox.Text
            lvi.SubItems(6).Text = GroupTextBox.Text
            lvi.SubItems(7).Text = PhaseComboBox.Text

            PolyEditMainFrm.UpdataHomeListview()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EdiTypeGroupApplybtn_Click :: " & ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Same pattern as the other Leave handlers: the Input routine writes the box text into the
    ''' data, and the Display routine redraws from the data.
    ''' </summary>
    Private Sub DeadBandTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeadBandTextBox.Leave
        Try
            InputDBUL()
            DisplayDBUL()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DeadBandTextBox_KeyDown :: " & ex.Message)
        End Try
    End Sub

    Private Sub RecloseHoldOffTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecloseHoldOffTextBox.Leave
        Try
            InputRecloseHoldoff()
            DisplayRecloseHoldoff()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RecloseHoldOffTextBox_Leave :: " & ex.Message)
        End Try
    End Sub

    Private Sub MinDurationTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinDurationTextBox.Leave
        Try
            InputMinDuration()
            DisplayMinDuration()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MinDurationTextBox_Leave :: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both limiter fields are captured before InputOpLimiter changes them. When it returns True,
    ''' the user is asked to confirm. No restores OpLim0 and OpLim, and Yes shows "Disabled". The
    ''' value is redisplayed in every case except when an exception occurs.
    ''' </summary>
    Private Sub OperationLimiterTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperationLimiterTextBox.Leave
        Try
            Dim old_val As UInt16
            Dim old_lim As UInt16 = flt_freq_ops.OpLim
            Dim MyResp As Int16

            ' The values are kept before InputOpLimiter so that a No answer can put them back.
            old_val = flt_freq_ops.OpLim0

            If InputOpLimiter() = True Then
                MyResp = MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If MyResp = MsgBoxResult.No Then
                    flt_freq_ops.OpLim0 = old_val
                    flt_freq_ops.OpLim = old_lim
                ElseIf MyResp = MsgBoxResult.Yes Then
                    EnableZeroOpLimMessage()
                End If
            Else
                DisableZeroOpLimMessage()
            End If
            DisplayOpLimiter1()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OperationLimiterTextBox_KeyUp :: " & ex.Message)
        End Try
    End Sub

    Private Sub AnalogTriggerLV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnalogTriggerLV.DoubleClick
        'handles dbl click on AnLogueTrig listview
        OnEditAnalogTriggerButton()
    End Sub

    ''' <summary>
    ''' When called from a thread other than the list's UI thread, the call is passed through Invoke
    ''' with the same index and returns at once. The UI-thread call does the work.
    ''' </summary>
    Public Function SetSelectedAnalogItemIndex(ByVal ind As Integer)
        Try
            If AnalogTriggerLV.InvokeRequired Then
                Dim d As New SetSelectedAnalogItemIndexCallBack(AddressOf SetSelectedAnalogItemIndex)
                Invoke(d, New Object() {ind})
                Return Nothing
            End If

            AnalogTriggerLV.SelectedIndices.Clear()
            Dim i As Integer = -1
            ' Selects the first row whose Tag equals the record index mapped from ind for the
            ' current DPM. If no row matches, nothing stays selected.
            For i = 0 To AnalogTriggerLV.Items.Count - 1
                If AnalogTriggerLV.Items(i).Tag = Mdpm(iCurrentDPM).SigrecIndex(ind) Then
                    AnalogTriggerLV.SelectedIndices.Add(i)
                    Exit For
                End If
            Next i

            If i >= 0 Then
                'this is a cheap hack to creat all the child windows used so frequently
                'makes the window's controls easier to access from other child windows.

                AMPS1 = New AmpsDialog
                AMPS1.AMPS1OnINITDialog()

                AMPS3 = New Amps3Dialog
                AMPS3.Amps3OnInitDialog()

                VOLTS3 = New VOLTS3Dialog
                VOLTS3.Volts3OnInitDialog()

                VOLTS3X = New VOLTS3XDialog
                VOLTS3X.Volts3XOnInit()

                DCVOLTSX = New DcVoltsx
                DCVOLTSX.VoltsxOnInitDialog()

                VOLTS1 = New Volts1Dialog
                VOLTS1.Volts1OnInitDialog()

                VOLS1X = New Volts1xDialog
                VOLS1X.Volts1xOnInitDialog()

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetSelectedAnalogItemIndex :: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shows the prepared instance modally, owned by this control. If the instance was never
    ''' created, the call does nothing.
    ''' </summary>
    Public Function PopUpAMPS1()
        Try
            If AMPS1 IsNot Nothing Then
                AMPS1.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpAMPS1 :: " & ex.Message)

        End Try
    End Function

    Public Function PopUpVOLTS1()
        Try
            If VOLTS1 IsNot Nothing Then
                VOLTS1.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpVOLTS1 :: " & ex.Message)
        End Try
    End Function

    Public Function PopUpVOLTS3()
        Try
            If VOLTS3 IsNot Nothing Then
                VOLTS3.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpVOLTS3 :: " & ex.Message)
        End Try
    End Function

    Public Function PopUpAMPS3()
        Try
            If AMPS3 IsNot Nothing Then
                AMPS3.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpAMPS3 :: " & ex.Message)
        End Try
    End Function

    Public Function PopUpVOLTS3X()
        Try
            If VOLTS3X IsNot Nothing Then
                VOLTS3X.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpVOLTS3X :: " & ex.Message)
        End Try
    End Function

    Public Function PopUpDCVOLTSX()
        Try
            If DCVOLTSX IsNot Nothing Then
                DCVOLTSX.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpDCVOLTSX :: " & ex.Message)
        End Try
    End Function

    Public Function PopUpVOLTS1X()
        Try
            If VOLS1X IsNot Nothing Then
                VOLS1X.ShowDialog(Me)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopUpVOLTS1X :: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing if TestFloatForZero reports True for either scan rate. Otherwise it calls
    ''' UndoDspStruct before opening any dialog.
    ''' </summary>
    Public Function OnEditAnalogTriggerButton()
        Try
            Dim TestforzeroDick As Boolean
            Dim TestforzeroSaveDick As Boolean

            TestforzeroDick = TestFloatForZero(DickScanRate)
            TestforzeroSaveDick = TestFloatForZero(savedickscanrate)
            If TestforzeroDick Or TestforzeroSaveDick Then
                Return Nothing
            End If
            UndoDspStruct()
            Dim v1 As Int16

            ' Chooses the editor from the trigger type of the current entry. Codes 4, 5, 7, 8, 9,
            ' 13 and 14 each open a new dialog modally and dispose it after it closes. Codes 6, 3
            ' and 12 only show a message. Any other code does nothing.
            v1 = Mdpm(iCurrentDPM).TriggerType(my_dpm_index)
            If v1 = 5 Then
                Dim Amps1XDialog1 As New Volts1Dialog
                Amps1XDialog1.ShowDialog(Me)
                Amps1XDialog1.Dispose()
            ElseIf v1 = 13 Then
                Dim Amps3XDialog1 As New Volts1xDialog
                Amps3XDialog1.ShowDialog(Me)
                Amps3XDialog1.Dispose()
            ElseIf v1 = 8 Then
                Dim Volts3DBDialog = New VOLTS3Dialog
                Volts3DBDialog.ShowDialog(Me)
                Volts3DBDialog.Dispose()
            ElseIf v1 = 14 Then
                Dim Volts3xDbdialog = New VOLTS3XDialog
                Volts3xDbdialog.ShowDialog(Me)
                Volts3xDbdialog.Dispose()
            ElseIf v1 = 9 Then
                Dim dcvolts = New DcVoltsx
                dcvolts.ShowDialog(Me)
                dcvolts.Dispose()
            ElseIf v1 = 4 Then
                Dim amps1DB As New AmpsDialog
                amps1DB.ShowDialog(Me)
                amps1DB.Dispose()
            ElseIf v1 = 7 Then
                Dim amps3DB As New Amps3Dialog
                amps3DB.ShowDialog(Me)
                amps3DB.Dispose()
            ElseIf v1 = 6 Then
                MsgBox("Selected channel is set to ALINE trigger action. Such channels can not be opened for editing.", MsgBoxStyle.Exclamation, "ALINE Trigger Type")
                Return Nothing
            ElseIf v1 = 12 Or v1 = 3 Then
                MsgBox("Selected channel is set to OFF trigger action. Such channels can not be opened for editing.", MsgBoxStyle.Exclamation, " OFF Trigger Type")
                Return Nothing
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OnEditAnalogTriggerButton   exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies 13 VOLTS 1X values into row WtLn of StructureFolder, in consecutive columns from
    ''' secindx to secindx + 12. Code that reads them back must use the same column order.
    ''' </summary>
    Public Function ReverseVOLTS1X(ByVal WtLn As UInt16, ByVal secindx As Integer)
        Try
            If WtLn = 9 Then
                MsgBox("ReverseVOLTS1X")
            End If
            StructureFolder(WtLn, secindx + 0) = avolts_1x.volts_one.Flt_Code
            StructureFolder(WtLn, secindx + 1) = avolts_1x.volts_one.Value.real
            StructureFolder(WtLn, secindx + 2) = avolts_1x.volts_one.Value.imag
            StructureFolder(WtLn, secindx + 3) = avolts_1x.v1test.dv_factor
            StructureFolder(WtLn, secindx + 4) = avolts_1x.v1test.deadvolts
            StructureFolder(WtLn, secindx + 5) = avolts_1x.v1test.dv_accum11
            StructureFolder(WtLn, secindx + 6) = avolts_1x.v1test.dv_accum12
            StructureFolder(WtLn, secindx + 7) = avolts_1x.v1test.Vact.Fbase
            StructureFolder(WtLn, secindx + 8) = avolts_1x.v1test.Vact.Fcount
            StructureFolder(WtLn, secindx + 9) = avolts_1x.v1test.low_volt
            StructureFolder(WtLn, secindx + 10) = avolts_1x.v1test.low_count.Fbase
            StructureFolder(WtLn, secindx + 11) = avolts_1x.v1test.low_count.Fcount
            StructureFolder(WtLn, secindx + 12) = avolts_1x.v1test.hi_volt
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ReverseVOLTS1X :: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts a raw value to volts as sqrt(hexval / f32k) * 5 / scale, using either the calib or
    ''' the secondary scale. For example, hexval equal to f32k with scale 2 gives 1 * 5 / 2 = 2.5. A
    ''' raw value of 0 returns 0 directly.
    ''' </summary>
    Private Function hex2eunitsVolts1x1(ByVal hexval As UInt16, ByVal sig_index As Int16) As Single
        Try
            Dim temp_volts As Single
            If hexval = 0 Then
                hex2eunitsVolts1x1 = 0.0
            Else
                If display_triggers_in_secondary_units = False Then '5 = scale pawer system voltage
                    temp_volts = (Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib))
                Else
                    temp_volts = (Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary))
                End If

                hex2eunitsVolts1x1 = temp_volts
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " hex2eunitsVolts1x1 exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts each raw component to volts and returns sqrt(a² + b²). For example, components
    ''' worth 3 V and 4 V give 5. If an exception is caught, the result is never assigned and the
    ''' function returns 0.
    ''' </summary>
    Private Function SquareRootOfSumVolts1x1(ByVal first_value As Int16, ByVal second_value As Int16, ByVal sig_index As UInt16) As Double
        Try
            Dim first_sq As Single
            Dim second_sq As Single

            first_sq = hex2eunitsVolts1x1(first_value, sig_index)
            first_sq = first_sq * first_sq
            second_sq = hex2eunitsVolts1x1(second_value, sig_index)
            second_sq = second_sq * second_sq
            SquareRootOfSumVolts1x1 = Math.Sqrt(first_sq + second_sq)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfSumVolts1x1 Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends a value through the raw encoding and back, so the caller gets it after clamping and
    ''' rounding, as it would be stored.
    ''' </summary>
    Private Function d_to_ui_to_dVolts1x1(ByVal value As Double, ByVal sig_index As UInt16) As Double
        Try
            Dim hex_value As UInt16

            hex_value = eunits2hexVolts1x1(value, sig_index)
            d_to_ui_to_dVolts1x1 = hex2eunitsVolts1x1(hex_value, sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " d_to_ui_to_dVolts1x1 Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The inverse of hex2eunitsVolts1x1: raw = (eunits / 5 * scale)² * f32k. For example, 2.5 V
    ''' with scale 2 gives (2.5 / 5 * 2)² = 1, which is then multiplied by f32k.
    ''' </summary>
    Private Function eunits2hexVolts1x1(ByVal eunits As Double, ByVal sig_index As UInt16) As UInt16
        Try
            Dim power_2 As Single
            If eunits = 0.0 Then
                eunits2hexVolts1x1 = 0
            Else
                If display_triggers_in_secondary_units = False Then

                    'C code from PolyEdit.exe....
                    'power_2 = (Single) (((double) eunits / 5.0) * (*sigrec)->vdata.asets.calib);
                    'power_2 *= power_2;
                    'power_2 *= F32K;

                    power_2 = eunits / 5.0 * dataDescriptor.sigrec(sig_index).vdata.asets.calib

                Else

                    'C code from PolyEdit.exe....
                    'power_2 = (Single) (( (double) eunits / 5.0) *(*sigrec)->vdata->asets.secondary);
                    'power_2 *= power_2;
                    'power_2 *= F32K;

                    power_2 = eunits / 5.0 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary
                End If

                'required according to the above C code
                power_2 *= power_2
                power_2 *= f32k

                ' Results above 32767 are clamped to 32767. Smaller results go through CUShort,
                ' which rounds to the nearest whole number, with halves going to the even one.
                If power_2 > 32767.0 Then
                    eunits2hexVolts1x1 = 32767
                Else
                    eunits2hexVolts1x1 = CUShort(power_2)
                End If

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " eunits2hexVolts1x1 exception: " & ex.Message)
        End Try
    End Function

    '----------------------------------------------------------------
    'end VOLTS 1X


    '----------------------------------------------------------------
    'This function has been changed to a click event
    Private Sub EditFreqBlockingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditFreqBlockingButton.Click
        'On BnClicked EditFreqBlocking 
        'edit button for freq trigger page
        Try
            ' UndoDspStruct runs before the dialog opens, as it does in OnEditAnalogTriggerButton.
            ' A new dialog is created on every click.
            UndoDspStruct()
            x = New EditFreqBlockingDialog()

            x.ShowDialog(Me)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditFreqBlockingButton_Click exception: " & ex.Message)
        End Try
    End Sub

    Private Sub EditTrigBlockingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'edit button for freq trigger page
        Try
            ' Follows the same order as the frequency blocking button: UndoDspStruct first, then a
            ' new dialog shown modally.
            UndoDspStruct()
            y = New EditTriggerBlockingDialog()

            y.ShowDialog(Me)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditTrigBlockingButton_Click exception: " & ex.Message)
        End Try

    End Sub

    Private Sub ToEditAnalogTrigger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditAnalogTrigger.Click
        ' Passes True to EditTypeGroup.
        EditTypeGroup(True)
    End Sub

    ''' <summary>
    ''' Saves nine frequency trigger fields into slots 0–8 of temp_freq_screen.
    ''' ReStoreFreqTriggerValues reads the slots back in the same order, so the two methods must
    ''' keep matching indexes.
    ''' </summary>
    Public Function StoreFreqTriggerValues()
        Try
            temp_freq_screen(0) = flt_freq_data.DeadFreq
            temp_freq_screen(1) = flt_freq_data.Fact.Fbase
            temp_freq_screen(2) = flt_freq_data.Flimit.level
            temp_freq_screen(3) = flt_freq_data.Flimit.Count.Fbase
            temp_freq_screen(4) = flt_freq_ops.OpLim0
            temp_freq_screen(5) = flt_freq_data.OldFreq11
            temp_freq_screen(6) = flt_freq_data.OldFreq12
            temp_freq_screen(7) = flt_freq_data.OldValue.real
            temp_freq_screen(8) = flt_freq_data.OldValue.imag
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " StoreFreqTriggerValues   exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the saved slots back into the trigger fields. If StoreFreqTriggerValues has not run
    ''' first, the fields get whatever the array currently holds.
    ''' </summary>
    Public Function ReStoreFreqTriggerValues()
        Try
            flt_freq_data.DeadFreq = temp_freq_screen(0)
            flt_freq_data.Fact.Fbase = temp_freq_screen(1)
            flt_freq_data.Flimit.level = temp_freq_screen(2)
            flt_freq_data.Flimit.Count.Fbase = temp_freq_screen(3)
            flt_freq_ops.OpLim0 = temp_freq_screen(4)
            flt_freq_data.OldFreq11 = temp_freq_screen(5)
            flt_freq_data.OldFreq12 = temp_freq_screen(6)
            flt_freq_data.OldValue.real = temp_freq_screen(7)
            flt_freq_data.OldValue.imag = temp_freq_screen(8)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ReStoreFreqTriggerValues   exception: " & ex.Message)
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Gives the Edit button the same path as double-clicking the list.
    ''' </summary>
    Private Sub EditAnalog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditAnalog.Click
        OnEditAnalogTriggerButton()
    End Sub

End Class
