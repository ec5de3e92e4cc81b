''' <summary>
''' Edits one three-phase voltage trigger record held in the shared avolts_3 structure, converting
''' its packed integer fields to engineering values in text boxes and back. On load,
''' Volts3OnInitDialog picks the trigger's folder row, zeroes the accumulator and phasor fields,
''' snapshots every field into temp_value, displays each value, and splits the combined dv_count
''' base. Each text box's Leave handler writes its field into avolts_3 at once and redisplays the
''' encoded result, so Cancel must copy the snapshot back. Apply runs ProcessUserInput, which
''' rereads every box, rejoins dv_count, resets each running count to its base, and writes the
''' record back with ReverseVolts3 and ReverseTdispatX. Voltage levels are stored as squares scaled
''' by 5 over the signal's calib or secondary factor, and the high limit is stored as the root of
''' high squared minus low squared.
''' </summary>
Public Class VOLTS3Dialog

    ' Private values for original data
    Private temp_value(32) As UShort

    Private c As EditTriggerBlockingDialog

    ' OK is clicked
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ' Cancel is clicked
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' Called from OnInitDialog
    Function Volts3OnInitDialog() As Boolean

        Try

            ' Every later helper reads SelectedItems(0), so when nothing is selected the first row
            ' is selected here; with an empty list the lookup throws, the catch ends init early,
            ' and the Function returns False by default.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
            End If

            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            Volts3DisplayInputDescription()
            Volts3DisplayMaxValue()

            'make sure TrigTab tables are not being accessed
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            ' The same folder index serves as both the trigger table row and the dispatch table
            ' row; trigger_table_index set here is the row that ReverseVolts3, ReverseTdispatX and
            ' the limiter Leave handler later use, so it must be set before any of them run.
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            TdispatX(dispatchtableindex, 0)
            Small_folder_index = trigger_table_index

            SetStructFold(4, trigger_table_index)

            ' The four accumulators and the phasor fields are zeroed before the snapshot, so
            ' temp_value holds zeros for them; Cancel restores zeros and ReverseVolts3 writes
            ' zeros on Apply, not the values read from the folder.
            avolts_3.v3test.dv_accum11 = 0
            avolts_3.v3test.dv_accum12 = 0
            avolts_3.v3test.dv_accum21 = 0
            avolts_3.v3test.dv_accum22 = 0
            avolts_3.volts_three.phaseC.real = 0
            avolts_3.volts_three.phaseC.imag = 0
            avolts_3.volts_three.phaseB.real = 0
            avolts_3.volts_three.phaseB.imag = 0
            avolts_3.volts_three.phaseA.real = 0
            avolts_3.volts_three.phaseA.imag = 0
            avolts_3.volts_three.pos_seq.real = 0
            avolts_3.volts_three.pos_seq.imag = 0

            ' The snapshot is taken before the dv_count split on the next line, so temp_value(24)
            ' holds the combined Sbase and Cancel puts back the same combined form that
            ' ProcessUserInput rebuilds on Apply.
            Volts3StoreOriginalDataValues()

            ' Sbase is stored as rate-of-change base plus hysteresis; subtracting ShySter here
            ' lets the ROC min duration box show only its own part. ProcessUserInput adds ShySter
            ' back, e.g. a stored 300 with ShySter 50 is shown as base 250 and saved again as 250
            ' + 50 = 300.
            avolts_3.v3test.dv_count.Sbase -= avolts_3.v3test.dv_count.ShySter    'volts 3 is special case

            ' Each display routine reads the selected row and avolts_3 on its own and catches its
            ' own exceptions, so a failure in one field leaves that box unchanged without stopping
            ' the remaining displays.
            Volts3DisplayNegativeSequence()
            Volts3DisplayNegativeSequenceMinDuration()
            Volts3DisplayZeroSequence()
            Volts3DisplayZeroSequenceMinDuration()
            Volts3DisplayTCVS()
            Volts3DisplayDBUL()
            Volts3DisplayRecloseHoldoff()
            Volts3DisplayROC()
            Volts3DisplayROCMinDuration()
            Volts3DisplayHysteresis()
            Volts3DisplayUnderTrigger()
            Volts3DisplayUnderTriggerMinDuration()
            Volts3DisplayOverTrigger()
            Volts3DisplayOpLimiter()
            ' Any exception that reaches the catch below skips the remaining displays, and the
            ' Function then returns False by default.
            Return True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3OnInitDialog Exception:" & ex.Message)

        End Try

    End Function


    ' Display the Input Description
    Function Volts3DisplayInputDescription()

        Try

            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            ' ident is a Char array and New String copies every element of it, including any
            ' trailing fill characters.
            Volts3inputDescrTxtBox.Text = New String(dataDescriptor.sigrec(sig_index).ident)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayInputDescription Exception:" & ex.Message)

        End Try

    End Function

    ' Display the max Value
    Function Volts3DisplayMaxValue()

        Try

            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            Dim rg As Double   'range
            ' If we are decoding in secondary unit instead of primary unit, we need to use the secondary value
            If Not display_triggers_in_secondary_units Then
                ' Full scale is 5 divided by the signal's calib factor, or by its secondary factor
                ' when secondary units are selected; e.g. calib 0.05 gives 100.000. The same
                ' 5/factor scaling is applied by every voltage conversion in this class.
                rg = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                rg = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If
            MaximumCalibrTxtBox.Text = rg.ToString("0.000")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayMaxValue Exception:" & ex.Message)

        End Try

    End Function

    ' Save original data value on entry
    Function Volts3StoreOriginalDataValues()

        Try

            Dim sig_index As Short

            ' Indices 0 to 30 follow the same order as the StructureFolder columns that
            ' ReverseVolts3 writes, and index 31 holds the operation limiter;
            ' Volts3RestoreOriginalDataValues reads them back by the same indices, so all three
            ' lists must change together.
            temp_value(0) = avolts_3.volts_three.flt_code
            temp_value(1) = avolts_3.volts_three.phaseC.real
            temp_value(2) = avolts_3.volts_three.phaseC.imag
            temp_value(3) = avolts_3.volts_three.phaseB.real
            temp_value(4) = avolts_3.volts_three.phaseB.imag
            temp_value(5) = avolts_3.volts_three.phaseA.real
            temp_value(6) = avolts_3.volts_three.phaseA.imag
            temp_value(7) = avolts_3.volts_three.seq_zer.level
            temp_value(8) = avolts_3.volts_three.seq_zer.Count.Fbase
            temp_value(9) = avolts_3.volts_three.seq_zer.Count.Fcount
            temp_value(10) = avolts_3.volts_three.seq_neg.level
            temp_value(11) = avolts_3.volts_three.seq_neg.Count.Fbase
            temp_value(12) = avolts_3.volts_three.seq_neg.Count.Fcount
            temp_value(13) = avolts_3.volts_three.pos_seq.real
            temp_value(14) = avolts_3.volts_three.pos_seq.imag
            temp_value(15) = avolts_3.v3test.dv_factor
            temp_value(16) = avolts_3.v3test.deadvolts
            temp_value(17) = avolts_3.v3test.dv_accum11
            temp_value(18) = avolts_3.v3test.dv_accum12
            temp_value(19) = avolts_3.v3test.dv_accum21
            temp_value(20) = avolts_3.v3test.dv_accum22
            temp_value(21) = avolts_3.v3test.dv_band
            temp_value(22) = avolts_3.v3test.Vact.Fbase
            temp_value(23) = avolts_3.v3test.Vact.Fcount
            temp_value(24) = avolts_3.v3test.dv_count.Sbase
            temp_value(25) = avolts_3.v3test.dv_count.Scount
            temp_value(26) = avolts_3.v3test.dv_count.ShySter
            temp_value(27) = avolts_3.v3test.low_volt
            temp_value(28) = avolts_3.v3test.low_count.Fbase
            temp_value(29) = avolts_3.v3test.low_count.Fcount
            temp_value(30) = avolts_3.v3test.hi_volt
            temp_value(31) = TempDispatX.OpLim0

            ' A copy of the current description is kept in temp_string alongside the numeric
            ' snapshot.
            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            temp_string = dataDescriptor.sigrec(sig_index).ident

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3StoreOriginalDataValues Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer negative sequence value
    Function Volts3DisplayNegativeSequence()

        Try

            Dim funny As Single
            Dim triggerval As Single
            Dim sig_index As Short
            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            ' The sequence level is a packed shift-and-magnitude value rather than a plain square,
            ' so it is decoded by FunnyFloat2TriggerVolts3 instead of hex2eunitsVolts3.
            funny = FunnyFloat2TriggerVolts3(avolts_3.volts_three.seq_neg.level, sig_index)

            triggerval = funny

            NegativeSeqTrigTxtbox.Text = triggerval.ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayNegativeSequence Exception:" & ex.Message)

        End Try

    End Function

    ' Convert funny float for volts 3 negative sequence
    Private Function FunnyFloat2TriggerVolts3(ByVal funnyfloat As UShort, ByVal sig_index As Short) As Single

        Dim vpercent As Double
        Dim dexp As Double
        Dim exp As UShort
        Dim mant As UShort
        Dim trigvolts As Double

        Try

            ' In primary units, a missing sigrec array makes the function exit early and return 0.
            If Not display_triggers_in_secondary_units Then
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                vpercent = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                vpercent = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If

            ' The packed value keeps a shift in its low four bits and a magnitude in bits 4 to 14:
            ' mant = value And 15, and exp = value And 32752, which leaves the magnitude in place
            ' rather than shifting it down. A zero magnitude decodes to 0 whatever the shift.
            mant = funnyfloat And 15
            exp = funnyfloat And 32752
            If exp = 0 Then
                Return 0
            End If
            ' dexp = 16 - mant, so mant 0 means a divisor of 2^16 and mant 15 a divisor of 2. The
            ' result is sqrt(exp / 32768 / 2^dexp) * vpercent; e.g. &H400D gives mant 13, exp
            ' 16384, dexp 3, and sqrt(0.5 / 8) = 0.25, so a quarter of full scale.
            dexp = 16 - mant
            If Not display_triggers_in_secondary_units Then
                vpercent = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                vpercent = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If

            trigvolts = Math.Sqrt(exp / 32768 / 2 ^ dexp) * vpercent

            Return trigvolts

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FunnyFloat2TriggerVolts3 Exception:" & ex.Message)

        End Try

    End Function

    ' Display original slow count for volts 3 negative sequence
    Function Volts3DisplayNegativeSequenceMinDuration()

        Dim mil_sec As Single

        Try

            ' Only the base count is shown and edited here; Fcount is not edited and is set equal
            ' to Fbase on Apply.
            mil_sec = CountExtract(avolts_3.volts_three.seq_neg.Count.Fbase)   ' MinDuration

            NegSeqTrigMinDurTxtBox.Text = mil_sec.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayNegativeSequenceMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer zero sequence value
    Function Volts3DisplayZeroSequence()

        Dim funny As Single
        Dim triggerval As Single
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            ' Uses the same packed format and decoding as the negative sequence level.
            funny = FunnyFloat2TriggerVolts3(avolts_3.volts_three.seq_zer.level, sig_index)
            triggerval = funny

            ZeroseqTrigTxtBox.Text = triggerval.ToString("0.00")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayZeroSequence Exception:" & ex.Message)

        End Try

    End Function

    ' Display original slow count for volts 3 zero sequence
    Function Volts3DisplayZeroSequenceMinDuration()

        Dim mil_sec As Single

        Try

            mil_sec = CountExtract(avolts_3.volts_three.seq_zer.Count.Fbase)   ' MinDuration

            ZeroSeqTrigMinDurTxtBox.Text = mil_sec.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayZeroSequenceMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer TCVS Time Constant Voltage Smoothing
    Function Volts3DisplayTCVS()

        Dim tcvs As Single

        Try
            ' A dv_factor of 0 is what Volts3InputTCVS stores for a zero entry; undo_time_constant
            ' converts the stored factor back for display.
            tcvs = undo_time_constant(avolts_3.v3test.dv_factor)
            TimeConstVoltageSmoothingTxtBox.Text = tcvs.ToString("0.000")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayTCVS Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer Deadband Upper limit
    Function Volts3DisplayDBUL()

        Dim volts As Single
        Dim sig_index As Short
        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            ' deadvolts uses the squared voltage encoding of hex2eunitsVolts3, unlike the packed
            ' sequence levels.
            volts = hex2eunitsVolts3(avolts_3.v3test.deadvolts, sig_index)
            DeadBanUpperLimitTxtBox.Text = volts.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayDBUL Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer slow count for Reclose Hold Off
    Function Volts3DisplayRecloseHoldoff()

        Dim mil_sec As Single

        Try

            ' The reclose hold-off uses the same Fbase and CountExtract format as the other fast
            ' counts.
            mil_sec = CountExtract(avolts_3.v3test.Vact.Fbase)

            RecloseHoldTxtBox.Text = mil_sec.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayRecloseHoldoff Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer Rate of Change Trigger
    Function Volts3DisplayROC()

        Dim vper As Single

        Try

            ' Hex2DvBand gives a fraction that is shown here as a percent; Volts3InputROC divides
            ' the entry by 100 before encoding it with DvBand2hexVolts3.
            vper = 100 * Hex2DvBand(avolts_3.v3test.dv_band)
            RateOfChangeTrigTxtBox.Text = vper.ToString("0.00")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayROC Exception:" & ex.Message)

        End Try

    End Function

    ' Display Rate of Change Min Duration 
    Function Volts3DisplayROCMinDuration()

        Dim count As Single

        Try

            ' After the init split, Sbase holds only the rate-of-change part and is converted with
            ' the VDN location, while ShySter below uses VUP, so the two halves of the stored sum
            ' are scaled by different counters.
            count = FromSlowCount(avolts_3.v3test.dv_count.Sbase, FltDegLocs.VDN)
            RateOfChangeTrigMinDurTxtBox.Text = count.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayROCMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer slow count for Hysteresis
    Function Volts3DisplayHysteresis()

        Dim count As Single

        Try

            count = FromSlowCount(avolts_3.v3test.dv_count.ShySter, FltDegLocs.VUP)

            HysteresisTxtBox.Text = count.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayHysteresis Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer Low limit
    Function Volts3DisplayUnderTrigger()

        Dim volts As Single
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            ' low_volt is stored as its own squared value, not as a difference like hi_volt.
            volts = hex2eunitsVolts3(avolts_3.v3test.low_volt, sig_index)
            UnderTrigTxtBox.Text = volts.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayUnderTrigger Exception:" & ex.Message)

        End Try

    End Function

    ' Display Under Trigger Min Duration
    Function Volts3DisplayUnderTriggerMinDuration()

        Dim count As Single

        Try

            count = CountExtract(avolts_3.v3test.low_count.Fbase)
            UnderTrigMinDurTxtBox.Text = count.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayUnderTriggerMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer High limit
    Function Volts3DisplayOverTrigger()

        Dim volts As Single
        Dim temp As Double
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            ' on T we'll get the high limit from the floats

            ' Get the square root of the input sum
            temp = SquareRootOfSumVolts3(avolts_3.v3test.hi_volt, avolts_3.v3test.low_volt, sig_index)

            ' Round it off to hex and back again
            temp = d_to_ui_to_dVolts3(temp, sig_index)

            ' hi_volt holds the encoded root of high squared minus low squared, so the full high
            ' limit is the root of the sum of both squares, quantized through one encode and
            ' decode so the box matches what a save would keep. E.g. a stored 3 with a low of 4
            ' shows 5.0.
            volts = temp

            OverTriggerTxtBox.Text = volts.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayOverTrigger Exception:" & ex.Message)

        End Try

    End Function

    ' Display original Integer Operation Limiter
    Function Volts3DisplayOpLimiter() As Boolean

        Dim count As Double
        Dim temp As Double

        Try

            ' The limiter lives in TempDispatX, not avolts_3. A value under 0.000001 counts as
            ' zero and makes this return True, the same threshold ProcessUserInput uses to write
            ' DISABLED in the list row.
            temp = CountExtract(TempDispatX.OpLim0)
            count = temp
            OperationLimiterTxtBox.Text = count.ToString("0.00")

            If temp < 0.000001 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3DisplayOpLimiter Exception:" & ex.Message)

        End Try

    End Function

    ' When apply button is clicked
    Function ProcessUserInput()

        Dim lvItem As ListViewItem
        Dim dSecs As Double
        Dim s As Integer

        Try

            ' AnalogTrigger
            Volts3InputInputDescription()
            ' Every field is reread from its box even though the Leave handlers already wrote most
            ' of them. UnderTrigger must come before OverTrigger: the under step keeps the old
            ' high limit across a new low, then the over step sets the high from its own box
            ' against that new low. ROCMinDuration before Hysteresis lets each clamp see the
            ' other's latest count.
            Volts3InputNegativeSequence()
            Volts3InputNegativeSequenceMinDuration()
            Volts3InputZeroSequence()
            Volts3InputZeroSequenceMinDuration()
            Volts3InputTCVS()
            Volts3InputDBUL()
            Volts3InputRecloseHoldoff()
            Volts3InputROC()
            Volts3InputROCMinDuration()
            Volts3InputHysteresis()
            Volts3InputUnderTrigger()
            Volts3InputUnderTriggerMinDuration()
            Volts3InputOverTrigger()
            Volts3InputOpLimiter()

            ' Rejoins the split made at init: the saved Sbase is ROC base plus hysteresis, and
            ' Scount starts at that full value. The clamps in the two input routines keep the sum
            ' within 65535.
            avolts_3.v3test.dv_count.Sbase += avolts_3.v3test.dv_count.ShySter    'volts 3 is special case
            avolts_3.v3test.dv_count.Scount = avolts_3.v3test.dv_count.Sbase      'so initial count looks like it's OK.

            ' Each running count is reset to its new base, in the same way Scount is reset above.
            avolts_3.volts_three.seq_neg.Count.Fcount = avolts_3.volts_three.seq_neg.Count.Fbase
            avolts_3.volts_three.seq_zer.Count.Fcount = avolts_3.volts_three.seq_zer.Count.Fbase
            avolts_3.v3test.Vact.Fcount = avolts_3.v3test.Vact.Fbase
            avolts_3.v3test.low_count.Fcount = avolts_3.v3test.low_count.Fbase

            ' The list row for this trigger shows the limiter in column 4, or DISABLED when its
            ' magnitude is under 0.000001, the same threshold used by Volts3DisplayOpLimiter.
            s = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices(0)
            lvItem = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(s)
            dSecs = TCFReaderModule.CountExtract(TempDispatX.OpLim0)
            If fabs(dSecs) < 0.000001 Then
                lvItem.SubItems(4).Text = "DISABLED"
            Else
                lvItem.SubItems(4).Text = dSecs.ToString("0.00")
            End If

            ' Both write-backs go to the row chosen at init. ReverseVolts3 copies columns 0 to 30
            ' of the record; the limiter is not among them because it is held in TempDispatX.
            ReverseTdispatX(trigger_table_index, 0)
            ReverseVolts3(trigger_table_index)
        Catch ex As Exception

            sw.WriteLine(Now.ToString & " Volts3ProcessUserInput Exception:" & ex.Message)
        End Try

    End Function

    ' Process User input Input Description
    Function Volts3InputInputDescription()

        Dim sig_index As Integer

        Try

            sig_index = CInt(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            ' ASCII encoding replaces every non-ASCII character with '?', so the byte copy and the
            ' char copy can differ for such text.
            WriteData.sigrec(sig_index).ident = System.Text.Encoding.ASCII.GetBytes(Volts3inputDescrTxtBox.Text)
            dataDescriptor.sigrec(sig_index).ident = Volts3inputDescrTxtBox.Text.ToCharArray    ' lets keep these two in-sync

            ' Fixes the byte array at 30 elements, which truncates longer text and pads shorter
            ' text with zero bytes; the char array in dataDescriptor is left unpadded.
            ReDim Preserve WriteData.sigrec(sig_index).ident(30 - 1)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputInputDescription Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer negative sequence value
    Function Volts3InputNegativeSequence()

        Dim funny As UInteger
        Dim triggerval As Double
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            ' CSng throws on empty or non-numeric text, and the catch then leaves the level
            ' unchanged. The packed result never exceeds &H7FFF, so the CShort cannot overflow.
            triggerval = CSng(NegativeSeqTrigTxtbox.Text)
            funny = Trigger2FunnyFloatVolts3(triggerval, sig_index)
            avolts_3.volts_three.seq_neg.level = CShort(funny)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputNegativeSequence Exception:" & ex.Message)

        End Try

    End Function

    ' Re-Convert funny float for volts 3 negative sequence
    Private Function Trigger2FunnyFloatVolts3(ByVal user_percent As Single, ByVal sig_index As UInteger) As UInteger

        Dim FunnyVal As UInteger
        Dim FunnyBase As Double
        Dim temp_exp As Double
        Dim exp As Double
        Dim mant As UInteger
        Dim FunnyI As UInteger
        Dim vpercent As Double

        ' for volts3 negative sequence data entry

        Try

            ' A zero entry encodes as 0, and 0 decodes back to 0 because its magnitude bits are
            ' empty.
            If TestFloatForZero(user_percent) Then
                Return 0
            End If

            If Not display_triggers_in_secondary_units Then
                vpercent = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                vpercent = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If

            ' Entries above full scale saturate to &H7FFF, the largest packed value, with all
            ' magnitude bits set and a shift of 15.
            If Math.Abs(user_percent) > vpercent Then
                'a too big number
                Return &H7FFF
            End If

            ' The loop tries exponents 16 down to 1 and stops at the first, and so largest,
            ' exponent whose top level sqrt(32767 / 32768 / 2^exp) * vpercent still reaches the
            ' entry, which gives the finest resolution that can hold it. The magnitude is then
            ' (entry / vpercent)^2 * 32768 * 2^exp.
            exp = 16

            While exp > 0
                temp_exp = Math.Sqrt(32767 / (2 ^ exp * 32768)) * vpercent

                If temp_exp >= user_percent Then
                    FunnyBase = (user_percent / vpercent) * (user_percent / vpercent)
                    ' Example: for an entry of a quarter of vpercent, exponent 4 gives a top level
                    ' just under 0.25 and fails, while exponent 3 gives about 0.354, so FunnyBase
                    ' = 0.0625 * 32768 * 8 = 16384.
                    FunnyBase = FunnyBase * 32768 * 2 ^ exp
                    Exit While
                End If

                exp -= 1
            End While

            ' Above the largest representable level, store the largest encoding.
            If exp = 0 Then
                Return &H7FFF
            End If

            ' The shift is stored as 16 - exp, so exp 3 gives 13, and exp 16 gives 0 after the
            ' mask; FunnyFloat2TriggerVolts3 inverts this. The 32752 mask truncates the magnitude
            ' to a multiple of 16 before the shift is ORed in, e.g. 16384 Or 13 = 16397 (&H400D).
            mant = CUInt(16 - exp)
            mant = mant And 15
            FunnyI = CUInt(Int(FunnyBase)) And 32752
            FunnyVal = FunnyI Or mant
            Return FunnyVal

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Trigger2FunnyFloatVolts3 Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer negative sequence min duration value
    Function Volts3InputNegativeSequenceMinDuration()

        Dim dSecs As Double

        Try

            ' An empty box leaves Fbase unchanged. Other text goes through CSng, so non-numeric
            ' text throws and the catch also leaves the field unchanged.
            If NegSeqTrigMinDurTxtBox.Text = "" Then

            Else
                ' get the user entered minduration - used to set Count
                dSecs = CSng(NegSeqTrigMinDurTxtBox.Text)
                avolts_3.volts_three.seq_neg.Count.Fbase = CountMake(dSecs)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputNegativeSequenceMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer zero sequence value
    Function Volts3InputZeroSequence()

        Dim funny As UInteger
        Dim triggerval As Double
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            triggerval = CSng(ZeroseqTrigTxtBox.Text)
            funny = Trigger2FunnyFloatVolts3(triggerval, sig_index)
            avolts_3.volts_three.seq_zer.level = CShort(funny)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputZeroSequence Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer zero sequence min duration value
    Function Volts3InputZeroSequenceMinDuration()

        Dim dSecs As Double

        Try

            If ZeroSeqTrigMinDurTxtBox.Text = "" Then

            Else

                ' get the user entered minduration - used to set Count
                dSecs = CSng(ZeroSeqTrigMinDurTxtBox.Text)
                ' Same rule as the negative sequence duration: empty text keeps the old base.
                avolts_3.volts_three.seq_zer.Count.Fbase = CountMake(dSecs)

            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputZeroSequenceMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer TCVS - time constant voltage smoothing
    Function Volts3InputTCVS()

        Dim tcvs As Double

        Try

            If TimeConstVoltageSmoothingTxtBox.Text = "" Then

            Else
                ' A zero time constant is stored directly as dv_factor 0 rather than passed to
                ' MakeTimeConstant.
                tcvs = CSng(TimeConstVoltageSmoothingTxtBox.Text)
                If TestFloatForZero(tcvs) Then
                    avolts_3.v3test.dv_factor = 0
                Else
                    avolts_3.v3test.dv_factor = CShort(MakeTimeConstant(tcvs))
                End If
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputTCVS Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Input Integer Deadband Upper Limit Value 
    Function Volts3InputDBUL()

        Dim volts As Double
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            ' There is no empty check here, so an empty box throws in CSng and deadvolts keeps its
            ' old value.
            volts = CSng(DeadBanUpperLimitTxtBox.Text)
            avolts_3.v3test.deadvolts = CShort(eunits2hexVolts3(volts, sig_index))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputDBUL Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer slow count for Reclose Hold Off value
    Function Volts3InputRecloseHoldoff()

        Dim dSecs As Double

        Try

            If RecloseHoldTxtBox.Text = "" Then

            Else
                ' get the user entered minduration - used to set Count
                dSecs = CSng(RecloseHoldTxtBox.Text)
                avolts_3.v3test.Vact.Fbase = CountMake(dSecs)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputRecloseHoldoff Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer Rate of Change Trigger value
    Function Volts3InputROC()

        Dim vper As Double

        Try

            If RateOfChangeTrigTxtBox.Text = "" Then

            Else
                ' The entry is a percent; e.g. 5 becomes 0.05. It is encoded only when below 100
                ' percent, so 100 or more keeps the old dv_band.
                vper = CSng(RateOfChangeTrigTxtBox.Text)
                vper = vper / 100
                If vper < 1 Then avolts_3.v3test.dv_band = DvBand2hexVolts3(vper)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputROC Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer Rate of Change slow count value
    Function Volts3InputROCMinDuration()

        Dim dSecs As Double

        Try

            If RateOfChangeTrigMinDurTxtBox.Text = "" Then

            Else
                ' get the user entered minduration - used to set Count
                dSecs = CSng(RateOfChangeTrigMinDurTxtBox.Text)
                avolts_3.v3test.dv_count.Sbase = IntoSlowCountVolts3(dSecs, FltDegLocs.VDN)
                ' The ROC base and the hysteresis are summed into one UShort on Apply, so the base
                ' is cut to 65535 - ShySter when the sum would pass 65535; e.g. ShySter 1000 with
                ' a computed base of 65000 gives 64535.
                If CInt(avolts_3.v3test.dv_count.Sbase) + avolts_3.v3test.dv_count.ShySter > 65535 Then
                    avolts_3.v3test.dv_count.Sbase = Double2UShort(65535 - avolts_3.v3test.dv_count.ShySter)
                End If
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputROCMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer slow count for Hysteresis value
    Function Volts3InputHysteresis()


        Dim dSecs As Double

        Try

            If HysteresisTxtBox.Text = "" Then

            Else
                ' get the user entered minduration - used to set Count
                dSecs = CSng(HysteresisTxtBox.Text)
                avolts_3.v3test.dv_count.ShySter = IntoSlowCountVolts3(dSecs, FltDegLocs.VUP)
                ' Mirror of the ROC clamp: the hysteresis is limited to 65535 - Sbase, using the
                ' Sbase the ROC box last set.
                If CInt(avolts_3.v3test.dv_count.Sbase) + avolts_3.v3test.dv_count.ShySter > 65535 Then
                    avolts_3.v3test.dv_count.ShySter = 65535 - avolts_3.v3test.dv_count.Sbase
                End If
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputHysteresis Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer low limit value
    Function Volts3InputUnderTrigger()

        Dim volts As Double
        Dim temp As Double
        Dim sig_index As Short

        Try

            ' These steps keep the displayed high limit fixed while the low limit changes. E.g. a
            ' stored difference of 3 with a low of 4 gives a high of 5; a new low of 2 then stores
            ' sqrt(25 - 4), about 4.58.
            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            ' need to keep high limit boundedly GE low limit since high limit can not get below Low limit

            ' first, get the square root of the present input sum
            temp = SquareRootOfSumVolts3(avolts_3.v3test.hi_volt, avolts_3.v3test.low_volt, sig_index)

            ' And the temp value squared worked with the old high limit
            temp = d_to_ui_to_dVolts3(temp, sig_index)

            ' find the new square of the low limit
            volts = CSng(UnderTrigTxtBox.Text)

            ' "none" is substituted low limit for "0" in volts 3 code
            avolts_3.v3test.low_volt = UShort2Short(eunits2hexVolts3(volts, sig_index))

            ' Round off the value dor Eng-Unit
            avolts_3.v3test.hi_volt = CShort(eunits2hexVolts3(temp, sig_index))

            ' if & when the high limit is less than the low limit...
            If avolts_3.v3test.hi_volt < avolts_3.v3test.low_volt Then
                ' Comparing the encoded values works because the encoding rises with voltage; when
                ' the two are equal the stored difference becomes 0.
                avolts_3.v3test.hi_volt = avolts_3.v3test.low_volt   ' make it the same
            End If

            ' Now, convert the high square value to a float,
            ' SUBTRACT the low limit, and re-save the modified high limit
            volts = SquareRootOfDifferenceVolts3(avolts_3.v3test.hi_volt, avolts_3.v3test.low_volt, sig_index)
            ' UShort2Short converts the encoded difference for the signed field; the value is at
            ' most 32767 after the clamp in eunits2hexVolts3.
            avolts_3.v3test.hi_volt = UShort2Short(eunits2hexVolts3(volts, sig_index))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputUnderTrigger Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Input Under Trigger Min Duration
    Function Volts3InputUnderTriggerMinDuration()

        Dim dSecs As Double

        Try

            If UnderTrigMinDurTxtBox.Text = "" Then

            Else
                ' get the user entered minduration - used to set Count
                dSecs = CSng(UnderTrigMinDurTxtBox.Text)
                avolts_3.v3test.low_count.Fbase = CountMake(dSecs)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputUnderTriggerMinDuration Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer high limit value
    Function Volts3InputOverTrigger()

        Dim volts As Double
        Dim sig_index As Short

        Try

            sig_index = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            volts = CSng(OverTriggerTxtBox.Text)
            ' The box holds the full high limit. It is raised to the current low if below it, then
            ' replaced by the encoded root of the difference of squares. On Apply,
            ' Volts3InputUnderTrigger runs first, so the low used here is already the new one.
            avolts_3.v3test.hi_volt = CShort(eunits2hexVolts3(volts, sig_index))
            If avolts_3.v3test.hi_volt < avolts_3.v3test.low_volt Then
                avolts_3.v3test.hi_volt = avolts_3.v3test.low_volt
            End If

            ' on T we save the high limit as high limit minus low limit
            volts = SquareRootOfDifferenceVolts3(avolts_3.v3test.hi_volt, avolts_3.v3test.low_volt, sig_index)
            avolts_3.v3test.hi_volt = CShort(eunits2hexVolts3(volts, sig_index))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputOverTrigger Exception:" & ex.Message)

        End Try

    End Function

    ' Process User Inputed Integer Operation Limiter value
    Function Volts3InputOpLimiter() As Boolean

        Dim dSecs As Double

        Try

            If OperationLimiterTxtBox.Text = "" Then

            Else

                dSecs = CSng(OperationLimiterTxtBox.Text)
                ' get the user entered minduration - used to set Count
                TempDispatX.OpLim0 = CountMake(dSecs)
                TempDispatX.OpLim = TempDispatX.OpLim0

                If dSecs < 0.000001 Then
                    Return True
                Else
                    Return False
                End If

            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3InputOpLimiter Exception:" & ex.Message)

        End Try

    End Function

    ' Reverse
    Function ReverseVolts3(ByVal trigger_table_index As Short)

        Try

            ' The column order mirrors temp_value indices 0 to 30. Signed fields are converted
            ' with CUShort, while the count fields are copied as they are.
            StructureFolder(trigger_table_index, 0) = avolts_3.volts_three.flt_code
            StructureFolder(trigger_table_index, 1) = CUShort(avolts_3.volts_three.phaseC.real)
            StructureFolder(trigger_table_index, 2) = CUShort(avolts_3.volts_three.phaseC.imag)
            StructureFolder(trigger_table_index, 3) = CUShort(avolts_3.volts_three.phaseB.real)
            StructureFolder(trigger_table_index, 4) = CUShort(avolts_3.volts_three.phaseB.imag)
            StructureFolder(trigger_table_index, 5) = CUShort(avolts_3.volts_three.phaseA.real)
            StructureFolder(trigger_table_index, 6) = CUShort(avolts_3.volts_three.phaseA.imag)
            StructureFolder(trigger_table_index, 7) = CUShort(avolts_3.volts_three.seq_zer.level)
            StructureFolder(trigger_table_index, 8) = avolts_3.volts_three.seq_zer.Count.Fbase
            StructureFolder(trigger_table_index, 9) = avolts_3.volts_three.seq_zer.Count.Fcount
            StructureFolder(trigger_table_index, 10) = CUShort(avolts_3.volts_three.seq_neg.level)
            StructureFolder(trigger_table_index, 11) = avolts_3.volts_three.seq_neg.Count.Fbase
            StructureFolder(trigger_table_index, 12) = avolts_3.volts_three.seq_neg.Count.Fcount
            StructureFolder(trigger_table_index, 13) = CUShort(avolts_3.volts_three.pos_seq.real)
            StructureFolder(trigger_table_index, 14) = CUShort(avolts_3.volts_three.pos_seq.imag)
            StructureFolder(trigger_table_index, 15) = CUShort(avolts_3.v3test.dv_factor)
            StructureFolder(trigger_table_index, 16) = CUShort(avolts_3.v3test.deadvolts)
            StructureFolder(trigger_table_index, 17) = avolts_3.v3test.dv_accum11
            StructureFolder(trigger_table_index, 18) = avolts_3.v3test.dv_accum12
            StructureFolder(trigger_table_index, 19) = avolts_3.v3test.dv_accum21
            StructureFolder(trigger_table_index, 20) = avolts_3.v3test.dv_accum22
            StructureFolder(trigger_table_index, 21) = avolts_3.v3test.dv_band
            StructureFolder(trigger_table_index, 22) = avolts_3.v3test.Vact.Fbase
            StructureFolder(trigger_table_index, 23) = avolts_3.v3test.Vact.Fcount
            StructureFolder(trigger_table_index, 24) = avolts_3.v3test.dv_count.Sbase
            StructureFolder(trigger_table_index, 25) = avolts_3.v3test.dv_count.Scount
            StructureFolder(trigger_table_index, 26) = avolts_3.v3test.dv_count.ShySter
            StructureFolder(trigger_table_index, 27) = CUShort(avolts_3.v3test.low_volt)
            StructureFolder(trigger_table_index, 28) = avolts_3.v3test.low_count.Fbase
            StructureFolder(trigger_table_index, 29) = avolts_3.v3test.low_count.Fcount
            StructureFolder(trigger_table_index, 30) = CUShort(avolts_3.v3test.hi_volt)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ReverseVolts3 Exception: " & ex.Message)

        End Try

    End Function

    Private Sub VOLTS3Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The help file is attached only when it sits next to the executable.
        If IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
            HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
        End If
        ' VoltS3ApplyFlag starts False on load, each Leave handler sets it True, and Apply clears
        ' it again.
        VoltS3ApplyFlag = False
        Volts3OnInitDialog()

    End Sub

    Private Sub Volts3Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volts3Apply.Click

        ' ProcessUserInput writes the record back before the DSP structure calls below and before
        ' the main list is rebuilt.
        Call ProcessUserInput()
        RedoDspStruct()
        RedoDspStruct()
        RedoDspStruct()
        UndoDspStruct()

        ' After saveflag is set, the home list is cleared and refilled; the earlier selection is
        ' restored only when HmLSelectFlag was set, and then both flags are cleared.
        saveflag = True
        PolyEditMainFrm.HomeListView.Items.Clear()
        PolyEditMainFrm.UpdataHomeListview()
        If HmLSelectFlag = True Then
            PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
        End If
        HmLSelectFlag = False
        VoltS3ApplyFlag = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' Each Leave handler writes its one field straight into avolts_3 and then redisplays it, so
    ''' the box shows the value after encoding; e.g. a sequence level is rounded down to a packed
    ''' step.
    ''' </summary>
    Private Sub NegativeSeqTrigTxtbox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NegativeSeqTrigTxtbox.Leave
        VoltS3ApplyFlag = True
        Volts3InputNegativeSequence()
        Volts3DisplayNegativeSequence()
    End Sub

    Private Sub NegSeqTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NegSeqTrigMinDurTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputNegativeSequenceMinDuration()
        Volts3DisplayNegativeSequenceMinDuration()
    End Sub

    Private Sub ZeroseqTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZeroseqTrigTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputZeroSequence()
        Volts3DisplayZeroSequence()
    End Sub

    Private Sub ZeroSeqTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZeroSeqTrigMinDurTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputZeroSequenceMinDuration()
        Volts3DisplayZeroSequenceMinDuration()
    End Sub

    Private Sub TimeConstVoltageSmoothingTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeConstVoltageSmoothingTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputTCVS()
        Volts3DisplayTCVS()
    End Sub

    Private Sub DeadBanUpperLimitTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeadBanUpperLimitTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputDBUL()
        Volts3DisplayDBUL()
    End Sub

    Private Sub RecloseHoldTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecloseHoldTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputRecloseHoldoff()
        Volts3DisplayRecloseHoldoff()
    End Sub

    Private Sub HysteresisTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles HysteresisTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputHysteresis()
        Volts3DisplayHysteresis()
    End Sub

    Private Sub RateOfChangeTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RateOfChangeTrigTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputROC()
        Volts3DisplayROC()
    End Sub

    Private Sub RateOfChangeTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RateOfChangeTrigMinDurTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputROCMinDuration()
        Volts3DisplayROCMinDuration()
    End Sub

    Private Sub UnderTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnderTrigTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputUnderTrigger()
        Volts3DisplayUnderTrigger()
    End Sub

    Private Sub UnderTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnderTrigMinDurTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputUnderTriggerMinDuration()
        Volts3DisplayUnderTriggerMinDuration()
    End Sub

    Private Sub OverTriggerTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverTriggerTxtBox.Leave
        VoltS3ApplyFlag = True
        Volts3InputOverTrigger()
        Volts3DisplayOverTrigger()
    End Sub

    Private Sub OperationLimiterTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperationLimiterTxtBox.Leave
        VoltS3ApplyFlag = True
        ' The limiter goes through a helper that may ask for confirmation, instead of the plain
        ' input and display pair the other boxes use.
        Volts3InputOpLimiterDisplayOperationLimiter(trigger_table_index)
    End Sub

    Function Volts3InputOpLimiterDisplayOperationLimiter(ByVal trigger_index As UShort)

        Dim tempOpLim0 As UShort
        Dim hold As Short

        Try

            ' The old OpLim0 is saved first so that a No answer can put it back; the redisplay
            ' then shows whichever value was kept.
            tempOpLim0 = TempDispatX.OpLim0

            If Volts3InputOpLimiter() Then

                ' MessageBox.Show returns a DialogResult; DialogResult.No and vbNo share the same
                ' value, so the comparison still works after CShort.
                hold = CShort(MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation))
                If hold = vbNo Then
                    TempDispatX.OpLim0 = tempOpLim0
                Else
                End If
            End If

            Volts3DisplayOpLimiter()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayOperationLimiter Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Decodes a squared voltage: 0 maps straight to 0, and any other value gives sqrt(hexval /
    ''' f32k) * 5 / calib, or / secondary in secondary units, so the stored integer grows with the
    ''' square of the voltage.
    ''' </summary>
    Private Function hex2eunitsVolts3(ByVal hexval As UShort, ByVal sig_index As Short) As Single

        Dim eunits As Single

        Try

            If hexval Then
                If Not display_triggers_in_secondary_units Then
                    eunits = Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib)
                Else
                    eunits = Math.Sqrt(hexval / f32k) * (5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary)
                End If
            Else
                eunits = 0
            End If
            Return eunits

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " hex2eunitsVolts3 exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Inverse of hex2eunitsVolts3: (volts / 5 * calib)^2 * f32k, using secondary in secondary
    ''' units, saturating at 32767 so the result always fits a Short. Zero input gives 0, and a
    ''' negative entry encodes the same as its magnitude because it is squared.
    ''' </summary>
    Private Function eunits2hexVolts3(ByVal eunits As Double, ByVal sig_index As UShort) As UShort

        Dim eunitsI As Single
        Dim hexval As UShort

        Try

            If eunits Then
                If Not display_triggers_in_secondary_units Then
                    eunitsI = eunits / 5 * dataDescriptor.sigrec(sig_index).vdata.asets.calib
                Else
                    eunitsI = eunits / 5 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary
                End If
                eunitsI *= eunitsI
                eunitsI *= f32k
                If eunitsI > 32767 Then
                    hexval = CUShort(32767)
                Else
                    hexval = CUShort(eunitsI)
                End If
            Else
                hexval = 0
            End If
            Return hexval

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " eunits2hexVolts3 exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Encoding and then decoding snaps a voltage to the value the stored integer can represent, so
    ''' the displays match what a save would keep.
    ''' </summary>
    Private Function d_to_ui_to_dVolts3(ByVal value As Double, ByVal sig_index As UShort) As Double

        Dim hexval As UInt16

        Try

            hexval = eunits2hexVolts3(value, sig_index)

            Return hex2eunitsVolts3(hexval, sig_index)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " d_to_ui_to_dVolts3 Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Decodes both inputs to volts and returns sqrt(x^2 + y^2); given the stored difference and
    ''' the low limit, this rebuilds the full high limit.
    ''' </summary>
    Private Function SquareRootOfSumVolts3(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double

        Dim x As Single
        Dim xsquared As Single
        Dim y As Single
        Dim ysquared As Single

        Try

            x = hex2eunitsVolts3(CUShort(first_value), sig_index)
            xsquared = x * x

            y = hex2eunitsVolts3(CUShort(second_value), sig_index)
            ysquared = y * y

            Return Math.Sqrt(xsquared + ysquared)
            ' assume big, complicated part of ordering belongs elsewhere

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfSumVolts3 Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns sqrt(x^2 - y^2). Both callers first raise the first value to at least the second,
    ''' and decoding rises with the stored value, so the radicand is not negative.
    ''' </summary>
    Private Function SquareRootOfDifferenceVolts3(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double

        Dim x As Single
        Dim xsquared As Single
        Dim y As Single
        Dim ysquared As Single

        Try

            x = hex2eunitsVolts3(CUShort(first_value), sig_index)
            xsquared = x * x
            y = hex2eunitsVolts3(CUShort(second_value), sig_index)

            ysquared = y * y

            Return Math.Sqrt(xsquared - ysquared)
            ' assume big, complicated part of ordering belongs elsewhere

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfDifferenceVolts3 Exception: " & ex.Message)
        End Try

    End Function

    ' this one does the counting in double instead of UI
    Private Function IntoSlowCountVolts3(ByVal abignum As Double, ByVal counter As UShort) As UShort

        Dim hold As Single

        Try

            ' sub bignum seconds gets converted into a ushort number
            hold = counter * DickScanRate
            ' The entry is divided by 1000 and multiplied by counter times the scan rate, then
            ' capped at 65535; e.g. if counter times the scan rate is 2000, an entry of 250 gives
            ' 500. CUShort rounds to the nearest whole count.
            abignum /= 1000

            ' but not bigger than a ushort ( corrected , & kluged, 09-29-04)
            hold *= abignum
            If hold > 65535 Then hold = 65535

            Return CUShort(hold)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IntoSlowCountVolts3 Exception" & ex.Message)
        End Try

    End Function

    Private Function DvBand2hexVolts3(ByVal dv_band_per As Double) As UShort

        Dim sampling_rate As Double

        Try

            ' sampling_rate is the scan rate divided by FPSF, and the stored band is (1 - (1 -
            ' p)^(2 / sampling_rate)) * f32k, so p = 0 gives 0. When FPSF is zero the function
            ' exits and returns 0.
            sampling_rate = DickScanRate
            sampling_rate /= FPSF

            If FPSF = 0 Then Exit Function '01/06/05 .................

            Return CUShort((1 - (1 - dv_band_per) ^ (2 / sampling_rate)) * f32k)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DvBand2hex Exception" & ex.Message)
        End Try

    End Function

    Private Sub Volts3Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volts3Cancel.Click
        ' The Leave handlers already wrote into avolts_3, so Cancel copies the snapshot back
        ' before closing; because the snapshot holds the combined Sbase, no rejoin is needed.
        Volts3RestoreOriginalDataValues()
        Me.Close()
        Me.Dispose()
    End Sub

    Function Volts3RestoreOriginalDataValues()

        Try

            ' The indices must match Volts3StoreOriginalDataValues exactly; index 31 restores the
            ' limiter into TempDispatX.
            avolts_3.volts_three.flt_code = temp_value(0)
            avolts_3.volts_three.phaseC.real = temp_value(1)
            avolts_3.volts_three.phaseC.imag = temp_value(2)
            avolts_3.volts_three.phaseB.real = temp_value(3)
            avolts_3.volts_three.phaseB.imag = temp_value(4)
            avolts_3.volts_three.phaseA.real = temp_value(5)
            avolts_3.volts_three.phaseA.imag = temp_value(6)
            avolts_3.volts_three.seq_zer.level = temp_value(7)
            avolts_3.volts_three.seq_zer.Count.Fbase = temp_value(8)
            avolts_3.volts_three.seq_zer.Count.Fcount = temp_value(9)
            avolts_3.volts_three.seq_neg.level = temp_value(10)
            avolts_3.volts_three.seq_neg.Count.Fbase = temp_value(11)
            avolts_3.volts_three.seq_neg.Count.Fcount = temp_value(12)
            avolts_3.volts_three.pos_seq.real = temp_value(13)
            avolts_3.volts_three.pos_seq.imag = temp_value(14)
            avolts_3.v3test.dv_factor = temp_value(15)
            avolts_3.v3test.deadvolts = temp_value(16)
            avolts_3.v3test.dv_accum11 = temp_value(17)
            avolts_3.v3test.dv_accum12 = temp_value(18)
            avolts_3.v3test.dv_accum21 = temp_value(19)
            avolts_3.v3test.dv_accum22 = temp_value(20)
            avolts_3.v3test.dv_band = temp_value(21)
            avolts_3.v3test.Vact.Fbase = temp_value(22)
            avolts_3.v3test.Vact.Fcount = temp_value(23)
            avolts_3.v3test.dv_count.Sbase = temp_value(24)
            avolts_3.v3test.dv_count.Scount = temp_value(25)
            avolts_3.v3test.dv_count.ShySter = temp_value(26)
            avolts_3.v3test.low_volt = temp_value(27)
            avolts_3.v3test.low_count.Fbase = temp_value(28)
            avolts_3.v3test.low_count.Fcount = temp_value(29)
            avolts_3.v3test.hi_volt = temp_value(30)
            TempDispatX.OpLim0 = temp_value(31)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts3StoreOriginalDataValues Exception" & ex.Message)
        End Try

    End Function

    Private Sub Volts3Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volts3xEdit.Click

        ' UndoDspStruct and SetStructFold run before the blocking editor opens, and the editor is
        ' shown modally with this dialog as its owner.
        UndoDspStruct()
        SetStructFold(4, trigger_table_index)
        c = New EditTriggerBlockingDialog
        c.ShowDialog(Me)

    End Sub

    Private Sub Volts3inputDescrTxtBox_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volts3inputDescrTxtBox.ModifiedChanged
        ' Editing the description only sets the flag; the text itself is written on Apply by
        ' Volts3InputInputDescription.
        VoltS3ApplyFlag = True
    End Sub

End Class
