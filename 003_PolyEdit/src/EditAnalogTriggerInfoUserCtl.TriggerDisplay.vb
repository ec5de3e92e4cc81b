' Shows the stored settings of the selected analog trigger in this control's tabs and in
' Volts1xDialog. The frequency button and the tab handler make sure a row of AnalogTriggerLV is
' selected, then call EditAnalogFreq or EditTypeGroup. These read that row and the shared
' structures flt_freq_data, flt_freq_ops, avolts_1x and TempDispatX, turn raw counts into
' engineering values with helper conversions, and write the results to text boxes. The Analog*
' methods fill Volts1xDialog and put the trigger table index in each box's Tag. Most methods catch
' their own exceptions and write them with a timestamp to sw instead of rethrowing.
Partial Public Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    Private Sub ToEditFreqTriggerBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditFreqTriggerBtn.Click
        If Not sender Is Nothing Then
            ' With nothing selected, the first row, if there is one, is selected so that the
            ' frequency tab has a trigger to show. Adding the selection also raises
            ' SelectedIndexChanged on the list.
            If AnalogTriggerLV.SelectedIndices.Count = 0 AndAlso AnalogTriggerLV.Items.Count > 0 Then
                AnalogTriggerLV.SelectedIndices.Add(0)
            End If

            ' FlipTab True moves the tab control to index 1. That raises
            ' AnalogTriggerInfoTabCtl_SelectedIndexChanged, which can call EditAnalogFreq again.
            ' On that second pass the index is already 1, so no further event is raised and the
            ' calls stop.
            EditAnalogFreq(True)
        End If
    End Sub


    Private Sub AnalogTriggerLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnalogTriggerLV.SelectedIndexChanged
        Call SelectListView()
    End Sub


    ''' <summary>
    ''' Declared without a return type, so it returns Nothing on every path. It only fills the
    ''' frequency tab's boxes from the selected row and flt_freq_data.
    ''' </summary>
    Private Function EditAnalogFreq(ByVal FlipTab As Boolean)
        Dim ItemIndex As Integer = 0
        Dim sIdent As String = Nothing

        Try
            ' With no row selected, nothing is cleared or changed, so the boxes keep their
            ' previous values.
            If AnalogTriggerLV.SelectedItems.Count = 0 Then
                Exit Function
            End If
            IdentTxt.Text = ""

            ' These four calls run in this order before any value is read, so the displays below
            ' see the structures as these calls leave them.
            Call RedoDspStruct()
            Call RedoDspStruct()
            Call RedoDspStruct()
            Call UndoDspStruct()

            ' Without a channel set as the board frequency trigger, DisplayDBUL could not index
            ' sigrec. The user is told, and the tab control goes back to index 0 before anything
            ' else is filled.
            If FindFltFreqChannel() = -1 Then
                MsgBox("You need to set the board frequency trigger to a channel")
                Me.AnalogTriggerInfoTabCtl.SelectedIndex = 0
                Exit Function
            End If

            ItemIndex = AnalogTriggerLV.SelectedItems(0).Index
            ' The row's Tag is used as the index into dataDescriptor.sigrec. New String turns that
            ' record's ident character array into text.
            sIdent = New String(dataDescriptor.sigrec(AnalogTriggerLV.SelectedItems(0).Tag).ident)
            ' Sub-item 1 of the row holds the trigger action text shown in the list.
            TriggerActionTxtbox.Text = AnalogTriggerLV.SelectedItems(0).SubItems(1).Text
            IdentTxt.Text = sIdent
            Call DisplayDBUL()
            Call DisplayRecloseHoldoff()
            Call DisplayDeviation()
            Me.MinDurationTextBox.Text = CountExtractMin(flt_freq_data.Flimit.Count.Fbase)
            Call DisplayOpLimiter1()
            ' Runs after every box is filled, so it stores the values as they are shown right now.
            Call StoreFreqTriggerValues()
            If FlipTab Then
                Me.AnalogTriggerInfoTabCtl.SelectedIndex = 1
            End If


        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ToEditFreqTriggerBtn :: " + ex.Message)
            Exit Function
        End Try

    End Function


    Public Function DisplayDBUL()
        Try

            ' freq_channel is assigned here as a side effect, and the dead band is scaled with
            ' that channel's chanl entry.
            freq_channel = FindFltFreqChannel()

            If dataDescriptor.sigrec IsNot Nothing Then
                DeadBandTextBox.Text = (hex2eunits(flt_freq_data.DeadFreq, dataDescriptor.sigrec(freq_channel).chanl)).ToString("0.0")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayDBUL exception: " + ex.Message)
            GoTo DisplayDBULExit
        End Try
