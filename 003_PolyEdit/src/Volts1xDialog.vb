' Edits the analog trigger for the item selected in the main form's AnalogTriggerLV. On load it
' loads the trigger's folder with TdispatX and SetStructFold, snapshots the editable words, and
' fills the text boxes by converting the stored integers to engineering units. Each box's Leave
' handler parses its text back into avolts_1x or TempDispatX, redisplays the normalized value and
' sets Volts1xApply. Apply re-reads every box, writes the record back with ReverseVOLTS1X and
' ReverseTdispatX and refreshes the main form's lists, while Cancel restores the snapshot. Voltage
' thresholds are stored as squared, scaled integers, and the over trigger is kept as a square-root
' difference from the under trigger.
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Font
Imports System.Math
Imports System.Text
''' <summary>
''' avolts_1x, TempDispatX, trigger_table_index, Volts1xApply, volts1xtemp_value and the signal
''' records are not members of this class. Edits made by the Leave handlers land in that shared
''' state at once, before Apply, and Cancel is what undoes them.
''' </summary>
Public Class Volts1xDialog

    ''' <summary>
    ''' Points the help provider at the .chm file beside the executable only when that file exists,
    ''' then loads the dialog.
    ''' </summary>
    Private Sub Volts1xDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") = True Then
                Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
            End If
            ' Cleared before Volts1xOnInitDialog so that the text the init code puts into the
            ' boxes does not count as an edit. Only the Leave handlers and
            ' InputDescTxt_ModifiedChanged set it to True again.
            Volts1xApply = False

            Volts1xOnInitDialog()
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " Volts1xDialog_Load exception : " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected trigger into the dialog, and the order matters. The signal index comes
    ''' from the list item's Tag, and the folder index is resolved and loaded with TdispatX and
    ''' SetStructFold. The two accumulators and the complex Value are then zeroed, and only after
    ''' that is the snapshot taken, so a Cancel restores those zeros. The display calls at the end
    ''' read avolts_1x and TempDispatX as the calls above left them.
    ''' </summary>
    Public Function Volts1xOnInitDialog()
        Try
            InputDescTxt.Text = ""
            Dim temp As String = Nothing

            FindFltFreqChannel()

            ' With nothing selected, the first list item is selected so that
            ' SelectedItems.Item(0), here and in every other handler, has an item. An empty list
            ' still throws at this point, and the catch logs it.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count() = 0 Then
                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
            End If
            Dim i As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Index()

            ' The item's Tag is used as the index into dataDescriptor.sigrec, not the item's
            ' position i.
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)

            temp = New String(dataDescriptor.sigrec(sig_index).ident)
            InputDescTxt.Text = temp

            AnalogMaxValue()

            ' The same folder index is kept in trigger_table_index, Small_folder_index and
            ' trigger_index. trigger_table_index is the one later passed to SetStructFold,
            ' ReverseVOLTS1X and ReverseTdispatX and stored in each box's Tag.
            trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
            Small_folder_index = trigger_table_index
            TdispatX(Mdpm(iCurrentDPM).FolderIndex(my_dpm_index), 0)

            trigger_index = trigger_table_index

            SetStructFold(&HCB, trigger_table_index)

            ' Both accumulators and the real and imaginary parts of Value are reset before the
            ' snapshot, so neither Apply nor Cancel brings back the earlier values of these four
            ' words.
            avolts_1x.v1test.dv_accum11 = 0
            avolts_1x.v1test.dv_accum12 = 0

            avolts_1x.volts_one.Value.real = 0
            avolts_1x.volts_one.Value.imag = 0

            ' Must run after the zeroing and before any Leave handler can change avolts_1x,
            ' because volts1xtemp_value is what Cancel writes back.
            Volts1xStoreOriginalDataValues()

            ' Each display call converts one stored word into text. The index argument only ends
            ' up in the box's Tag.
            AnalogDisplayTCVS(trigger_index)
            AnalogDBUL(trigger_index)
            AnalogReCloseHoldOff(CType(trigger_index, Short))
            AnalogUnderTrigger(trigger_index)
            AnalogUnderTriggerMinDuration(trigger_index)
            AnalogOverTrigger(trigger_index)
            AnalogOpLimiter(trigger_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " Volts1xOnInitDialog exception : " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shows 5.0 divided by calib, or by secondary when display_triggers_in_secondary_units is set,
    ''' which is what hex2eunitsVolts1x1 returns for a stored word equal to f32k. The quotient is
    ''' formatted to three decimals and converted back, so it is rounded: calib 2.5 shows 2 and
    ''' calib 3 shows 1.667.
    ''' </summary>
    Public Function AnalogMaxValue()
        Try
            Dim MaxCalibrValue As Double
            Dim sig_indx As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            If Not display_triggers_in_secondary_units Then

                ' With no signal records the function leaves before writing, so MaxCalibrTextBox
                ' keeps whatever it showed.
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                MaxCalibrValue = (5.0 / dataDescriptor.sigrec(sig_indx).vdata.asets.calib).ToString("0.000")

            Else

                If dataDescriptor.sigrec Is Nothing Then Exit Function
                MaxCalibrValue = (5.0 / dataDescriptor.sigrec(sig_indx).vdata.asets.secondary).ToString("0.000")
            End If
            MaxCalibrTextBox.Text = MaxCalibrValue
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogMaxValue Exception: " & Excp.Message)

        End Try
    End Function

    ''' <summary>
    ''' dv_factor holds the encoded time constant. undo_time_constant turns it into the displayed
    ''' figure with three decimals, the counterpart of the MakeTimeConstant call used when the box
    ''' is stored.
    ''' </summary>
    Public Function AnalogDisplayTCVS(ByVal trig_tbl_index As UShort)
        Try
            Dim temp As Double
            temp = undo_time_constant(CType(avolts_1x.v1test.dv_factor, UShort))
            TimeConstantTextBox.Text = temp.ToString("0.000")
            TimeConstantTextBox.Tag = trig_tbl_index

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " TCVS exception : " & Excp.Message)

        End Try
    End Function

    ''' <summary>
    ''' Shows the dead band stored in deadvolts, converted by hex2eunitsVolts1x1 into the active
    ''' units with one decimal.
    ''' </summary>
    Public Function AnalogDBUL(ByVal trig_tbl_index As UShort)
        Try
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            Dim temp As Single
            Dim tempdead As UShort
            ' A negative deadvolts goes through Short2UShort, and a non-negative one uses a plain
            ' CType.
            If avolts_1x.v1test.deadvolts < 0 Then
                tempdead = Short2UShort(avolts_1x.v1test.deadvolts)
            Else
                tempdead = CType(avolts_1x.v1test.deadvolts, UShort)
            End If
            temp = hex2eunitsVolts1x1(tempdead, sig_index)
            DeadBandUpperTextBox.Text = temp.ToString("0.0")
            DeadBandUpperTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogDBUL exception : " & Excp.Message)

        End Try
    End Function

    ''' <summary>
    ''' Converts a stored squared, scaled word to engineering units as sqrt(hexval / f32k) * 5.0 /
    ''' scale, where scale is calib or secondary depending on display_triggers_in_secondary_units.
    ''' Zero maps straight to 0. Example: with calib 2.5, a word equal to f32k gives sqrt(1) * 2 =
    ''' 2.0, and a quarter of f32k gives 0.5 * 2 = 1.0. With no signal records it returns the Single
    ''' default 0. eunits2hexVolts1x1 is its inverse apart from rounding and the 32767 cap.
    ''' </summary>
    Private Function hex2eunitsVolts1x1(ByVal hexval As UShort, ByVal sig_index As Short) As Single
        Try

            Dim temp As Single
            If hexval <> 0 Then
                If display_triggers_in_secondary_units = False Then
                    If dataDescriptor.sigrec Is Nothing Then Exit Function
                    temp = CType(Sqrt(hexval / f32k) * (5.0 / dataDescriptor.sigrec(sig_index).vdata.asets.calib), Single)
                Else
                    If dataDescriptor.sigrec Is Nothing Then Exit Function
                    temp = CType(Sqrt(hexval / f32k) * (5.0 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary), Single)
                End If
            Else
                temp = 0
            End If
            hex2eunitsVolts1x1 = temp
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " hex2eunitsVolts1x1 exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' The reclose hold-off is kept in Vact.Fbase in the encoding CountMake produces, and
    ''' CountExtract decodes it for display with one decimal.
    ''' </summary>
    Public Function AnalogReCloseHoldOff(ByVal trig_tbl_index As Short)
        Try

            RecloseHoldTextBox.Text = CountExtract(avolts_1x.v1test.Vact.Fbase).ToString("0.0")
            RecloseHoldTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogReCloseHoldOff exception : " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' The under trigger is the low_volt word converted directly, unlike the over trigger, which is
    ''' stored relative to it.
    ''' </summary>
    Public Function AnalogUnderTrigger(ByVal trig_tbl_index As UShort)
        Try
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            UnderTriggerTextBox.Text = hex2eunitsVolts1x1(CType(avolts_1x.v1test.low_volt, UShort), sig_index).ToString("0.0")
            UnderTriggerTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogUnderTrigger exception : " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' The minimum duration comes from low_count.Fbase through CountExtract, the same encoding as
    ''' the reclose hold-off.
    ''' </summary>
    Public Function AnalogUnderTriggerMinDuration(ByVal trig_tbl_index As UShort)
        Try
            UnderTriggerMinDurationTextBox.Text = CountExtract(avolts_1x.v1test.low_count.Fbase).ToString("0.0")
            UnderTriggerMinDurationTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogUnderTriggerMinDuration Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' hi_volt does not hold the over threshold itself. The threshold is sqrt(hi^2 + low^2) in
    ''' engineering units, passed through d_to_ui_to_dVolts1x1 so the box shows a value that
    ''' survives being stored. Example: under 3.0 and hi worth 4.0 display as sqrt(16 + 9) = 5.0.
    ''' </summary>
    Public Function AnalogOverTrigger(ByVal trig_tbl_index As UShort)
        Try
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            Dim temp As Single = CType(SquareRootOfSumVolts1x1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, sig_index), Single)
            temp = CType(d_to_ui_to_dVolts1x1(temp, CType(sig_index, UShort)), Single)
            OverTriggerTextBox.Text = temp.ToString("0.0")
            OverTriggerTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogOverTrigger Exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the decoded OpLim0 is below 0.000001, that is when the limit is zero. On
    ''' an exception it returns the default False.
    ''' </summary>
    Public Function AnalogOpLimiter(ByVal trig_tbl_index As UShort) As Boolean
        Try
            Dim temp As Double
            temp = CountExtract(TempDispatX.OpLim0)
            OperationLimTextBox.Text = temp.ToString("0.00")
            OperationLimTextBox.Tag = trig_tbl_index
            If temp < 0.000001 Then
                AnalogOpLimiter = True
                Exit Function
            End If
            AnalogOpLimiter = False
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " AnalogOpLimiter Exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Squares both converted values and returns the root of their sum, which rebuilds the absolute
    ''' over threshold from the relative hi_volt and the under threshold low_volt. The Short inputs
    ''' are cast to UShort before conversion.
    ''' </summary>
    Private Function SquareRootOfSumVolts1x1(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double
        Try
            Dim temp_square As Single
            Dim temp As Single
            temp = hex2eunitsVolts1x1(CType(first_value, UShort), sig_index)
            temp_square = temp * temp
            temp = hex2eunitsVolts1x1(CType(second_value, UShort), sig_index)
            temp *= temp
            temp = temp_square + temp
            SquareRootOfSumVolts1x1 = Sqrt(temp)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfSumVolts1x1 Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Round-trips a value through the stored encoding: engineering units to a rounded word capped
    ''' at 32767, then back. The result is exactly what would be displayed after saving, so a value
    ''' whose word would exceed 32767 comes back as the value of 32767.
    ''' </summary>
    Private Function d_to_ui_to_dVolts1x1(ByVal value As Double, ByVal sig_index As UShort) As Double
        Try

            Dim hexval As UShort
            hexval = eunits2hexVolts1x1(value, sig_index)
            d_to_ui_to_dVolts1x1 = hex2eunitsVolts1x1(hexval, sig_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " d_to_ui_to_dVolts1x1 Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of hex2eunitsVolts1x1: (eunits / 5.0 * scale)^2 * f32k, rounded to a whole word.
    ''' Squaring drops the sign, so -3 and 3 store the same word. Example: with calib 2.5, an input
    ''' of 2.0 gives (0.4 * 2.5)^2 = 1, times f32k. Zero input returns 0 without arithmetic.
    ''' </summary>
    Private Function eunits2hexVolts1x1(ByVal eunits As Double, ByVal sig_index As UShort) As UShort
        Try
            Dim temp As Single
            If eunits <> 0 Then
                If display_triggers_in_secondary_units = False Then
                    temp = CType(eunits / 5.0 * dataDescriptor.sigrec(sig_index).vdata.asets.calib, Single)
                Else
                    temp = CType(eunits / 5.0 * dataDescriptor.sigrec(sig_index).vdata.asets.secondary, Single)
                End If
                temp *= temp
                temp = CType(temp * f32k, Single)
                ' Results above 32767 are capped so that callers can still narrow them to Short
                ' for the v1test fields.
                If temp > 32767.0 Then
                    eunits2hexVolts1x1 = 32767
                Else
                    eunits2hexVolts1x1 = CType(temp, UShort)
                End If
            Else
                eunits2hexVolts1x1 = 0
            End If

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " eunits2hexVolts1x1 exception: " & Excp.Message)

        End Try
    End Function

    ''' <summary>
    ''' Snapshots the fourteen editable words in a fixed order. Indices 0 to 12 follow the layout
    ''' ReverseVOLTS1X writes to StructureFolder, and index 13 is TempDispatX.OpLim0.
    ''' Volts1xRestoreOriginalDataValues reads them back by the same indices, so any change to the
    ''' order must be made in all three places.
    ''' </summary>
    Public Function Volts1xStoreOriginalDataValues()
        Try

            volts1xtemp_value(0) = avolts_1x.volts_one.Flt_Code
            volts1xtemp_value(1) = CType(avolts_1x.volts_one.Value.real, UShort)
            volts1xtemp_value(2) = CType(avolts_1x.volts_one.Value.imag, UShort)
            volts1xtemp_value(3) = CType(avolts_1x.v1test.dv_factor, UShort)
            ' Signed fields are saved as UShort through Short2UShort or CType, and the restore
            ' converts them back with UShort2Short or CType.
            volts1xtemp_value(4) = Short2UShort(avolts_1x.v1test.deadvolts)
            volts1xtemp_value(5) = avolts_1x.v1test.dv_accum11
            volts1xtemp_value(6) = avolts_1x.v1test.dv_accum12
            volts1xtemp_value(7) = avolts_1x.v1test.Vact.Fbase
            volts1xtemp_value(8) = avolts_1x.v1test.Vact.Fcount
            volts1xtemp_value(9) = CType(avolts_1x.v1test.low_volt, UShort)
            volts1xtemp_value(10) = avolts_1x.v1test.low_count.Fbase
            volts1xtemp_value(11) = avolts_1x.v1test.low_count.Fcount
            volts1xtemp_value(12) = CType(avolts_1x.v1test.hi_volt, UShort)
            volts1xtemp_value(13) = TempDispatX.OpLim0

            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' sig_index here is not a local of this method, so the saved description belongs to
            ' the signal that this outside value selects, not to the list item's Tag.
            volts1xtemp_string = New String(dataDescriptor.sigrec(sig_index).ident)

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " Volts1xStoreOriginalDataValues   exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Cancel puts the snapshot back before closing, because the Leave handlers have already
    ''' written each edit into avolts_1x and TempDispatX.
    ''' </summary>
    Private Sub EditAnalogTriggerCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAnalogTriggerCancelBtn.Click
        Volts1xRestoreOriginalDataValues()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the snapshot back by the same indices it was taken with, then restores the
    ''' description in both signal record sets.
    ''' </summary>
    Public Function Volts1xRestoreOriginalDataValues()

        Try
            avolts_1x.volts_one.Flt_Code = volts1xtemp_value(0)
            avolts_1x.volts_one.Value.real = CType(volts1xtemp_value(1), Short)
            avolts_1x.volts_one.Value.imag = CType(volts1xtemp_value(2), Short)
            avolts_1x.v1test.dv_factor = CType(volts1xtemp_value(3), Short)
            avolts_1x.v1test.deadvolts = UShort2Short(volts1xtemp_value(4))
            avolts_1x.v1test.dv_accum11 = volts1xtemp_value(5)
            avolts_1x.v1test.dv_accum12 = volts1xtemp_value(6)
            avolts_1x.v1test.Vact.Fbase = volts1xtemp_value(7)
            avolts_1x.v1test.Vact.Fcount = volts1xtemp_value(8)
            avolts_1x.v1test.low_volt = CType(volts1xtemp_value(9), Short)
            avolts_1x.v1test.low_count.Fbase = volts1xtemp_value(10)
            avolts_1x.v1test.low_count.Fcount = volts1xtemp_value(11)
            avolts_1x.v1test.hi_volt = CType(volts1xtemp_value(12), Short)
            TempDispatX.OpLim0 = volts1xtemp_value(13)

            If dataDescriptor.sigrec Is Nothing Then Exit Function
            dataDescriptor.sigrec(sig_index).ident = volts1xtemp_string
            ' ASCII encoding turns any non-ASCII character into '?'. ReDim Preserve to upper bound
            ' 29 then fixes the array at 30 bytes, cutting longer text and padding shorter text
            ' with zero bytes.
            WriteData.sigrec(sig_index).ident = ASCIIEncoding.ASCII.GetBytes(volts1xtemp_string)
            ReDim Preserve WriteData.sigrec(sig_index).ident(29)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " Volts1xRestoreOriginalDataValues   exception: " & Excp.Message)
        End Try

    End Function
    ''' <summary>
    ''' Applies the edits, then rebuilds the main form's home list. The three RedoDspStruct calls
    ''' and the one UndoDspStruct run in that fixed order after Volts1xAply has written the folder
    ''' back.
    ''' </summary>
    Private Sub ApplyAnalogBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyAnalogBtn.Click
        Try
            If sender Is Nothing Then Exit Sub
            Volts1xAply()

            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            UndoDspStruct()
            Dim i As Integer

            PolyEditMainFrm.HomeListView.Items.Clear()
            PolyEditMainFrm.UpdataHomeListview()

            ' HmLSelectFlag and HmLSelectedIndex are not set in this dialog. The flag is cleared
            ' after use so that a later rebuild does not reselect the same row.
            If HmLSelectFlag = True Then
                PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
            End If
            HmLSelectFlag = False
            Me.Close()
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " ApplyAnalogBtn_Click Exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the description first, even when no other field was touched. If Volts1xApply is still
    ''' False, the dialog closes without the per-field writes, and ApplyAnalogBtn_Click closes it
    ''' again after this returns. Otherwise every box is parsed again, saveflag is set, column 4 of
    ''' the list row is updated, and the record is written back into folder trigger_table_index.
    ''' </summary>
    Public Function Volts1xAply()
        Try
            EditAnalogInputInputDescription()

            If Not Volts1xApply Then
                Me.Close()
                Exit Function
            End If

            ' These repeat the Leave-handler conversions, so a value typed into a box that never
            ' lost focus is still applied. The under trigger is applied before the over trigger so
            ' that the over difference is computed against the new low_volt.
            EditApplyInputTCVS()
            EditApplyInputDBUL()
            EditApplyInputRecloseHoldoff()
            EditApplyInputUnderTrigger()
            EditApplyInputUnderTriggerMinDuration()
            EditApplyInputOverTrigger()
            InputAnalogDisplayOpLimiter()
            saveflag = True

            Volts1xApply = False
            ' The row to update is the first selected index of AnalogTriggerLV, the row
            ' Volts1xOnInitDialog selected or read.
            Dim i As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices().Item(0)
            Dim item1 As ListViewItem = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items.Item(i)
            item1.SubItems(4).Text = CountExtract(TempDispatX.OpLim)
            ' Column 4 shows DISABLED when the decoded OpLim0 is within 0.000001 of zero, and
            ' otherwise shows the limit with two decimals. This is the same zero test
            ' AnalogOpLimiter and DisplayOpLimiter use.
            Dim temp As Double = CountExtract(TempDispatX.OpLim0)
            If fabs(temp) < 0.000001 Then
                item1.SubItems(4).Text = "DISABLED"
            Else
                item1.SubItems(4).Text = temp.ToString("0.00")
            End If
            ' Writes avolts_1x into row trigger_table_index of StructureFolder from column 0.
            ' OpLim0 and OpLim are set once more from the box before ReverseTdispatX runs.
            ReverseVOLTS1X(trigger_table_index, 0)
            InputAnalogDisplayOpLimiter()
            ReverseTdispatX(trigger_table_index, 0)
        Catch Excp As Exception

        End Try
    End Function

    ''' <summary>
    ''' Copies the box text into the WriteData record as ASCII bytes resized to 30 and into the
    ''' dataDescriptor record, indexed by the selected item's Tag. It is called on every key release
    ''' and again on Apply.
    ''' </summary>
    Public Function EditAnalogInputInputDescription()
        Try

            Dim sig_index As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            WriteData.sigrec(sig_index).ident = ASCIIEncoding.ASCII.GetBytes(InputDescTxt.Text)
            dataDescriptor.sigrec(sig_index).ident = InputDescTxt.Text

            ReDim Preserve WriteData.sigrec(sig_index).ident(29)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputInputDescription Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Apply-time twin of EditAnalogInputTCVS, re-reading the box with the same rules. An empty box
    ''' leaves dv_factor unchanged, and a value TestFloatForZero accepts as zero stores 0.
    ''' </summary>
    Public Function EditApplyInputTCVS()
        Try
            Dim temp As Double
            Dim temp_factor As Short
            If TimeConstantTextBox.Text = "" Then
                Exit Function
            End If
            ' Text that cannot be parsed, such as a lone '.', throws here; the catch logs it and
            ' dv_factor keeps its previous value.
            temp = CType(TimeConstantTextBox.Text, Single)
            If TestFloatForZero(CType(temp, Single)) Then
                avolts_1x.v1test.dv_factor = 0
                Exit Function
            End If

            temp_factor = CType(MakeTimeConstant(temp), Short)
            avolts_1x.v1test.dv_factor = temp_factor
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditApplyInputTCVS exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Apply-time twin of EditAnalogInputDBUL. An empty box becomes 0, and the text is converted
    ''' with eunits2hexVolts1x1 for the selected signal and stored in deadvolts.
    ''' </summary>
    Public Function EditApplyInputDBUL()
        Try
            Dim sig_index As Short
            Dim temp As Single
            Dim temp_float As Double

            If DeadBandUpperTextBox.Text = "" Then
                DeadBandUpperTextBox.Text = CType(0, String)
            End If

            temp_float = CType(DeadBandUpperTextBox.Text, Double)

            If temp_float > Double.MaxValue Then
                Exit Function

            End If

            ' Without a selected item there is no signal index, so the function leaves, having
            ' possibly written 0 into an empty box.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then Exit Function
            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            temp = CType(DeadBandUpperTextBox.Text, Single)
            avolts_1x.v1test.deadvolts = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditApplyInputDBUL Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Apply-time twin of EditAnalogInputRecloseHoldoff. An empty box becomes 0, and CountMake
    ''' encodes the value into Vact.Fbase, whose Fcount is copied from it later by
    ''' EditApplyInputOverTrigger.
    ''' </summary>
    Public Function EditApplyInputRecloseHoldoff()
        Try
            If RecloseHoldTextBox.Text = "" Then
                RecloseHoldTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double


            temp_float = CType(RecloseHoldTextBox.Text, Double)

            If temp_float > Double.MaxValue Then
                Exit Function

            End If
            Dim temp As Single
            temp = CType(RecloseHoldTextBox.Text, Single)
            avolts_1x.v1test.Vact.Fbase = CountMake(temp)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditApplyInputRecloseHoldoff Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Apply-time twin of EditAnalogInputUnderTrigger. Because hi_volt holds the over threshold
    ''' relative to low_volt, the current absolute over value is captured first as temp_w. The new
    ''' low_volt is then stored, and hi_volt is re-derived as the word for sqrt(over^2 - under^2),
    ''' so the over threshold the user sees stays put.
    ''' </summary>
    Public Function EditApplyInputUnderTrigger()
        Try
            If UnderTriggerTextBox.Text = "" Then
                UnderTriggerTextBox.Text = CType(0, String)
            End If

            Dim temp_float As Double

            temp_float = CType(UnderTriggerTextBox.Text, Double)

            If temp_float > Double.MaxValue Then Exit Function

            Dim temp As Double
            Dim temp_w As Double
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            ' Example: under 3.0 and hi worth 4.0 give temp_w = 5.0. A new under of 4.0 stores low
            ' for 4.0 and hi for 5.0, then hi for sqrt(25 - 16) = 3.0, which still displays as an
            ' over of 5.0.
            temp = SquareRootOfSumVolts1x1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort))
            temp_w = d_to_ui_to_dVolts1x1(temp, CType(sig_index, UShort))
            temp = CType(UnderTriggerTextBox.Text, Single)
            avolts_1x.v1test.low_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
            avolts_1x.v1test.hi_volt = UShort2Short(eunits2hexVolts1x1(temp_w, CType(sig_index, UShort)))
            ' If the new under exceeds the old over, hi is lifted to low so the difference below
            ' is zero rather than the root of a negative number. Example: old over 5.0 and new
            ' under 6.0 give hi = 0, and the over then displays as 6.0.
            If avolts_1x.v1test.hi_volt < avolts_1x.v1test.low_volt Then
                avolts_1x.v1test.hi_volt = avolts_1x.v1test.low_volt
            End If
            temp = SquareRootOfDifferenceVolts1X1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort))
            avolts_1x.v1test.hi_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditApplyInputUnderTrigger Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns sqrt(a^2 - b^2) of the two converted values, the step that turns an absolute over
    ''' threshold into the stored relative hi_volt. Callers lift first_value to at least
    ''' second_value beforehand, because Sqrt of a negative number gives NaN.
    ''' </summary>
    Private Function SquareRootOfDifferenceVolts1X1(ByVal first_value As Short, ByVal second_value As Short, ByVal sig_index As UShort) As Double
        Try
            Dim temp_square As Single
            Dim temp As Single
            temp = hex2eunitsVolts1x1(CType(first_value, UShort), sig_index)
            temp_square = temp * temp
            temp = hex2eunitsVolts1x1(CType(second_value, UShort), sig_index)
            temp *= temp
            temp = temp_square - temp
            SquareRootOfDifferenceVolts1X1 = Sqrt(temp)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " SquareRootOfDifferenceVolts1 Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Apply-time twin of EditAnalogInputUnderTriggerMinDuration. CountMake encodes the box value
    ''' into low_count.Fbase, and its Fcount is copied from Fbase in EditApplyInputOverTrigger.
    ''' </summary>
    Public Function EditApplyInputUnderTriggerMinDuration()
        Try
            Dim temp As Single
            If UnderTriggerMinDurationTextBox.Text = "" Then
                UnderTriggerMinDurationTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double
            temp_float = CType(UnderTriggerMinDurationTextBox.Text, Double)
            If temp_float > Double.MaxValue Then
                Exit Function

            End If
            temp = CType(UnderTriggerMinDurationTextBox.Text, Single)
            avolts_1x.v1test.low_count.Fbase = CountMake(temp)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditApplyInputUnderTriggerMinDuration Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Apply-time twin of EditAnalogInputOverTrigger. The typed value is the absolute over
    ''' threshold. It is converted to a word, lifted to at least low_volt, and then replaced by the
    ''' word for sqrt(over^2 - under^2). Example: over 5.0 with under 3.0 stores hi for 4.0, and an
    ''' over at or below the under leaves hi = 0.
    ''' </summary>
    Public Function EditApplyInputOverTrigger()
        Try
            If OverTriggerTextBox.Text = "" Then
                OverTriggerTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double
            temp_float = CType(OverTriggerTextBox.Text, Double)
            If temp_float > Double.MaxValue Then
                Exit Function
            End If
            Dim temp As Double
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)
            temp = CType(OverTriggerTextBox.Text, Single)
            avolts_1x.v1test.hi_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
            If avolts_1x.v1test.hi_volt < avolts_1x.v1test.low_volt Then
                avolts_1x.v1test.hi_volt = avolts_1x.v1test.low_volt
            End If
            ' With hi at zero there is nothing to subtract, so the difference step is skipped.
            If avolts_1x.v1test.hi_volt <> 0 Then
                temp = SquareRootOfDifferenceVolts1X1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort))
                avolts_1x.v1test.hi_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
            End If

            ' Both counters are reset to their base values at the end of the over-trigger step, so
            ' the Fcount words written back match the Fbase values just entered.
            avolts_1x.v1test.Vact.Fcount = avolts_1x.v1test.Vact.Fbase
            avolts_1x.v1test.low_count.Fcount = avolts_1x.v1test.low_count.Fbase
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditApplyInputOverTrigger Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Parses the OpLim box, encodes it with CountMake into OpLim0 and copies it to OpLim. Returns
    ''' True for a value below 0.000001, which callers treat as disabling the trigger. Text such as
    ''' Disabled throws in the conversion: the catch logs it, OpLim0 keeps its old value, and the
    ''' function returns False.
    ''' </summary>
    Public Function InputAnalogDisplayOpLimiter() As Boolean
        Try

            Dim temp As Single
            If OperationLimTextBox.Text = "" Then
                OperationLimTextBox.Text = CType(0, String)
            End If
            temp = CType(OperationLimTextBox.Text, Single)
            TempDispatX.OpLim0 = CountMake(temp)
            TempDispatX.OpLim = TempDispatX.OpLim0

            If temp < 0.000001 Then
                InputAnalogDisplayOpLimiter = True
                Exit Function
            End If
            InputAnalogDisplayOpLimiter = False

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " InputOpLimiter : " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the thirteen avolts_1x words into row WtLn of StructureFolder, columns secindx to
    ''' secindx + 12, in the order of indices 0 to 12 of volts1xtemp_value. Signed fields are
    ''' converted to UShort, deadvolts through Short2UShort. The callers shown pass
    ''' trigger_table_index and 0.
    ''' </summary>
    Public Function ReverseVOLTS1X(ByVal WtLn As UShort, ByVal secindx As Integer)
        Try

            If WtLn = 9 Then
                MsgBox("ReverseVOLTS1X")
            End If
            StructureFolder(WtLn, secindx) = avolts_1x.volts_one.Flt_Code
            StructureFolder(WtLn, secindx + 1) = CType(avolts_1x.volts_one.Value.real, UShort)
            StructureFolder(WtLn, secindx + 2) = CType(avolts_1x.volts_one.Value.imag, UShort)
            StructureFolder(WtLn, secindx + 3) = CType(avolts_1x.v1test.dv_factor, UShort)
            StructureFolder(WtLn, secindx + 4) = Short2UShort(avolts_1x.v1test.deadvolts)
            StructureFolder(WtLn, secindx + 5) = avolts_1x.v1test.dv_accum11
            StructureFolder(WtLn, secindx + 6) = avolts_1x.v1test.dv_accum12
            StructureFolder(WtLn, secindx + 7) = avolts_1x.v1test.Vact.Fbase
            StructureFolder(WtLn, secindx + 8) = avolts_1x.v1test.Vact.Fcount
            StructureFolder(WtLn, secindx + 9) = CType(avolts_1x.v1test.low_volt, UShort)
            StructureFolder(WtLn, secindx + 10) = avolts_1x.v1test.low_count.Fbase
            StructureFolder(WtLn, secindx + 11) = avolts_1x.v1test.low_count.Fcount
            StructureFolder(WtLn, secindx + 12) = CType(avolts_1x.v1test.hi_volt, UShort)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " ReverseVOLTS1X :: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Holds the last blocking dialog opened from this form.
    ''' </summary>
    Private blockingDialog As EditTriggerBlockingDialog

    ''' <summary>
    ''' Reloads the folder with UndoDspStruct and SetStructFold for trigger_table_index, the same
    ''' load step used at init, before opening the blocking editor. ShowDialog with this form as
    ''' owner blocks until that dialog closes.
    ''' </summary>
    Private Sub EditTrigBlockingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTrigBlockingButton.Click
        UndoDspStruct()
        SetStructFold(&HCB, trigger_table_index)
        blockingDialog = New EditTriggerBlockingDialog
        blockingDialog.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Each key release writes the description into both signal record sets and then redisplays it
    ''' from dataDescriptor, so the box always shows the stored form of the text.
    ''' </summary>
    Private Sub InputDescTxt_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InputDescTxt.KeyUp
        Try
            EditAnalogInputInputDescription()
            EditAnalogDisplayInputDescription()
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " InputDescTxt_KeyDown Exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the description back from dataDescriptor for the signal in the selected item's Tag.
    ''' </summary>
    Public Function EditAnalogDisplayInputDescription()
        Try

            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)

            InputDescTxt.Text = New String(dataDescriptor.sigrec(sig_index).ident)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayInputDescription Exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Accepts only digits, '.' (46) and backspace (8); any other key is swallowed and a message
    ''' box is shown. Every numeric box uses this filter except the under trigger, which also
    ''' accepts '-' (45).
    ''' </summary>
    Private Sub TimeConstantTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TimeConstantTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " TimeConstantTextBox exception: " & Excp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Marks the dialog as edited and turns an empty box into 0. It then stores the value into
    ''' dv_factor and redisplays it through undo_time_constant, so the box shows the value as it
    ''' will be saved, with three decimals.
    ''' </summary>
    Private Sub TimeConstantTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeConstantTextBox.Leave
        Try
            Volts1xApply = True
            If TimeConstantTextBox.Text = "" Then
                TimeConstantTextBox.Text = CType(0, String)
            End If

            EditAnalogInputTCVS(trigger_table_index)
            AnalogDisplayTCVS(trigger_table_index)

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " TimeConstantTextBox_KeyDown Exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the box into dv_factor. A value TestFloatForZero accepts as zero stores 0, and
    ''' anything else goes through MakeTimeConstant and is narrowed to Short. An unparsable entry or
    ''' an out-of-range Short throws and is logged, leaving dv_factor as it was.
    ''' </summary>
    Public Function EditAnalogInputTCVS(ByVal trigger_index)
        Try

            Dim temp As Double
            Dim temp_factor As Short
            If TimeConstantTextBox.Text = "" Then
                Exit Function
            End If
            temp = CType(TimeConstantTextBox.Text, Single)
            If TestFloatForZero(CType(temp, Single)) Then
                avolts_1x.v1test.dv_factor = 0
                Exit Function
            End If

            temp_factor = CType(MakeTimeConstant(temp), Short)
            avolts_1x.v1test.dv_factor = temp_factor
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputTCVS Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same digit, '.' and backspace filter as the time constant box.
    ''' </summary>
    Private Sub DeadBandUpperTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeadBandUpperTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " DeadBandUpperTextBox exception: " & Excp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the typed dead band into deadvolts and redisplays it converted back, so the box shows
    ''' the rounded stored value. Example: with calib 2.5, an entry of 2.0 is stored as the word for
    ''' f32k and shown again as 2.0.
    ''' </summary>
    Private Sub DeadBandUpperTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeadBandUpperTextBox.Leave
        Try
            Volts1xApply = True
            EditAnalogInputDBUL(trigger_table_index)
            EditAnalogDisplayDBUL(trigger_table_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " DeadBandUpperTextBox_Leave Exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the box, with empty becoming 0, converts it with eunits2hexVolts1x1 using the
    ''' selected signal's scale, and stores the capped word in deadvolts. The value is squared, so a
    ''' dead band twice as large stores a word four times as large.
    ''' </summary>
    Public Function EditAnalogInputDBUL(ByVal trigger_index As UShort)
        Try
            Dim sig_index As Short
            Dim temp As Single
            Dim temp_float As Double


            If DeadBandUpperTextBox.Text = "" Then
                DeadBandUpperTextBox.Text = CType(0, String)
            End If
            temp_float = CType(DeadBandUpperTextBox.Text, Double)

            If temp_float > Double.MaxValue Then
                Exit Function

            End If

            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then Exit Function
            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            temp = CType(DeadBandUpperTextBox.Text, Single)
            avolts_1x.v1test.deadvolts = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputDBUL Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Displays deadvolts with one decimal through hex2eunitsVolts1x1 using a plain CType. The
    ''' words written by EditAnalogInputDBUL are at most 32767, so they are never negative on this
    ''' path.
    ''' </summary>
    Public Function EditAnalogDisplayDBUL(ByVal trig_tbl_index As UShort)
        Try
            Dim sig_index As Short = CType(PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag, Short)

            DeadBandUpperTextBox.Text = hex2eunitsVolts1x1(CType(avolts_1x.v1test.deadvolts, UShort), sig_index).ToString("0.0")
            DeadBandUpperTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayDBUL Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same numeric key filter as the time constant box.
    ''' </summary>
    Private Sub RecloseHoldTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RecloseHoldTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " RecloseHoldTextBox exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the reclose hold-off with CountMake and redisplays it with CountExtract, so the box
    ''' shows the encoded value with one decimal.
    ''' </summary>
    Private Sub RecloseHoldTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecloseHoldTextBox.Leave
        Try
            Volts1xApply = True
            EditAnalogInputRecloseHoldoff(trigger_table_index)
            EditAnalogDisplayRecloseHoldoff(trigger_table_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " RecloseHoldTextBox_Leave Exception: " & Excp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Parses the box, with empty becoming 0, and encodes it into Vact.Fbase. Vact.Fcount is synced
    ''' to it only when the over trigger is stored.
    ''' </summary>
    Public Function EditAnalogInputRecloseHoldoff(ByVal trigger_index As UShort)
        Try
            Dim temp As Single

            If RecloseHoldTextBox.Text = "" Then
                RecloseHoldTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double

            temp_float = CType(RecloseHoldTextBox.Text, Double)

            If temp_float > Double.MaxValue Then
                Exit Function

            End If


            temp = CType(RecloseHoldTextBox.Text, Single)
            avolts_1x.v1test.Vact.Fbase = CountMake(temp)

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputRecloseHoldoff Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Display side of the reclose hold-off, reading Vact.Fbase as AnalogReCloseHoldOff does.
    ''' </summary>
    Public Function EditAnalogDisplayRecloseHoldoff(ByVal trig_tbl_index As UShort)
        Try

            RecloseHoldTextBox.Text = CountExtract(avolts_1x.v1test.Vact.Fbase).ToString("0.0")
            RecloseHoldTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayRecloseHoldoff Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Also accepts '-' (45). A negative under threshold is squared during storage, so it stores
    ''' the same word as its magnitude and redisplays as positive.
    ''' </summary>
    Private Sub UnderTriggerTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UnderTriggerTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Or (Asc(e.KeyChar) = 45) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerTextBox exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Storing the under threshold rewrites both low_volt and hi_volt. Only the under box is
    ''' redisplayed here; the over box keeps its text, and Apply re-reads it.
    ''' </summary>
    Private Sub UnderTriggerTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnderTriggerTextBox.Leave
        Try
            Volts1xApply = True
            EditAnalogInputUnderTrigger(trigger_table_index)
            EditAnalogDisplayUnderTrigger(trigger_table_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerTextBox_Leave Exception: " & Excp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Leave-time version of the under-trigger rule. It captures the current absolute over value
    ''' from hi_volt and low_volt and stores the new low_volt. It then re-derives hi_volt as the
    ''' word for sqrt(over^2 - under^2), lifting hi to low first so the root is never taken of a
    ''' negative number.
    ''' </summary>
    Public Function EditAnalogInputUnderTrigger(ByVal trigger_index As UShort)
        Try
            Dim temp As Double
            Dim temp_w As Double
            Dim sig_index As Short


            If UnderTriggerTextBox.Text = "" Then
                UnderTriggerTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double

            temp_float = CType(UnderTriggerTextBox.Text, Double)

            If temp_float > Double.MaxValue Then Exit Function

            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            temp = SquareRootOfSumVolts1x1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort))
            temp_w = d_to_ui_to_dVolts1x1(temp, CType(sig_index, UShort))
            temp = CType(UnderTriggerTextBox.Text, Single)
            avolts_1x.v1test.low_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
            avolts_1x.v1test.hi_volt = UShort2Short(eunits2hexVolts1x1(temp_w, CType(sig_index, UShort)))
            If avolts_1x.v1test.hi_volt < avolts_1x.v1test.low_volt Then
                avolts_1x.v1test.hi_volt = avolts_1x.v1test.low_volt
            End If
            temp = SquareRootOfDifferenceVolts1X1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort))
            avolts_1x.v1test.hi_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputUnderTrigger Exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Shows low_volt converted to engineering units with one decimal.
    ''' </summary>
    Public Function EditAnalogDisplayUnderTrigger(ByVal trig_tbl_index As UShort)
        Try
            Dim sig_index As Short

            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            UnderTriggerTextBox.Text = hex2eunitsVolts1x1(CType(avolts_1x.v1test.low_volt, UShort), sig_index).ToString("0.0")
            UnderTriggerTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayUnderTrigger Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same numeric key filter as the time constant box.
    ''' </summary>
    Private Sub UnderTriggerMinDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UnderTriggerMinDurationTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerMinDurationTextBox exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores and redisplays the minimum duration through CountMake and CountExtract, like the
    ''' reclose hold-off.
    ''' </summary>
    Private Sub UnderTriggerMinDurationTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnderTriggerMinDurationTextBox.Leave
        Try
            Volts1xApply = True
            EditAnalogInputUnderTriggerMinDuration(trigger_table_index)
            EditAnalogDisplayUnderTriggerMinDuration(trigger_table_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerMinDurationTextBox_Leave Exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the box, with empty becoming 0, and encodes it into low_count.Fbase. low_count.Fcount
    ''' follows it only when the over trigger is stored.
    ''' </summary>
    Public Function EditAnalogInputUnderTriggerMinDuration(ByVal trigger_index As UShort)
        Try
            Dim temp As Single

            If UnderTriggerMinDurationTextBox.Text = "" Then
                UnderTriggerMinDurationTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double
            temp_float = CType(UnderTriggerMinDurationTextBox.Text, Double)
            If temp_float > Double.MaxValue Then
                Exit Function

            End If
            temp = CType(UnderTriggerMinDurationTextBox.Text, Single)
            avolts_1x.v1test.low_count.Fbase = CountMake(temp)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputUnderTriggerMinDuration Exception: " & Excp.Message)
        End Try
    End Function
    Public Function EditAnalogDisplayUnderTriggerMinDuration(ByVal trig_tbl_index As UShort)
        Try

            UnderTriggerMinDurationTextBox.Text = CountExtract(avolts_1x.v1test.low_count.Fbase).ToString("0.0")
            UnderTriggerMinDurationTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerMinDurationTextBox_KeyDown Exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same numeric key filter as the time constant box; '-' is not accepted for the over trigger.
    ''' </summary>
    Private Sub OverTriggerTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OverTriggerTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " OverTriggerTextBox exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the over threshold as a difference from low_volt, then redisplays it rebuilt from
    ''' hi_volt and low_volt, so the box shows the rounded absolute value.
    ''' </summary>
    Private Sub OverTriggerTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverTriggerTextBox.Leave
        Try
            Volts1xApply = True
            EditAnalogInputOverTrigger(trigger_table_index)
            EditAnalogDisplayOverTrigger(trigger_table_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " OverTriggerTextBox_Leave Exception: " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The typed value is absolute and becomes hi_volt = word for sqrt(over^2 - under^2), with hi
    ''' lifted to low first. Example: under 3.0 and over 5.0 store hi for 4.0. An over of 2.0 with
    ''' under 3.0 lifts hi to low, the difference is 0 and hi becomes 0, so the over later displays
    ''' as 3.0.
    ''' </summary>
    Public Function EditAnalogInputOverTrigger(ByVal trigger_index As UShort)
        Try

            If OverTriggerTextBox.Text = "" Then
                OverTriggerTextBox.Text = CType(0, String)
            End If
            Dim temp_float As Double
            temp_float = CType(OverTriggerTextBox.Text, Double)
            If temp_float > Double.MaxValue Then
                Exit Function
            End If
            Dim temp As Double
            Dim sig_index As Short


            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            temp = CType(OverTriggerTextBox.Text, Single)
            avolts_1x.v1test.hi_volt = CType(eunits2hexVolts1x1(temp, CType(sig_index, UShort)), Short)
            If avolts_1x.v1test.hi_volt < avolts_1x.v1test.low_volt Then
                avolts_1x.v1test.hi_volt = avolts_1x.v1test.low_volt
            End If
            If avolts_1x.v1test.hi_volt <> 0 Then
                temp = SquareRootOfDifferenceVolts1X1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort))
                avolts_1x.v1test.hi_volt = UShort2Short(eunits2hexVolts1x1(temp, CType(sig_index, UShort)))
            End If

            ' Syncs both Fcount words to their Fbase values, as the apply-time version does.
            avolts_1x.v1test.Vact.Fcount = avolts_1x.v1test.Vact.Fbase
            avolts_1x.v1test.low_count.Fcount = avolts_1x.v1test.low_count.Fbase
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogInputOverTrigger Exception: " & Excp.Message)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the absolute over threshold as sqrt(hi^2 + low^2) in engineering units and passes
    ''' it through d_to_ui_to_dVolts1x1, so the box shows, with one decimal, exactly what the stored
    ''' encoding reproduces.
    ''' </summary>
    Public Function EditAnalogDisplayOverTrigger(ByVal trig_tbl_index As UShort)
        Try
            Dim temp As Single
            Dim dtemp As Single
            Dim sig_index As Short
            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Tag
            temp = CType(SquareRootOfSumVolts1x1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, CType(sig_index, UShort)), Single)
            dtemp = CType(d_to_ui_to_dVolts1x1(temp, CType(sig_index, UShort)), Single)
            OverTriggerTextBox.Text = dtemp.ToString("0.0")
            OverTriggerTextBox.Tag = trig_tbl_index
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayOverTrigger Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same numeric key filter as the time constant box.
    ''' </summary>
    Private Sub OperationLimTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OperationLimTextBox.KeyPress
        Try
            If e Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " OperationLimTextBox exception: " & Excp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the box parses the limit and, for a zero limit, asks for confirmation through
    ''' EditAnalogDisplayOperationLimiter.
    ''' </summary>
    Private Sub OperationLimTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperationLimTextBox.Leave
        Try
            Volts1xApply = True
            EditAnalogDisplayOperationLimiter(trigger_table_index)
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " OperationLimTextBox_Leave : " & Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remembers OpLim0 and lets InputAnalogDisplayOpLimiter store the new value; if that value is
    ''' zero, it asks whether to disable the trigger. No puts the remembered OpLim0 back, and Yes
    ''' writes Disabled into the box. DisplayOpLimiter then rewrites the box from OpLim0 in every
    ''' case, so after No it shows the old limit and after Yes it shows 0.00.
    ''' </summary>
    Public Function EditAnalogDisplayOperationLimiter(ByVal trigger_index As UShort)
        Try

            Dim OldOpLimitvalue As UShort = TempDispatX.OpLim0

            Dim z As Boolean

            z = InputAnalogDisplayOpLimiter()

            If z Then
                Dim msg As Short = MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If msg = vbNo Then
                    TempDispatX.OpLim0 = OldOpLimitvalue
                ElseIf msg = vbYes Then
                    EnableZeroOpLimMessage()

                End If

            End If



            DisplayOpLimiter()

        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EditAnalogDisplayOperationLimiter Exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the word Disabled into the box. InputAnalogDisplayOpLimiter cannot parse that text,
    ''' so the box must be rewritten before it is read again, which DisplayOpLimiter does right
    ''' after.
    ''' </summary>
    Public Function EnableZeroOpLimMessage()
        Try
            OperationLimTextBox.Text = "Disabled"
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " EnableZeroOpLimMessage :: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shows the decoded OpLim0 with two decimals and returns True when it is below 0.000001, the
    ''' same zero test used by AnalogOpLimiter and InputAnalogDisplayOpLimiter.
    ''' </summary>
    Public Function DisplayOpLimiter() As Boolean
        Try

            Dim temp As Double = CountExtract(TempDispatX.OpLim0)
            OperationLimTextBox.Text = temp.ToString("0.00")


            If temp < 0.000001 Then
                DisplayOpLimiter = True
                Exit Function
            End If
            DisplayOpLimiter = False
        Catch Excp As Exception
            sw.WriteLine(Now.ToString & " DisplayOpLimiter exception: " & Excp.Message)
        End Try
    End Function

    ''' <summary>
    ''' A change in the description's Modified state marks the dialog as edited, so Apply also runs
    ''' the per-field write-back and sets saveflag when only the description changed.
    ''' </summary>
    Private Sub InputDescTxt_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputDescTxt.ModifiedChanged
        Volts1xApply = True
    End Sub

End Class
