''' <summary>
''' Edits one voltage trigger of the selected analog signal, converting between the raw words of the
''' trigger record and the numbers shown in text boxes. Volts1OnInitDialog picks the folder index,
''' loads the record, zeroes its running accumulators and fills every box through the Volts1Display*
''' methods. Each box's Leave handler parses its text through a matching Volts1Input* method and
''' redisplays it. Apply runs Volts1ProcessUserInput, which re-parses every box, rebuilds the
''' run-time counters and writes the record back through ReverseTdispatX and ReverseVolts1. Global
''' state such as avolts_1, TempDispatX, trigger_table_index and the selected list view row is
''' shared by all of them.
''' </summary>
Public Class Volts1Dialog
    ''' <summary>
    ''' Snapshot of the record's raw words taken at open time, in the same slot order that
    ''' ReverseVolts1 writes (slots 0-18), plus the two op limiter words in slots 19 and 20.
    ''' </summary>
    Dim temp_value(21) As UShort
    Dim blockingDialog As EditTriggerBlockingDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets DialogResult before closing so a caller waiting in ShowDialog sees OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets DialogResult before closing so a caller waiting in ShowDialog sees Cancel.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    'recieves values from DSP structure
    Function Volts1OnInitDialog() As Boolean
        ' Runs from the Load handler. Sets the shared indexes, loads the trigger record, clears
        ' its accumulators and fills every box. Returns True on success; on any exception the
        ' error goes to the log and the function returns False.
        Try

            ' Every later method reads SelectedItems(0), so with nothing selected the first row is
            ' selected to keep those reads from failing.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
            End If
            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            Volts1DisplayInputDescription()
            Volts1DisplayMaxValue()
            ' Both indexes come from the same folder entry: trigger_table_index is used for the
            ' trigger record and dispatchtableindex for the dispatch entry that TdispatX loads
            ' into TempDispatX.
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            TdispatX(dispatchtableindex, 0)
            Small_folder_index = trigger_table_index

            ' Called before any avolts_1 field is touched below, so the fields cleared and read
            ' afterwards are this trigger's.
            SetStructFold(3, trigger_table_index)

            ' Accumulators and the phasor value are zeroed before the snapshot, so the record
            ' written back by ReverseVolts1 carries zeros in slots 1, 2 and 5 to 8.
            avolts_1.v1test.dv_accum11 = 0
            avolts_1.v1test.dv_accum12 = 0
            avolts_1.v1test.dv_accum21 = 0
            avolts_1.v1test.dv_accum22 = 0

            avolts_1.volts_one.Value.real = 0
            avolts_1.volts_one.Value.imag = 0


            Volts1StoreOriginalDataValues()
            ' The stored Sbase includes the hysteresis count. It is removed here so the ROC
            ' minimum duration box shows Sbase alone, and Volts1ProcessUserInput adds it back. For
            ' example, stored 300 with ShySter 50 shows a count of 250.
            avolts_1.v1test.dv_count.Sbase -= avolts_1.v1test.dv_count.ShySter

            Volts1DisplayTCVS()
            Volts1DisplayDBUL()
            Volts1DisplayRecloseHoldoff()

            Volts1DisplayROC()
            Volts1DisplayROCMinDuration()
            Volts1DisplayHysteresis()
            Volts1DisplayUnderTrigger()
            Volts1DisplayUnderTriggerMinDuration()
            Volts1DisplayOverTrigger()
            Volts1DisplayOpLimiter()
            Return True

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1OnInitDialog Exception" & ex.Message)
        End Try
    End Function

    'receives Data Base custid
    Function Volts1DisplayInputDescription()
        ' Shows the signal's stored identifier text for the selected row; the row's Tag is the
        ' signal index.
        Try

            Dim custid As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            Volts1InputDescTxt.Text = New String(dataDescriptor.sigrec(custid).ident)


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayInputDescription Exception" & ex.Message)
        End Try
    End Function

    Function Volts1DisplayMaxValue()
        ' Shows the largest value the signal can represent: 5.0 divided by the calibration factor,
        ' or by the secondary factor when triggers are shown in secondary units. This is what
        ' hex2eunitsVolts1 returns for a raw value equal to f32k.
        Try
            Dim temp_value As Double
            Dim custid As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            If Display_Triggers_in_secondary_units = False Then
                temp_value = 5.0 / dataDescriptor.sigrec(custid).vdata.asets.calib
            Else
                temp_value = 5.0 / dataDescriptor.sigrec(custid).vdata.asets.secondary
            End If

            Volts1MaxCalibrTextBox.Text = temp_value.ToString("0.000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayMaxValue Exception:" & ex.Message)
        End Try
    End Function

    'reads volatge into array
    Function Volts1StoreOriginalDataValues()
        ' Copies the record fields into temp_value and the identifier into temp_string. It runs
        ' after the accumulators were cleared, so slots 5 to 8 hold zeros.
        Try


            temp_value(0) = avolts_1.volts_one.Flt_Code
            temp_value(1) = CUShort(avolts_1.volts_one.Value.real)
            temp_value(2) = CUShort(avolts_1.volts_one.Value.imag)
            temp_value(3) = CUShort(avolts_1.v1test.dv_factor)
            temp_value(4) = CUShort(avolts_1.v1test.deadvolts)
            temp_value(5) = avolts_1.v1test.dv_accum11
            temp_value(6) = avolts_1.v1test.dv_accum12
            temp_value(7) = avolts_1.v1test.dv_accum21
            temp_value(8) = avolts_1.v1test.dv_accum22

            temp_value(9) = avolts_1.v1test.dv_band
            temp_value(10) = avolts_1.v1test.Vact.Fbase
            temp_value(11) = avolts_1.v1test.Vact.Fcount
            temp_value(12) = avolts_1.v1test.dv_count.Sbase
            temp_value(13) = avolts_1.v1test.dv_count.Scount
            temp_value(14) = avolts_1.v1test.dv_count.ShySter
            temp_value(15) = CUShort(avolts_1.v1test.low_volt)
            temp_value(16) = avolts_1.v1test.low_count.Fbase
            temp_value(17) = avolts_1.v1test.low_count.Fcount

            temp_value(18) = CUShort(avolts_1.v1test.hi_volt)
            temp_value(19) = TempDispatX.OpLim
            temp_value(20) = TempDispatX.OpLim0

            Dim customid As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            temp_string = dataDescriptor.sigrec(customid).ident


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1StoreOriginalDataValues exception" & ex.Message)
        End Try
    End Function

    Function Volts1DisplayTCVS()
        Try
            Dim fTimeConstant As Single
            ' undo_time_constant turns the stored dv_factor into the time constant in the box;
            ' Volts1InputTCVS uses MakeTimeConstant for the reverse.
            fTimeConstant = undo_time_constant(avolts_1.v1test.dv_factor)
            Volts1TimeConstantTextBox.Text = fTimeConstant.ToString("0.000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayTCVS Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayDBUL()
    Function Volts1DisplayDBUL()
        ' Shows the dead band as engineering units.
        Try
            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            Dim temp As Single
            Dim temp_dead_volts As UShort

            ' A negative Short goes through Short2UShort, so its bit pattern is kept rather than
            ' CUShort raising an overflow.
            If (avolts_1.v1test.deadvolts < 0) Then
                temp_dead_volts = Short2UShort(avolts_1.v1test.deadvolts)
            Else
                temp_dead_volts = CUShort(avolts_1.v1test.deadvolts)
            End If

            temp = hex2eunitsVolts1(temp_dead_volts, sig_index)
            Volts1DeadBandUpperTextBox.Text = temp.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayDBUL Exception" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Converts a raw squared-magnitude value to engineering units: sqrt(hexval / f32k) times 5.0
    ''' over the calibration (or secondary) factor. For example, hexval = f32k / 4 with calib 2.5
    ''' gives 0.5 * 2 = 1.0. A zero input skips the division and returns 0; on an exception the
    ''' result is 0.
    ''' </summary>
    Private Function hex2eunitsVolts1(ByVal hexval As UInteger, ByVal sig_index As Short) As Single

        Dim ret_val As Single
        Try
            ' Zero is tested first, so a zero raw value yields 0 even when the factor would make
            ' the division fail.
            If hexval <> 0 Then
                If Display_Triggers_in_secondary_units = False Then
                    ret_val = CSng(System.Math.Sqrt(hexval / f32k) * (5.0 / dataDescriptor.sigrec(sig_index).vdata.asets.calib))

                Else
                    ret_val = CSng(System.Math.Sqrt(hexval / f32k) * (5.0 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary))
                End If
            Else
                ret_val = 0.0
            End If

            hex2eunitsVolts1 = ret_val
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " hex2eunitsVolts1 exception: " & ex.Message)
        End Try
    End Function

    Function Volts1DisplayRecloseHoldoff()
        ' The reclose holdoff is stored as a count in Vact.Fbase; CountExtract converts it back,
        ' and Volts1InputRecloseHoldoff uses CountMake for the reverse.
        Try
            Dim i As Single
            i = CountExtract(avolts_1.v1test.Vact.Fbase)
            Volts1RecloseHoldOffTxtBox.Text = i.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayRecloseHoldoff exception: " & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayROC()
    Function Volts1DisplayROC()
        ' Shows the rate of change band as a percent: Hex2DvBand gives a fraction, which is
        ' multiplied by 100. A fraction of 0.125 shows as 12.50.
        Try
            Dim i As Single
            i = CSng(100.0 * Hex2DvBand(avolts_1.v1test.dv_band))
            Volts1ROCPercentTxtBox.Text = i.ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayROC Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayROCMinDuration()
    Function Volts1DisplayROCMinDuration()
        ' Sbase here already has the hysteresis removed by Volts1OnInitDialog, so the box shows
        ' only the ROC minimum duration.
        Try
            Dim i As Single
            i = FromSlowCount(avolts_1.v1test.dv_count.Sbase, FltDegLocs.VDN)
            Volts1ROCMinDurTxtBox.Text = i.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayROCMinDuration Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayHysteresis()
    Function Volts1DisplayHysteresis()
        ' The hysteresis count uses the FltDegLocs.VUP counter rate, while the ROC minimum
        ' duration uses VDN.
        Try
            Volts1HysteresisTxtBox.Text = FromSlowCount(avolts_1.v1test.dv_count.ShySter, FltDegLocs.VUP).ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayHysteresis Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayUnderTrigger()
    Function Volts1DisplayUnderTrigger()
        ' low_volt is a raw squared value, so it goes through hex2eunitsVolts1 for the under
        ' trigger level.
        Try
            Dim show_time As Single
            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            show_time = hex2eunitsVolts1(CUInt(avolts_1.v1test.low_volt), sig_index)
            Volts1UnderTriggerVoltsTextBox.Text = show_time.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayUnderTrigger Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayUnderTriggerMinDuration()
    Function Volts1DisplayUnderTriggerMinDuration()
        ' The under-trigger minimum duration is stored as a count in low_count.Fbase, converted
        ' back by CountExtract.
        Try

            Dim i As Single
            i = CountExtract(avolts_1.v1test.low_count.Fbase)
            Volts1UnderTriggerMinDurTxtBox.Text = i.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayUnderTriggerMinDuration Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1DisplayOverTrigger()
    Function Volts1DisplayOverTrigger()
        ' The record keeps hi_volt as the part above the under level in squared terms, so the over
        ' trigger shown is sqrt(hi^2 + low^2). For example, hi 4.0 and low 3.0 show 5.0. The
        ' result is round-tripped through d_to_ui_to_dVolts1, so the box shows only values the raw
        ' word can hold.
        Try

            Dim show_time As Single

            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            Dim root As Double = SquareRootOfSumVolts1(avolts_1.v1test.hi_volt, avolts_1.v1test.low_volt, sig_index)
            root = d_to_ui_to_dVolts1(root, sig_index)
            show_time = CSng(root)
            Volts1OverTriggerVoltsTxtBox.Text = show_time.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayOverTrigger Exception" & ex.Message)
        End Try
    End Function

    'Function for SquareRootOfSumVolts1(short int first_value, short int second_value, UINT sig_index)
    Private Function SquareRootOfSumVolts1(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double
        ' Returns sqrt(a^2 + b^2) of two raw values after each is converted to engineering units.
        ' On an exception the result is 0.
        Try
            Dim first_value_eunits, first_value_eunits_squared As Single
            Dim second_value_eunits, second_value_eunits_squared As Single


            first_value_eunits = hex2eunitsVolts1(CUInt(first_value), sig_index)
            first_value_eunits_squared = first_value_eunits * first_value_eunits
            second_value_eunits = hex2eunitsVolts1(CUInt(second_value), sig_index)
            second_value_eunits_squared = second_value_eunits * second_value_eunits

            Return Math.Sqrt(first_value_eunits_squared + second_value_eunits_squared)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfSumVolts1 Exception: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Converts engineering units to a raw word and back, snapping a value to the nearest
    ''' representable level. It also applies the 32767 clamp of eunits2hexVolts1.
    ''' </summary>
    Private Function d_to_ui_to_dVolts1(ByVal value As Double, ByVal sig_index As UShort) As Double
        Try

            Dim ival As UShort
            ival = eunits2hexVolts1(value, sig_index)
            Return hex2eunitsVolts1(ival, sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " d_to_ui_to_dVolts1 Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of hex2eunitsVolts1: (eunits / 5.0 * factor)^2 * f32k, with the factor chosen by the
    ''' same secondary-units flag. For example, 1.0 with calib 2.5 gives 0.25 * f32k.
    ''' </summary>
    Private Function eunits2hexVolts1(ByVal eunits As Double, ByVal sig_index As UShort) As UShort


        Try
            Dim x As Single
            Dim ret_val As UShort

            If eunits <> 0.0 Then

                If Display_Triggers_in_secondary_units = False Then
                    x = CSng(eunits / 5.0 * dataDescriptor.sigrec(sig_index).vdata.asets.calib)
                Else
                    x = CSng(eunits / 5.0 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary)
                End If
                x = (x * x * f32k)
            Else
                x = 0
            End If

            ' The result is clamped to 32767 (&H7FFF) so callers can cast it to Short without
            ' overflow.
            If x > 32767 Then
                ret_val = &H7FFF
            Else
                ret_val = CUShort(x)
            End If
            Return ret_val

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " eunits2hexVolts1 exception: " & ex.Message)
        End Try
    End Function

    ' the following function was derived from the original c program data entry
    ' will return true if the operation limiter is zero
    Function Volts1DisplayOpLimiter() As Boolean
        ' Shows the op limiter from TempDispatX.OpLim0 and returns True when it is effectively
        ' zero (below 1e-6), the case the limiter prompt calls a disabled trigger. On an exception
        ' it returns False.
        Try
            Dim show_time As Double
            Dim show_time1 As Single
            show_time = CountExtract(TempDispatX.OpLim0)
            show_time1 = CSng(show_time)
            Volts1OperationLimiterTxtBox.Text = show_time1.ToString("0.00")
            If (show_time < 0.000001) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1DisplayOpLimiter Exception" & ex.Message)
        End Try
    End Function

    Function Volts1ProcessUserInput()
        ' Applies every box to the record, rebuilds the counters and writes the record back. The
        ' under trigger is parsed before the over trigger, so Volts1InputOverTrigger subtracts the
        ' newly entered under level.
        Try

            Volts1InputInputDescription()
            Volts1InputTCVS()
            Volts1InputDBUL()
            Volts1InputRecloseHoldoff()
            Volts1InputROC()
            Volts1InputROCMinDuration()
            Volts1InputHysteresis()
            Volts1InputUnderTrigger()
            Volts1InputUnderTriggerMinDuration()
            Volts1InputOverTrigger()
            Volts1InputOpLimiter()


            ' Undoes the subtraction made at init, so the stored Sbase again includes the
            ' hysteresis. The ROC minimum duration and hysteresis inputs clamp the sum to 65535 so
            ' this addition fits.
            avolts_1.v1test.dv_count.Sbase += avolts_1.v1test.dv_count.ShySter
            ' Each running counter is reset to its new base value, so the trigger starts timing
            ' from the full edited durations.
            avolts_1.v1test.Vact.Fcount = avolts_1.v1test.Vact.Fbase
            avolts_1.v1test.dv_count.Scount = avolts_1.v1test.dv_count.Sbase
            avolts_1.v1test.low_count.Fcount = avolts_1.v1test.low_count.Fbase
            Dim indexedItem As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices(0)
            Dim lvItem As ListViewItem = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(indexedItem)
            lvItem.SubItems(4).Text = CStr(CountExtract(TempDispatX.OpLim))
            ' The row's column 4 ends up as DISABLED when OpLim0 is effectively zero, and
            ' otherwise as the limiter value with two decimals.
            Dim show_time As Double
            show_time = CountExtract(TempDispatX.OpLim0)
            If (fabs(show_time) < 0.000001) Then
                lvItem.SubItems(4).Text = "DISABLED"
            Else
                lvItem.SubItems(4).Text = show_time.ToString("0.00")
            End If

            ' Writes the dispatch entry and the trigger record back at the same index they were
            ' loaded from.
            ReverseTdispatX(trigger_table_index, 0)
            ReverseVolts1(trigger_table_index)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1ProcessUserInput Exception" & ex.Message)
        End Try
    End Function

    Function Volts1InputInputDescription()
        Try
            ' The description is stored twice: as ASCII bytes in WriteData and as characters in
            ' dataDescriptor.
            Dim index As Integer = CInt(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            WriteData.sigrec(index).ident = System.Text.Encoding.ASCII.GetBytes(Volts1InputDescTxt.Text)
            dataDescriptor.sigrec(index).ident = CType(Volts1InputDescTxt.Text, Char())
            ' Resizes the byte array to 30 elements, truncating longer text and padding shorter
            ' text with zero bytes.
            ReDim Preserve WriteData.sigrec(index).ident(29)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputInputDescription Exception" & ex.Message)
        End Try
    End Function

    Function Volts1InputTCVS()
        ' An empty box leaves dv_factor as it is. A value TestFloatForZero treats as zero stores 0
        ' without calling MakeTimeConstant.
        Try

            If (Volts1TimeConstantTextBox.Text = "") Then
                Exit Function
            End If

            Dim show_time As Single
            show_time = CSng(Volts1TimeConstantTextBox.Text)
            If (TestFloatForZero(show_time)) Then
                avolts_1.v1test.dv_factor = 0
            Else
                avolts_1.v1test.dv_factor = CShort(MakeTimeConstant(show_time))

            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputTCVS Exception" & ex.Message)
        End Try


    End Function

    Function Volts1InputDBUL()
        ' The dead band text is converted with eunits2hexVolts1, whose 32767 clamp keeps the
        ' CShort cast in range.
        Try

            Dim show_time As Double
            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            show_time = CSng(Volts1DeadBandUpperTextBox.Text)
            avolts_1.v1test.deadvolts = CShort(eunits2hexVolts1(show_time, CType(sig_index, UShort)))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputDBUL Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1RecloseHoldoff()
    Function Volts1InputRecloseHoldoff()
        ' An empty box leaves Vact.Fbase unchanged; otherwise CountMake turns the number into a
        ' count.
        Try
            Dim show_time As Single
            If (Volts1RecloseHoldOffTxtBox.Text = "") Then
                Exit Function
            End If
            show_time = CSng(Volts1RecloseHoldOffTxtBox.Text)
            avolts_1.v1test.Vact.Fbase = CountMake(show_time)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputRecloseHoldoff Exception" & ex.Message)
        End Try
    End Function

    'Function for Volts1InputROC()
    Function Volts1InputROC()
        ' The box holds a percent. Values of 100 or more store a dv_band of 0, and smaller values
        ' are converted by DvBand2hexVolts1. An empty box keeps the old value.
        Try
            If (Volts1ROCPercentTxtBox.Text = "") Then
                Exit Function
            End If
            Dim show_value As Double
            Dim show_time As Single
            show_time = CSng(Volts1ROCPercentTxtBox.Text)
            show_value = show_time / 100.0
            If show_value < 1 Then
                avolts_1.v1test.dv_band = DvBand2hexVolts1(show_value)
            Else : avolts_1.v1test.dv_band = 0
            End If


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputROC Exception" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Converts a fractional band to a raw word: (1 - (1 - p)^(2 / r)) * f32k, where r is
    ''' DickScanRate / FPSF. For example, p = 0.19 with r = 4 gives 1 - 0.9 = 0.1, so 0.1 * f32k. A
    ''' zero FPSF exits before dividing and returns 0.
    ''' </summary>
    Private Function DvBand2hexVolts1(ByVal dv_band_per As Double) As UShort
        Try
            Dim per_hour As Double

            per_hour = DickScanRate

            If (FPSF = 0) Then
                Exit Function
            End If

            per_hour = per_hour / FPSF

            Return CUShort((1.0 - (1.0 - dv_band_per) ^ (2.0 / per_hour)) * f32k)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DvBand2hexVolts1 Exception" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Parses the ROC minimum duration into Sbase without the hysteresis, which
    ''' Volts1ProcessUserInput adds later.
    ''' </summary>
    Function Volts1InputROCMinDuration()
        Try

            Dim show_value As Double
            If (Volts1ROCMinDurTxtBox.Text = "") Then
                Exit Function
            End If

            show_value = CSng(Volts1ROCMinDurTxtBox.Text)
            avolts_1.v1test.dv_count.Sbase = IntoSlowCountVolts1(show_value, FltDegLocs.VDN)
            ' Limits Sbase so that Sbase + ShySter stays within 65535. For example, with Sbase
            ' 65000 and ShySter 1000, Sbase becomes 64535.
            If (CInt(avolts_1.v1test.dv_count.Sbase) + avolts_1.v1test.dv_count.ShySter) > 65535 Then
                avolts_1.v1test.dv_count.Sbase = CUShort(65535 - avolts_1.v1test.dv_count.ShySter) 'take care of overflows
            End If


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputROCMinDuration Exception" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts a duration to a count: counter * DickScanRate * (abignum / 1000), capped at 65535.
    ''' For example, counter 2, rate 60 and 500 give 60. On an exception it returns 0.
    ''' </summary>
    Private Function IntoSlowCountVolts1(ByVal abignum As Double, ByVal counter As UShort) As UShort
        Try
            Dim big_bignum As Single = counter * DickScanRate

            abignum /= 1000.0
            big_bignum = CSng(big_bignum * abignum)
            If big_bignum > 65535 Then
                big_bignum = 65535
            End If
            Return CUShort(big_bignum)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IntoSlowCountVolts1 Exception" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Parses the hysteresis into ShySter with the VUP counter.
    ''' </summary>
    Function Volts1InputHysteresis()
        Try
            If (Volts1HysteresisTxtBox.Text = "") Then
                Exit Function
            End If

            Dim show_time As Single
            show_time = CSng(Volts1HysteresisTxtBox.Text)
            avolts_1.v1test.dv_count.ShySter = IntoSlowCountVolts1(show_time, FltDegLocs.VUP)
            ' When the sum with Sbase would pass 65535, ShySter is the value that gets reduced, so
            ' the already-set Sbase keeps its value.
            If (CInt(avolts_1.v1test.dv_count.Sbase) + avolts_1.v1test.dv_count.ShySter) > 65535 Then
                avolts_1.v1test.dv_count.ShySter = CUShort(65535 - avolts_1.v1test.dv_count.Sbase) 'take care of overflows
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputHysteresis Exception" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Changes the under level while keeping the displayed over level. The current over level is
    ''' rebuilt from the old hi and low words, and hi is then recomputed against the new low. For
    ''' example, old hi 4.0 and low 3.0 give an over of 5.0; a new under of 4.0 then gives hi =
    ''' sqrt(25 - 16) = 3.0.
    ''' </summary>
    Function Volts1InputUnderTrigger()
        Try

            Dim volt As Double
            Dim old_volt As Double
            Dim show_time As Double
            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)

            volt = SquareRootOfSumVolts1(avolts_1.v1test.hi_volt, avolts_1.v1test.low_volt, CUShort(sig_index))
            old_volt = d_to_ui_to_dVolts1(volt, CUShort(sig_index))

            show_time = CSng(Volts1UnderTriggerVoltsTextBox.Text)
            avolts_1.v1test.low_volt = CShort(eunits2hexVolts1(show_time, CType(sig_index, UShort)))
            avolts_1.v1test.hi_volt = CShort(eunits2hexVolts1(old_volt, CType(sig_index, UShort)))
            ' Raising hi to at least low keeps the difference of squares non-negative. An over
            ' level below the under level therefore becomes hi 0, so the displayed over equals the
            ' under.
            If avolts_1.v1test.hi_volt < avolts_1.v1test.low_volt Then
                avolts_1.v1test.hi_volt = avolts_1.v1test.low_volt
            End If
            If avolts_1.v1test.hi_volt <> 0 Then
                show_time = SquareRootOfDifferenceVolts1(avolts_1.v1test.hi_volt, avolts_1.v1test.low_volt, CUShort(sig_index))
                avolts_1.v1test.hi_volt = CShort(eunits2hexVolts1(show_time, CType(sig_index, UShort)))
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputUnderTrigger Exception" & ex.Message)
        End Try
    End Function

    'Function for SquareRootOfDifferenceVolts1(short int first_value, short int second_value, UINT sig_index)
    Private Function SquareRootOfDifferenceVolts1(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double
        ' Returns sqrt(a^2 - b^2) of two raw values in engineering units. Callers first raise a to
        ' at least b, so the difference is not negative. On an exception the result is 0.
        Try
            Dim first_value_eunits As Single
            Dim first_value_eunits_squared As Single
            Dim second_value_eunits As Single
            Dim second_value_eunits_squared As Single
            first_value_eunits = hex2eunitsVolts1(CUInt(first_value), sig_index)
            first_value_eunits_squared = first_value_eunits * first_value_eunits
            second_value_eunits = hex2eunitsVolts1(CUInt(second_value), sig_index)
            second_value_eunits_squared = second_value_eunits * second_value_eunits
            Return Math.Sqrt(first_value_eunits_squared - second_value_eunits_squared)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfDifferenceVolts1 Exception: " & ex.Message)
        End Try
    End Function


    Function Volts1InputUnderTriggerMinDuration()
        ' An empty box keeps the old low_count.Fbase; otherwise CountMake converts the number.
        Try
            Dim show_time As Single
            If (Volts1UnderTriggerMinDurTxtBox.Text = "") Then
                Exit Function
            End If
            show_time = CSng(Volts1UnderTriggerMinDurTxtBox.Text)
            avolts_1.v1test.low_count.Fbase = CountMake(show_time)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputUnderTriggerMinDuration Exception" & ex.Message)
        End Try
    End Function

    Function Volts1InputOverTrigger()
        ' Stores the entered over level as the part above the under level: hi = sqrt(over^2 -
        ' low^2) in engineering units. For example, over 5.0 with low 3.0 stores 4.0, which
        ' Volts1DisplayOverTrigger shows again as 5.0.
        Try

            Dim show_time As Double
            Dim sig_index As Short = CShort(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag)
            show_time = CSng(Volts1OverTriggerVoltsTxtBox.Text)
            avolts_1.v1test.hi_volt = CShort(eunits2hexVolts1(show_time, CType(sig_index, UShort)))

            If avolts_1.v1test.hi_volt < avolts_1.v1test.low_volt Then
                avolts_1.v1test.hi_volt = avolts_1.v1test.low_volt
            End If

            ' A zero hi skips the difference, which leaves it at zero.
            If avolts_1.v1test.hi_volt <> 0 Then
                show_time = SquareRootOfDifferenceVolts1(avolts_1.v1test.hi_volt, avolts_1.v1test.low_volt, CUShort(sig_index))
                avolts_1.v1test.hi_volt = CShort(eunits2hexVolts1(show_time, CUShort(sig_index)))
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputOverTrigger Exception" & ex.Message)
        End Try

    End Function

    Function Volts1InputOpLimiter() As Boolean
        ' Reloads TempDispatX for this trigger, then sets OpLim0 and OpLim to the entered limiter.
        ' Returns True when the entry is effectively zero. An empty box changes nothing and
        ' returns False.
        Try

            Dim show_time As Double
            If (Volts1OperationLimiterTxtBox.Text = "") Then
                Exit Function
            End If

            show_time = CSng(Volts1OperationLimiterTxtBox.Text)

            'after this we have values in TempDispatX structure by using My index
            TdispatX(dispatchtableindex, 0)

            TempDispatX.OpLim0 = CountMake(show_time)
            TempDispatX.OpLim = TempDispatX.OpLim0

            If (show_time < 0.000001) Then
                Return True
            End If
            Return False


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Volts1InputOpLimiter Exception" & ex.Message)
        End Try
    End Function


    Function ReverseVolts1(ByVal trigger_table_index As Short)
        ' Writes the record fields back into StructureFolder slots 0 to 18, in the same order they
        ' were snapshot at init. The op limiter lives in TempDispatX, which this method does not
        ' write.
        Try

            StructureFolder(trigger_table_index, 0) = avolts_1.volts_one.Flt_Code
            StructureFolder(trigger_table_index, 1) = CUShort(avolts_1.volts_one.Value.real)
            StructureFolder(trigger_table_index, 2) = CUShort(avolts_1.volts_one.Value.imag)
            StructureFolder(trigger_table_index, 3) = CUShort(avolts_1.v1test.dv_factor)
            ' deadvolts goes through Short2UShort, so a negative value keeps its bit pattern where
            ' CUShort would raise an overflow.
            StructureFolder(trigger_table_index, 4) = Short2UShort(avolts_1.v1test.deadvolts)
            StructureFolder(trigger_table_index, 5) = avolts_1.v1test.dv_accum11
            StructureFolder(trigger_table_index, 6) = avolts_1.v1test.dv_accum12
            StructureFolder(trigger_table_index, 7) = avolts_1.v1test.dv_accum21
            StructureFolder(trigger_table_index, 8) = avolts_1.v1test.dv_accum22
            StructureFolder(trigger_table_index, 9) = avolts_1.v1test.dv_band
            StructureFolder(trigger_table_index, 10) = avolts_1.v1test.Vact.Fbase
            StructureFolder(trigger_table_index, 11) = avolts_1.v1test.Vact.Fcount
            StructureFolder(trigger_table_index, 12) = avolts_1.v1test.dv_count.Sbase
            StructureFolder(trigger_table_index, 13) = avolts_1.v1test.dv_count.Scount
            StructureFolder(trigger_table_index, 14) = avolts_1.v1test.dv_count.ShySter
            StructureFolder(trigger_table_index, 15) = CUShort(avolts_1.v1test.low_volt)
            StructureFolder(trigger_table_index, 16) = avolts_1.v1test.low_count.Fbase
            StructureFolder(trigger_table_index, 17) = avolts_1.v1test.low_count.Fcount
            StructureFolder(trigger_table_index, 18) = CUShort(avolts_1.v1test.hi_volt)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ReverseVolts1 Exception" & ex.Message)
        End Try
    End Function


    Private Sub Volts1Dialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The help file is attached only when it sits next to the executable.
        If IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
            HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
        End If
        Volts1OnInitDialog()

    End Sub

    Private Sub Volts1ApplyBtn_Click(sender As System.Object, e As System.EventArgs) Handles Volts1ApplyBtn.Click
        ' Writes the record, then runs the Redo/Undo sequence and rebuilds the home list view. The
        ' home selection is restored only when HmLSelectFlag is set, and the flag is always
        ' cleared.
        Volts1ProcessUserInput()
        RedoDspStruct()
        RedoDspStruct()
        RedoDspStruct()
        UndoDspStruct()
        PolyEditMainFrm.HomeListView.Items.Clear()
        saveflag = True
        PolyEditMainFrm.UpdataHomeListview()

        If HmLSelectFlag Then
            PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
        End If
        HmLSelectFlag = False
        Me.Close()
        ' Volts1Apply is cleared after Apply; the Leave handlers set it again when a field is
        ' edited.
        Volts1Apply = False
    End Sub

    Private Sub Volts1TimeConstantTextBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1TimeConstantTextBox.Leave
        ' Each Leave handler parses its box into the shared structures and then redisplays it, so
        ' the box shows the value as stored after rounding or clamping.
        Volts1Apply = True
        Volts1InputTCVS()
        Volts1DisplayTCVS()
    End Sub

    Private Sub Volts1DeadBandUpperTextBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1DeadBandUpperTextBox.Leave
        Volts1Apply = True
        Volts1InputDBUL()
        Volts1DisplayDBUL()
    End Sub

    Private Sub Volts1ROCPercentTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1ROCPercentTxtBox.Leave
        Volts1Apply = True
        Volts1InputROC()
        Volts1DisplayROC()
    End Sub

    Private Sub Volts1ROCMinDurTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1ROCMinDurTxtBox.Leave
        Volts1Apply = True
        Volts1InputROCMinDuration()
        Volts1DisplayROCMinDuration()
    End Sub

    Private Sub Volts1UnderTriggerVoltsTextBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1UnderTriggerVoltsTextBox.Leave
        Volts1Apply = True
        Volts1InputUnderTrigger()
        Volts1DisplayUnderTrigger()
    End Sub

    Private Sub Volts1UnderTriggerMinDurTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1UnderTriggerMinDurTxtBox.Leave
        Volts1Apply = True
        Volts1InputUnderTriggerMinDuration()
        Volts1DisplayUnderTriggerMinDuration()
    End Sub

    Private Sub Volts1HysteresisTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1HysteresisTxtBox.Leave
        Volts1Apply = True
        Volts1InputHysteresis()
        Volts1DisplayHysteresis()
    End Sub

    Private Sub Volts1RecloseHoldOffTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1RecloseHoldOffTxtBox.Leave
        Volts1Apply = True
        Volts1InputRecloseHoldoff()
        Volts1DisplayRecloseHoldoff()
    End Sub

    Private Sub Volts1OverTriggerVoltsTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1OverTriggerVoltsTxtBox.Leave
        Volts1Apply = True
        Volts1InputOverTrigger()
        Volts1DisplayOverTrigger()
    End Sub

    Private Sub Volts1OperationLimiterTxtBox_Leave(sender As System.Object, e As System.EventArgs) Handles Volts1OperationLimiterTxtBox.Leave
        Volts1Apply = True
        ' The op limiter box goes through a handler that can ask the user before a zero limit
        ' disables the trigger.
        Volts1nputOpLimiterDisplayOperationLimiter(trigger_table_index)

    End Sub


    Function Volts1nputOpLimiterDisplayOperationLimiter(ByVal trigger_index As UShort)
        ' Remembers OpLim0, applies the box, and when the new value is zero asks for confirmation.
        ' A No answer puts back the earlier OpLim0, and the box is then redisplayed from OpLim0.
        Try

            Dim opval As UShort, doitanyway As Short

            opval = TempDispatX.OpLim0

            If Volts1InputOpLimiter() Then
                doitanyway = CShort(MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation))
                ' MessageBox.Show returns a DialogResult; its number is kept in doitanyway and
                ' compared with DialogResult.No.
                If doitanyway = DialogResult.No Then
                    TempDispatX.OpLim0 = opval
                Else
                End If
            End If

            Volts1DisplayOpLimiter()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayOperationLimiter Exception: " & ex.Message)
        End Try

    End Function

    Private Sub Volts1CancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles Volts1CancelBtn.Click
        ' Cancel closes without Volts1ProcessUserInput, so nothing the Leave handlers changed in
        ' avolts_1 is written to StructureFolder by this dialog.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Volts1Edit_Click(sender As System.Object, e As System.EventArgs) Handles Volts1Edit.Click
        ' Undoes the DSP structure, reloads this trigger's record with SetStructFold, then shows
        ' EditTriggerBlockingDialog modally over this form.
        UndoDspStruct()
        SetStructFold(3, trigger_table_index)
        blockingDialog = New EditTriggerBlockingDialog
        blockingDialog.ShowDialog(Me)
    End Sub

    Private Sub Volts1InputDescTxt_ModifiedChanged(sender As Object, e As System.EventArgs) Handles Volts1InputDescTxt.ModifiedChanged
        ' Editing the description marks the dialog as changed, as the Leave handlers do for the
        ' other boxes.
        Volts1Apply = True
    End Sub
End Class
