' Fills the record editor's controls from the loaded configuration and limits what can be typed
' into its numeric text boxes. PopUpMemoryOverwrite and PopUpRatesAndSpeeds turn raw values from
' TCF and dataDescriptor into combo-box indexes and text, and PopulateRecorderInfo copies the
' recorder's station name and label. All three read the shared TCF and dataDescriptor state, so
' that state must be loaded before they run. PopUpRatesAndSpeeds also sets the DSP_Speed,
' Host_Speed and old_host fields, then calls RecalcScanRate followed by
' StoreRatesandspeedOriginalDataValues. Every KeyPress handler applies the same filter, letting
' through only digits, the period and backspace, and every method catches its own exceptions and
' writes a time-stamped line to sw instead of rethrowing.
Partial Public Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Maps the recorder's overwrite_mask onto a fixed index in MemoryOverWriteComboBox, so the
    ''' combo's item order must match these seven cases; for example a mask of &amp;H300 selects
    ''' index 2.
    ''' </summary>
    Private Function PopUpMemoryOverwrite() '###{2005-02-24}###
        Try
            Dim value As Integer
            Select Case TCF.recorder.overwrite_mask
                Case &H0
                    value = 0
                Case &H100
                    value = 1
                Case &H300
                    value = 2
                Case &H400
                    value = 3
                Case &H9
                    value = 4
                Case 786
                    value = 5
                Case 3200
                    value = 6
                ' Any mask not listed, including one with extra bits set, selects index 0 and so
                ' looks the same as a zero mask.
                Case Else
                    value = 0
            End Select
            ' If the combo holds fewer items than the chosen index needs, setting SelectedIndex
            ' throws ArgumentOutOfRangeException, which is caught and logged below and leaves the
            ' previous selection in place.
            MemoryOverWriteComboBox.SelectedIndex = value
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PopUpMemoryOverwrite exception : " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the rates-and-speeds controls in a fixed order: system frequency, DSP speed, host
    ''' speed, the board-dependent hardware, scan-rate and trip-mask fields, and finally
    ''' recalculation and the store call. An exception at any step is logged and the later steps are
    ''' skipped, so controls after the failing step keep their previous contents.
    ''' </summary>
    Private Function PopUpRatesAndSpeeds()
        Try
            Dim system_freq As Integer
            ' A pfcnt of 0 or 65535 is treated as unset and shown as 60; any other value, such as
            ' 50, is shown unchanged.
            If dataDescriptor.o_data.pfcnt = 0 Or dataDescriptor.o_data.pfcnt = 65535 Then

                system_freq = 60
            Else

                system_freq = dataDescriptor.o_data.pfcnt
            End If
            SystemFreqCmbBox.Text = system_freq

            ' DSP_Speed receives the combined 32-bit value, which is 0 when TCF.dsp is Nothing or
            ' the read fails, because GetDspInstructionSpeed then returns its default.
            DSP_Speed = GetDspInstructionSpeed()
            DspSpeedTextBox.Text = GetDspInstructionSpeed()

            ' Host speed is read again only while cancelflag is False. When it is True,
            ' Host_Speed, old_host and the box keep their earlier values. old_host receives the
            ' same reading, so the two fields are equal right after this block.
            If Not cancelflag Then
                Host_Speed = GetClockSpeed()
                HostSpeedTextBox.Text = Host_Speed
                old_host = Host_Speed
                cancelflag = False
            End If

            ' With no DSP boards loaded, the method returns here. Frequency and speeds have
            ' already been shown, but the hardware, scan-rate and trip-mask fields are not set,
            ' and RecalcScanRate and the store call do not run.
            If TCF.dsp Is Nothing Then Exit Function

            ' The software slowdown shown is taken from board 0 after passing through RotateNum.
            Dim slowdown As Integer = RotateNum(TCF.dsp(0).slowdown)
            SoftWareTextBox.Text = slowdown

            Dim hardware As Integer
            ' Jumper values 60 to 100 in steps of 10 become indexes 0 to 4 of HardWareComboBox;
            ' for example 80 gives index 2. Any other jumper value selects index 0, the same as
            ' 60.
            Select Case TCF.dsp(0).info.one.jumper
                Case 60
                    hardware = 0
                Case 70
                    hardware = 1
                Case 80
                    hardware = 2
                Case 90
                    hardware = 3
                Case 100
                    hardware = 4
                Case Else
                    hardware = 0
            End Select

            HardWareComboBox.SelectedIndex = hardware

            Dim temp As Double

            ' Scan rate is the clock speed divided by board 0's jumper and by the RotateNum of the
            ' slowdown of board first_ForF_board, which need not be board 0 shown above.
            ' GetClockSpeed is called again here, so the result uses a fresh reading even when
            ' cancelflag kept the older Host_Speed. VB's / operator divides in floating point, so
            ' for example 1,000,000 / 70 / 4 gives 3571.43.
            temp = GetClockSpeed() / TCF.dsp(0).info.one.jumper / RotateNum(TCF.dsp(first_ForF_board).slowdown)

            ' Math.Ceiling rounds up, so 3571.43 is shown as 3572 and the displayed rate is never
            ' below the exact quotient.
            ScanRateTextBox.Text = Math.Ceiling(temp)
            ' The trip mask is converted to UInt32 before display, so it appears as an unsigned
            ' decimal. A value outside the UInt32 range throws OverflowException, which skips the
            ' recalculation and the store call below.
            TripMaskTextBox.Text = CType(dataDescriptor.oddcrap.trip_mask, UInt32)

            'Now we need to recalculate IRIG and ScanRate00
            'Since it may exceed the acceptable range.
            RecalcScanRate()
            ' RecalcScanRate runs first, so whatever it changes is already in place when
            ' StoreRatesandspeedOriginalDataValues is called.
            StoreRatesandspeedOriginalDataValues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PopUpRatesAndSpeeds exception : " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0, the ULong default, when TCF.dsp is Nothing or when reading board 2 throws,
    ''' because both Exit Function and the caught exception leave the method without a Return.
    ''' </summary>
    Function GetDspInstructionSpeed() As ULong
        Try
            If TCF.dsp Is Nothing Then Exit Function
            ' Builds the speed from board 2's two 16-bit halves: SpeedMSB is widened to ULong and
            ' shifted left 16 bits, then SpeedLSW is added. For example, MSB 1 and LSW 34464 give
            ' 65536 + 34464 = 100000.
            Return (CULng(TCF.dsp(2).info.two.SpeedMSB) << 16) + TCF.dsp(2).info.two.SpeedLSW
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " GetDspInstructionSpeed exception : " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lets a key through only if it is a digit, character 46 (the period) or character 8
    ''' (backspace). Any other key is swallowed by setting Handled, and a message box tells the
    ''' user. Char.IsDigit accepts any Unicode decimal digit, not just 0 to 9.
    ''' </summary>
    Private Sub MinFaultTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                        Handles MinFaultTextBox.KeyPress
        Try
            ' A missing sender exits with Handled still False, so the key reaches the box
            ' unfiltered.
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MinFaultTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same digit, period and backspace filter as MinFaultTextBox, applied to MaxFaultTextBox.
    ''' </summary>
    Private Sub MaxFaultTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles MaxFaultTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MaxFaultTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' PostFaultTextBox uses the same filter; only the text written to the log differs.
    ''' </summary>
    Private Sub PostFaultTextBox_KeyPress(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles PostFaultTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PostFaultTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only single keystrokes are checked here, so several periods can be entered, and the text is
    ''' not parsed at this point.
    ''' </summary>
    Private Sub PackingFactorTextBox_KeyPress(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles PackingFactorTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PackingFactorTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The minus sign is rejected like any other non-digit, so a negative memory limit cannot be
    ''' typed.
    ''' </summary>
    Private Sub MemoryLimitTextBox_KeyPress(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.KeyPressEventArgs) _
           Handles MemoryLimitTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MemoryLimitTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The pre-fault data box gets the same key filter as the fault boxes above.
    ''' </summary>
    Private Sub PreFaultDataTextBox_KeyPress(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles PreFaultDataTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PreFaultDataTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Despite its generic name, this handler is bound only to Prefdataincyclestxtbox through its
    ''' Handles clause.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Prefdataincyclestxtbox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TextBox exception: " + ex.Message)
        End Try
    End Sub

    Private Sub MinFaultDataTextBox_KeyPress(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles MinFaultDataTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MinFaultDataTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to Minfaultdataincyctxtbox; the log message uses the handler's name, TextBox9, rather
    ''' than the box's.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles Minfaultdataincyctxtbox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TextBox9 exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' MaxFaultDataTextBox accepts only digits, the period and backspace, like its sibling boxes.
    ''' </summary>
    Private Sub MaxFaultDataTextBox_KeyPress(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles MaxFaultDataTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MaxFaultDataTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to Maxfaultdataincyctxtbox; its log entries are labelled TextBox11.
    ''' </summary>
    Private Sub TextBox11_KeyPress(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyPressEventArgs) _
  Handles Maxfaultdataincyctxtbox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TextBox11 exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The blank line aside, this is the same filter as the other fault data boxes.
    ''' </summary>
    Private Sub PostFaultDataTextBox_KeyPress(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles PostFaultDataTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PostFaultDataTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to Postfaultdataincyctxtbox; its log entries are labelled TextBox13.
    ''' </summary>
    Private Sub TextBox13_KeyPress(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyPressEventArgs) _
Handles Postfaultdataincyctxtbox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TextBox13 exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The megabyte memory limit box takes the same keystrokes as MemoryLimitTextBox.
    ''' </summary>
    Private Sub MemoryLimitMbTextBox_KeyPress(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles MemoryLimitMbTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MemoryLimitMbTextBox exception: " + ex.Message)
        End Try
    End Sub

    Private Sub SystemFreqTextBox_KeyPress(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SystemFreqTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A period can be typed here even though GetDspInstructionSpeed always fills this box with a
    ''' whole number.
    ''' </summary>
    Private Sub DspSpeedTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles DspSpeedTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DspSpeedTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Typing into the host speed box does not change Host_Speed or old_host, which are set only in
    ''' PopUpRatesAndSpeeds.
    ''' </summary>
    Private Sub HostSpeedTextBox_KeyPress(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles HostSpeedTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " HostSpeedTextBox exception: " + ex.Message)
        End Try
    End Sub

    Private Sub SoftWareTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles SoftWareTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SoftWareTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' PopUpRatesAndSpeeds fills this box with a rounded-up whole number; keystrokes typed
    ''' afterwards pass through this filter.
    ''' </summary>
    Private Sub ScanRateTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles ScanRateTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ScanRateTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The trip mask is shown in decimal by PopUpRatesAndSpeeds, and this filter rejects hex
    ''' letters a to f.
    ''' </summary>
    Private Sub TripMaskTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles TripMaskTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TripMaskTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The IRIG offset box uses the shared digit, period and backspace filter.
    ''' </summary>
    Private Sub IRIGOffsetTextBox_KeyPress(ByVal sender As Object, _
                                           ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles IRIGOffsetTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " IRIGOffsetTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The IRIG mask box uses the shared filter as well, so it too is entered in decimal.
    ''' </summary>
    Private Sub IRIGMaskTextBox_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles IRIGMaskTextBox.KeyPress
        Try
            If sender Is Nothing Then Exit Sub
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " IRIGMaskTextBox exception: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the recorder's station name and label into their text boxes. If the first assignment
    ''' fails, the second is skipped and the error is logged with sw.
    ''' </summary>
    Public Function PopulateRecorderInfo()
        Try
            StationNameTxtBox.Text = TCF.recorder.station_name
            RecordLabelTextBox.Text = TCF.recorder.label
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PopulateRecorderInfo: : " + ex.Message)
        End Try
    End Function
End Class
