' Handles the recorder-info editor's tab navigation, cancel buttons, numeric key filtering and the
' read-only timing fields that are derived from the first DSP entry of TCF. Navigation handlers
' refresh derived values before they switch tabs; the tab indices 0 to 4 must match the tab order
' of RecordInfoTabCtl. TimeInBuffer is the shared base for the fault calculations: each
' Update*TimeAndCycles method stores its result in the msec_per_buff field and then multiplies it
' by a buffer count. Every handler catches its own exceptions and writes them with a timestamp to
' the sw writer, so a failure leaves the UI as it was at that point.
Imports System.IO

Partial Public Class EditRecordInfoUserCtl
    Inherits System.Windows.Forms.UserControl

#Region "Edit RecordeInfo button clicked Events"


    ''' <summary>
    ''' Refreshes the megabyte figure from TCF.recorder.memory_limit before the tab is shown, so the
    ''' tab never shows a stale value.
    ''' </summary>
    Private Sub ToModemSettingsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToModemSettingsBtn.Click
        Try
            'First reset values. 
            UpdateMegabytesStorage()
            RecordInfoTabCtl.SelectedIndex = 1
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToModemSettingsBtn exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the postfault time and cycle fields from the current TCF values before the tab is
    ''' shown.
    ''' </summary>
    Private Sub ToMemorySettingsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToMemorySettingsBtn.Click
        Try
            'First reset values. 
            UpdatePostfaultTimeAndCycles()
            RecordInfoTabCtl.SelectedIndex = 2
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToMemorySettingsBtn exception: " & ex.Message)
        End Try


    End Sub

    Private Sub ToRatesSpeedsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToRatesSpeedsBtn.Click
        Try
            RecordInfoTabCtl.SelectedIndex = 3

            ' Saves the current software text when the tab is entered, so there is a value to
            ' compare against or restore later.
            old_m_SSRD = Me.SoftWareTextBox.Text

            ' cancelflag is set by RatesSpeedCancelBtn_Click, so after a cancel on this tab the
            ' host speed box is put back to old_host when the tab is entered again.
            If cancelflag = True Then
                HostSpeedTextBox.Text = old_host
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToRatesSpeedsBtn exception: " & ex.Message)
        End Try

    End Sub

    Private Sub ToIRIGSettingsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToIRIGSettingsBtn.Click
        Try
            RecordInfoTabCtl.SelectedIndex = 4
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToIRIGSettingsBtn exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Goes back to the home tab before the IRIG-B values are restored. If the restore throws, the
    ''' tab switch has already happened.
    ''' </summary>
    Private Sub IRIGSettingCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IRIGSettingCancelBtn.Click
        Try
            RecordInfoTabCtl.SelectedIndex = 0
            'revert back to original values 
            IrigBRestoreOriginalDataValues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " IRIGSettingCancelBtn exception: " & ex.Message)
        End Try

    End Sub

    Private Sub ToDpmInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToDpmInfoBtn.Click
        Try

            ' The DPM editor is only offered for boards whose program type is TCF. Other board
            ' types get a message, this control is hidden and the DPM buttons stay visible.
            If DeclarationsModule.hardware.BoardProgramType(iCurrentDPM) <> BoardProgrammingEnumeration.TCF Then
                MsgBox("Edit DPM Info is not available for CONTINUOUS DATA DPM BOARDS")
                PolyEditMainFrm.DisableUserControl()
                PolyEditMainFrm.SetDPMBtnVisibility(True)
            Else
                'turn off user control
                PolyEditMainFrm.DisableUserControl()
                'turn on DPM User control .. editDPMInfo.. then populate DPM fields
                PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = True
                PolyEditMainFrm.EditDpmInfoUserCtl1.PopulateDPMFields()

                'setting DPM flage to false as edit has been done. 
                DpmFlag = False
                ' Highlights the DPM button and clears the other two, so that only the active
                ' section is marked.
                PolyEditMainFrm.EditDpmInfoBtn.BackColor = Color.PeachPuff

                PolyEditMainFrm.EditRecorderInfoBtn.BackColor = Color.Empty
                PolyEditMainFrm.HomeBtn.BackColor = Color.Empty

                PolyEditMainFrm.UnCheckScrollBar()
                PolyEditMainFrm.SetDPMBtnVisibility(False)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToDpmInfoBtn exception: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "EditRecordinfo Load,Cancel,Save Events"
    'Loading of the UC.Default settings are set in this control.
    Private Sub EditRecordInfoUserCtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The help file is only attached when it exists beside the executable; otherwise
            ' HelpProvider1 keeps its existing namespace.
            If File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
                HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditRecordInfoUserCtl Exception: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Closes the editor and brings back the home list view. Button colours are reset before Home
    ''' is highlighted, so only one button ends up marked.
    ''' </summary>
    Private Sub RecordCancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            PolyEditMainFrm.EditRecordInfoUserCtl1.Visible = False

            'resetting original back colors of the buttons
            PolyEditMainFrm.ButtonColorEmpty()
            'setting home button color to peachpuff
            PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff
            'scrollbarchecking
            PolyEditMainFrm.CheckScrollbar()
            PolyEditMainFrm.HomeListView.Visible = True
            PolyEditMainFrm.SetDPMBtnVisibility(True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RecordCancelBtn exception: " & ex.Message)
        End Try
    End Sub

    Private Sub ModemSettingCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModemSettingCancelBtn.Click

        Try
            ' Calls PopUpRatesAndSpeeds before returning to the home tab.
            PopUpRatesAndSpeeds()
            'Selects the first tab page(Home Tab)
            RecordInfoTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ModemSettingCancelBtn exception: " & ex.Message)
        End Try

    End Sub

    Private Sub MemorySettingCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemorySettingCancelBtn.Click
        Try
            'revert back to original values 
            ReStoreOriginalValues()
            'Selects the first tab page(Home Tab)
            RecordInfoTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MemorySettingCancelBtn exception: " & ex.Message)
        End Try

    End Sub

    Private Sub RatesSpeedCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RatesSpeedCancelBtn.Click
        Try
            'revert back to original values 
            RestoreOriginalDataValues()
            ' The flag stays set after this handler and is read again in ToRatesSpeedsBtn_Click.
            cancelflag = True     'For Memory not to update when Saverecordinfo is called
            RecordInfoTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RatesSpeedCancelBtn exception: " & ex.Message)
        End Try

    End Sub

    'Check for character.Only numbers with decimals are allowed..
    Private Sub OverViewTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OverViewTextBox.KeyPress
        Try

            ' Keys pass if they are a digit, '.' (46) or backspace (8). Any other key is swallowed
            ' and reported with a message box. Char.IsDigit also accepts non-ASCII Unicode digits.
            If sender Is Nothing Then Return

            Dim c As Char = e.KeyChar
            'checks for the decimals.
            If Char.IsDigit(c) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OverViewTextBox exception: " & ex.Message)
        End Try
    End Sub

    'Check for character.Only numbers with decimals are allowed..
    Private Sub PrefaultTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PrefaultTextBox.KeyPress
        Try
            ' Uses the same key filter as OverViewTextBox_KeyPress: digits, '.' and backspace
            ' pass, and everything else is blocked with a message.
            If sender Is Nothing Then Return

            Dim c As Char = e.KeyChar
            'checks for the decimals.
            If Char.IsDigit(c) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PrefaultTextBox exception : " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Updating functions for EditrecordInfo Events"


    ''' <summary>
    ''' Returns 0 when TCF.dsp is Nothing or when the calculation throws, because the function
    ''' result is never assigned in those cases.
    ''' </summary>
    Private Function TimeInBuffer() As Single
        'this function calculates the time in buffer based on cminus1 value
        Try
            If Not TCF.dsp Is Nothing Then
                ' n is cminus1 plus one, computed as a UShort.
                Dim n As UShort = TCF.dsp(0).cminus1 + 1


                ' The count 2^15 / n is rounded to an integer by CInt, and the clock divisor uses
                ' integer division (\). For example, with cminus1 = 63, n = 64 and CInt(32768/64)
                ' = 512. With GetClockSpeed = 1000000, jumper = 2 and RotateNum returning 1, the
                ' divisor is 500000. The result is then 512/500000 = 0.001024, times packFactor.
                TimeInBuffer = CInt((2 ^ 15) / n) / ((GetClockSpeed \ TCF.dsp(0).info.one.jumper) / RotateNum(TCF.dsp(0).slowdown)) * TCF.dsp(0).info.one.packFactor

                ' Rounds to six decimals by formatting and parsing again. Both steps use the
                ' current culture, so the decimal separator matches.
                TimeInBuffer = CSng(TimeInBuffer.ToString("0.000000")) ' round
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TimeInBuffer exception : " & ex.Message)
        End Try
    End Function


    'METHOD TO UPDATE PREFAULT TIME AND NO.OF CYCLES...
    Private Function UpdatePrefaultTimeAndCycles()
        Try
            'METHOD TO CALL TIME IN BUFFER..THAT METHOD CALCULATES TIME IN BUFFER FOR BOTH PREFAULT AND POSTFAULT.
            msec_per_buff = TimeInBuffer()

            If Not TCF.dsp Is Nothing Then
                Dim prefaultTimeval As Single = msec_per_buff * TCF.dsp(0).prefault
                PreFaultDataTextBox.Text = prefaultTimeval.ToString("0.0000")

                ' Cycles are worked out from the already-rounded time text, dividing by 1/FPSF,
                ' which is the same as multiplying by FPSF. This keeps the two boxes consistent:
                ' for example, 0.0500 with FPSF = 60 gives 3.0000. If FPSF is 0, 1.0/FPSF is
                ' Infinity and the cycles box shows 0.0000.
                Prefdataincyclestxtbox.Text = (CDbl(prefaultTimeval.ToString("0.0000")) / (1.0 / FPSF)).ToString("0.0000")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdatePrefaultTimeAndCycles exception : " & ex.Message)
        End Try
    End Function


    'METHOD TO UPDATE POSTFAULT TIME AND NO.OF CYCLES...
    Private Function UpdatePostfaultTimeAndCycles()
        Try
            ' The postfault time is msec_per_buff times the postfault buffer count. Cycles are
            ' derived from the rounded time in the same way as for prefault.
            msec_per_buff = TimeInBuffer()
            If Not TCF.dsp Is Nothing Then
                Dim posttimeval As Single = msec_per_buff * TCF.dsp(0).postfault
                PostFaultDataTextBox.Text = posttimeval.ToString("0.0000")

                Postfaultdataincyctxtbox.Text = (CDbl(posttimeval.ToString("0.0000")) / (1.0 / FPSF)).ToString("0.0000")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdatePostfaultTimeAndCycles exception : " & ex.Message)
        End Try
    End Function


    'Added on Aug 19th 2008
    'METHOD TO UPDATE MINFAULT TIME AND NO.OF CYCLES...
    Private Function UpdateMinfaultTimeAndCycles()
        Try
            ' Uses the same calculation as prefault, with the minfault buffer count of dsp(0).
            msec_per_buff = TimeInBuffer()
            If Not TCF.dsp Is Nothing Then
                Dim minfltval As Single = msec_per_buff * TCF.dsp(0).minfault
                MinFaultDataTextBox.Text = minfltval.ToString("0.0000")

                Minfaultdataincyctxtbox.Text = (CDbl(minfltval.ToString("0.0000")) / (1.0 / FPSF)).ToString("0.0000")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdateMinfaultTimeAndCycles exception : " & ex.Message)
        End Try
    End Function

    'Added on Aug 19th 2008....Assuming minfault is same as prefault and Maxfault is same as postfault.
    'METHOD TO UPDATE MAXFAULT TIME AND NO.OF CYCLES...	

    Private Function UpdateMaxfaultTimeAndCycles()
        Try
            ' Uses the same calculation as postfault, with the maxfault buffer count of dsp(0).
            msec_per_buff = TimeInBuffer()
            If Not TCF.dsp Is Nothing Then
                Dim maxfltval As Single = msec_per_buff * TCF.dsp(0).maxfault
                MaxFaultDataTextBox.Text = maxfltval.ToString("0.0000")

                Maxfaultdataincyctxtbox.Text = (CDbl(maxfltval.ToString("0.0000")) / (1.0 / FPSF)).ToString("0.0000")

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdateMaxfaultTimeAndCycles exception : " & ex.Message)
        End Try
    End Function



    Private Function UpdateMegabytesStorage()
        Try
            ' memory_limit is divided by 16 with floating division, so fractions are kept. For
            ' example, 40 gives 2.5 and 160 gives 10. Unlike the fault methods, this one does not
            ' check TCF.recorder for Nothing; that case ends up in the catch.
            Dim megabytestorage As Single = CSng(TCF.recorder.memory_limit / 16)
            MemoryLimitMbTextBox.Text = CStr(megabytestorage)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdateMegabytesStorage exception : " & ex.Message)
        End Try
    End Function

#End Region

#Region "Populate fields of EditRecordinfo Events"
    'Procedure to Display PreFault Time and Cycles 
    Public Function DisplayPrefaultTimeAndCycles()
        Try
            ' Shows the raw prefault buffer count, not a time. The time and cycles are filled in
            ' by UpdatePrefaultTimeAndCycles.
            If Not TCF.dsp Is Nothing Then PrefaultTextBox.Text = CStr(TCF.dsp(0).prefault)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayPrefaultTimeAndCycles exception : " & ex.Message)
        End Try
    End Function

    Public Function DisplayPostfaultBuffers()
        Try
            ' Shows the raw postfault buffer count from the first DSP entry only.
            If Not TCF.dsp Is Nothing Then PostFaultTextBox.Text = CStr(TCF.dsp(0).postfault)


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayPostfaultBuffers exception : " & ex.Message)
        End Try
    End Function

    Public Function DisplayMinfaultBuffers()
        Try
            ' Shows the raw minfault buffer count from dsp(0), and leaves the box unchanged when
            ' no DSP array is loaded.
            If Not TCF.dsp Is Nothing Then MinFaultTextBox.Text = CStr(TCF.dsp(0).minfault)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayMinfaultBuffers exception : " & ex.Message)
        End Try
    End Function

    Public Function DisplayMaxfaultBuffers()
        Try
            ' Shows the raw maxfault buffer count from dsp(0), and leaves the box unchanged when
            ' no DSP array is loaded.
            If Not TCF.dsp Is Nothing Then MaxFaultTextBox.Text = CStr(TCF.dsp(0).maxfault)


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayMaxfaultBuffers exception : " & ex.Message)
        End Try
    End Function

    ' changed UInt16 to UInt32 in all statements for CBuf field values to show memory limit.

    Public Function DisplayMemoryLimit() As Object
        Try
            ' CUInt rounds a fractional value to the nearest integer, with halves going to even,
            ' and throws OverflowException for negative values or values above UInt32.MaxValue.
            ' That exception is logged, and the box keeps its previous text.
            MemoryLimitTextBox.Text = CStr(CUInt(TCF.recorder.memory_limit))
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayMemoryLimit exception : " & ex.Message)
        End Try
    End Function

#End Region


End Class
