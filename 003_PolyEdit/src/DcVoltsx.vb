''' <summary>
''' Runs a modal editor for one DC-voltage analog trigger: the under and over levels, their minimum
''' durations, a smoothing time constant, an operation limiter and the input description. The
''' trigger is the row currently selected in the main form's AnalogTriggerLV list. On load,
''' VoltsxOnInitDialog resolves the folder index and fills the text boxes from the shared DcxVolt
''' and TempDispatX records, then snapshots them into temp_value. Each Leave handler parses its box
''' back into those records and redisplays the stored value. Apply writes the records back into the
''' folder tables through VoltsxOnOK and refreshes the home list. Cancel restores the snapshot.
''' </summary>
Public Class DcVoltsx
    ''' <summary>
    ''' Holds the blocking dialog opened from DcVoltsxEdit_Click.
    ''' </summary>
    Dim m As EditTriggerBlockingDialog
    ''' <summary>
    ''' Returns True only when every step completes, because an exception is logged and leaves the
    ''' result False.
    ''' </summary>
    Function VoltsxOnInitDialog() As Boolean
        Try
            Dim value As Short
            ' Clears the edit flag so that OK with no Leave or ModifiedChanged event only saves
            ' the description and closes.
            DcVoltsApply = False
            ' Selects the first row when nothing is selected, so each SelectedItems.Item(0) read
            ' below and in the Display methods has a row to use.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
            End If
            value = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            DisplayInputDescription()
            DisplayMaxValue()
            ' The folder index of the current DPM entry serves both as trigger_table_index and as
            ' dispatchtableindex; ReverseTdispatX and ReverseDcVoltsx later write back to the same
            ' trigger_table_index.
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            TdispatX(dispatchtableindex, 0)
            Small_folder_index = trigger_table_index
            SetStructFold(362, CType(trigger_table_index, UInt16))
            ' Both values are zeroed before the snapshot, so Cancel restores zeros and
            ' ReverseDcVoltsx writes zeros to words 2 and 3.
            DcxVolt.DCxvalue11 = 0
            DcxVolt.DCxvalue12 = 0
            ' The Display calls read DcxVolt and TempDispatX, so they run after TdispatX and
            ' SetStructFold.
            DisplayTCVS()
            DisplayUnderTrigger()
            DisplayUnderTriggerMinDuration()
            DisplayOverTrigger()
            DisplayOverTriggerMinDuration()
            DisplayOpLimiter()
            ' The snapshot is taken after the zeroing and display, so Cancel returns to the state
            ' as it was loaded here.
            DcVoltsXStoreOriginalDataValues()

            VoltsxOnInitDialog = True
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " VoltsxOnInitDialogException:" & exc.Message)
        End Try
    End Function


    Function DisplayInputDescription()
        Try
            Dim icurrentsel As Integer
            ' The row Tag is the signal index into dataDescriptor.sigrec, and every method in this
            ' class uses it that way.
            icurrentsel = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Integer)

            VoltsxinputDescTxtBox.Text = dataDescriptor.sigrec(icurrentsel).ident

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayInputDescription exc eption:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shows the largest value a trigger level can reach, as 5 divided by the calibration factor,
    ''' or by the secondary factor when secondary units are chosen; with calib 2 it shows 2.500.
    ''' Value2CountsVoltsx clamps entries to this same bound.
    ''' </summary>
    Function DisplayMaxValue()

        Try
            Dim iplant_index As Short
            Dim result As Double
            iplant_index = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            If display_triggers_in_secondary_units = False Then
                result = (5 / dataDescriptor.sigrec(iplant_index).vdata.asets.calib)
            Else
                result = (5 / dataDescriptor.sigrec(iplant_index).vdata.asets.secondary)
            End If
            VoltsxMaxClibrTxtBox.Text = result.ToString("0.000")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayMaxValue Exception:" & ex.Message)
        End Try
    End Function
    Function DisplayTCVS()
        Try
            Dim result As Double
            ' A DCxfct of zero is shown as 0.000 and is not passed to undo_time_constant.
            If DcxVolt.DCxfct Then
                result = undo_time_constant(CType(DcxVolt.DCxfct, Short))
            Else
                result = "    0.000"
            End If
            VoltsxTimeConstDcSmoothingTxtBox.Text = result.ToString("0.000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayTCVS Exception:" & ex.Message)
        End Try
    End Function

    Function DisplayUnderTrigger()
        Try
            Dim sigi_index As UInt16
            Dim result As Double
            Dim result_high As Double
            Dim result_low As Double
            ' The under-trigger level is stored directly in DCxlow.level as signed counts.
            sigi_index = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, UInt16)
            result_low = Counts2ValueVoltsx(DcxVolt.DCxlow.level, sigi_index)
            result = result_low

            VoltsxUnderTrigTxtBox.Text = result.ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayUnderTrigger Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Converts signed counts to a level as counts*10/(65536*factor), so 65536 counts span 10 units
    ''' over a factor of 1. With calib 1, 6554 counts give about 1.0. Zero counts, or an exception,
    ''' return 0.
    ''' </summary>
    Function Counts2ValueVoltsx(ByVal user_counts As Short, ByVal sig_index As UInt16) As Single
        Try
            Dim result As Single = 0
            If user_counts Then
                If display_triggers_in_secondary_units = False Then
                    result = (user_counts * 10) / (65536 * dataDescriptor.sigrec(sig_index).vdata.asets.calib)
                Else
                    result = (user_counts * 10) / (65536 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary)
                End If
                Counts2ValueVoltsx = result
            End If
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " Counts2Value Exception" & exc.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of Counts2ValueVoltsx. It clamps the value to plus or minus 5/factor, scales it by
    ''' 65536*factor/10, and truncates toward zero. With calib 1: 1.0 gives 6553.6 and stores 6553;
    ''' -1.5 gives -9830.4 and stores -9830; 5.0 gives 32768, which is capped at 32767.
    ''' </summary>
    Function Value2CountsVoltsx(ByVal user_value As Double, ByVal sig_index As UInt16) As Short
        Try
            Dim maxCalibrVal As Double
            Dim result As Short = 0

            If display_triggers_in_secondary_units = False Then
                ' Returns 0 when sigrec is Nothing in primary-unit mode.
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                maxCalibrVal = (5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib)
            Else
                maxCalibrVal = (5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary)
            End If

            If (user_value < (maxCalibrVal * -1)) Then
                user_value = maxCalibrVal * -1
            ElseIf (user_value > maxCalibrVal) Then
                user_value = maxCalibrVal
            End If

            ' A value of zero skips the scaling and returns 0.
            If (user_value) Then

                If display_triggers_in_secondary_units = False Then
                    user_value = user_value * (65536 * dataDescriptor.sigrec(sig_index).vdata.asets.calib) / 10
                Else
                    user_value = user_value * (65536 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary) / 10
                End If

                If (user_value > 32767) Then
                    result = 32767
                ElseIf (user_value < -32768) Then
                    result = 2048
                ElseIf (user_value < 0) Then
                    ' Ceiling for negatives and Floor for positives both round toward zero, so the
                    ' same magnitude always gives the same number of counts.
                    result = CType(Math.Ceiling(user_value), Short)
                Else
                    result = CType(Math.Floor(user_value), Short)
                End If
            End If
            Value2CountsVoltsx = result
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " Value2Counts Exception" & exc.Message)
        End Try

    End Function
    ''' <summary>
    ''' CountExtract converts the stored duration base back to the displayed duration; CountMake in
    ''' the Input methods does the reverse.
    ''' </summary>
    Function DisplayUnderTriggerMinDuration()
        Try
            Dim result As Double
            result = CountExtract(DcxVolt.DCxlow.Count.Fbase)
            VoltsxUnderTrigMinDurTxtBox.Text = result.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayUnderTriggerMinDuration Exception:" & ex.Message)
        End Try
    End Function

    Function DisplayOverTrigger()
        Try
            Dim result As Double
            Dim result_high As Double
            Dim result_low As Double
            Dim iSigi_index As Integer
            iSigi_index = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Integer)
            ' DCxhigh.level holds the gap above the under level, not the absolute over level. The
            ' over level is the sum, so under 1000 with a gap of 2000 shows 3000 counts.
            result_high = Counts2ValueVoltsx(DcxVolt.DCxhigh.level + DcxVolt.DCxlow.level, iSigi_index)
            result = result_high

            VoltsxOverTrigTxtBox.Text = result.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayOverTrigger Exception:" & ex.Message)
        End Try
    End Function

    Function DisplayOverTriggerMinDuration()
        Try
            Dim result As Double

            result = CountExtract(DcxVolt.DCxhigh.Count.Fbase)
            VoltsxOverTrigMinDurTxtBox.Text = result.ToString("0.0")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayOverTriggerMinDuration Exception:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the limiter is below 1e-6, which is the zero value that disables the
    ''' trigger.
    ''' </summary>
    Function DisplayOpLimiter() As Boolean
        Try
            Dim result As Double
            Dim result0 As Double
            result0 = CountExtract(TempDispatX.OpLim0)
            result = result0
            VoltsxOpLimiterTxtBox.Text = result.ToString("0.00")
            If result0 < 0.000001 Then
                DisplayOpLimiter = True
            Else
                DisplayOpLimiter = False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayOpLimiter Exception:" & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Saves the description first in every case. When no field was edited it only closes the form.
    ''' Otherwise it re-reads every box into DcxVolt and TempDispatX, updates the list row, and
    ''' writes both records back at trigger_table_index.
    ''' </summary>
    Function VoltsxOnOK()
        Try
            InputInputDescription()

            If DcVoltsApply = False Then
                Me.Close()
                Exit Function
            End If

            InputTCVS()
            InputUnderTrigger()
            InputUnderTriggerMinDuration()
            InputOverTrigger()
            InputOverTriggerMinDuration()
            InputOpLimiter()
            Dim index As Integer = 0
            index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Item(0)

            With PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(index)
                .SubItems(4).Text = CountExtract(TempDispatX.OpLim)
                Dim result0 As Double = CountExtract(TempDispatX.OpLim0)

                ' Column 4 of the list row shows DISABLED for a near-zero limiter, as the Leave
                ' prompt warns.
                If fabs(result0) < 0.000001 Then
                    .SubItems(4).Text = "DISABLED"
                Else
                    .SubItems(4).Text = result0.ToString("0.00")
                End If
            End With
            ReverseTdispatX(trigger_table_index, 0)
            ReverseDcVoltsx(trigger_table_index)
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " VoltsxOnOK Exception:" & exc.Message)
        End Try
    End Function


    ''' <summary>
    ''' Stores the description both as ASCII bytes in WriteData and as text in dataDescriptor.
    ''' </summary>
    Function InputInputDescription()

        Try
            Dim index As Integer
            index = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Integer)
            WriteData.sigrec(index).ident = System.Text.Encoding.ASCII.GetBytes(VoltsxinputDescTxtBox.Text)
            dataDescriptor.sigrec(index).ident = VoltsxinputDescTxtBox.Text
            ' Fixes the byte field at 30 elements (indices 0 to 29). Longer text is cut, and
            ' shorter text is padded with zero bytes.
            ReDim Preserve WriteData.sigrec(index).ident(29)
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " InputInputDescription Exception:" & exc.Message)
        End Try
    End Function

    ''' <summary>
    ''' An empty box leaves DCxfct unchanged. Non-numeric text throws and is logged, which also
    ''' leaves DCxfct unchanged.
    ''' </summary>
    Function InputTCVS()

        Try
            Dim result As Double
            If VoltsxTimeConstDcSmoothingTxtBox.Text <> "" Then
                result = CType(VoltsxTimeConstDcSmoothingTxtBox.Text, Single)
                DcxVolt.DCxfct = MakeTimeConstant(result)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputTCVS Exception:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Applies a new under level while keeping the absolute over level. An entry above the current
    ''' over level is ignored, and the redisplay then shows the old value.
    ''' </summary>
    Function InputUnderTrigger()
        Try

            Dim iSigi_index As Integer
            Dim result_under_txt As Double
            Dim result_over_txt As Double
            Dim result_under As Double
            Dim result_over As Double
            iSigi_index = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Integer)

            result_under_txt = CType(VoltsxUnderTrigTxtBox.Text, Single)

            result_over = Counts2ValueVoltsx(DcxVolt.DCxhigh.level + DcxVolt.DCxlow.level, iSigi_index)

            result_under = Counts2ValueVoltsx(DcxVolt.DCxlow.level, iSigi_index)
            If result_under_txt > result_over Then
                Exit Function
            End If
            Dim intResults As Integer
            ' The gap is computed as Integer because it must fit the signed 16-bit DCxhigh.level.
            ' For example, over 20000 counts and under -20000 counts give a gap of 40000.
            intResults = CInt(Value2CountsVoltsx(result_over, iSigi_index)) - Value2CountsVoltsx(result_under_txt, iSigi_index)
            If intResults > 32767 Then
                ' When the gap is too large, the under level is raised to over minus 32767. In the
                ' example above, low becomes -12767 and the gap becomes 32767.
                DcxVolt.DCxlow.level = CType(Value2CountsVoltsx(result_over, iSigi_index) - 32767, Short)
            Else
                DcxVolt.DCxlow.level = Value2CountsVoltsx(result_under_txt, iSigi_index)
            End If
            ' Reconverts the absolute over level and stores it again as a gap above the new under
            ' level.
            DcxVolt.DCxhigh.level = Value2CountsVoltsx(result_over, iSigi_index)
            DcxVolt.DCxhigh.level = DcxVolt.DCxhigh.level - DcxVolt.DCxlow.level

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputUnderTrigger Exception:" & ex.Message)
        End Try
    End Function

    Function InputUnderTriggerMinDuration()
        Try
            If VoltsxUnderTrigMinDurTxtBox.Text <> "" Then
                Dim result As Double
                result = CType(VoltsxUnderTrigMinDurTxtBox.Text, Single)

                DcxVolt.DCxlow.Count.Fbase = CountMake(result)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputUnderTriggerMinDuration Exception:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Applies a new over level while keeping the under level. An entry below the current under
    ''' level is ignored.
    ''' </summary>
    Function InputOverTrigger()
        Try
            Dim iSigi_index As Integer
            Dim result_under As Double
            Dim result_over As Double
            Dim result_over_txt As Double
            Dim result_under_txt As Double
            iSigi_index = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Integer)

            result_over_txt = CType(VoltsxOverTrigTxtBox.Text, Single)
            result_under = Counts2ValueVoltsx(DcxVolt.DCxhigh.level + DcxVolt.DCxlow.level, iSigi_index)

            result_under = Counts2ValueVoltsx(DcxVolt.DCxlow.level, iSigi_index)

            If result_over_txt < result_under Then
                Exit Function
            End If
            ' Both count values go through 16-bit unsigned conversions before the gap is taken; a
            ' negative Integer difference is converted with Integer2UShort.
            Dim ResultsOver As UInt16 = Short2UShort(Value2CountsVoltsx(result_over_txt, iSigi_index))
            Dim ResultsUnder As UInt16 = Short2UShort(Value2CountsVoltsx(result_under, iSigi_index))
            Dim intResults As UInt16
            If CInt(ResultsOver) - ResultsUnder < 0 Then
                intResults = Integer2UShort(CInt(ResultsOver) - ResultsUnder)
            Else
                intResults = CType(CInt(ResultsOver) - ResultsUnder, UInt16)
            End If
            If intResults > 32767 Then
                ' When the gap exceeds 32767, the over level is held at under plus 32767 counts.
                DcxVolt.DCxhigh.level = CType(Value2CountsVoltsx(result_under, iSigi_index) + 32767, Short)
            Else
                DcxVolt.DCxhigh.level = Value2CountsVoltsx(result_over_txt, iSigi_index)
            End If
            ' The under level is re-derived from its displayed value, then the high level is
            ' turned back into a gap above it.
            DcxVolt.DCxlow.level = Value2CountsVoltsx(result_under, iSigi_index)
            DcxVolt.DCxhigh.level = DcxVolt.DCxhigh.level - DcxVolt.DCxlow.level

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputOverTrigger Exception:" & ex.Message)
        End Try
    End Function


    Function InputOverTriggerMinDuration()
        Try
            If VoltsxOverTrigMinDurTxtBox.Text <> "" Then
                Dim result As Double
                result = CType(VoltsxOverTrigMinDurTxtBox.Text, Single)
                DcxVolt.DCxhigh.Count.Fbase = CountMake(result)
                ' Both current counts are reset to their base values here, and this method is the
                ' only place in the class that does so. Changing only the under duration leaves
                ' DCxlow.Count.Fcount at its earlier value.
                DcxVolt.DCxlow.Count.Fcount = DcxVolt.DCxlow.Count.Fbase
                DcxVolt.DCxhigh.Count.Fcount = DcxVolt.DCxhigh.Count.Fbase

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputOverTriggerMinDuration Exception:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets both OpLim0 and OpLim from the entered value. It returns True only when the entry is
    ''' below 1e-6, meaning zero. An empty box returns False and changes nothing.
    ''' </summary>
    Function InputOpLimiter() As Boolean
        Try
            If VoltsxOpLimiterTxtBox.Text <> "" Then
                Dim result As Double
                result = CType(VoltsxOpLimiterTxtBox.Text, Single)
                TempDispatX.OpLim0 = CountMake(result)
                TempDispatX.OpLim = TempDispatX.OpLim0

                If result < 0.000001 Then
                    InputOpLimiter = True
                Else
                    InputOpLimiter = False
                End If
            End If
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " InputOpLimiter exception:" & exc.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes DcxVolt into ten consecutive words of the StructureFolder row, in the same order that
    ''' DcVoltsXStoreOriginalDataValues uses for temp_value 0 to 9.
    ''' </summary>
    Function ReverseDcVoltsx(ByVal trigger_table_index As Short)
        Try
            StructureFolder(trigger_table_index, 0) = DcxVolt.DCxflt_code
            StructureFolder(trigger_table_index, 1) = DcxVolt.DCxfct
            StructureFolder(trigger_table_index, 2) = DcxVolt.DCxvalue11
            StructureFolder(trigger_table_index, 3) = DcxVolt.DCxvalue12
            ' A negative under level is converted with Short2UShort, since a direct conversion of
            ' a negative Short to UInt16 throws an OverflowException.
            If DcxVolt.DCxlow.level < 0 Then
                StructureFolder(trigger_table_index, 4) = Short2UShort(DcxVolt.DCxlow.level)
            Else
                StructureFolder(trigger_table_index, 4) = CType(DcxVolt.DCxlow.level, UInt16)
            End If
            StructureFolder(trigger_table_index, 5) = DcxVolt.DCxlow.Count.Fbase
            StructureFolder(trigger_table_index, 6) = DcxVolt.DCxlow.Count.Fcount
            StructureFolder(trigger_table_index, 7) = CType(DcxVolt.DCxhigh.level, UInt16)
            StructureFolder(trigger_table_index, 8) = DcxVolt.DCxhigh.Count.Fbase
            StructureFolder(trigger_table_index, 9) = DcxVolt.DCxhigh.Count.Fcount
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " ReverseDcVoltsx exception:" & exc.Message)
        End Try

    End Function

    Private Sub Voltsx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is attached only when it exists beside the executable; the dialog then
        ' loads its data in either case.
        If System.IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
            'POLY Help filename
            Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
        End If
        VoltsxOnInitDialog()
    End Sub

    ''' <summary>
    ''' Saves the trigger, runs the DspStruct redo and undo steps, marks the project as changed,
    ''' rebuilds the home list, and restores its previous selection before closing.
    ''' </summary>
    Private Sub VoltsxApplyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoltsxApplyBtn.Click
        Try
            VoltsxOnOK()
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            UndoDspStruct()
            PolyEditMainFrm.HomeListView.Items.Clear()
            saveflag = True
            PolyEditMainFrm.UpdataHomeListview()
            If (HmLSelectFlag) = True Then PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
            HmLSelectFlag = False
            Me.Close()
            ' Resets the edit flag after closing so the next open starts clean.
            DcVoltsApply = False
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " DcVoltsxApply exception:" & exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each Leave handler sets the edit flag, so OK does a full write. It then parses and
    ''' redisplays the box, so the box shows the value as stored after clamping, rounding or
    ''' rejection.
    ''' </summary>
    Private Sub VoltsxTimeConstDcSmoothingTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxTimeConstDcSmoothingTxtBox.Leave
        DcVoltsApply = True
        InputTCVS()
        DisplayTCVS()
    End Sub


    Private Sub VoltsxOverTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxOverTrigTxtBox.Leave
        DcVoltsApply = True
        InputOverTrigger()
        DisplayOverTrigger()
    End Sub

    Private Sub VoltsxOverTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxOverTrigMinDurTxtBox.Leave
        DcVoltsApply = True
        InputOverTriggerMinDuration()
        DisplayOverTriggerMinDuration()
    End Sub

    Private Sub VoltsxUnderTrigTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxUnderTrigTxtBox.Leave
        DcVoltsApply = True
        InputUnderTrigger()
        DisplayUnderTrigger()
    End Sub

    Private Sub VoltsxUnderTrigMinDurTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxUnderTrigMinDurTxtBox.Leave
        DcVoltsApply = True
        InputUnderTriggerMinDuration()
        DisplayUnderTriggerMinDuration()
    End Sub

    Private Sub VoltsxOpLimiterTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxOpLimiterTxtBox.Leave
        DcVoltsApply = True
        VoltsXnputOpLimiterDisplayOperationLimiter(CType(trigger_table_index, UInt16))
    End Sub
    ''' <summary>
    ''' Applies the limiter and asks for confirmation when the entry is zero. Answering No puts back
    ''' only OpLim0, the field that DisplayOpLimiter shows; OpLim keeps the value just entered.
    ''' </summary>
    Function VoltsXnputOpLimiterDisplayOperationLimiter(ByVal trigger_index As UInt16)
        Try
            Dim savedOpLimit As UInt16
            Dim temp_result As Short

            savedOpLimit = TempDispatX.OpLim0
            If InputOpLimiter() Then
                temp_result = CType(MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Warning), Short)
                If temp_result = DialogResult.No Then
                    TempDispatX.OpLim0 = savedOpLimit
                Else
                End If
            End If
            DisplayOpLimiter()
        Catch exc As Exception
            sw.WriteLine(Now.ToString & " Volts3nputOpLimiterDisplayOperationLimiter Exception: " & exc.Message)
        End Try

    End Function
    ''' <summary>
    ''' Restores the snapshot taken at load so edits made by the Leave handlers do not persist, then
    ''' closes and releases the form.
    ''' </summary>
    Private Sub VoltsxCanclBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoltsxCanclBtn.Click
        DcVoltsXReStoreOriginalDataValues()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Slots 0 to 9 follow the StructureFolder word order used in ReverseDcVoltsx, and slot 10
    ''' holds the limiter. DcVoltsXReStoreOriginalDataValues reads the same slots back.
    ''' </summary>
    Function DcVoltsXStoreOriginalDataValues()
        Try
            temp_value(0) = DcxVolt.DCxflt_code
            temp_value(1) = DcxVolt.DCxfct
            temp_value(2) = DcxVolt.DCxvalue11
            temp_value(3) = DcxVolt.DCxvalue12
            ' The under level is signed, so it passes through Short2UShort on the way in and
            ' UShort2Short on the way out.
            temp_value(4) = Short2UShort(DcxVolt.DCxlow.level)
            temp_value(5) = DcxVolt.DCxlow.Count.Fbase
            temp_value(6) = DcxVolt.DCxlow.Count.Fcount
            temp_value(7) = CType(DcxVolt.DCxhigh.level, UInt16)
            temp_value(8) = DcxVolt.DCxhigh.Count.Fbase
            temp_value(9) = DcxVolt.DCxhigh.Count.Fcount
            temp_value(10) = TempDispatX.OpLim0

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " StoreOriginalDataValues Exception:" & ex.Message)
        End Try
    End Function

    Function DcVoltsXReStoreOriginalDataValues()
        Try
            DcxVolt.DCxflt_code = temp_value(0)
            DcxVolt.DCxfct = temp_value(1)
            DcxVolt.DCxvalue11 = temp_value(2)
            DcxVolt.DCxvalue12 = temp_value(3)
            DcxVolt.DCxlow.level = UShort2Short(temp_value(4))
            DcxVolt.DCxlow.Count.Fbase = temp_value(5)
            DcxVolt.DCxlow.Count.Fcount = temp_value(6)
            DcxVolt.DCxhigh.level = CType(temp_value(7), Short)
            DcxVolt.DCxhigh.Count.Fbase = temp_value(8)
            DcxVolt.DCxhigh.Count.Fcount = temp_value(9)
            TempDispatX.OpLim0 = temp_value(10)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " StoreOriginalDataValues Exception:" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Refreshes the DspStruct state and folder 362 for this trigger before the blocking dialog
    ''' opens modally over this form.
    ''' </summary>
    Private Sub DcVoltsxEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcVoltsxEdit.Click
        UndoDspStruct()
        SetStructFold(362, CType(trigger_table_index, UInt16))

        m = New EditTriggerBlockingDialog
        m.ShowDialog(Me)

    End Sub

    Private Sub VoltsxinputDescTxtBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoltsxinputDescTxtBox.TextChanged

    End Sub

    ''' <summary>
    ''' Any edit to the description counts as a change, because that box has no Leave handler to set
    ''' the edit flag.
    ''' </summary>
    Private Sub VoltsxinputDescTxtBox_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoltsxinputDescTxtBox.ModifiedChanged
        DcVoltsApply = True
    End Sub
End Class
