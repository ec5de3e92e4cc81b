''' <summary>
''' Edits one three-phase voltage trigger held in the shared volt3x and TempDispatX structures. On
''' load it picks the selected analog-trigger row, loads that trigger's folder, snapshots the fields
''' into temp_value and fills each text box through a Display routine. Each box's Leave handler sets
''' Vols3xApply, parses the entry through its Input routine and redisplays it, so the box shows what
''' the stored code will reproduce. Apply re-parses every box in Volts3XOnOK, updates the list row
''' and writes volt3x back to StructureFolder via ReverseVolts3x; Cancel restores the snapshot.
''' Voltages are stored as square-law codes and converted by paired helpers below.
''' </summary>
Public Class VOLTS3XDialog
    ''' <summary>
    ''' Snapshot filled by Volts3XStoreOriginalDataValues and read back by
    ''' Volts3XRestoreOriginalDataValues on Cancel; indices 0 to 24 follow the same field order as
    ''' the StructureFolder slots in ReverseVolts3x, and index 25 holds TempDispatX.OpLim0.
    ''' </summary>
    Dim temp_value(26) As UShort                    '' Variable to Store Original DataValues in the Form 
    ''' <summary>
    ''' Holds the blocking editor opened modally from Volts3xEdit_Click; a new instance is created
    ''' on each click.
    ''' </summary>
    Dim d As EditTriggerBlockingDialog              '' Variable Creation of Class EditTriggerBlockingDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cancel result only; unlike Volts3xCancel_Click this does not restore the temp_value
        ' snapshot, so edits already parsed into volt3x by the Leave handlers stay in place.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XOnInit()
    '     Purpose      :   Show Dialog design for control setting.
    '===================================================================================================================================================================================%

    Public Function Volts3XOnInit() As Boolean
        ' Called from the Load handler. Returns True when every step completes; any exception is
        ' logged and the function falls through to its default False, leaving boxes not yet filled
        ' at their designer text.
        Try
            ' Every later routine reads SelectedItems(0), so a row is forced to be selected; with
            ' an empty list no selection can be made and the exception path is taken.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
            End If

            ' The row's Tag is the index into dataDescriptor.sigrec that supplies the calibration
            ' factors; each helper re-reads it the same way rather than receiving it from here.
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' These two boxes depend only on the signal record, so they can be filled before the
            ' trigger folder is loaded.
            Volts3XDisplayInputDescription()
            Volts3XDisplayMaxValue()
            ' Both indices come from the same folder entry; trigger_table_index is later passed to
            ' ReverseTdispatX and ReverseVolts3x, so the write-back goes to the entry read here.
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            Small_folder_index = trigger_table_index
            ' Run before any Display call; the Display routines read only volt3x and TempDispatX,
            ' never StructureFolder directly.
            TdispatX(dispatchtableindex, 0)
            ' Called again with the same arguments in Volts3xEdit_Click before the blocking editor
            ' opens.
            SetStructFold(508, trigger_table_index) 'Special


            ' These fields have no text box; they are cleared before the snapshot, so the
            ' snapshot, a Cancel restore and the values written by ReverseVolts3x into slots 1 to
            ' 6, 13, 14, 17 and 18 all carry zero.
            volt3x.v3test.dv_accum11 = 0
            volt3x.v3test.dv_accum12 = 0
            volt3x.volts_three.phaseC.real = 0
            volt3x.volts_three.phaseC.imag = 0
            volt3x.volts_three.phaseB.real = 0
            volt3x.volts_three.phaseB.imag = 0
            volt3x.volts_three.phaseA.real = 0
            volt3x.volts_three.phaseA.imag = 0
            volt3x.volts_three.pos_seq.real = 0
            volt3x.volts_three.pos_seq.imag = 0


            ' Taken after the zeroing above so that a Cancel restore keeps those fields at zero.
            Volts3XStoreOriginalDataValues()

            Volts3XDisplayNegativeSequence()
            Volts3XDisplayNegativeSequenceMinDuration()
            Volts3XDisplayZeroSequence()
            Volts3XDisplayZeroSequenceMinDuration()
            Volts3XDisplayTCVS()
            Volts3XDisplayDBUL()
            Volts3XDisplayRecloseHoldoff()
            Volts3XDisplayUnderTrigger()
            Volts3XDisplayUnderTriggerMinDuration()
            Volts3XDisplayOverTrigger()
            ' The Boolean from Volts3XDisplayOpLimiter is not used here; it is the same zero test
            ' that later drives the disable prompt.
            Volts3XDisplayOpLimiter()

            ' Cancel restores whatever this last snapshot call recorded.
            Volts3XStoreOriginalDataValues()

            Return True

        Catch exception As Exception
            ' sw is the shared log writer; every routine in this form reports failures there and
            ' carries on instead of rethrowing.
            sw.WriteLine(Now.ToString & " Volts3xOnINIT Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayInputDescription()
    '     Purpose      :   Show Dialog's TextBox's Input Description 
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayInputDescription()
        Try
            ' Volts3XInputInputDescription writes the same record back, so the text shown here is
            ' what Apply stores unless it is edited.
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            Volts3xinputDescrTxtBox.Text = New String(dataDescriptor.sigrec(sig_index).ident)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayInputDescription Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayMaxValue()
    '     Purpose      :   Show Dialog's TextBox's Maximum Calibration value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayMaxValue()
        Try
            ' Full-scale volts are 5 divided by the calibration factor, or by the secondary factor
            ' when triggers are shown in secondary units; a factor of 0.05 shows 100.000. The same
            ' 5/factor scale is used by every conversion helper below, so
            ' display_triggers_in_secondary_units switches all displayed levels together.
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            Dim max_volts As Double
            If Not display_triggers_in_secondary_units Then
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If

            MaximumCalibrTxtBox.Text = max_volts.ToString("0.000")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayMaxValue Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayNegativeSequence()
    '     Purpose      :   Show Dialog's TextBox's Negative sequence 
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayNegativeSequence()
        Try
            Dim funnyfloat As UShort
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            Dim temp As Single
            ' The level is a funny-float code converted with Short2UShort before decoding; the
            ' result is shown with two decimals.
            funnyfloat = Short2UShort(volt3x.volts_three.seq_neg.level)
            temp = FunnyFloat2TriggerVolts3x(funnyfloat, sig_index)
            NegativeSeqTrigTxtbox.Text = temp.ToString("0.00")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayNegativeSequence Exception:" & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decodes a funny-float level code into volts: the low 4 bits (mantissa) give a shift of 16
    ''' minus mantissa, bits 4 to 14 (exponent, left in place rather than shifted down) divided by
    ''' 32768 give a fraction below 1, and the level is max_volts times sqrt(fraction / 2^shift).
    ''' Example with max_volts 100: code &amp;H400F has mantissa 15, shift 1, fraction 16384/32768 =
    ''' 0.5, so sqrt(0.25) times 100 = 50. Trigger2FunnyFloatVolts3x builds codes in this layout.
    ''' </summary>
    Private Function FunnyFloat2TriggerVolts3x(ByVal funnyfloat As UShort, ByVal sig_index As Short) As Single
        Dim max_volts As Double
        Dim power_of_two As Double
        Try
            If Not display_triggers_in_secondary_units Then
                ' With no signal records loaded the function returns its default 0 instead of
                ' indexing into Nothing.
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If
            Dim shift As Double
            Dim mantissa As UShort
            Dim exponent As UShort
            ' Bit 15 falls outside both masks, so a code decodes the same with or without its top
            ' bit set.
            mantissa = funnyfloat And 15
            exponent = funnyfloat And &H7FF0

            ' A zero exponent field decodes to 0 whatever the low bits hold, which is how the
            ' encoder's zero result (code 0) reads back.
            If exponent = 0 Then
                FunnyFloat2TriggerVolts3x = 0
                Exit Function
            End If

            ' Mantissa 0 gives the finest step (shift 16) and mantissa 15 the coarsest (shift 1).
            shift = 16 - mantissa
            ' Because the exponent stays at bit 4 and up, its largest value &H7FF0 / 32768 equals
            ' 0.99951171875, the constant the encoder compares against.
            power_of_two = ((exponent / 32768.0) / (2 ^ shift))

            If Not display_triggers_in_secondary_units Then
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If


            ' The square root undoes the encoder's squaring of the level's fraction of full scale;
            ' if an exception is logged the function returns 0.
            FunnyFloat2TriggerVolts3x = Math.Sqrt(power_of_two) * max_volts
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " FunnyFloat2TriggerVolts3X Exception:" & exception.Message)
        End Try

    End Function
    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayNegativeSequenceMinDuration()
    '     Purpose      :   Show Dialog's TextBox's Negative sequence min duration
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayNegativeSequenceMinDuration()
        Try
            Dim temp As Single
            ' CountMake and CountExtract are the pair used for every duration field in this form;
            ' the value is shown to one decimal.
            temp = CountExtract(volt3x.volts_three.seq_neg.Count.Fbase)
            NegSeqTrigMinDurTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayNegativeSequenceMinDuration Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayZeroSequence()
    '     Purpose      :   Show Dialog's TextBox's Zerosequence 
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayZeroSequence()
        Try
            Dim temp As Single
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' Same decoding as the negative-sequence level, scaled by the same signal's full-scale
            ' volts.
            temp = FunnyFloat2TriggerVolts3x(volt3x.volts_three.seq_zer.level, sig_index)
            ZeroseqTrigTxtBox.Text = temp.ToString("0.00")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayZeroSequence Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayZeroSequenceMinDuration()
    '     Purpose      :   Show Dialog's TextBox's Zerosequence Mininum Duration
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayZeroSequenceMinDuration()
        Try
            Dim temp As Single
            temp = CountExtract(volt3x.volts_three.seq_zer.Count.Fbase)
            ZeroSeqTrigMinDurTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayZeroSequenceMinDuration Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayTCVS()
    '     Purpose      :   Show Dialog's TextBox's Smoothing Value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayTCVS()
        Try
            Dim temp As Single
            ' dv_factor is decoded with undo_time_constant, the counterpart of MakeTimeConstant
            ' used in Volts3XInputTCVS, and shown to three decimals.
            temp = undo_time_constant(volt3x.v3test.dv_factor)
            TimeConstVoltageSmoothingTxtBox.Text = temp.ToString("0.000")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayTCVS Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayDBUL()
    '     Purpose      :   Show Dialog's TextBox's Deadvolt Value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayDBUL()
        Try
            Dim temp As Single
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' deadvolts uses the plain square-law code of hex2eunitsVolts3x rather than the
            ' funny-float layout used by the sequence levels.
            temp = hex2eunitsVolts3x(volt3x.v3test.deadvolts, sig_index)
            DeadBanUpperLimitTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayDBUL Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayRecloseHoldoff()
    '     Purpose      :   Show Dialog's TextBox's Reclose Value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayRecloseHoldoff()
        Try
            Dim temp As Single
            ' Vact holds the reclose holdoff as a base/current count pair; only the base is shown,
            ' and Volts3XInputOverTrigger later copies it into Fcount.
            temp = CountExtract(volt3x.v3test.Vact.Fbase)
            RecloseHoldOffTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayRecloseHoldoff Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayUnderTrigger()  
    '     Purpose      :   Show Dialog's TextBox's Under Trigger Value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayUnderTrigger()
        Try
            Dim temp As Single
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' low_volt holds the under-trigger code directly, so the under value decodes on its
            ' own, unlike the over trigger.
            temp = hex2eunitsVolts3x(volt3x.v3test.low_volt, sig_index)
            UnderTrigTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayUnderTrigger Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayUnderTriggerMinDuration()
    '     Purpose      :   Show Dialog's TextBox's Under Trigger Min Duration 
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayUnderTriggerMinDuration()
        Try
            Dim temp As Single
            temp = CountExtract(volt3x.v3test.low_count.Fbase)
            UnderTigMinDurTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayUnderTriggerMinDuration Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayOverTrigger()
    '     Purpose      :   Show Dialog's TextBox's Over Trigger Value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayOverTrigger()
        ' hi_volt does not hold the over trigger itself but the code of sqrt(over squared minus
        ' under squared), so the over value is rebuilt as sqrt(hi squared plus lo squared) in
        ' volts. In code terms hi_volt is about the over code minus the under code: with under
        ' code 5000 and stored hi_volt 15000 the display decodes as if the over code were 20000.
        Try
            Dim temp As Single
            Dim dtemp As Double
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            dtemp = SquareRootOfSumVolts3x(volt3x.v3test.hi_volt, volt3x.v3test.low_volt, sig_index)
            ' Round-trips the rebuilt value through the encoder so the box shows only what a
            ' stored code can represent, including the 32767 cap.
            dtemp = d_to_ui_to_dVolts3x(dtemp, sig_index)
            temp = dtemp
            OverTrigTxtBox.Text = temp.ToString("0.0")
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayOverTrigger Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XDisplayOpLimiter()
    '     Purpose      :   Show Dialog's TextBox's Operational Limiter Value
    '===================================================================================================================================================================================%
    Public Function Volts3XDisplayOpLimiter() As Boolean
        ' Returns True when the base limit OpLim0 extracts as below 1e-6, the same zero threshold
        ' Volts3XInputOpLimiter uses to report a disabled trigger; only the text box is changed
        ' here.
        Try
            Dim temp As Double
            temp = CountExtract(TempDispatX.OpLim0)
            OperationLimiterTxtBox.Text = temp.ToString("0.00")
            If temp < 0.000001 Then
                Return True
            Else
                Return False
            End If
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XDisplayOpLimiter Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XOnOK()
    '     Purpose      :   Declare values which are enterd by user in Dialog
    '===================================================================================================================================================================================%
    Public Function Volts3XOnOK()
        ' Called from Apply. The description is written even when nothing else was edited;
        ' Vols3xApply, set by the Leave handlers and by editing the description, decides whether
        ' the remaining fields are parsed and written back. When it is False the form closes here
        ' and nothing reaches StructureFolder.
        Try
            Volts3XInputInputDescription()
            If Vols3xApply = False Then
                Me.Close()
                Exit Function
            End If
            ' Each Input routine re-parses its text box even though the Leave handlers already
            ' did, so a box whose Leave did not run is still captured.
            Volts3XInputNegativeSequence()
            Volts3XInputNegativeSequenceMinDuration()
            Volts3XInputZeroSequence()
            Volts3XInputZeroSequenceMinDuration()
            Volts3XInputTCVS()
            Volts3XInputDBUL()
            Volts3XInputRecloseHoldoff()
            ' The under trigger runs before the over trigger: Volts3XInputUnderTrigger rebuilds
            ' hi_volt around the new low_volt, then Volts3XInputOverTrigger recomputes hi_volt
            ' from the over box against that low_volt and copies every Fbase into Fcount, so the
            ' duration inputs above must already have run.
            Volts3XInputUnderTrigger()
            Volts3XInputUnderTriggerMinDuration()

            Volts3XInputOverTrigger()
            Volts3XInputOpLimiter()

            ' The row edited is the one selected when the form loaded, since Volts3XOnInit forces
            ' a selection; column 4 holds the operation limit.
            Dim index As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices(0)
            Dim item As ListViewItem = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(index)

            item.SubItems(4).Text = CountExtract(TempDispatX.OpLim)

            Dim temp As Double
            temp = CountExtract(TempDispatX.OpLim0)

            ' An absolute limit below 1e-6 counts as zero, so column 4 reads DISABLED; otherwise
            ' the limit is shown with two decimals, replacing the OpLim text set just above.
            If fabs(temp) < 0.000001 Then
                item.SubItems(4).Text = "DISABLED"
            Else
                item.SubItems(4).Text = temp.ToString("0.00")
            End If

            ' Writes TempDispatX and then volt3x back into the folder entry whose index
            ' Volts3XOnInit stored in trigger_table_index.
            ReverseTdispatX(trigger_table_index, 0)
            ReverseVolts3x(trigger_table_index)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XOnOK Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputInputDescription()
    '     Purpose      :   Write the Values of Dialog’s Input Description
    '===================================================================================================================================================================================%
    Public Function Volts3XInputInputDescription()
        Try
            ' Stores the description in two forms: ASCII bytes for WriteData and the text for
            ' dataDescriptor, which the Display routine reads.
            Dim array_index As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            WriteData.sigrec(array_index).ident = System.Text.Encoding.ASCII.GetBytes(Volts3xinputDescrTxtBox.Text)
            dataDescriptor.sigrec(array_index).ident = Volts3xinputDescrTxtBox.Text
            ' Fixes the byte array at 30 entries (0 to 29): short text is padded with zero bytes
            ' and longer text is cut, so "Bus A" becomes 5 bytes plus 25 zeros and a 40-character
            ' entry keeps its first 30. Characters outside ASCII were already encoded as '?'.
            ReDim Preserve WriteData.sigrec(array_index).ident(29)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputInputDescription Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputNegativeSequence()
    '     Purpose      :   Write the Values of Dialog’s Negative Sequence
    '===================================================================================================================================================================================%
    Public Function Volts3XInputNegativeSequence()
        Try
            Dim usertemp As Double
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' CSng throws on empty or non-numeric text, so such entries are logged and
            ' seq_neg.level keeps its value.
            usertemp = CSng(NegativeSeqTrigTxtbox.Text)
            volt3x.volts_three.seq_neg.level = Trigger2FunnyFloatVolts3x(usertemp, sig_index)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputNegativeSequence Exception:" & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Encodes a level in volts into the funny-float layout read by FunnyFloat2TriggerVolts3x. It
    ''' picks the largest shift, from 16 down to 1, whose range max_volts times sqrt(0.99951171875 /
    ''' 2^shift) still reaches the entry, so small levels keep the most resolution. The squared
    ''' fraction of full scale is scaled by 32768 times 2^shift, its low 4 bits are replaced by 16
    ''' minus shift, and bit 15 stays clear.
    ''' </summary>
    Private Function Trigger2FunnyFloatVolts3x(ByVal user_percent As Single, ByVal sig_index As UInteger) As UInteger
        Dim max_volts As Double, y As Double

        Dim shift As Double

        Try
            ' Zero, as TestFloatForZero judges it, encodes to 0, which the decoder's zero-exponent
            ' rule turns back into 0.
            If TestFloatForZero(user_percent) Then
                Trigger2FunnyFloatVolts3x = 0
                Exit Function
            End If

            If Not display_triggers_in_secondary_units Then
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                max_volts = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If

            ' Entries beyond full scale, of either sign, saturate to &H7FFF; that code decodes
            ' with shift 1 to about 0.707 times max_volts.
            If Math.Abs(user_percent) > max_volts Then Trigger2FunnyFloatVolts3x = &H7FFF : Exit Function

            shift = 16.0

            ' Example with max_volts 100 and entry 50: shifts 16 down to 2 give ranges below 50
            ' (shift 2 reaches about 49.99), shift 1 reaches about 70.7, so the loop stops at
            ' shift 1 with y = 0.25 times 32768 times 2 = 16384.
            While shift > 0
                If Math.Sqrt(0.99951171875 / (2 ^ shift)) * max_volts >= user_percent Then
                    y = ((user_percent / max_volts) * (user_percent / max_volts))
                    y = y * 32768.0 * (2 ^ shift)
                    Exit While
                End If
                shift -= 1
            End While

            ' No shift covers the entry, so it saturates like an entry above max_volts.
            If shift <= 0 Then Trigger2FunnyFloatVolts3x = &H7FFF : Exit Function

            ' Continuing the example: mantissa = 16 minus 1 = 15 and floor(16384) And &H7FF0 =
            ' &H4000, giving &H400F, which decodes back to exactly 50. Smaller entries lose the
            ' low 4 bits of y: entry 1 picks shift 13, y = 26843.5 is kept as 26832, and it reads
            ' back as about 0.9998.
            Dim mantissa As UInteger = 16 - CInt(shift)
            mantissa = mantissa And 15

            Trigger2FunnyFloatVolts3x = (CUInt(Math.Floor(y)) And &H7FF0) Or mantissa
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Trigger2FunnyFloatVolts3X Exception:" & exception.Message)
        End Try

    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputNegativeSequenceMinDuration()
    '     Purpose      :   Write the Values of Dialog’s Negative Sequence Min Duration
    '===================================================================================================================================================================================%

    Public Function Volts3XInputNegativeSequenceMinDuration()
        Try
            ' An empty box leaves the stored count unchanged; other unparsable text fails in the
            ' implicit Single conversion below and is logged, with the same result.
            If NegSeqTrigMinDurTxtBox.Text = "" Then
                Exit Function
            End If
            Dim userval As Single
            userval = NegSeqTrigMinDurTxtBox.Text
            volt3x.volts_three.seq_neg.Count.Fbase = CountMake(userval)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputNegativeSequenceMinDuration Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputZeroSequence()
    '     Purpose      :   Write the Values of Dialog’s Zero Sequence 
    '===================================================================================================================================================================================%
    Public Function Volts3XInputZeroSequence()
        Try
            Dim usertemp As Double
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' Same encoding as the negative-sequence level; an empty or non-numeric entry is
            ' logged and seq_zer.level keeps its value.
            usertemp = CSng(ZeroseqTrigTxtBox.Text)
            volt3x.volts_three.seq_zer.level = Trigger2FunnyFloatVolts3x(usertemp, sig_index)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputZeroSequence Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputZeroSequenceMinDuration()  
    '     Purpose      :   Write the Values of Dialog’s Zero Sequence Min Duration
    '===================================================================================================================================================================================%
    Public Function Volts3XInputZeroSequenceMinDuration()
        Try
            ' Zero-sequence counterpart of the negative-sequence duration input, with the same
            ' empty-box rule.
            If ZeroSeqTrigMinDurTxtBox.Text = "" Then
                Exit Function
            End If
            Dim userval As Single
            userval = ZeroSeqTrigMinDurTxtBox.Text
            volt3x.volts_three.seq_zer.Count.Fbase = CountMake(userval)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputZeroSequenceMinDuration Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputTCVS() 
    '     Purpose      :   Write the Values of Dialog’s Smoothing value.
    '===================================================================================================================================================================================%
    Public Function Volts3XInputTCVS()
        Try
            If TimeConstVoltageSmoothingTxtBox.Text = "" Then
                Exit Function
            End If
            Dim userval As Single
            userval = TimeConstVoltageSmoothingTxtBox.Text
            ' MakeTimeConstant's result is converted with UShort2Short before storing in
            ' dv_factor; Volts3XDisplayTCVS reverses it with undo_time_constant.
            volt3x.v3test.dv_factor = UShort2Short(MakeTimeConstant(userval))
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputTCVS Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputDBUL()
    '     Purpose      :   Write the Values of Dialog’s Dead Volt Value
    '===================================================================================================================================================================================%
    Public Function Volts3XInputDBUL()
        Try
            Dim userval As Double
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' CSng throws on an empty box, so deadvolts stays unchanged; a negative entry encodes
            ' like its positive value because eunits2hexVolts3x squares it.
            userval = CSng(DeadBanUpperLimitTxtBox.Text)
            volt3x.v3test.deadvolts = eunits2hexVolts3x(userval, sig_index)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputDBUL Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputRecloseHoldoff()
    '     Purpose      :   Write the Values of Dialog’s Reclose Value
    '===================================================================================================================================================================================%
    Public Function Volts3XInputRecloseHoldoff()
        Try
            If RecloseHoldOffTxtBox.Text = "" Then
                Exit Function
            End If
            Dim userval As Single
            userval = RecloseHoldOffTxtBox.Text
            ' Only Fbase changes here; Fcount follows when Volts3XInputOverTrigger runs.
            volt3x.v3test.Vact.Fbase = CountMake(userval)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputRecloseHoldoff Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputUnderTrigger() 
    '     Purpose      :   Write the Values of Dialog’s Under Trigger 
    '===================================================================================================================================================================================%
    Public Function Volts3XInputUnderTrigger()
        Try
            ' Keeps the over trigger fixed while the under trigger changes. The current over value
            ' is first rebuilt from hi_volt and low_volt as a sqrt of summed squares, then
            ' low_volt takes the new entry and hi_volt is re-derived as roughly the over code
            ' minus the new under code. In codes: over 20000 with old under 5000 (hi_volt 15000);
            ' a new under of code 8000 gives hi_volt 12000.
            Dim userval As Double
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            Dim diff As Double, sum As Double
            diff = SquareRootOfSumVolts3x(volt3x.v3test.hi_volt, volt3x.v3test.low_volt, sig_index)
            sum = d_to_ui_to_dVolts3x(diff, sig_index)
            userval = CSng(UnderTrigTxtBox.Text)
            volt3x.v3test.low_volt = eunits2hexVolts3x(userval, sig_index)
            ' hi_volt briefly holds the full over code so it can be clamped against the new
            ' low_volt before the difference is taken.
            volt3x.v3test.hi_volt = eunits2hexVolts3x(sum, sig_index)
            ' The clamp keeps the squared difference in SquareRootOfDifferenceVolts3x
            ' non-negative; if the new under exceeds the over trigger, hi_volt ends at 0 and the
            ' over trigger then displays equal to the under trigger.
            If volt3x.v3test.hi_volt < volt3x.v3test.low_volt Then
                volt3x.v3test.hi_volt = volt3x.v3test.low_volt
            End If
            userval = SquareRootOfDifferenceVolts3x(volt3x.v3test.hi_volt, volt3x.v3test.low_volt, sig_index)
            volt3x.v3test.hi_volt = eunits2hexVolts3x(userval, sig_index)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputUnderTrigger Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputUnderTriggerMinDuration()
    '     Purpose      :   Write the Values of Dialog’s Under Trigger Min Duration
    '===================================================================================================================================================================================%
    Public Function Volts3XInputUnderTriggerMinDuration()

        Try

            If UnderTigMinDurTxtBox.Text = "" Then
                Exit Function
            End If
            Dim userval As Single
            userval = UnderTigMinDurTxtBox.Text
            volt3x.v3test.low_count.Fbase = CountMake(userval)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputUnderTriggerMinDuration Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function     :   Volts3XInputOverTrigger() 
    '     Purpose      :   Write the values of Dialog’s Over Trigger value
    '===================================================================================================================================================================================%
    Public Function Volts3XInputOverTrigger()
        Try
            Dim userval As Double
            Dim sig_index As Short = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            userval = CSng(OverTrigTxtBox.Text)
            ' The over entry is encoded, clamped to at least low_volt, and replaced by the code of
            ' sqrt(over squared minus under squared), about the over code minus the under code; an
            ' over entry below the under trigger therefore stores 0.
            volt3x.v3test.hi_volt = eunits2hexVolts3x(userval, sig_index)
            If volt3x.v3test.hi_volt < volt3x.v3test.low_volt Then
                volt3x.v3test.hi_volt = volt3x.v3test.low_volt
            End If
            userval = SquareRootOfDifferenceVolts3x(volt3x.v3test.hi_volt, volt3x.v3test.low_volt, sig_index)
            volt3x.v3test.hi_volt = eunits2hexVolts3x(userval, sig_index)
            ' Each current count Fcount is reset to its base once every Fbase is final;
            ' Volts3XOnOK runs the duration inputs before this routine, and each Leave of the over
            ' box repeats the reset.
            volt3x.volts_three.seq_neg.Count.Fcount = volt3x.volts_three.seq_neg.Count.Fbase
            volt3x.volts_three.seq_zer.Count.Fcount = volt3x.volts_three.seq_zer.Count.Fbase
            volt3x.v3test.Vact.Fcount = volt3x.v3test.Vact.Fbase
            volt3x.v3test.low_count.Fcount = volt3x.v3test.low_count.Fbase

        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputOverTrigger Exception:" & exception.Message)
        End Try
    End Function


    '%====================================================================================================================================================================================
    '     Function      :     Volts3XInputOpLimiter()
    '     Purpose       :     Write the values of Dialog's OperationLimiter value.
    '===================================================================================================================================================================================%
    Public Function Volts3XInputOpLimiter() As Boolean
        ' Returns True when the entered limit is below 1e-6 (zero or negative), which makes the
        ' caller ask whether to disable the trigger; an empty box returns False and changes
        ' nothing. OpLim0 and OpLim both receive the new count.
        Try
            If OperationLimiterTxtBox.Text = "" Then
                Exit Function
            End If

            Dim userval As Double
            userval = CSng(OperationLimiterTxtBox.Text)
            TempDispatX.OpLim0 = CountMake(userval)
            TempDispatX.OpLim = TempDispatX.OpLim0
            If userval < 0.000001 Then
                Return True
            Else
                Return False
            End If

        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XInputOpLimiter Exception:" & exception.Message)
        End Try
    End Function

    '%====================================================================================================================================================================================
    '     Function     :   ReverseVolts3x(ByVal trigger_table_index As Short)
    '     Purpose      :   Write the Volts3x values back into the structure folder
    '===================================================================================================================================================================================%
    Function ReverseVolts3x(ByVal trigger_table_index As Short)
        Try
            ' Writes volt3x into 25 consecutive slots of one folder row in a fixed order that must
            ' stay identical to temp_value indices 0 to 24 in the Store and Restore routines;
            ' flt_code goes back as it was read, since no Input routine changes it.
            StructureFolder(trigger_table_index, 0) = volt3x.volts_three.flt_code
            StructureFolder(trigger_table_index, 1) = volt3x.volts_three.phaseC.real
            StructureFolder(trigger_table_index, 2) = volt3x.volts_three.phaseC.imag
            StructureFolder(trigger_table_index, 3) = volt3x.volts_three.phaseB.real
            StructureFolder(trigger_table_index, 4) = volt3x.volts_three.phaseB.imag
            StructureFolder(trigger_table_index, 5) = volt3x.volts_three.phaseA.real
            StructureFolder(trigger_table_index, 6) = volt3x.volts_three.phaseA.imag
            StructureFolder(trigger_table_index, 7) = volt3x.volts_three.seq_zer.level
            StructureFolder(trigger_table_index, 8) = volt3x.volts_three.seq_zer.Count.Fbase
            StructureFolder(trigger_table_index, 9) = volt3x.volts_three.seq_zer.Count.Fcount
            StructureFolder(trigger_table_index, 10) = volt3x.volts_three.seq_neg.level
            StructureFolder(trigger_table_index, 11) = volt3x.volts_three.seq_neg.Count.Fbase
            StructureFolder(trigger_table_index, 12) = volt3x.volts_three.seq_neg.Count.Fcount
            StructureFolder(trigger_table_index, 13) = volt3x.volts_three.pos_seq.real
            StructureFolder(trigger_table_index, 14) = volt3x.volts_three.pos_seq.imag
            StructureFolder(trigger_table_index, 15) = volt3x.v3test.dv_factor
            StructureFolder(trigger_table_index, 16) = volt3x.v3test.deadvolts
            StructureFolder(trigger_table_index, 17) = volt3x.v3test.dv_accum11
            StructureFolder(trigger_table_index, 18) = volt3x.v3test.dv_accum12
            StructureFolder(trigger_table_index, 19) = volt3x.v3test.Vact.Fbase
            StructureFolder(trigger_table_index, 20) = volt3x.v3test.Vact.Fcount
            StructureFolder(trigger_table_index, 21) = volt3x.v3test.low_volt
            StructureFolder(trigger_table_index, 22) = volt3x.v3test.low_count.Fbase
            StructureFolder(trigger_table_index, 23) = volt3x.v3test.low_count.Fcount
            StructureFolder(trigger_table_index, 24) = volt3x.v3test.hi_volt
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " ReverseVolts3x Exception" & exception.Message)
        End Try
    End Function

    Private Sub VOLTS3XDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Help is attached only when the .chm file sits beside the executable. Vols3xApply starts
        ' False; only the Leave handlers and description edits set it.
        If IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
            Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
        End If
        Vols3xApply = False
        Volts3XOnInit()
    End Sub
    ''' <summary>
    ''' Volts3XOnOK writes the folder, or closes the form early when nothing was edited, and the
    ''' handler still continues: the Redo/Undo calls run in this fixed order, the home list is
    ''' cleared and rebuilt, saveflag marks unsaved work and the remembered home row is reselected
    ''' when HmLSelectFlag is set.
    ''' </summary>
    Private Sub Volts3xApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volts3xApply.Click
        Volts3XOnOK()
        RedoDspStruct()
        RedoDspStruct()
        RedoDspStruct()
        UndoDspStruct()
        PolyEditMainFrm.HomeListView.Items.Clear()
        saveflag = True
        PolyEditMainFrm.UpdataHomeListview()
        If HmLSelectFlag = True Then
            PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
        End If
        ' Both flags are cleared so the next dialog or list rebuild starts without a pending
        ' reselect or edit mark.
        HmLSelectFlag = False
        Vols3xApply = False
        Me.Close()
    End Sub
    Private Sub NegSeqTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NegSeqTrigMinDurTxtBox.Leave

        ' Leave handlers share one pattern: mark the dialog edited, parse the box into volt3x,
        ' then redisplay from volt3x so the box shows the stored value; a duration entry reappears
        ' as CountExtract reads back what CountMake produced.
        Vols3xApply = True
        Volts3XInputNegativeSequenceMinDuration()
        Volts3XDisplayNegativeSequenceMinDuration()
    End Sub

    Private Sub NegativeSeqTrigTxtbox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NegativeSeqTrigTxtbox.Leave
        Vols3xApply = True
        ' With max_volts 100 an entry of 1 is stored as a code reading back about 0.9998, so the
        ' box shows 1.00.
        Volts3XInputNegativeSequence()
        Volts3XDisplayNegativeSequence()
    End Sub

    Private Sub ZeroseqTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZeroseqTrigTxtBox.Leave
        Vols3xApply = True
        Volts3XInputZeroSequence()
        Volts3XDisplayZeroSequence()
    End Sub

    Private Sub ZeroSeqTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZeroSeqTrigMinDurTxtBox.Leave
        Vols3xApply = True
        Volts3XInputZeroSequenceMinDuration()
        Volts3XDisplayZeroSequenceMinDuration()
    End Sub

    Private Sub TimeConstVoltageSmoothingTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeConstVoltageSmoothingTxtBox.Leave
        Vols3xApply = True
        Volts3XInputTCVS()
        Volts3XDisplayTCVS()
    End Sub

    Private Sub DeadBanUpperLimitTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeadBanUpperLimitTxtBox.Leave
        Vols3xApply = True
        Volts3XInputDBUL()
        Volts3XDisplayDBUL()
    End Sub

    Private Sub RecloseHoldOffTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecloseHoldOffTxtBox.Leave
        Vols3xApply = True
        Volts3XInputRecloseHoldoff()
        Volts3XDisplayRecloseHoldoff()
    End Sub

    Private Sub UnderTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnderTrigTxtBox.Leave
        Vols3xApply = True
        Volts3XInputUnderTrigger()
        ' The under box is redisplayed, but the over box is not refreshed here although hi_volt
        ' changed; it shows the recomputed over value only after its own Leave or the next load.
        Volts3XDisplayUnderTrigger()
    End Sub

    Private Sub UnderTigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnderTigMinDurTxtBox.Leave
        Vols3xApply = True
        Volts3XInputUnderTriggerMinDuration()
        Volts3XDisplayUnderTriggerMinDuration()
    End Sub

    Private Sub OverTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverTrigTxtBox.Leave
        Vols3xApply = True
        Volts3XInputOverTrigger()
        ' The redisplay rebuilds the over value from hi_volt and low_volt, so an over entry below
        ' the under trigger reappears equal to the under trigger.
        Volts3XDisplayOverTrigger()
    End Sub
    Private Sub OperationLimiterTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperationLimiterTxtBox.Leave
        Vols3xApply = True
        ' The operation limiter goes through Volts3nputOpLimiterDisplayOperationLimiter so that a
        ' zero entry can be confirmed before it is kept.
        Volts3nputOpLimiterDisplayOperationLimiter(trigger_table_index)

    End Sub
    '%====================================================================================================================================================================================
    '     Function      :     Volts3nputOpLimiterDisplayOperationLimiter
    '     Purpose       :     Displaying of Dialog in the case of Disable and Enable
    '===================================================================================================================================================================================%
    Public Function Volts3nputOpLimiterDisplayOperationLimiter(ByVal trigger_index As UShort)
        ' Saves OpLim0, parses the box, and when the new limit is zero asks whether to disable the
        ' trigger; answering No puts the saved OpLim0 back. The box is then refreshed from OpLim0,
        ' so it shows whichever value was kept.
        Try
            Dim prvOpLimit As UShort
            prvOpLimit = TempDispatX.OpLim0
            If Volts3XInputOpLimiter() Then
                Dim butval As Short
                butval = MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If butval = Windows.Forms.DialogResult.No Then
                    TempDispatX.OpLim0 = prvOpLimit
                Else
                End If
            End If
            Volts3XDisplayOpLimiter()
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3nputOpLimiterDisplayOperationLimiter Exception: " & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Square-law decode of a plain level code: volts = sqrt(code / f32k) times 5 / factor, so a
    ''' code equal to f32k decodes to exactly full scale. A zero code returns 0 without touching the
    ''' signal record.
    ''' </summary>
    Private Function hex2eunitsVolts3x(ByVal hexval As UShort, ByVal sig_index As Short) As Single
        Try

            ' Any non-zero code converts to True here.
            If hexval Then
                If Not display_triggers_in_secondary_units Then
                    Return Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib)
                Else
                    Return Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary)
                End If
            Else
                Return 0.0
            End If

        Catch exception As Exception
            sw.WriteLine(Now.ToString & " hex2eunitsVolts3X exception: " & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of hex2eunitsVolts3x: code = (volts times factor / 5) squared times f32k, capped at
    ''' 32767. Squaring makes negative entries encode like positive ones, and a zero entry returns 0
    ''' directly. Assigning the Single to the UShort result rounds to the nearest integer rather
    ''' than truncating; if an exception is logged the function returns 0.
    ''' </summary>
    Private Function eunits2hexVolts3x(ByVal eunits As Double, ByVal sig_index As UShort) As UShort
        Try
            Dim temp As Single, result As UShort

            If eunits Then
                If Not display_triggers_in_secondary_units Then
                    temp = eunits / 5 * dataDescriptor.sigrec(sig_index).vdata.asets.calib
                Else
                    temp = eunits / 5 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary
                End If
                temp *= temp
                temp *= f32k

                If temp > 32767 Then
                    result = 32767
                Else
                    result = temp
                End If

            Else
                result = 0
            End If

            Return result

        Catch exception As Exception
            sw.WriteLine(Now.ToString & " eunits2hexVolts3X exception: " & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Encodes and then decodes a value so the caller gets the nearest level a stored code can
    ''' represent, cap included.
    ''' </summary>
    Private Function d_to_ui_to_dVolts3x(ByVal value As Double, ByVal sig_index As UShort) As Double
        Try
            Dim ui As UShort

            ui = eunits2hexVolts3x(value, sig_index)

            d_to_ui_to_dVolts3x = hex2eunitsVolts3x(ui, sig_index)

        Catch exception As Exception
            sw.WriteLine(Now.ToString & " d_to_ui_to_dVolts3X Exception: " & exception.Message)
        End Try
    End Function


    ''' <summary>
    ''' Combines two plain codes as sqrt(a squared plus b squared) in volts; since each decoded
    ''' square is proportional to its code, the result equals the decode of a plus b, so codes 15000
    ''' and 5000 give the volts of code 20000.
    ''' </summary>
    Private Function SquareRootOfSumVolts3x(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double
        Try
            Dim temp As Single
            Dim total1 As Single

            Dim value1 As Single

            value1 = hex2eunitsVolts3x(first_value, sig_index)
            total1 = value1 * value1

            temp = hex2eunitsVolts3x(second_value, sig_index)
            temp *= temp

            SquareRootOfSumVolts3x = Math.Sqrt(total1 + temp)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfSumVolts3X Exception: " & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Difference counterpart: sqrt(a squared minus b squared) in volts, the decode of a minus b;
    ''' callers clamp a to at least b first. Codes 20000 and 5000 give the volts of code 15000,
    ''' which eunits2hexVolts3x turns back into about 15000.
    ''' </summary>
    Private Function SquareRootOfDifferenceVolts3x(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double
        Try
            Dim temp As Single, total1 As Single, value1 As Single

            value1 = hex2eunitsVolts3x(first_value, sig_index)
            total1 = value1 * value1

            temp = hex2eunitsVolts3x(second_value, sig_index)
            temp *= temp

            SquareRootOfDifferenceVolts3x = Math.Sqrt(total1 - temp)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfDifferenceVolts3x Exception: " & exception.Message)
        End Try
    End Function

    Private Sub Volts3xCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volts3xCancel.Click
        ' Puts volt3x and OpLim0 back to the snapshot, undoing what the Leave handlers wrote;
        ' StructureFolder is not written on this path.
        Volts3XRestoreOriginalDataValues()
        Me.Close()
        MyBase.Dispose()
    End Sub

    '%====================================================================================================================================================================================
    '     Function      :     Volts3XStoreOriginalDataValues
    '     Purpose       :     Store the Original DataValues in the Form 
    '===================================================================================================================================================================================%
    Public Function Volts3XStoreOriginalDataValues()
        ' Copies the 25 volt3x fields in ReverseVolts3x slot order, then OpLim0 into index 25.
        Try
            temp_value(0) = volt3x.volts_three.flt_code
            temp_value(1) = volt3x.volts_three.phaseC.real
            temp_value(2) = volt3x.volts_three.phaseC.imag
            temp_value(3) = volt3x.volts_three.phaseB.real
            temp_value(4) = volt3x.volts_three.phaseB.imag
            temp_value(5) = volt3x.volts_three.phaseA.real
            temp_value(6) = volt3x.volts_three.phaseA.imag
            temp_value(7) = volt3x.volts_three.seq_zer.level
            temp_value(8) = volt3x.volts_three.seq_zer.Count.Fbase
            temp_value(9) = volt3x.volts_three.seq_zer.Count.Fcount
            temp_value(10) = volt3x.volts_three.seq_neg.level
            temp_value(11) = volt3x.volts_three.seq_neg.Count.Fbase
            temp_value(12) = volt3x.volts_three.seq_neg.Count.Fcount
            temp_value(13) = volt3x.volts_three.pos_seq.real
            temp_value(14) = volt3x.volts_three.pos_seq.imag
            temp_value(15) = volt3x.v3test.dv_factor
            temp_value(16) = volt3x.v3test.deadvolts
            temp_value(17) = volt3x.v3test.dv_accum11
            temp_value(18) = volt3x.v3test.dv_accum12
            temp_value(19) = volt3x.v3test.Vact.Fbase
            temp_value(20) = volt3x.v3test.Vact.Fcount
            temp_value(21) = volt3x.v3test.low_volt
            temp_value(22) = volt3x.v3test.low_count.Fbase
            temp_value(23) = volt3x.v3test.low_count.Fcount
            temp_value(24) = volt3x.v3test.hi_volt
            temp_value(25) = TempDispatX.OpLim0


        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XStoreOriginalDataValues Exception: " & exception.Message)
        End Try
    End Function
    
    '%====================================================================================================================================================================================
    '      Function   :  Volts3XRestoreOriginalDataValues
    '      Purpose    :  Restoring the original Data Values of the Form
    '===================================================================================================================================================================================%
    Public Function Volts3XRestoreOriginalDataValues()
        ' Writes temp_value back in the same order; index 25 returns to TempDispatX.OpLim0, the
        ' one dispatch field the snapshot holds.
        Try
            volt3x.volts_three.flt_code = temp_value(0)
            volt3x.volts_three.phaseC.real = temp_value(1)
            volt3x.volts_three.phaseC.imag = temp_value(2)
            volt3x.volts_three.phaseB.real = temp_value(3)
            volt3x.volts_three.phaseB.imag = temp_value(4)
            volt3x.volts_three.phaseA.real = temp_value(5)
            volt3x.volts_three.phaseA.imag = temp_value(6)
            volt3x.volts_three.seq_zer.level = temp_value(7)
            volt3x.volts_three.seq_zer.Count.Fbase = temp_value(8)
            volt3x.volts_three.seq_zer.Count.Fcount = temp_value(9)
            volt3x.volts_three.seq_neg.level = temp_value(10)
            volt3x.volts_three.seq_neg.Count.Fbase = temp_value(11)
            volt3x.volts_three.seq_neg.Count.Fcount = temp_value(12)
            volt3x.volts_three.pos_seq.real = temp_value(13)
            volt3x.volts_three.pos_seq.imag = temp_value(14)
            volt3x.v3test.dv_factor = temp_value(15)
            volt3x.v3test.deadvolts = temp_value(16)
            volt3x.v3test.dv_accum11 = temp_value(17)
            volt3x.v3test.dv_accum12 = temp_value(18)
            volt3x.v3test.Vact.Fbase = temp_value(19)
            volt3x.v3test.Vact.Fcount = temp_value(20)
            volt3x.v3test.low_volt = temp_value(21)
            volt3x.v3test.low_count.Fbase = temp_value(22)
            volt3x.v3test.low_count.Fcount = temp_value(23)
            volt3x.v3test.hi_volt = temp_value(24)
            TempDispatX.OpLim0 = temp_value(25)

        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3XRestoreOriginalDataValues Exception: " & exception.Message)
        End Try
    End Function

    Private Sub Volts3xEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volts3xEdit.Click
        ' Refreshes the structure folder with UndoDspStruct and the same SetStructFold call as
        ' Volts3XOnInit, then opens the blocking editor modally with this form as owner; control
        ' returns here only after it closes.
        Try
            UndoDspStruct()
            SetStructFold(508, trigger_table_index) 'Special
            d = New EditTriggerBlockingDialog
            d.ShowDialog(Me)
        Catch exception As Exception
            sw.WriteLine(Now.ToString & " Volts3xEdit_Click Exception: " & exception.Message)
        End Try


    End Sub

    Private Sub Volts3xinputDescrTxtBox_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volts3xinputDescrTxtBox.ModifiedChanged
        ' A change in the description box's Modified state marks the dialog as edited, so
        ' Volts3XOnOK goes on to write every field.
        Vols3xApply = True
    End Sub
End Class
