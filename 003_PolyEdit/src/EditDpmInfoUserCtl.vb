' Shows and edits the filter settings of one board at a time, picked by the shared index
' iCurrentDPM. PopulateDPMFields calls SetDSegMemory for that board and then turns the words held
' in FltDegLocs into display values: Q, a COSLIM percentage, a time constant, a base frequency,
' and hex and signed fields. The Apply handler runs the reverse conversions back into FltDegLocs,
' calls FltSequence, and then copies the words into TCF.dsp(iCurrentDPM).dseg through
' ReverseSetDSegMemory. KeyDown handlers set the shared DpmFlag so that Apply knows an edit
' happened, and KeyPress handlers filter the characters typed. Exceptions in each routine are
' caught and written to sw, so a failing step does not stop the form.
Option Explicit On
Imports System.IO
Public Class EditDpmInfoUserCtl
    ''' <summary>
    ''' 2π, which turns the angle from Atan into a frequency in undo_flt_freq12.
    ''' </summary>
    Public Const TWO_PI As Double = 6.283185307179586
    ''' <summary>
    ''' Labels for BoardInfoTextbox: index 0 gives BOARD 1, 1 gives BOARD 2, 2 gives BOARD 3, and
    ''' any other index gives BOARD 4.
    ''' </summary>
    Public Const IDS_BOARD1 As String = "BOARD 1"
    Public Const IDS_BOARD2 As String = "BOARD 2"
    Public Const IDS_BOARD3 As String = "BOARD 3"
    Public Const IDS_BOARD4 As String = "BOARD 4"

    ''' <summary>
    ''' The Q last shown in BandPassFilterTextBox, which BandPassFilterTextBox_Leave compares with
    ''' the box text.
    ''' </summary>
    Public prevQVal As Double
    ''' <summary>
    ''' Set by the Leave handler when the text differs from prevQVal; Apply clears it again before
    ''' InputQforBandpass runs.
    ''' </summary>
    Public isQValChanged As Boolean = False

    ''' <summary>
    ''' Switches the main form to the channel editor on its first tab, highlights that editor's
    ''' button and clears the other two, then refills the channel names.
    ''' </summary>
    Private Sub ToEditChInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditChInfoBtn.Click
        Try
            PolyEditMainFrm.EditChannelInfoUserCtl1.Visible = True
            PolyEditMainFrm.EditChannelInfoUserCtl1.ChannelInfoTabCtl.SelectedIndex = 0
            PolyEditMainFrm.EditChannelInfoBtn.BackColor = Color.PeachPuff
            PolyEditMainFrm.EditRecorderInfoBtn.BackColor = Color.Empty
            PolyEditMainFrm.EditDpmInfoBtn.BackColor = Color.Empty

            PolyEditMainFrm.EditChannelInfoUserCtl1.PopulateAnalogDigitalChannelNames()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToEditChInfoBtn exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' SetDSegMemory must run first, because every Display routine and the four direct fields below
    ''' read FltDegLocs for the board at iCurrentDPM.
    ''' </summary>
    Public Function PopulateDPMFields() As Boolean
        Try
            SetDSegMemory(3, iCurrentDPM)
            If (iCurrentDPM = 0) Then
                BoardInfoTextbox.Text = IDS_BOARD1
            ElseIf (iCurrentDPM = 1) Then
                BoardInfoTextbox.Text = IDS_BOARD2
            ElseIf (iCurrentDPM = 2) Then
                BoardInfoTextbox.Text = IDS_BOARD3
            Else
                BoardInfoTextbox.Text = IDS_BOARD4
            End If
            DisplayQforBandpass()
            DisplayCOSLIM()
            DisplayTimeConstant()
            DisplayBaseFrequency()

            ' VUP, VDN and Fshift are shown as bare hex, which matches the "&H" parse in Apply;
            ' for example 255 shows as FF and parses back to 255. BIAS is shown as a signed value
            ' through UShort2Short.
            VUPTextBox.Text = Hex(FltDegLocs.VUP)
            VDNTextBox.Text = Hex(FltDegLocs.VDN)
            ADOffsetTextBox.Text = UShort2Short(FltDegLocs.BIAS)
            FreqLeftShiftTextBox.Text = Hex$(FltDegLocs.Fshift)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateDPMFields exception : " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads Crr, Cri, Cir and Cii as signed words, scales each by 1/f32k, and returns the
    ''' determinant crr*cii - cri*cir rounded to three decimals. For example, with scaled values
    ''' crr=0.8, cii=0.8, cri=0.3 and cir=-0.3, the result is 0.64 + 0.09 = 0.730. If a step throws,
    ''' the exception is logged and the function returns 0.
    ''' </summary>
    Public Function get_q_value() As Double
        Dim crr, cri, cir, cii As Double

        Try
            crr = UShort2Short(FltDegLocs.Crr) / f32k
            cri = UShort2Short(FltDegLocs.Cri)
            cri /= f32k
            cir = UShort2Short(FltDegLocs.Cir)
            cir /= f32k
            cii = UShort2Short(FltDegLocs.Cii)
            cii /= f32k
            ' Formatting and CDbl both use the current culture, so the rounding round trip also
            ' works where the decimal separator is a comma.
            get_q_value = CDbl((crr * cii - (cri * cir)).ToString("0.000"))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  get_q_value exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Stores the value in prevQVal before showing it, so the Leave handler has a reference.
    ''' InputQforBandpass also calls this to restore the box when the entered Q is out of range.
    ''' </summary>
    Public Function DisplayQforBandpass()
        Try
            prevQVal = get_q_value()
            BandPassFilterTextBox.Text = (prevQVal).ToString("0.000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  DisplayQforBandpass exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shows 100*sqrt(COSLIM/f32k) with two decimals, the inverse of InputCOSLIM. For example, if
    ''' COSLIM/f32k is 0.25, the box shows 50.00.
    ''' </summary>
    Private Function DisplayCOSLIM()
        Dim d01 As Double

        Try
            d01 = FltDegLocs.COSLIM / f32k
            COSLIMTextBox.Text = (Math.Sqrt(d01) * 100.0).ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  DisplayCOSLIM exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns f32 / savedickscanrate / binary rounded to three decimals, so doubling binary halves
    ''' the value shown. A binary of 0 returns 0.
    ''' </summary>
    Public Function undo_time_constant(ByVal binary As UInteger) As Single
        Dim FltVal As Single = 0.0

        Try
            ' Because the parameter is UInteger, this test excludes only 0. VB's / operator is
            ' floating-point, so dividing by zero would give Infinity rather than throw.
            If binary > 0 Then
                FltVal = CSng(f32 / savedickscanrate / binary)
            End If
            undo_time_constant = CSng(FltVal.ToString("0.000"))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  undo_time_constant exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Relies on the implicit conversion of the Single result to the Text string.
    ''' </summary>
    Private Function DisplayTimeConstant()
        Try
            TimeConstantTextBox.Text = undo_time_constant(FltDegLocs.Ffact)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  DisplayTimeConstant exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Sets wrds.imag and wrds.real from Freq1 and Freq2 as signed words, then reads wrds.lng. When
    ''' lng is positive, the frequency is atan(lng / 2^32) * savedickscanrate / 2π, rounded to seven
    ''' decimals. For example, if lng / 2^32 is 1, atan gives π/4 and the result is savedickscanrate
    ''' / 8.
    ''' </summary>
    Public Function undo_flt_freq12() As Single
        Dim Freq As Double
        Dim quotient As Double

        Try
            wrds.imag = UShort2Short(FltDegLocs.Freq1)
            wrds.real = UShort2Short(FltDegLocs.Freq2)
            ' When lng is zero or negative, the frequency is reported as 0.
            If wrds.lng > 0 Then
                quotient = wrds.lng / 4294967296.0
                Freq = Math.Atan(quotient)
                Freq *= savedickscanrate
                Freq /= TWO_PI
                undo_flt_freq12 = CSng(Freq.ToString("0.0000000"))
            Else
                undo_flt_freq12 = 0.0
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  undo_flt_freq12 exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Puts the value from undo_flt_freq12 into the box through implicit conversion to text.
    ''' </summary>
    Private Function DisplayBaseFrequency()
        Try
            BaseFreqTextBox.Text = undo_flt_freq12()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  DisplayBaseFrequency exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns to the home list without converting or copying anything, so FltDegLocs and TCF keep
    ''' what was loaded.
    ''' </summary>
    Private Sub EditDpmInfoCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDpmInfoCancelBtn.Click
        Try
            PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditRecordInfoUserCtl1.Visible = False
            PolyEditMainFrm.ButtonColorEmpty()
            PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff
            PolyEditMainFrm.CheckScrollbar()
            PolyEditMainFrm.HomeListView.Visible = True
            PolyEditMainFrm.SetDPMBtnVisibility(True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  EditDpmInfoCancelBtn exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Steps back one board and wraps below zero; with four boards, index 0 moves to 3. If
    ''' BoardProgramType is Nothing, the index has moved but the fields are not refreshed. For TCF
    ''' boards, FinishBoardInfo runs before the fields are repopulated.
    ''' </summary>
    Private Sub PrevDpmInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevDpmInfoBtn.Click
        Try
            iCurrentDPM = iCurrentDPM - 1
            If iCurrentDPM = -1 Then
                iCurrentDPM = ToatalBoardCount - 1
            End If
            If hardware.BoardProgramType Is Nothing Then
                Exit Sub
            Else
                If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                    FinishBoardInfo()
                End If
            End If
            Call PopulateDPMFields()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PrevDpmInfoBtn Exception: " & ex.Message)
        End Try

    End Sub

    Private Sub BandPassFilterTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BandPassFilterTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            ' Only digits, '.' (46) and backspace (8) reach the box, and the other KeyPress
            ' handlers apply the same rule, with the hex boxes also taking A-F. Pasted text does
            ' not pass through KeyPress, so Apply can still meet text that fails to convert.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " BandPassFilterTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub COSLIMTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles COSLIMTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " COSLIMTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uri.IsHexDigit accepts 0-9, a-f and A-F, so the hex boxes take either case.
    ''' </summary>
    Private Sub VUPTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VUPTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Uri.IsHexDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " VUPTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub VDNTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VDNTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Uri.IsHexDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " VDNTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The test is the same digit, '.' and backspace rule as the Q and COSLIM boxes.
    ''' </summary>
    Private Sub ADOffsetTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ADOffsetTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ADOffsetTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub TimeConstantTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TimeConstantTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TimeConstantTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub FreqLeftShiftTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FreqLeftShiftTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Uri.IsHexDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FreqLeftShiftTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub BaseFreqTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BaseFreqTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " BaseFreqTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Steps forward one board and wraps at ToatalBoardCount; with four boards, index 3 moves to 0.
    ''' The rest follows the same path as PrevDpmInfoBtn_Click.
    ''' </summary>
    Private Sub NextDpmInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextDpmInfoBtn.Click
        Try
            iCurrentDPM = iCurrentDPM + 1
            If iCurrentDPM = ToatalBoardCount Then
                iCurrentDPM = 0
            End If
            If hardware.BoardProgramType Is Nothing Then
                Exit Sub
            Else
                If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                    FinishBoardInfo()
                End If
            End If
            Call PopulateDPMFields()
        Catch ex As Exception
            sw.WriteLine("NextDpmInfoBtn exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With no KeyDown since the last reset, DpmFlag is False and Apply only returns to the home
    ''' view. Otherwise it converts each box into FltDegLocs, runs FltSequence, and copies
    ''' everything to TCF before leaving.
    ''' </summary>
    Private Sub EditDpmApplyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDpmApplyBtn.Click
        Try
            If DpmFlag = False Then
                PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = False
                PolyEditMainFrm.EditRecordInfoUserCtl1.Visible = False
                PolyEditMainFrm.ButtonColorEmpty()
                PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff

                PolyEditMainFrm.CheckScrollbar()
                PolyEditMainFrm.HomeListView.Visible = True
                PolyEditMainFrm.SetDPMBtnVisibility(True)
                Exit Sub
            End If

            isQValChanged = False
            ' Q, COSLIM and the time constant each return early on an empty box and leave their
            ' FltDegLocs words unchanged.
            InputQforBandpass()

            InputCOSLIM()
            InputTimeConstant()

            ' An empty VUP box stops here. By then the Q, COSLIM and time constant are already in
            ' FltDegLocs, but nothing is copied to TCF and the editor stays open.
            If (VUPTextBox.Text = "") Then Exit Sub
            ' The "&H" prefix makes CInt parse hex, so "1F" becomes 31. An empty VDN or Fshift box
            ' throws, and the rest of Apply is skipped after the exception is logged.
            FltDegLocs.VUP = CInt("&H" & VUPTextBox.Text)
            FltDegLocs.VDN = CInt("&H" & VDNTextBox.Text)
            Dim ADOffsetVal As Double = CDbl(ADOffsetTextBox.Text)
            ' Values outside the signed 16-bit range are replaced with fixed words. In-range
            ' values such as -1 go through Short2UShort.
            If (ADOffsetVal > 32767) Then
                FltDegLocs.BIAS = 32767
            ElseIf (ADOffsetVal < -32768) Then
                FltDegLocs.BIAS = 32768
            Else
                FltDegLocs.BIAS = Short2UShort(ADOffsetVal)
            End If

            FltDegLocs.Fshift = CInt("&H" & FreqLeftShiftTextBox.Text)

            InputBaseFrequency()
            If (BaseFreqTextBox.Text <> "") Then MakeFltFreq12(BaseFreqTextBox.Text)
            ' FltSequence runs after every field is stored and before the copy, so whatever it
            ' changes in FltDegLocs reaches TCF.
            FltSequence()

            ReverseSetDSegMemory(iCurrentDPM)

            PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditRecordInfoUserCtl1.Visible = False
            PolyEditMainFrm.ButtonColorEmpty()
            PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff

            PolyEditMainFrm.CheckScrollbar()
            PolyEditMainFrm.HomeListView.Visible = True
            PolyEditMainFrm.SetDPMBtnVisibility(True)

            ' saveflag is set only on this full Apply path.
            saveflag = True
            ' For TCF boards, the channel display is refreshed and DpmFlag is reset. For other
            ' program types, DpmFlag stays True.
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                PolyEditMainFrm.DisplayAllChannelsPerDPM()
                DpmFlag = False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditDpmApplyBtn_Click exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts a Q strictly between 0 and 1 and passes it to Bp with True. Any other number reverts
    ''' the box to the stored Q; for example, 0.75 is accepted and 1.2 is reverted. Text that does
    ''' not convert throws and is logged.
    ''' </summary>
    Public Function InputQforBandpass()
        Dim NewQ As Single

        Try
            If (BandPassFilterTextBox.Text = "") Then Exit Function
            NewQ = CSng(BandPassFilterTextBox.Text)
            If NewQ > 0 And NewQ < 1.0 Then
                Call Bp(NewQ, True)
            Else
                DisplayQforBandpass()
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputQforBandpass exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Inverse of DisplayCOSLIM: divide by 100, square, scale by f32k, and floor. For example,
    ''' entering 50 gives 0.5² = 0.25, times f32k. Flooring means a value that was shown and
    ''' re-applied can drop by one unit.
    ''' </summary>
    Public Function InputCOSLIM()
        Dim COSLIM_Persec As Double
        Try
            If (COSLIMTextBox.Text = "") Then Exit Function
            COSLIM_Persec = CSng(COSLIMTextBox.Text) / 100
            COSLIM_Persec = COSLIM_Persec * COSLIM_Persec
            COSLIM_Persec = COSLIM_Persec * f32k
            FltDegLocs.COSLIM = Math.Floor(COSLIM_Persec)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputCOSLIM exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' MakeTimeConstant turns the entered value into the Ffact word that undo_time_constant
    ''' displays.
    ''' </summary>
    Public Function InputTimeConstant()
        Dim lTime As Double
        Try
            If (TimeConstantTextBox.Text = "") Then Exit Function
            lTime = CSng(TimeConstantTextBox.Text)
            FltDegLocs.Ffact = MakeTimeConstant(lTime)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputTimeConstant exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Converts the text to Single before passing it to MakeFltFreq12; a box that does not convert
    ''' throws here and is logged.
    ''' </summary>
    Public Function InputBaseFrequency()
        Try
            If (BaseFreqTextBox.Text = "") Then Exit Function
            MakeFltFreq12(CSng(BaseFreqTextBox.Text))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " InputBaseFrequency exception: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Copies thirty FltDegLocs words into dseg slots 0 through 29 of board dpmIndex. Each word's
    ''' slot number is fixed by its line, so reordering lines moves words to other slots. If TCF.dsp
    ''' is Nothing, nothing is copied; an index outside the array throws and is logged.
    ''' </summary>
    Public Function ReverseSetDSegMemory(ByVal dpmIndex As UInteger)
        Try
            If Not TCF.dsp Is Nothing Then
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
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetDSegMemory Exception: : " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Compares the default ToString of prevQVal with the box text. This handler only sets the
    ''' flag; Apply is where it is cleared.
    ''' </summary>
    Private Sub BandPassFilterTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BandPassFilterTextBox.Leave
        Try
            If prevQVal.ToString.Equals(BandPassFilterTextBox.Text) = False Then
                isQValChanged = True
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " BandPassFilterTextBox_Leave Exception: : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The help file is attached only when it exists in the application's startup folder; otherwise
    ''' HelpProvider1 keeps its designer setting.
    ''' </summary>
    Private Sub EditDpmInfoUserCtl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (File.Exists(Application.StartupPath + "\POLYEDIT Help.chm")) Then
            HelpProvider1.HelpNamespace = Application.StartupPath + "\POLYEDIT Help.chm"
        End If
    End Sub

    ''' <summary>
    ''' KeyDown fires before KeyPress filtering, so any key, even one that is later rejected or only
    ''' moves the cursor, marks the page as edited.
    ''' </summary>
    Private Sub BandPassFilterTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BandPassFilterTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " BandPassFilterTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub COSLIMTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles COSLIMTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " COSLIMTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub VUPTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VUPTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " VUPTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub VDNTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VDNTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " VDNTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub ADOffsetTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ADOffsetTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ADOffsetTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub TimeConstantTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TimeConstantTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TimeConstantTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    Private Sub FreqLeftShiftTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FreqLeftShiftTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FreqLeftShiftTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the same flag as the other seven KeyDown handlers, so Apply converts every box, not
    ''' only this one.
    ''' </summary>
    Private Sub BaseFreqTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BaseFreqTextBox.KeyDown
        Try
            DpmFlag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FreqLeftShiftTextBox_KeyDown exception: " & ex.Message)
        End Try
    End Sub
End Class