DisplayDBULExit:
    End Function


    Public Function DisplayRecloseHoldoff()
        Try

            ' CountExtract turns the stored Fbase count of Fact into the reclose hold-off value,
            ' shown with one decimal.
            RecloseHoldOffTextBox.Text = (CountExtract(flt_freq_data.Fact.Fbase)).ToString("0.0")

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayRecloseHoldoff exception: " + ex.Message)
            Exit Function
        End Try
    End Function


    Public Function DisplayDeviation()
        Dim temp As Double


        Try
            ' Values outside 0 to &HFFFF go through Short2UShort, and values inside that range are
            ' cast straight to UInt16. For example, level 1000 takes the direct cast, while level
            ' -1 goes through Short2UShort.
            If (flt_freq_data.Flimit.level > &HFFFF) Or (flt_freq_data.Flimit.level < 0) Then
                temp = UndoFltFreqLim(Short2UShort(flt_freq_data.Flimit.level))
                DiviationForTriggerTextBox.Text = temp.ToString("0.000")

            Else
                temp = UndoFltFreqLim(CType(flt_freq_data.Flimit.level, UInt16))
                DiviationForTriggerTextBox.Text = temp.ToString("0.000")

            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayDeviation exception: " + ex.Message)
            Exit Function
        End Try
    End Function


    Public Function DisplayOpLimiter1() As Boolean
        ' This is a repeat but I had to add this funciton for the
        ' EditAnalgoFreq Function to work which is out of sync with alot
        ' of other functions.

        Dim freq_operations As Double


        Try

            freq_operations = CountExtract(flt_freq_ops.OpLim0)
            OperationLimiterTextBox.Text = freq_operations.ToString("0.0")
            ' A count below 0.000001 counts as zero, so True means the operation limiter is
            ' effectively off. If an exception is caught, the function returns False, the Boolean
            ' default.
            If freq_operations < 0.000001 Then
                Return True
            Else
                Return False

            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayOpLimiter exception: " + ex.Message)
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Turns a packed 16-bit frequency limit back into a frequency. The low 4 bits of thelim are a
    ''' left-shift count and the upper 12 bits are the slope bits. Returns 0 when fcnst.lng is zero
    ''' or when an exception is caught.
    ''' </summary>
    Public Function UndoFltFreqLim(ByVal thelim As UInt16) As Double

        Dim shift As UInt16
        Dim temp1, freqlim As Double
        Dim slope, fcnst As cplx


        Try
            ' fcnst.lng is read right after imag and real are set, so the result depends on how
            ' cplx relates those fields.
            fcnst.imag = FltDegLocs.Freq1
            fcnst.real = UShort2Short(FltDegLocs.Freq2)


            If fcnst.lng Then
                ' The constant is scaled by 2^32, taken through atan, times savedickscanrate and
                ' divided by TWO_PI. This gives the base frequency that the slope term is later
                ' subtracted from.
                freqlim = Math.Atan(fcnst.lng / 4294967296.0)

                freqlim = freqlim * savedickscanrate
                freqlim = freqlim / TWO_PI
                ' Example: thelim = &H1233 gives shift 3 and slope &H1230. After the loop the
                ' slope is &H9180, which is then divided by 2^(Fshift+1).
                shift = CType(thelim And &HF, UInt16)
                slope.lng = thelim And &HFFF0

                Do While (shift)
                    shift = CType(shift - 1, UInt16)
                    slope.lng = slope.lng << 1
                Loop
                ' VB's / gives a floating result here, which is rounded back to an integer when it
                ' is stored in slope.lng.
                slope.lng = slope.lng / (1 << (FltDegLocs.Fshift + 1))   'Use only the most significant bits in slope
                slope.lng = fcnst.lng - slope.lng
                temp1 = slope.lng / 4294967296.0
                temp1 = Math.Atan(temp1)

                temp1 = temp1 * savedickscanrate
                temp1 = temp1 / TWO_PI
                ' The limit is the difference between the base frequency and the frequency of the
                ' constant minus the scaled slope. Both go through the same atan and scan-rate
                ' conversion.
                freqlim = freqlim - temp1
                Return freqlim
            Else
                freqlim = 0.0
                Return freqlim
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " UndoFltFreqLim exception: " + ex.Message)
            GoTo ExitUndoFltFreqLim
        End Try
ExitUndoFltFreqLim:
    End Function


    Public Function AnalogDisplayTCVS(ByVal trig_tbl_index As UInt16)
        Dim time_constant As Double


        Try
            ' The raw dv_factor is converted by undo_time_constant and shown with three decimals.
            ' The Tag keeps trig_tbl_index so the dialog box is tied to its table entry.
            time_constant = undo_time_constant(avolts_1x.v1test.dv_factor)

            Volts1xDialog.TimeConstantTextBox.Text = time_constant.ToString("0.000")
            Volts1xDialog.TimeConstantTextBox.Tag = trig_tbl_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TCVS exception : " + ex.Message)
            GoTo ExitTCVS
        End Try
ExitTCVS:
    End Function


    Public Function AnalogDBUL(ByVal trig_tbl_index As UInt16)
        Dim temp As Single
        Dim temp_int As Short


        Try
            'The original code get these values from the index from the edittriggersListView
            ' Because I don't have an index field in the list view I've added to the tag the
            ' the freq_channel for it's tc and db.

            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                Exit Function
            End If
            temp_int = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' The dead band count is converted with the channel taken from the row's Tag, not with
            ' trig_tbl_index.
            temp = hex2eunitsVolts1x1(avolts_1x.v1test.deadvolts, temp_int)

            Volts1xDialog.DeadBandUpperTextBox.Text = temp.ToString("0.0")
            Volts1xDialog.DeadBandUpperTextBox.Tag = trig_tbl_index

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogDBUL exception : " + ex.Message)
            GoTo ExitDBUL
        End Try
ExitDBUL:
    End Function


    Public Function AnalogReCloseHoldOff(ByVal trig_tbl_index As Short)


        Try
            ' Same conversion as DisplayRecloseHoldoff, but it uses the Vact count of the 1x volts
            ' test.
            Volts1xDialog.RecloseHoldTextBox.Text = (CountExtract(avolts_1x.v1test.Vact.Fbase)).ToString("0.0")

            Volts1xDialog.RecloseHoldTextBox.Tag = trig_tbl_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogReCloseHoldOff exception : " + ex.Message)
            GoTo ReCloseHoldOffExit
        End Try
ReCloseHoldOffExit:
    End Function


    Public Function AnalogUnderTrigger(ByVal trig_tbl_index As UInt16)
        Dim temp As Single
        Dim trig_freq_channel As Short


        Try
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                Exit Function
            End If
            trig_freq_channel = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' low_volt is scaled to volts using the selected row's channel, as in AnalogDBUL.
            temp = hex2eunitsVolts1x1(avolts_1x.v1test.low_volt, trig_freq_channel)

            Volts1xDialog.UnderTriggerTextBox.Text = (temp).ToString("0.0")
            Volts1xDialog.UnderTriggerTextBox.Tag = trig_tbl_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogUnderTrigger exception : " + ex.Message)
            GoTo UnderVoltExit
        End Try
UnderVoltExit:
    End Function


    Public Function AnalogUnderTriggerMinDuration(ByVal trig_tbl_index As UInt16)
        Dim temp As Double

        Try
            ' low_count holds how long the under-voltage must last, and CountExtract turns it into
            ' the value shown.
            temp = CountExtract(avolts_1x.v1test.low_count.Fbase)
            Volts1xDialog.UnderTriggerMinDurationTextBox.Text = (temp).ToString("0.0")
            Volts1xDialog.UnderTriggerMinDurationTextBox.Tag = trig_tbl_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogUnderTriggerMinDuration Exception: " + ex.Message)
            GoTo UndervoltMinDurExit
        End Try
UndervoltMinDurExit:
    End Function


    Public Function AnalogOverTrigger(ByVal trig_tbl_index As UInt16)
        Dim temp1 As Single
        Dim trig_freq_channel As Short

        Try
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
                Exit Function
            End If
            trig_freq_channel = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            ' The over-trigger value comes from both hi_volt and low_volt. It is combined by
            ' SquareRootOfSumVolts1x1 and then passed through d_to_ui_to_dVolts1x1 before display.
            temp1 = SquareRootOfSumVolts1x1(avolts_1x.v1test.hi_volt, avolts_1x.v1test.low_volt, trig_freq_channel)
            temp1 = d_to_ui_to_dVolts1x1(temp1, trig_freq_channel)

            Volts1xDialog.OverTriggerTextBox.Text = temp1.ToString("0.0")
            Volts1xDialog.OverTriggerTextBox.Tag = trig_tbl_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogOverTrigger Exception: " + ex.Message)
            GoTo OverTrigExit
        End Try
OverTrigExit:
    End Function


    Public Function AnalogOpLimiter(ByVal trig_tbl_index As UInt16) As Boolean
        Dim numofops As Double

        Try
            ' Reads OpLim0 from TempDispatX, not from flt_freq_ops, and shows two decimals instead
            ' of one. True, as in DisplayOpLimiter1, means the count is effectively zero.
            numofops = CountExtract(TempDispatX.OpLim0)
            Volts1xDialog.OperationLimTextBox.Text = numofops.ToString("0.00")
            Volts1xDialog.OperationLimTextBox.Tag = trig_tbl_index
            If numofops < 0.000001 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogOpLimiter Exception: " + ex.Message)
            GoTo exitoplimiter
        End Try
exitoplimiter:
    End Function



    ''' <summary>
    ''' This handler has no Handles clause in this file, so it runs only where it is wired up
    ''' elsewhere.
    ''' </summary>
    Private Sub ToEditTypeGroupBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EditTypeGroup(True)
        old_temp_int = GroupTextBox.Text
    End Sub


    Private Function EditTypeGroup(ByVal FlipTab As Boolean)
        Try

            If AnalogTriggerLV.SelectedItems.Count = 0 Then
                Exit Function
            End If
            GLableTypeTxt.Text = ""

            GLableTypeTxt.Text = AnalogTriggerLV.SelectedItems(0).Text
            ' Sub-items 5, 6 and 7 hold type, group and phase. A row with fewer sub-items throws,
            ' and the exception is logged.
            TypeComboBox.Text = AnalogTriggerLV.SelectedItems(0).SubItems(5).Text
            GroupTextBox.Text = AnalogTriggerLV.SelectedItems(0).SubItems(6).Text
            PhaseComboBox.Text = AnalogTriggerLV.SelectedItems(0).SubItems(7).Text

            ' old_temp_int keeps the group text exactly as loaded from the row.
            old_temp_int = GroupTextBox.Text
            If FlipTab Then
                ' Index 2 is the type, group and phase tab. Selecting it from code raises the tab
                ' handler, which calls this method once more.
                Me.AnalogTriggerInfoTabCtl.SelectedIndex = 2
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ToEditTypeGroupBtn exception: " + ex.Message)
            Exit Function
        End Try

    End Function


    Private Sub ToEditDigitalTriggerInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditDigitalTriggerInfoBtn.Click
        Try

            ' The main form's DisableUserControl is called first, then only the digital control is
            ' made visible. Its first tab is selected and only its menu button is highlighted.
            PolyEditMainFrm.DisableUserControl()
            PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.Visible = True
            PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.ToEditIndividualDigitalTabCtl.SelectedIndex = 0
            PolyEditMainFrm.EditDigitalInfoBtn.BackColor = Color.PeachPuff
            PolyEditMainFrm.EditRecorderInfoBtn.BackColor = System.Drawing.Color.Empty
            PolyEditMainFrm.EditDpmInfoBtn.BackColor = System.Drawing.Color.Empty
            PolyEditMainFrm.EditChannelInfoBtn.BackColor = Color.Empty
            PolyEditMainFrm.EditAnalogInfoBtn.BackColor = Color.Empty


            ' The digital list is filled after the control is shown and its tab is reset.
            PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.PopulateDigitalTriggerglabel()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ToEditDigitalTriggerInfoBtn exception: " + ex.Message)
            Exit Sub
        End Try
    End Sub


    Private Sub AnalogTriggerInfoTabCtl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnalogTriggerInfoTabCtl.SelectedIndexChanged

        Try

            If sender Is Nothing Then
                Exit Sub
            End If
            ' The list tab needs no loading, so the handler returns early for it.
            If CType(sender, TabControl).SelectedTab Is AnalogTriggerinfoTab Then
                Exit Sub

            ElseIf CType(sender, TabControl).SelectedTab Is EditFreqtriggerTab Then
                If AnalogTriggerLV.SelectedIndices.Count = 0 Then
                    ' Unlike the button handler, this does not check the item count before
                    ' selecting row 0. Selecting it raises the list's SelectedIndexChanged before
                    ' the edit method runs.
                    AnalogTriggerLV.SelectedIndices.Add(0)
                End If
                EditAnalogFreq(True)

            ElseIf CType(sender, TabControl).SelectedTab Is EdtTypeGrouphPhaseTab Then
                If AnalogTriggerLV.SelectedIndices.Count = 0 Then
                    AnalogTriggerLV.SelectedIndices.Add(0)
                End If

                EditTypeGroup(True)

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogTriggerInfoTabCtl exception: " + ex.Message)
            Exit Sub
        End Try
    End Sub


End Class
