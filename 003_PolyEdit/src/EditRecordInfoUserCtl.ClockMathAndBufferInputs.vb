' Recomputes the stored timing values of the loaded configuration after a scan rate change, and
' copies the fault buffer settings from the control's text boxes into entry 0 of TCF.dsp.
' RecalcBtn_Click runs RecalcScanRate, which writes the jumper and slowdown values, then calls
' SetClkSpeed and RedoClockMath and shows the resulting rate. While RedoClockMath converts each
' scanner board's filter, trigger and frequency values, savedickscanrate still holds the previous
' rate, so undo_flt_freq_lim decodes with the old rate and IntoSlowCount encodes with the new
' DickScanRate. FltDegLocs, TempDispatX, StructureFolder and SmallFolder are shared state that the
' steps read and write in a fixed order. Every Function here catches its exceptions and logs them
' to sw instead of raising them.
Option Explicit On 
Imports System.Math
Partial Public Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl

#Region "Dsp functions"
    ''' <summary>
    ''' Converts a value in thousandths into a 16-bit count scaled by counter and the current
    ''' DickScanRate, rounding half up and capping at &amp;HFFFF. For example, counter 10, a rate of
    ''' 2000 and abignum 500 give 20000 * 0.5 + 0.5 = 10000.5, which CUShort rounds to 10000. A
    ''' product above 65535 is stored as 65535. A negative product makes CUShort throw, and after
    ''' the log line the function returns the UInt16 default of 0.
    ''' </summary>
    Public Function IntoSlowCount(ByVal abignum As Double, ByVal counter As UInt16) _
    As UInt16
        Try
            Dim sngcounter As Single
            ' The multiply happens before the division by 1000, so the rate scales the count
            ' directly.
            sngcounter = counter * DickScanRate

            abignum = abignum / 1000.0
            sngcounter = CSng(sngcounter * abignum + 0.5)
            ' Caps the result at the largest UInt16 so the conversion below cannot overflow on
            ' large inputs.
            If sngcounter > &HFFFF = True Then
                sngcounter = &HFFFF
            End If
            IntoSlowCount = CUShort(sngcounter)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IntoSlowCount Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes the 30 FltDegLocs fields back into dseg slots 0 to 29 of board dpmIndex, in the fixed
    ''' slot order that later readers of dseg expect. RedoClockMath calls it after the filter values
    ''' have been recomputed, so the board's segment memory holds the new numbers.
    ''' </summary>
    Private Function ReverseSetDSegMemorySpeeds(ByVal dpmIndex As UInt32)
        Try


            ' With no boards loaded the method returns without writing anything. An index outside
            ' TCF.dsp throws and is logged instead.
            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            TCF.dsp(dpmIndex).dseg(0) = FltDegLocs.SIGN
            TCF.dsp(dpmIndex).dseg(1) = FltDegLocs.ZERO
            TCF.dsp(dpmIndex).dseg(2) = FltDegLocs.FFF0
            TCF.dsp(dpmIndex).dseg(3) = FltDegLocs.ALL_ONES
            TCF.dsp(dpmIndex).dseg(4) = FltDegLocs.Crr
            TCF.dsp(dpmIndex).dseg(5) = FltDegLocs.Cri
            TCF.dsp(dpmIndex).dseg(6) = FltDegLocs.Crd
            TCF.dsp(dpmIndex).dseg(7) = FltDegLocs.Cir
            TCF.dsp(dpmIndex).dseg(8) = FltDegLocs.Cii
            TCF.dsp(dpmIndex).dseg(9) = FltDegLocs.Cid
            TCF.dsp(dpmIndex).dseg(10) = FltDegLocs.seq0
            TCF.dsp(dpmIndex).dseg(11) = FltDegLocs.seq1
            TCF.dsp(dpmIndex).dseg(12) = FltDegLocs.seq2
            TCF.dsp(dpmIndex).dseg(13) = FltDegLocs.seq3
            TCF.dsp(dpmIndex).dseg(14) = FltDegLocs.seq4
            TCF.dsp(dpmIndex).dseg(15) = FltDegLocs.seq5
            TCF.dsp(dpmIndex).dseg(16) = FltDegLocs.THIRD
            TCF.dsp(dpmIndex).dseg(17) = FltDegLocs.COSLIM
            TCF.dsp(dpmIndex).dseg(18) = FltDegLocs.Fshift
            TCF.dsp(dpmIndex).dseg(19) = FltDegLocs.Freq1
            TCF.dsp(dpmIndex).dseg(20) = FltDegLocs.Freq2
            TCF.dsp(dpmIndex).dseg(21) = FltDegLocs.Ffact
            TCF.dsp(dpmIndex).dseg(22) = FltDegLocs.VUP
            TCF.dsp(dpmIndex).dseg(23) = FltDegLocs.VDN
            TCF.dsp(dpmIndex).dseg(24) = FltDegLocs.VOLTS
            TCF.dsp(dpmIndex).dseg(25) = FltDegLocs.FAULT0
            TCF.dsp(dpmIndex).dseg(26) = FltDegLocs.INDATA
            TCF.dsp(dpmIndex).dseg(27) = FltDegLocs.COS
            TCF.dsp(dpmIndex).dseg(28) = FltDegLocs.BIAS
            TCF.dsp(dpmIndex).dseg(29) = FltDegLocs.PhB
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetDSegMemory Exception: : " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites only dseg slots 10 to 15 (seq0 to seq5). RedoClockMath calls it after
    ''' TCFReaderModule.FltSequence, so only the sequence values written by that call have to be
    ''' copied again.
    ''' </summary>
    Private Function ReverseSetDSegMemorySpeedsSeq(ByVal dpmIndex As UInt32)
        Try

            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            TCF.dsp(dpmIndex).dseg(10) = FltDegLocs.seq0
            TCF.dsp(dpmIndex).dseg(11) = FltDegLocs.seq1
            TCF.dsp(dpmIndex).dseg(12) = FltDegLocs.seq2
            TCF.dsp(dpmIndex).dseg(13) = FltDegLocs.seq3
            TCF.dsp(dpmIndex).dseg(14) = FltDegLocs.seq4
            TCF.dsp(dpmIndex).dseg(15) = FltDegLocs.seq5

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetDSegMemory Exception: : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds every rate-dependent value once the scan rate changes. It stops early if
    ''' SetScanRate reports failure or the rate is unchanged. Otherwise, for each of board slots 0
    ''' to 3 in scanner mode, it decodes the stored values, re-encodes them, writes them back to
    ''' dseg and rebuilds the board structure.
    ''' </summary>
    Public Function RedoClockMath()
        Try
            ' Keeps the rate in force before SetScanRate so the change test below can compare
            ' against it. The decode steps inside the loop also read this older value.
            savedickscanrate = DickScanRate
            If TCFReaderModule.SetScanRate = False Then
                Exit Function
            End If

            If savedickscanrate <> DickScanRate = True Then
                ' Only boards whose BoardProgramType is ProgramMode.scanner are converted. Boards
                ' in other modes keep their stored values.
                For i As Int16 = 0 To 3 Step 1
                    If DeclarationsModule.hardware.BoardProgramType(i) = ProgramMode.scanner Then


                        TCFReaderModule.SetDSegMemory(3, CUInt(i))
                        ' uiThisDPM names the board being converted and is passed on when the
                        ' results are written back to dseg.
                        uiThisDPM = CUShort(i)

                        TCFReaderModule.UndoDspStruct()
                        Dim adx, ndx, fndx, qndx As Int16
                        Dim temp_q_value As Double
                        ' A q value outside the open range 0 to 1, including exactly 0 or 1, falls
                        ' back to 0.8.
                        temp_q_value = get_q_value()
                        If temp_q_value > 0 And temp_q_value < 1.0 Then
                            TCFReaderModule.Bp(temp_q_value, False)
                        Else
                            TCFReaderModule.Bp(0.8, False)
                        End If

                        TCFReaderModule.MakeFltFreq12(UndoFltFreq12())

                        ' Ffact is decoded with UndoTimeConstant and re-encoded with
                        ' MakeTimeConstant so that it matches the new rate.
                        FltDegLocs.Ffact = TCFReaderModule.MakeTimeConstant(UndoTimeConstant(FltDegLocs.Ffact))

                        ReverseSetDSegMemorySpeeds(uiThisDPM)

                        ' Visits every scanned word. An entry is converted only when IsaDispatchx
                        ' accepts the TempDispatX data loaded by TdispatX(adx, 0).
                        For adx = 0 To WordsScanned - 1
                            TCFReaderModule.TdispatX(adx, 0)
                            If TCFReaderModule.IsaDispatchx(TempDispatX.Dispatx1) Then

                                'op
                                TempDispatX.OpLim0 = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(TempDispatX.OpLim0))
                                ' OpLim mirrors the rebuilt OpLim0 before
                                ' ReverseTdispatXSpeedVaues copies both into row adx of
                                ' SmallFolder.
                                TempDispatX.OpLim = TempDispatX.OpLim0
                                ReverseTdispatXSpeedVaues(adx, 0)
                                Dim trigAction As UShort = UiTriggerAction
                                ' The trigger action chooses which StructureFolder columns hold
                                ' counts. Action 2 uses only columns 6 and 7. Actions 8 and 14
                                ' fall into more than one of the If blocks below, so each of their
                                ' matching column groups is converted.
                                Select Case trigAction
                                    Case 2
                                        StructureFolder(adx, 6) = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(StructureFolder(adx, 6)))
                                        StructureFolder(adx, 7) = StructureFolder(adx, 6)
                                    Case Else
                                        ' For actions 7, 8 and 14, columns 8 and 11 are rebuilt as
                                        ' counts, and columns 9 and 12 are set to the same values.
                                        If trigAction = 7 Or trigAction = 8 Or trigAction = 14 Then
                                            StructureFolder(adx, 8) = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(StructureFolder(adx, 8)))
                                            StructureFolder(adx, 9) = StructureFolder(adx, 8)
                                            StructureFolder(adx, 11) = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(StructureFolder(adx, 11)))
                                            StructureFolder(adx, 12) = StructureFolder(adx, 11)
                                        End If
                                        ' The offsets below place the time constant and two count
                                        ' pairs for each action. For action 9 the columns are 1, 5
                                        ' to 6 and 8 to 9. For 13 they are 3, 7 to 8 and 10 to 11.
                                        ' For 5 they are 3, 10 to 11 and 16 to 17. For 14 they are
                                        ' 15, 19 to 20 and 22 to 23. For 8 they are 15, 22 to 23
                                        ' and 28 to 29.
                                        If trigAction = 9 Or trigAction = 13 Or _
                                            trigAction = 14 Or _
                                            trigAction = 5 Or _
                                            trigAction = 8 Then
                                            fndx = 1
                                            Select Case trigAction
                                                Case 13
                                                    fndx += 2
                                                Case 14
                                                    fndx += 14
                                                Case 5
                                                    fndx += 2
                                                Case 8
                                                    fndx += 14
                                            End Select
                                            ' The time-constant column gets the same decode and
                                            ' re-encode as FltDegLocs.Ffact.
                                            StructureFolder(adx, fndx) = TCFReaderModule.MakeTimeConstant(UndoTimeConstant(StructureFolder(adx, fndx)))
                                            fndx = 5
                                            Select Case trigAction
                                                Case 13
                                                    fndx += 2
                                                Case 14
                                                    fndx += 14
                                                Case 5
                                                    fndx += 5
                                                Case 8
                                                    fndx += 17
                                            End Select
                                            StructureFolder(adx, fndx) = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(StructureFolder(adx, fndx)))
                                            qndx = 6
                                            Select Case trigAction
                                                Case 13
                                                    qndx += 2
                                                Case 14
                                                    qndx += 14
                                                Case 5
                                                    qndx += 5
                                                Case 8
                                                    qndx += 17
                                            End Select
                                            ndx = 5
                                            Select Case trigAction
                                                Case 13
                                                    ndx += 2
                                                Case 14
                                                    ndx += 14
                                                Case 5
                                                    ndx += 5
                                                Case 8
                                                    ndx += 17
                                            End Select
                                            ' The second column of the pair takes a copy of the
                                            ' first column, which was just rebuilt. For action 5
                                            ' that is column 10 copied into 11.
                                            StructureFolder(adx, qndx) = StructureFolder(adx, ndx)
                                            fndx = 8
                                            Select Case trigAction
                                                Case 13
                                                    fndx += 2
                                                Case 14
                                                    fndx += 14
                                                Case 5
                                                    fndx += 8
                                                Case 8
                                                    fndx += 20
                                            End Select
                                            StructureFolder(adx, fndx) = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(StructureFolder(adx, fndx)))
                                            qndx = 9
                                            Select Case trigAction
                                                Case 13
                                                    qndx += 2
                                                Case 14
                                                    qndx += 14
                                                Case 5
                                                    qndx += 8
                                                Case 8
                                                    qndx += 20
                                            End Select
                                            ndx = 8
                                            Select Case trigAction
                                                Case 13
                                                    ndx += 2
                                                Case 14
                                                    ndx += 14
                                                Case 5
                                                    ndx += 8
                                                Case 8
                                                    ndx += 20
                                            End Select
                                            StructureFolder(adx, qndx) = StructureFolder(adx, ndx)
                                        End If
                                        ' Actions 4 and 7 have one count pair: columns 4 and 5 for
                                        ' action 4, or 16 and 17 for action 7. The second column
                                        ' again copies the first.
                                        If trigAction = 4 Or trigAction = 7 Then
                                            fndx = 4
                                            If trigAction = 7 Then
                                                fndx += 12
                                            End If
                                            StructureFolder(adx, fndx) = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(StructureFolder(adx, fndx)))
                                            qndx = 5
                                            If trigAction = 7 Then
                                                qndx += 12
                                            End If
                                            ndx = 4
                                            If trigAction = 7 Then
                                                ndx += 12
                                            End If
                                            StructureFolder(adx, qndx) = StructureFolder(adx, ndx)
                                        End If
                                        ' Actions 5 and 8 hold a voltage band and two slow counts:
                                        ' columns 9, 12, 13 and 14 for action 5, moved up by 12
                                        ' (21, 24, 25, 26) for action 8.
                                        If trigAction = 5 Or trigAction = 8 Then
                                            fndx = 9
                                            If trigAction = 8 Then
                                                fndx += 12
                                            End If
                                            'this is really data, bVoltage(&newraw.dval values
                                            StructureFolder(adx, fndx) = CUShort(TCFReaderModule.DvBand2hex(Hex2DvBand(CShort(StructureFolder(adx, fndx)))))

                                            qndx = 12
                                            If trigAction = 8 Then
                                                qndx += 12
                                            End If
                                            ndx = 14
                                            If trigAction = 8 Then
                                                ndx += 12
                                            End If
                                            ' Takes the VUP column out of the combined value, so
                                            ' the VDN part can be converted on its own. The sum is
                                            ' restored after both parts are converted.
                                            StructureFolder(adx, qndx) -= StructureFolder(adx, ndx)
                                            fndx = 12
                                            If trigAction = 8 Then
                                                fndx += 12
                                            End If
                                            ' Each part is decoded with FromSlowCount and
                                            ' re-encoded with IntoSlowCount, which scales by the
                                            ' new DickScanRate.
                                            StructureFolder(adx, fndx) = IntoSlowCount(FromSlowCount(StructureFolder(adx, fndx), FltDegLocs.VDN), FltDegLocs.VDN)
                                            fndx = 14
                                            If trigAction = 8 Then
                                                fndx += 12
                                            End If

                                            StructureFolder(adx, fndx) = IntoSlowCount(FromSlowCount(StructureFolder(adx, fndx), FltDegLocs.VUP), FltDegLocs.VUP)
                                            'add volts
                                            qndx = 12
                                            If trigAction = 8 Then
                                                qndx += 12
                                            End If
                                            ndx = 14
                                            If trigAction = 8 Then
                                                ndx += 12
                                            End If
                                            ' Adds the converted VUP part back, so the column
                                            ' again holds the sum of the two converted parts. The
                                            ' next column takes a copy of that sum.
                                            StructureFolder(adx, qndx) += StructureFolder(adx, ndx)
                                            qndx = 13
                                            If trigAction = 8 Then
                                                qndx += 12
                                            End If
                                            ndx = 12
                                            If trigAction = 8 Then
                                                ndx += 12
                                            End If
                                            StructureFolder(adx, qndx) = StructureFolder(adx, ndx)


                                        End If
                                End Select
                            End If

                        Next adx
                        ' The shared fault-frequency operation limit and frequency bases get the
                        ' same count rebuild as the dispatch entries. The working counts Fcount
                        ' are then reset to their new bases.
                        DeclarationsModule.flt_freq_ops.OpLim0 = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(DeclarationsModule.flt_freq_ops.OpLim0))
                        DeclarationsModule.flt_freq_ops.OpLim = DeclarationsModule.flt_freq_ops.OpLim0
                        flt_freq_data.Fact.Fbase = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(flt_freq_data.Fact.Fbase))
                        ' undo_flt_freq_lim decodes the limit using savedickscanrate, which still
                        ' holds the rate from before the change at this point.
                        flt_freq_data.Flimit.level = TCFReaderModule.MakeFltFreqLim(undo_flt_freq_lim(CUShort(flt_freq_data.Flimit.level)))
                        flt_freq_data.Flimit.Count.Fbase = TCFReaderModule.CountMake(TCFReaderModule.CountExtract(flt_freq_data.Flimit.Count.Fbase))
                        flt_freq_data.Fact.Fcount = flt_freq_data.Fact.Fbase
                        flt_freq_data.Flimit.Count.Fcount = flt_freq_data.Flimit.Count.Fbase
                        TCFReaderModule.FltSequence()
                        ' FltSequence runs before this call, so the sequence slots copied into
                        ' dseg are the ones it produced.
                        ReverseSetDSegMemorySpeedsSeq(uiThisDPM)
                        TCFReaderModule.RedoDspStruct()
                        TCFReaderModule.RedoDspStruct()
                        TCFReaderModule.RedoDspStruct()
                    End If
                Next i
                ' Records the new rate only after every board has been converted, so a later call
                ' compares against it.
                savedickscanrate = DickScanRate
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RedoClockMath: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies six TempDispatX fields into row DtIndex of SmallFolder, in columns SecIndex to
    ''' SecIndex + 5. Only rows 0 to 31 are written, and an index above 31 does nothing. A negative
    ''' index instead clears the six TempDispatX fields to 0.
    ''' </summary>
    Private Function ReverseTdispatXSpeedVaues(ByVal DtIndex As Short, ByVal SecIndex As Short)
        Try
            If DtIndex >= 0 Then
                If DtIndex <= 31 Then
                    SmallFolder(DtIndex, SecIndex) = TempDispatX.Dispatx1.DataBase
                    SmallFolder(DtIndex, SecIndex + 1) = TempDispatX.Dispatx1.Action
                    SmallFolder(DtIndex, SecIndex + 2) = TempDispatX.BlockX
                    SmallFolder(DtIndex, SecIndex + 3) = TempDispatX.BlockY
                    SmallFolder(DtIndex, SecIndex + 4) = TempDispatX.OpLim0
                    SmallFolder(DtIndex, SecIndex + 5) = TempDispatX.OpLim
                End If
            Else
                TempDispatX.Dispatx1.DataBase = 0
                TempDispatX.Dispatx1.Action = 0
                TempDispatX.BlockX = 0
                TempDispatX.BlockY = 0
                TempDispatX.OpLim0 = 0
                TempDispatX.OpLim = 0
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TdispatX Exception: : " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Applies the hardware and software speed settings from the form, then rebuilds all
    ''' rate-dependent values and shows the new scan rate.
    ''' </summary>
    Private Function RecalcScanRate()
        Try
            Dim Software As String
            Dim SoftInt As Int16
            Dim HardInt As Int16
            Dim NewSpd As Int64
            Dim OldSpd As Int64

            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            Software = CStr(TCF.dsp(0).info.one.jumper)
            HardInt = CShort(HardWareComboBox.SelectedIndex)
            ' Hardware combo indexes 0 to 4 map to jumper values 60, 70, 80, 90 and 100. Any other
            ' index leaves SoftInt at 0.
            If HardInt = 0 Then
                SoftInt = 60
            ElseIf HardInt = 1 Then
                SoftInt = 70
            ElseIf HardInt = 2 Then
                SoftInt = 80
            ElseIf HardInt = 3 Then
                SoftInt = 90
            ElseIf HardInt = 4 Then
                SoftInt = 100
            End If
            ' The jumper is always written to board entry 0, whichever board holds the slowdown.
            TCF.dsp(0).info.one.jumper = CByte(SoftInt)

            ' Saves the first board's slowdown in old_slowdown before it is overwritten.
            old_slowdown = TCF.dsp(first_ForF_board).slowdown
            ' With an empty software box only the jumper changes, and no rate recalculation or
            ' display update happens. Text that is not a number from 0 to 255 makes CByte throw,
            ' and the error is logged.
            If SoftWareTextBox.Text <> "" Then
                TCF.dsp(first_ForF_board).slowdown = BitReversalModule.RotateNum(CByte(SoftWareTextBox.Text))
                NewSpd = HostSpeed  'HostSpeed gets lost in the translations of ;
                'changing the slowdown ,HostSpeed changed for the cause ;
                'maybe it should be undone when the cancel button is selected;
                'or a Jumper change means loose your&hostspeed
                HostSpeed = CULng(OldSpd)
                ' HostSpeed goes back to the value saved in NewSpd whenever the assignment above
                ' leaves it at zero.
                If HostSpeed = 0 Then
                    HostSpeed = CULng(NewSpd)
                End If
                ' SetClkSpeed runs before RedoClockMath so that the rate check inside
                ' RedoClockMath sees the new clock settings.
                SetClkSpeed()
                RedoClockMath()
                Dim ScanInt As Int16
                ' The displayed rate is the clock speed divided by the jumper and by the decoded
                ' slowdown of board 0. For example, 6000000 / 100 / 20 gives 3000.
                ScanInt = CShort(TCFReaderModule.GetClockSpeed() / TCF.dsp(0).info.one.jumper / BitReversalModule.RotateNum(TCF.dsp(0).slowdown))
                ScanRateTextBox.Text = CStr(Math.Ceiling(ScanInt))

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RecalcScanRate exception : " & ex.Message)
        End Try
    End Function

    Private Sub RecalcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecalcBtn.Click
        RecalcScanRate()
    End Sub
    ''' <summary>
    ''' Turns an encoded fault-frequency limit back into a frequency, using the FltDegLocs.Freq1 and
    ''' Freq2 values and the rate held in savedickscanrate. It returns 0 when j.lng is zero, and
    ''' also returns 0 after logging an exception.
    ''' </summary>
    Function undo_flt_freq_lim(ByVal thelim As UInt16) As Double
        Try
            Dim j As cplx, temp As cplx
            Dim temp_freq As Double

            j.imag = UShort2Short(FltDegLocs.Freq1)
            j.real = UShort2Short(FltDegLocs.Freq2)
            If j.lng Then
                ' A value read as a fraction of 2^32 goes through Atan, is scaled by the rate and
                ' divided by TWO_PI to give the base frequency.
                temp_freq = Atan(j.lng / 4294967296.0#)
                temp_freq *= savedickscanrate
                temp_freq /= (TWO_PI)
                Dim polarity As Double

                Dim i As UShort
                ' The low 4 bits of thelim are a left-shift count, and the upper 12 bits are the
                ' value to shift. For example, &H1232 gives a count of 2 and a value of &H1230
                ' (4656), which becomes 18624 after the loop.
                i = thelim And &HF
                temp.lng = thelim And &HFFF0
                While i > 0
                    i -= CUShort(1)
                    temp.lng <<= &H1S
                End While
                ' Divides by 2 to the power Fshift + 1. With Fshift 3 that is 16, so 18624 becomes
                ' 1164, and that amount is taken from j.lng.
                temp.lng = CInt(temp.lng / CDbl(&H1 << (FltDegLocs.Fshift + 1)))
                temp.lng = j.lng - temp.lng

                polarity = temp.lng / 4294967296.0#
                polarity = Atan(polarity)
                polarity *= CDbl(savedickscanrate)
                polarity /= (TWO_PI)
                ' The result is the base frequency minus the frequency of the reduced value, both
                ' converted in the same way.
                polarity = temp_freq - polarity
                undo_flt_freq_lim = polarity
            Else
                undo_flt_freq_lim = 0
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " undo_flt_freq_lim Exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Normalizes the prefault text box and stores the value in board entry 0. The box is rewritten
    ''' before the null check, so it shows the normalized value even when no boards are loaded.
    ''' </summary>
    Public Function InputPrefaultBuffers()
        Try
            ' An empty box counts as 0 rather than failing CInt.
            If PrefaultTextBox.Text = "" Then
                PrefaultTextBox.Text = CStr(0)
            End If
            ' Wraps the value into one byte, so 300 becomes 44. A negative entry keeps its sign
            ' under Mod, which makes Convert.ToByte throw, and the error is logged. Non-numeric
            ' text makes CInt throw, and the box is left unchanged.
            PrefaultTextBox.Text = CStr(CInt(PrefaultTextBox.Text) Mod 256)
            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            TCF.dsp(0).prefault = Convert.ToByte(CInt(PrefaultTextBox.Text))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputPrefaultBuffers Exception : " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Does the same normalization as the prefault input: empty becomes 0, the value is reduced Mod
    ''' 256, and the result is stored in postfault of board entry 0.
    ''' </summary>
    Public Function InputPostfaultBuffers()
        Try

            If PostFaultTextBox.Text = "" Then
                PostFaultTextBox.Text = CStr(0)
            End If
            PostFaultTextBox.Text = CStr(CInt(PostFaultTextBox.Text) Mod 256)
            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            TCF.dsp(0).postfault = Convert.ToByte(CInt(PostFaultTextBox.Text))

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputPostfaultBuffers Exception : " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Does the same normalization for the minimum fault box. It converts with CByte, which accepts
    ''' the same 0 to 255 range as Convert.ToByte.
    ''' </summary>
    Public Function InputMinfaultBuffers()
        Try
            If MinFaultTextBox.Text = "" Then
                MinFaultTextBox.Text = CStr(0)
            End If
            MinFaultTextBox.Text = CStr(CInt(MinFaultTextBox.Text) Mod 256)
            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            TCF.dsp(0).minfault = CByte(CInt(MinFaultTextBox.Text))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputMinfaultBuffers Exception : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Does the same normalization for the maximum fault box and stores the result in maxfault of
    ''' board entry 0. Out-of-range or non-numeric input is logged and not stored.
    ''' </summary>
    Public Function InputMaxfaultBuffers()
        Try
            If MaxFaultTextBox.Text = "" Then
                MaxFaultTextBox.Text = CStr(0)
            End If
            MaxFaultTextBox.Text = CStr(CInt(MaxFaultTextBox.Text) Mod 256)
            If TCF.dsp Is Nothing Then
                Exit Function
            End If
            TCF.dsp(0).maxfault = Convert.ToByte(CInt(MaxFaultTextBox.Text))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputMaxfaultBuffers Exception : " & ex.Message)
        End Try
    End Function

#End Region

End Class
