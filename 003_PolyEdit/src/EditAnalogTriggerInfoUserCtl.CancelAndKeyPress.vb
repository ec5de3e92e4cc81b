' Handles the cancel and navigation buttons of the analog trigger editing control, and limits its
' numeric text boxes to digits, period and backspace. The main cancel button hides the three edit
' panels on PolyEditMainFrm, brings back the home list, and then rebuilds the station title and
' channel list according to the board program type of the current DPM. The tab cancel buttons
' switch the tab control to a fixed page, and two of them also call restore routines to reload the
' values shown before editing. The previous and next buttons move the selection in AnalogTriggerLV
' and copy the selected row's text and sub-items 5, 6 and 7 into the group editing fields. Each
' Try block writes any exception, with a timestamp, to the shared writer sw instead of letting it
' reach the form.
Partial Public Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    'part contains cancel buttons and masked edit ( numbers only ) for text boxes 
    '-------------------------------------------------------------------------------
    'Allow number, period and backspace characters only & send msg to
    '-------------------------------------------------------------------------------
    Private Sub AnalogTriggerInfoCancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnalogTriggerInfoCancelBtn.Click
        Try
            ' All three edit panels are hidden, not only this one, so the home list shown below is
            ' the only view left on the main form.
            With PolyEditMainFrm
                .EditAnalogTriggerInfoUserCtl1.Visible = False
                .EditDpmInfoUserCtl1.Visible = False
                .EditChannelInfoUserCtl1.Visible = False

                ' The home button is set to PeachPuff only after ButtonColorEmpty runs, so it ends
                ' up as the one highlighted button.
                .ButtonColorEmpty()
                .HomeBtn.BackColor = Color.PeachPuff
                .CheckScrollbar()
                .HomeListView.Visible = True
                .SetDPMBtnVisibility(True)

                ' The rebuild depends on the program type stored for iCurrentDPM. Only types 1, 2,
                ' 5 and 255 clear and refill the list; for any other type the home list is made
                ' visible but keeps its earlier rows and the title is left as it was.
                Select Case hardware.BoardProgramType(iCurrentDPM)
                    Case 1
                        ' Type 1 is the only branch that calls FinishBoardInfo, and it does so
                        ' before the list is cleared.
                        FinishBoardInfo()
                        .HomeListView.Items.Clear()
                        ' The title is built in three steps: the station_name character array
                        ' becomes a string, then the one-based DPM number is appended, then the
                        ' type label. For example, with iCurrentDPM = 0 the title reads station
                        ' name, " 1", then " - FAULT DPM".
                        .StationNameTxt.Text = ""
                        .StationNameTxt.Text = New String(TCF.recorder.station_name)
                        .StationNameTxt.Text = .StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                        .StationNameTxt.Text &= " - FAULT DPM"
                        ' The list was emptied just above, so DisplayAllChannelsPerDPM is what
                        ' refills it with the channels of the current DPM.
                        .DisplayAllChannelsPerDPM()

                    Case 2
                        .HomeListView.Items.Clear()
                        .StationNameTxt.Text = ""
                        .StationNameTxt.Text = New String(TCF.recorder.station_name)
                        .StationNameTxt.Text = .StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                        .StationNameTxt.Text &= " - FREQUENCY  DPM"
                        .DisplayAllChannelsPerDPM()

                    Case 5
                        .HomeListView.Items.Clear()
                        .StationNameTxt.Text = ""
                        .StationNameTxt.Text = New String(TCF.recorder.station_name)
                        .StationNameTxt.Text = .StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                        .StationNameTxt.Text &= " - CDC DPM"
                        .DisplayAllChannelsPerDPM()

                    Case 255
                        .HomeListView.Items.Clear()
                        .StationNameTxt.Text = ""
                        .StationNameTxt.Text = New String(TCF.recorder.station_name)
                        .StationNameTxt.Text = .StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                        .StationNameTxt.Text &= " - OSCILLATOR DPM"
                        .DisplayAllChannelsPerDPM()


                End Select
            End With
        Catch ex As Exception
            ' Steps that ran before the exception are not undone, so the main form can be left
            ' with the panels hidden but the list not yet rebuilt.
            sw.WriteLine(Now.ToString & " AnalogTriggerInfoCancelBtn exception: " & ex.Message)
        End Try
    End Sub

    Private Sub EditFreqCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditFreqCancelBtn.Click
        Try

            ' The tab is moved back to page 0 first, and the frequency trigger values are then
            ' restored from ReStoreFreqTriggerValues, so edits made on the page are dropped.
            Me.AnalogTriggerInfoTabCtl.SelectedIndex = 0
            ReStoreFreqTriggerValues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditFreqCancelBtn exception: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' There is no Handles clause, so this runs only when attached with AddHandler.
    ''' </summary>
    Private Sub EditAnalogTriggerCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            Me.AnalogTriggerInfoTabCtl.SelectedIndex = 0
            ' Volts1xRestoreOriginalDataValues puts back the values held before editing, so the
            ' cancel discards edits as well as leaving the page.
            Volts1xRestoreOriginalDataValues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditAnalogTriggerCancelBtn exception: " & ex.Message)
        End Try

    End Sub

    Private Sub EditBlockCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' Unlike the other cancel buttons, this one returns to page 1 and restores no values.
            Me.AnalogTriggerInfoTabCtl.SelectedIndex = 1
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlockCancelBtn exception: " & ex.Message)
        End Try
    End Sub

    Private Sub EditBlockingCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Returns to page 3; no values are restored, so edits typed on the page stay in the
            ' text boxes.
            Me.AnalogTriggerInfoTabCtl.SelectedIndex = 3
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlockingCancelBtn exception: " & ex.Message)
        End Try
    End Sub

    Private Sub EditGroupCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditGroupCancelBtn.Click
        Try
            ' Only switches back to page 0. Values typed in the group fields are not reset here.
            Me.AnalogTriggerInfoTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditGroupCancelBtn exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The filter decides key by key. Setting Handled to True drops the character before the text
    ''' box sees it; leaving it False lets the key through.
    ''' </summary>
    Private Sub DeadBandTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeadBandTextBox.KeyPress
        Try
            ' A null argument ends the handler at once, before any property of e is read.
            If e Is Nothing Then
                Exit Sub
            End If

            ' Or is not short-circuit, so all three tests run. Code 46 is the period and 8 is
            ' backspace. A minus sign, comma or Enter is rejected, so negative numbers cannot be
            ' typed.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                ' The message box appears once for every rejected key, so holding down a letter
                ' repeats it.
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DeadBandTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same filter as DeadBandTextBox_KeyPress: digits, period and backspace only.
    ''' </summary>
    Private Sub RecloseHoldOffTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RecloseHoldOffTextBox.KeyPress
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RecloseHoldOffTextBox exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same key filter, wired to DiviationForTriggerTextBox through its Handles clause.
    ''' </summary>
    Private Sub DiviationForTriggerTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiviationForTriggerTextBox.KeyPress
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DiviationForTriggerTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same key filter for the minimum duration box.
    ''' </summary>
    Private Sub MinDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MinDurationTextBox.KeyPress
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " MinDurationTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same key filter for the operation limiter box.
    ''' </summary>
    Private Sub OperationLimiterTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OperationLimiterTextBox.KeyPress
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OperationLimiterTextBox exception: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This handler and the ones below with no Handles clause run only when attached with
    ''' AddHandler, and then apply the same digit, period and backspace filter.
    ''' </summary>
    Private Sub DIG1TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DIG1TextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub DIG2TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DIG2TextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same filter. A time constant typed here can hold more than one period, because each key is
    ''' checked on its own.
    ''' </summary>
    Private Sub TimeConstantTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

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

    Private Sub DeadBandUpperTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DeadBandUpperTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub RecloseHoldTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " RecloseHoldTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub UnderTriggerTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub UnderTriggerMinDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UnderTriggerMinDurationTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub OverTriggerTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OverTriggerTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub OperationLimTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OperationLimTextBox exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same filter. The log text for this box starts with two spaces.
    ''' </summary>
    Private Sub MaxCalibrTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & "  MaxCalibrTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub DIG1TxtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DIG1TxtBox exception: " & ex.Message)
        End Try
    End Sub
    Private Sub Dig2TxtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Dig2TxtBox exception: " & ex.Message)
        End Try
    End Sub



    ''' <summary>
    ''' Same filter for the group number box, which EditGroupPrevChCancelBtn_Click and
    ''' EditGroupNextChBtn_Click also fill from sub-item 6.
    ''' </summary>
    Private Sub GroupTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GroupTextBox.KeyPress
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " GroupTextBox exception: " & ex.Message)
        End Try
    End Sub

    Private Sub EditGroupPrevChCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditGroupPrevChCancelBtn.Click
        Try
            If sender Is Nothing Then
                Exit Sub
            End If

            ' With no row selected, Item(0) throws, and the exception is logged below with no
            ' change to the fields.
            Dim index As Integer = Me.AnalogTriggerLV.SelectedIndices.Item(0)

            ' At the first row there is nothing earlier to move to, so the fields keep their
            ' current values.
            If index = 0 Then
                Exit Sub
            End If

            ' The earlier row is selected without clearing the current one, and the fields are
            ' then read back from SelectedItems(0).
            Me.AnalogTriggerLV.Items.Item(index - 1).Selected = True
            GLableTypeTxt.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).Text
            ' Sub-items 5, 6 and 7 feed the type combo, the group box and the phase combo, so the
            ' list's column order must keep those positions.
            Me.TypeComboBox.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).SubItems(5).Text
            GroupTextBox.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).SubItems(6).Text
            Me.PhaseComboBox.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).SubItems(7).Text

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditGroupPrevChCancel :: " & ex.Message)
        End Try

    End Sub

    Private Sub EditGroupNextChBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditGroupNextChBtn.Click
        Try
            If sender Is Nothing Then
                Exit Sub
            End If

            ' The position comes from the selected item's Index. With nothing selected, Item(0)
            ' throws, and the exception is logged.
            Dim index As Integer = Me.AnalogTriggerLV.SelectedItems.Item(0).Index()

            ' The last row's Index is Count - 1. For example, with 8 rows, index 7 stops here and
            ' the fields stay as they are.
            If index = Me.AnalogTriggerLV.Items.Item(Me.AnalogTriggerLV.Items.Count - 1).Index Then
                Exit Sub
            End If


            ' Clearing first leaves the new row as the only selection, so SelectedItems(0) below
            ' is that row.
            Me.AnalogTriggerLV.SelectedItems.Clear()
            Me.AnalogTriggerLV.Items.Item(index + 1).Selected = True
            GLableTypeTxt.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).Text
            TypeComboBox.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).SubItems(5).Text
            GroupTextBox.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).SubItems(6).Text
            PhaseComboBox.Text = Me.AnalogTriggerLV.SelectedItems.Item(0).SubItems(7).Text

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditGroupNextChBtn :: " & ex.Message)
        End Try
    End Sub



    Private Sub PhaseComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PhaseComboBox.KeyPress
        ' Any character typed into the phase combo sets HaveChanged_TcfData, even if the text ends
        ' up unchanged.
        HaveChanged_TcfData = True
    End Sub

    ''' <summary>
    ''' A fixed value is passed through TCFReaderModule.MakeFltFreqLim and UShort2Short into
    ''' flt_freq_data.Flimit.level, and DisplayDeviation is then called. No return type or Return is
    ''' given, so the function returns Nothing as Object.
    ''' </summary>
    Private Function MyTestFunction()
        Dim flt As Double = 6666666666666.0
        flt_freq_data.Flimit.level = UShort2Short(TCFReaderModule.MakeFltFreqLim(flt))
        DisplayDeviation()
    End Function

End Class
