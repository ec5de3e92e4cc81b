''' <summary>
''' Edits one three-phase current trigger held in the shared Amp3 and TempDispatX structures, using
''' the trigger-table row from Mdpm(iCurrentDPM).FolderIndex(my_dpm_index) and the analog signal
''' tagged on the selected AnalogTriggerLV item. On load, the row is prepared with TdispatX and
''' SetStructFold, and the phase and positive-sequence words are zeroed. Nineteen words are then
''' saved in temp_value, and the text boxes are filled by decoding the stored values. Each Leave
''' handler sets Amps3Apply, parses its box back into Amp3 or TempDispatX and redisplays it, so the
''' box shows the value after packing. Apply writes back through ReverseAmps3 and ReverseTdispatX
''' and refreshes the main form, while Cancel copies the saved words back.
''' </summary>
Public Class Amps3Dialog
    ''' <summary>
    ''' Blocking dialog created and shown modally by Amps3Edit_Click; each Edit click replaces it
    ''' with a new instance.
    ''' </summary>
    Dim BlockDialog As EditTriggerBlockingDialog
    ''' <summary>
    ''' Prepares shared state and fills the form; called from Amps3Dialog_Load. It returns True even
    ''' when a step throws, because the exception is only logged.
    ''' </summary>
    Public Function Amps3OnInitDialog() As Boolean
        Try
            If System.IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
                Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
            End If
            ' Cleared so that Amps3OnOK only closes the form unless a Leave or ModifiedChanged
            ' handler marks a change.
            Amps3Apply = False

            ' Every display and input method reads the signal from SelectedItems.Item(0), so a
            ' selection is forced here; with an empty list an exception ends initialisation and is
            ' only logged.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)  'select first item if no selected items
            End If
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Amps3DisplayInputDescription()
            Amps3DisplayMaxValue()
            ' trigger_table_index and dispatchtableindex are shared with the rest of the program
            ' and both take the same folder entry; Small_folder_index is set to the same value.
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            Small_folder_index = trigger_table_index
            ' TdispatX and SetStructFold(504, ...) run before any Amp3 or TempDispatX field is
            ' read here, so the displays and the snapshot below follow them.
            TdispatX(dispatchtableindex, 0)
            SetStructFold(504, CUShort(trigger_table_index))
            ' The six phase words and the two positive-sequence words are zeroed before the
            ' snapshot, so Cancel restores zeros and ReverseAmps3 writes zeros into words 1 to 6,
            ' 13 and 14 of the row.
            Amp3.amps_three.phaseC.real = 0
            Amp3.amps_three.phaseC.imag = 0
            Amp3.amps_three.phaseB.real = 0
            Amp3.amps_three.phaseB.imag = 0
            Amp3.amps_three.phaseA.real = 0
            Amp3.amps_three.phaseA.imag = 0
            Amp3.amps_three.pos_seq.real = 0
            Amp3.amps_three.pos_seq.imag = 0
            ' Snapshot used by Cancel; it must follow the zeroing above and come before any Leave
            ' handler can edit Amp3.
            Amps3StoreOriginalDataValues()
            Amps3DisplayNegativeSequence()
            Amps3DisplayNegativeSequenceMinDuration()
            Amps3DisplayZeroSequence()
            Amps3DisplayZeroSequenceMinDuration()
            Amps3DisplayOverTrigger()
            Amps3DisplayOverTriggerMinDuration()
            Amps3StoreOriginalDataValues()
            Amps3DisplayOpLimiter()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3OnInitDialog Exception: " & ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Shows the ident of the selected signal from dataDescriptor; Amps3InputInputDescription
    ''' writes it back.
    ''' </summary>
    Public Function Amps3DisplayInputDescription()
        Try
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Amps3InputTxtBox.Text = dataDescriptor.sigrec(sig_index).ident
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayInputDescription Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Shows the largest value the packed level format can describe for this signal: 5 divided by
    ''' the calibration or secondary factor, the same scale FunnyFloat2TriggerAmps3 uses. With a
    ''' factor of 2 the box shows 2.500.
    ''' </summary>
    Public Function Amps3DisplayMaxValue()
        Try
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Dim max_value As Double
            If Not display_triggers_in_secondary_units Then
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.calib    '(max_percent * 2 *  2.5) / Calib
            Else
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.secondary    '(max_percent * 2 *  2.5) / Calib
            End If
            Amps3MaxCalibTxtBox.Text = max_value.ToString("0.000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayMaxValue Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Decodes the packed negative-sequence level into user units, shown with two decimals.
    ''' </summary>
    Public Function Amps3DisplayNegativeSequence()
        Try
            Dim funny_float As UInt16
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Dim trigger_value As Single
            funny_float = Amp3.amps_three.seq_neg.level
            trigger_value = FunnyFloat2TriggerAmps3(funny_float, sig_index)
            Amps3NegSeqTxtBox.Text = trigger_value.ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayNegativeSequence Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Decodes a 16-bit packed level: the low 4 bits hold 16 minus an exponent E and bits 4 to 14 a
    ''' magnitude M, giving sqrt((M / 32768) / 2^E) * max_value. For 0x400F with max_value 5, E is 1
    ''' and M is 16384, so sqrt(0.5 / 2) * 5 = 2.5. Any exception is logged and the function returns
    ''' 0.
    ''' </summary>
    Private Function FunnyFloat2TriggerAmps3(ByVal funnyfloat As UInt16, ByVal sig_index As Int16) As Single
        Try
            Dim signr As UInt16
            Dim Mantissa As UInt16
            Dim Exponent As Double
            Dim User_percent As Double
            Dim max_value As Double
            If Not display_triggers_in_secondary_units Then
                ' Without signal records there is nothing to scale against, so 0 is returned; this
                ' check sits only on the primary-units branch.
                If dataDescriptor.sigrec Is Nothing Then
                    Return 0.0F
                End If
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.calib    '(max_percent * 2 *  2.5) / Calib
            Else
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.secondary    '(max_percent * 2 *  2.5) / Calib

            End If
            ' Mantissa receives the low nibble, which encodes 16 minus the exponent; a nibble of 0
            ' therefore means an exponent of 16.
            Mantissa = funnyfloat And &HF  'mask bits 15 to 04
            ' Bit 15 is masked off and never contributes; a magnitude field of 0 decodes to 0
            ' whatever the nibble holds.
            signr = funnyfloat And &H7FF0
            If signr = 0 Then
                Return 0.0F
            End If
            Exponent = 16 - Mantissa
            If Not display_triggers_in_secondary_units Then
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.calib    '(max_percent * 2 *  2.5) / Calib
            Else
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.secondary    '(max_percent * 2 *  2.5) / Calib

            End If
            ' Inverse of the squaring in Trigger2FunnyFloatAmps3: the stored magnitude is
            ' proportional to the square of the value, so the square root returns it as a fraction
            ' of max_value.
            User_percent = System.Math.Sqrt((signr / 32768.0) / 2 ^ Exponent) * max_value
            Return CType(User_percent, Single)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " FunnyFloat2TriggerAmps3 Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Shows the negative-sequence minimum duration, converted by CountExtract from its base count,
    ''' with one decimal.
    ''' </summary>
    Public Function Amps3DisplayNegativeSequenceMinDuration()
        Try
            Dim value As Single
            value = CountExtract(Amp3.amps_three.seq_neg.Count.Fbase)
            Amps3NegSeqMinDurTxtBox.Text = value.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayNegativeSequenceMinDuration Exception:" & ex.Message)
        End Try
    End Function
    Public Function Amps3DisplayZeroSequence()
        Try
            Dim funny_float As UInt16
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Dim trigger_value As Single
            funny_float = Amp3.amps_three.seq_zer.level
            trigger_value = FunnyFloat2TriggerAmps3(funny_float, sig_index)
            Amps3ZSTrigTxtBox.Text = trigger_value.ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayZeroSequence Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same conversion as the negative-sequence duration, read from seq_zer.
    ''' </summary>
    Public Function Amps3DisplayZeroSequenceMinDuration()
        Try
            Dim value As Single
            value = CountExtract(Amp3.amps_three.seq_zer.Count.Fbase)
            Amps3ZSTrigMinDurTxtBox.Text = value.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayZeroSequenceMinDuration Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' highi.level passes through Short2UShort before decoding, while the two sequence levels are
    ''' passed directly.
    ''' </summary>
    Public Function Amps3DisplayOverTrigger()
        Try
            Dim funny_float As UInt16
            Dim trigger_value As Single
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            funny_float = Short2UShort(Amp3.i3test.highi.level)
            trigger_value = FunnyFloat2TriggerAmps3(funny_float, sig_index)
            Amps3OverTrigTxtBox.Text = trigger_value.ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayOverTrigger Exception:" & ex.Message)
        End Try
    End Function
    Public Function Amps3DisplayOverTriggerMinDuration()
        Try
            Dim value As Single
            value = CountExtract(Amp3.i3test.highi.Count.Fbase)
            Amps3OverTrigMinDurTxtBox.Text = value.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayOverTriggerMinDuration Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Shows OpLim0 through CountExtract and returns True when the result is below 0.000001, the
    ''' value the form treats as a disabled trigger; after a logged exception it returns False.
    ''' </summary>
    Public Function Amps3DisplayOpLimiter() As Boolean
        Try
            Dim opLimUSec As Double
            Dim value As Double
            opLimUSec = CountExtract(TempDispatX.OpLim0)
            value = opLimUSec
            Amps3opLimiterTxtBox.Text = value.ToString("0.00")
            If opLimUSec < 0.000001 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3DisplayOpLimiter Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Commits the form to the shared structures. The description is always written; the other
    ''' fields are parsed and packed only when Amps3Apply records an edit.
    ''' </summary>
    Public Function Amps3OnOK()
        Try
            ' commit the data to latest dispatch table
            Amps3InputInputDescription()
            ' With no edits the form just closes, leaving the trigger row and the list untouched;
            ' the description has already been written above.
            If Not Amps3Apply Then
                Me.Close()
                Exit Function
            End If
            Amps3InputNegativeSequence()
            Amps3InputNegativeSequenceMinDuration()
            Amps3InputZeroSequence()
            Amps3InputZeroSequenceMinDuration()
            Amps3InputOverTrigger()
            Amps3InputOverTriggerMinDuration()
            Amps3InputOpLimiter()
            ' Each Fcount is set to its Fbase, so the row carries matching pairs in words 8 and 9,
            ' 11 and 12, 16 and 17.
            Amp3.amps_three.seq_neg.Count.Fcount = Amp3.amps_three.seq_neg.Count.Fbase
            Amp3.amps_three.seq_zer.Count.Fcount = Amp3.amps_three.seq_zer.Count.Fbase
            Amp3.i3test.highi.Count.Fcount = Amp3.i3test.highi.Count.Fbase
            ' Must run after all the Input calls, so the row receives the newly packed levels and
            ' base counts.
            ReverseAmps3(trigger_table_index)
            Dim idx As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Item(0)
            Dim it As ListViewItem = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items.Item(idx)
            it.SubItems(4).Text = CStr(CountExtract(TempDispatX.OpLim))
            Dim ol0 As Double = CountExtract(TempDispatX.OpLim0)
            ' Column 4 of the selected list row ends up showing DISABLED when OpLim0 converts
            ' below 0.000001, otherwise OpLim0 with two decimals.
            If fabs(ol0) < 0.000001 Then
                it.SubItems(4).Text = "DISABLED"
            Else
                it.SubItems(4).Text = ol0.ToString("0.00")
            End If

            ' Last step, after Amps3InputOpLimiter has set TempDispatX.OpLim0 and OpLim; it takes
            ' the same row and 0 as TdispatX did at load.
            ReverseTdispatX(trigger_table_index, 0)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3OnOK Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes the description to both signal records: as ASCII bytes in WriteData and as characters
    ''' in dataDescriptor.
    ''' </summary>
    Public Function Amps3InputInputDescription()
        Try
            Dim sig_index As Int32 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int32)   'analog signal index
            ' Encoding.ASCII turns any non-ASCII character into '?'.
            WriteData.sigrec(sig_index).ident = System.Text.Encoding.ASCII.GetBytes(Amps3InputTxtBox.Text)
            dataDescriptor.sigrec(sig_index).ident = CType(Amps3InputTxtBox.Text, Char())
            ' ReDim Preserve fixes the byte array at 30 elements, indices 0 to 29. Shorter text is
            ' padded with zero bytes and longer text is cut to 30 bytes.
            ReDim Preserve WriteData.sigrec(sig_index).ident(29)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputInputDescription Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Non-numeric text makes CType throw; the exception is logged and the stored level keeps its
    ''' old value.
    ''' </summary>
    Public Function Amps3InputNegativeSequence()
        Try
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Dim sngTemp As Double
            sngTemp = CType(Amps3NegSeqTxtBox.Text, Single)
            Amp3.amps_three.seq_neg.level = Trigger2FunnyFloatAmps3(sngTemp, sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputNegativeSequence Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Packs a user value into the 16-bit level format that FunnyFloat2TriggerAmps3 reads. It finds
    ''' the largest E from 16 down to 1 whose range top, sqrt((2047/2048) / 2^E) * max_value, still
    ''' reaches the value. It then stores (value / max_value)^2 * 32768 * 2^E in bits 4 to 14 and 16
    ''' - E in the low nibble. With max_value 5 and 0.5, E is 6 and 0.01 * 32768 * 64 rounds to
    ''' 20972. Masking leaves 20960, and 0x51EA decodes to about 0.4999.
    ''' </summary>
    Private Function Trigger2FunnyFloatAmps3(ByVal user_percent As Single, ByVal sig_index As UInt32) As UInt32
        Try
            Dim Fmantissa As Double
            Dim Mantissa As UInt32
            Dim Exponent As Double
            Dim max_value As Double
            ' Zero, as judged by TestFloatForZero, packs to 0, which the decoder also reads as 0.
            If TestFloatForZero(user_percent) Then
                Return 0
            End If
            If Not display_triggers_in_secondary_units Then
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.calib    '(max_percent * 2 *  2.5) / Calib
            Else
                max_value = (2.5 * 2) / dataDescriptor.sigrec(sig_index).vdata.asets.secondary    '(max_percent * 2 *  2.5) / Calib

            End If
            ' Values beyond max_value saturate to 32767 (0x7FFF): nibble 15 gives E = 1 and
            ' magnitude 32752, which decodes to about 0.7069 * max_value.
            If System.Math.Abs(user_percent) > max_value Then     'too big to represent
                Return 32767UI
            End If
            Exponent = 16
            While Exponent > 0
                ' At a given E the magnitude can reach 2047/2048 of full scale, at most 32752 of
                ' 32768, so this test keeps the packed magnitude within bits 4 to 14.
                If System.Math.Sqrt((2047.0 / 2048.0) / 2 ^ Exponent) * max_value >= user_percent Then
                    Fmantissa = (user_percent / max_value) * (user_percent / max_value)
                    Fmantissa = Fmantissa * 32768 * 2 ^ Exponent
                    Exit While
                End If
                Exponent = Exponent - 1
            End While
            ' Values above about 0.7069 * max_value fail even at E = 1 and also saturate; with
            ' max_value 5, entering 4 stores 32767 and redisplays as 3.53.
            If Exponent = 0 Then Return 32767UI
            ' Rounding happens before the low 4 bits are masked off, so those bits of the
            ' magnitude are lost; this step moves 0.5 to about 0.4999 in the example above.
            Mantissa = System.Math.Round(Fmantissa)
            ' Exponent is reused to hold the nibble 16 - E, which lies between 0 and 15 because E
            ' stays between 1 and 16.
            Exponent = 16 - System.Math.Round(Exponent)
            Exponent = CType(Exponent, UInt32) And &HFUI
            Mantissa = (Mantissa And &H7FF0) Or Exponent
            Return Mantissa
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Trigger2FunnyFloatAmps3 Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' An empty box leaves the stored base count as it is; otherwise CountMake converts the entered
    ''' duration into the base count.
    ''' </summary>
    Public Function Amps3InputNegativeSequenceMinDuration()
        Try
            If Amps3NegSeqMinDurTxtBox.Text = "" Then Exit Function
            Dim sngTemp As Double
            sngTemp = CType(Amps3NegSeqMinDurTxtBox.Text, Single)
            Amp3.amps_three.seq_neg.Count.Fbase = CountMake(sngTemp)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputNegativeSequenceMinDuration Exception:" & ex.Message)
        End Try
    End Function
    Public Function Amps3InputZeroSequence()
        Try
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Dim sngTemp As Double
            sngTemp = CType(Amps3ZSTrigTxtBox.Text, Single)
            Amp3.amps_three.seq_zer.level = Trigger2FunnyFloatAmps3(sngTemp, sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputZeroSequence Exception:" & ex.Message)
        End Try
    End Function
    Public Function Amps3InputZeroSequenceMinDuration()
        Try
            If Amps3ZSTrigMinDurTxtBox.Text = "" Then Exit Function
            Dim sngTemp As Double
            sngTemp = CType(Amps3ZSTrigMinDurTxtBox.Text, Single)
            Amp3.amps_three.seq_zer.Count.Fbase = CountMake(sngTemp)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputZeroSequenceMinDuration Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same packing as the sequence levels, written to i3test.highi.level.
    ''' </summary>
    Public Function Amps3InputOverTrigger()
        Try
            Dim sig_index As Int16 = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Int16)   'analog signal index
            Dim sngTemp As Double
            sngTemp = CType(Amps3OverTrigTxtBox.Text, Single)
            Amp3.i3test.highi.level = Trigger2FunnyFloatAmps3(sngTemp, sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputOverTrigger Exception:" & ex.Message)
        End Try
    End Function
    Public Function Amps3InputOverTriggerMinDuration()
        Try
            If Amps3OverTrigMinDurTxtBox.Text = "" Then Exit Function
            Dim sngTemp As Double
            sngTemp = CType(Amps3OverTrigMinDurTxtBox.Text, Single)
            Amp3.i3test.highi.Count.Fbase = CountMake(sngTemp)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputOverTriggerMinDuration Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Sets both OpLim0 and OpLim from the entry through CountMake and returns True when the entry
    ''' is below 0.000001. An empty box returns False without touching either field, and so does
    ''' unparsable text after logging.
    ''' </summary>
    Public Function Amps3InputOpLimiter() As Boolean
        Try
            If Amps3opLimiterTxtBox.Text = "" Then Exit Function
            Dim sngTemp As Double
            sngTemp = CType(Amps3opLimiterTxtBox.Text, Single)
            TempDispatX.OpLim0 = CountMake(sngTemp)
            TempDispatX.OpLim = TempDispatX.OpLim0
            If sngTemp < 0.000001 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3InputOpLimiter Exception:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies the trigger into 18 words of StructureFolder row trigger_table_index in a fixed
    ''' layout. Word 0 is flt_code and words 1 to 6 are the phase C, B and A pairs. Words 7 to 9 are
    ''' the zero-sequence level, base and count, 10 to 12 the negative sequence, 13 and 14 the
    ''' positive-sequence pair, and 15 to 17 the highi level, base and count.
    ''' Amps3StoreOriginalDataValues uses the same order.
    ''' </summary>
    Public Function ReverseAmps3(ByVal trigger_table_index As Short) As Object
        Try
            StructureFolder(trigger_table_index, 0) = Amp3.amps_three.flt_code
            StructureFolder(trigger_table_index, 1) = CType(Amp3.amps_three.phaseC.real, UShort)
            StructureFolder(trigger_table_index, 2) = CType(Amp3.amps_three.phaseC.imag, UShort)
            StructureFolder(trigger_table_index, 3) = CType(Amp3.amps_three.phaseB.real, UShort)
            StructureFolder(trigger_table_index, 4) = CType(Amp3.amps_three.phaseB.imag, UShort)
            StructureFolder(trigger_table_index, 5) = CType(Amp3.amps_three.phaseA.real, UShort)
            StructureFolder(trigger_table_index, 6) = CType(Amp3.amps_three.phaseA.imag, UShort)
            StructureFolder(trigger_table_index, 7) = CType(Amp3.amps_three.seq_zer.level, UShort)
            StructureFolder(trigger_table_index, 8) = Amp3.amps_three.seq_zer.Count.Fbase
            StructureFolder(trigger_table_index, 9) = Amp3.amps_three.seq_zer.Count.Fcount
            StructureFolder(trigger_table_index, 10) = CType(Amp3.amps_three.seq_neg.level, UShort)
            StructureFolder(trigger_table_index, 11) = Amp3.amps_three.seq_neg.Count.Fbase
            StructureFolder(trigger_table_index, 12) = Amp3.amps_three.seq_neg.Count.Fcount
            StructureFolder(trigger_table_index, 13) = CType(Amp3.amps_three.pos_seq.real, UShort)
            StructureFolder(trigger_table_index, 14) = CType(Amp3.amps_three.pos_seq.imag, UShort)
            StructureFolder(trigger_table_index, 15) = CType(Amp3.i3test.highi.level, UShort)
            StructureFolder(trigger_table_index, 16) = Amp3.i3test.highi.Count.Fbase
            StructureFolder(trigger_table_index, 17) = Amp3.i3test.highi.Count.Fcount
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ReverseAmps3 Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Sets the help file when present and delegates to Amps3OnInitDialog.
    ''' </summary>
    Private Sub Amps3Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If System.IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
                Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
            End If
            Amps3OnInitDialog()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3Dialog_Load Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Apply handler: commits through Amps3OnOK, then runs RedoDspStruct three times and
    ''' UndoDspStruct once in this order, sets saveflag and rebuilds the main form's home list. The
    ''' HmLSelectedIndex selection is restored only when HmLSelectFlag is set, and both flags are
    ''' cleared before closing.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Amps3ApplyBtn.Click
        Try
            Amps3OnOK()
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            UndoDspStruct()
            saveflag = True
            PolyEditMainFrm.HomeListView.Items.Clear()
            PolyEditMainFrm.UpdataHomeListview()
            If HmLSelectFlag Then PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
            HmLSelectFlag = False
            Amps3Apply = False
            Me.Close()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3ApplyBtn Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the form as changed, packs the entry into seq_neg.level and redisplays it, so the user
    ''' sees the value after packing rather than what was typed.
    ''' </summary>
    Private Sub Amps3NegSeqTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3NegSeqTxtBox.Leave
        Try
            Amps3Apply = True
            Amps3InputNegativeSequence()
            Amps3DisplayNegativeSequence()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3NegSeqTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The box is rewritten from the stored base count, so it shows the duration after the
    ''' CountMake and CountExtract round trip.
    ''' </summary>
    Private Sub Amps3NegSeqMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3NegSeqMinDurTxtBox.Leave
        Try
            Amps3Apply = True
            Amps3InputNegativeSequenceMinDuration()
            Amps3DisplayNegativeSequenceMinDuration()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3NegSeqMinDurTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the negative-sequence level, using seq_zer.level.
    ''' </summary>
    Private Sub Amps3ZSTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3ZSTrigTxtBox.Leave
        Try
            Amps3Apply = True
            Amps3InputZeroSequence()
            Amps3DisplayZeroSequence()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3ZSTrigTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    Private Sub Amps3ZSTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3ZSTrigMinDurTxtBox.Leave
        Try
            Amps3Apply = True
            Amps3InputZeroSequenceMinDuration()
            Amps3DisplayZeroSequenceMinDuration()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3ZSTrigMinDurTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, using i3test.highi.level and its Short2UShort display path.
    ''' </summary>
    Private Sub Amps3OverTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3OverTrigTxtBox.Leave
        Try
            Amps3Apply = True
            Amps3InputOverTrigger()
            Amps3DisplayOverTrigger()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3OverTrigTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    Private Sub Amps3OverTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3OverTrigMinDurTxtBox.Leave
        Try
            Amps3Apply = True
            Amps3InputOverTriggerMinDuration()
            Amps3DisplayOverTriggerMinDuration()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3OverTrigTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Goes through AMPS3InputOpLimiterDisplayOperationLimiter so that a zero entry asks for
    ''' confirmation.
    ''' </summary>
    Private Sub Amps3opLimiterTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3opLimiterTxtBox.Leave
        Try
            Amps3Apply = True
            AMPS3InputOpLimiterDisplayOperationLimiter(CUShort(trigger_table_index))
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3opLimiterTxtBox_Leave Exception:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the op limiter box. When the entry is below 0.000001 the user is asked about
    ''' disabling the trigger, and answering No puts back the previous OpLim0. The box is then
    ''' redisplayed from OpLim0.
    ''' </summary>
    Public Function AMPS3InputOpLimiterDisplayOperationLimiter(ByVal trigger_index As UInt16) As Object
        Try
            Dim oldDispatX As UInt16
            Dim DRes As Int16
            oldDispatX = TempDispatX.OpLim0
            If Amps3InputOpLimiter() Then
                ' MessageBox.Show returns a DialogResult, kept here as Int16 and compared with
                ' DialogResult.No.
                DRes = MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If DRes = DialogResult.No Then
                    TempDispatX.OpLim0 = oldDispatX
                Else
                    'disable this trigger
                End If
            End If
            Amps3DisplayOpLimiter()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditAnalogDisplayOperationLimiter Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies the load-time snapshot back into Amp3 and TempDispatX before closing, undoing the
    ''' Leave handlers' edits; nothing is written to StructureFolder.
    ''' </summary>
    Private Sub Amps3CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Amps3CancelBtn.Click
        Try
            Amps3ReStoreOriginalDataValues()
            Me.Close()
            MyBase.Dispose()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3CancelBtn_Click Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the 18 trigger words in ReverseAmps3 order, plus OpLim0 at index 18, in the shared
    ''' temp_value array.
    ''' </summary>
    Public Function Amps3StoreOriginalDataValues() As Object
        Try
            temp_value(0) = Amp3.amps_three.flt_code
            temp_value(1) = CType(Amp3.amps_three.phaseC.real, UShort)
            temp_value(2) = CType(Amp3.amps_three.phaseC.imag, UShort)
            temp_value(3) = CType(Amp3.amps_three.phaseB.real, UShort)
            temp_value(4) = CType(Amp3.amps_three.phaseB.imag, UShort)
            temp_value(5) = CType(Amp3.amps_three.phaseA.real, UShort)
            temp_value(6) = CType(Amp3.amps_three.phaseA.imag, UShort)
            temp_value(7) = CType(Amp3.amps_three.seq_zer.level, UShort)
            temp_value(8) = Amp3.amps_three.seq_zer.Count.Fbase
            temp_value(9) = Amp3.amps_three.seq_zer.Count.Fcount
            temp_value(10) = CType(Amp3.amps_three.seq_neg.level, UShort)
            temp_value(11) = Amp3.amps_three.seq_neg.Count.Fbase
            temp_value(12) = Amp3.amps_three.seq_neg.Count.Fcount
            temp_value(13) = CType(Amp3.amps_three.pos_seq.real, UShort)
            temp_value(14) = CType(Amp3.amps_three.pos_seq.imag, UShort)
            temp_value(15) = CType(Amp3.i3test.highi.level, UShort)
            temp_value(16) = Amp3.i3test.highi.Count.Fbase
            temp_value(17) = Amp3.i3test.highi.Count.Fcount
            temp_value(18) = TempDispatX.OpLim0
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3StoreOriginalDataValues Exception: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Reverse of Amps3StoreOriginalDataValues, index for index, converting the signed fields back
    ''' through Int16.
    ''' </summary>
    Public Function Amps3ReStoreOriginalDataValues() As Object
        Try
            Amp3.amps_three.flt_code = temp_value(0)
            Amp3.amps_three.phaseC.real = CType(temp_value(1), Int16)
            Amp3.amps_three.phaseC.imag = CType(temp_value(2), Int16)
            Amp3.amps_three.phaseB.real = CType(temp_value(3), Int16)
            Amp3.amps_three.phaseB.imag = CType(temp_value(4), Int16)
            Amp3.amps_three.phaseA.real = CType(temp_value(5), Int16)
            Amp3.amps_three.phaseA.imag = CType(temp_value(6), Int16)
            Amp3.amps_three.seq_zer.level = CType(temp_value(7), Int16)
            Amp3.amps_three.seq_zer.Count.Fbase = temp_value(8)
            Amp3.amps_three.seq_zer.Count.Fcount = temp_value(9)
            Amp3.amps_three.seq_neg.level = CType(temp_value(10), Int16)
            Amp3.amps_three.seq_neg.Count.Fbase = temp_value(11)
            Amp3.amps_three.seq_neg.Count.Fcount = temp_value(12)
            Amp3.amps_three.pos_seq.real = CType(temp_value(13), Int16)
            Amp3.amps_three.pos_seq.imag = CType(temp_value(14), Int16)
            Amp3.i3test.highi.level = CType(temp_value(15), Int16)
            Amp3.i3test.highi.Count.Fbase = temp_value(16)
            Amp3.i3test.highi.Count.Fcount = temp_value(17)
            TempDispatX.OpLim0 = temp_value(18)

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3StoreOriginalDataValues Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Runs UndoDspStruct and SetStructFold(504, ...) for this trigger's row. It then shows a new
    ''' EditTriggerBlockingDialog modally with this form as owner, so this form waits until it
    ''' closes.
    ''' </summary>
    Private Sub Amps3Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Amps3Edit.Click
        Try
            UndoDspStruct()
            SetStructFold(504, CUShort(trigger_table_index))
            BlockDialog = New EditTriggerBlockingDialog
            BlockDialog.ShowDialog(Me)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Amps3Edit_Click Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets Amps3Apply; the text itself is written by Amps3OnOK.
    ''' </summary>
    Private Sub Amps3InputTxtBox_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amps3InputTxtBox.ModifiedChanged
        Amps3Apply = True
    End Sub
End Class
