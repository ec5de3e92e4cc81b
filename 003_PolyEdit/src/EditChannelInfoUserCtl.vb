''' <summary>
''' A user control for viewing and editing the channel names and analog calibration data of the
''' board selected by iCurrentDPM. ChannelInfoLV lists names: rows below Boundary come from
''' dataDescriptor.sigrec through SigrecIndex, rows from Boundary to 18 show "Not available", and
''' rows from 19 up come from dataDescriptor.digitalchannel through DigrecIndex. ChannelInfoLV1
''' lists the calibration of each ANALOGFLAG channel below Boundary. ChannelInfoTabCtl shows the
''' lists on tab 0, name editing on tab 1 and calibration on tab 2. EditChnl and EditCalibData load
''' the edit boxes and set the shared sig_index, dig_index and allchannellist_box_index, which the
''' Apply buttons and KeyUp handlers then write through. Every handler catches its own exceptions
''' and logs them to sw.
''' </summary>
Public Class EditChannelInfoUserCtl
    ''' <summary>
    ''' click change text to EditChNameBtn and select edit chn and view tab
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToEditChNameBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToEditChNameBtn.Click, ChannelInfoLV.DoubleClick
        ' Wired to both the button and a double-click on the name list, so either one opens the
        ' name tab for the selected row.
        Try
            If sender Is Nothing Then Return
            EditChnl(True)
        Catch ex As Exception
            sw.WriteLine("ToEditChNameBtn_Click Exception" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing. The name boxes change only through EditChnl or the Next/Prev buttons, not on
    ''' selection.
    ''' </summary>
    Private Sub ChannelInfoLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelInfoLV.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Populates the edit channel name box with the details of currently selected channel
    ''' </summary>
    ''' <remarks></remarks>
    Private Function EditChnl(ByVal flipTab As Boolean)
        ' With flipTab False, the boxes are filled but the visible tab stays where it is.
        Try
            ' Falls back to row 0 when nothing is selected, so SelectedIndices(0) below has a
            ' value. On an empty list, Add(0) throws and the catch logs it.
            If ChannelInfoLV.SelectedItems.Count = 0 Then
                ChannelInfoLV.SelectedIndices.Add(0)
            End If

            ' Stored in the shared field, so NextChannelBtn and PrevChannelBtn later test this row
            ' rather than the one they move to.
            allchannellist_box_index = ChannelInfoLV.SelectedIndices(0)
            Dim this_index As Short
            ' Rows below Boundary are sigrec channels. sig_index is left pointing at this record,
            ' and the calibration handlers also use it.
            If allchannellist_box_index < Boundary Then
                this_index = allchannellist_box_index
                sig_index = Mdpm(iCurrentDPM).SigrecIndex(this_index)
                InputDescriptionTextBox.Text = New String(dataDescriptor.sigrec(sig_index).ident)
                GraphLabelTextBox.Text = New String(dataDescriptor.sigrec(sig_index).glable)
                GUnitsTxtBox.Text = New String(dataDescriptor.sigrec(sig_index).vdata.asets.gunits)
                ' Graph units are shown only for ANALOGFLAG channels. Other sigrec types hide the
                ' box but keep its text.
                If Mdpm(iCurrentDPM).ChannelType(this_index) = ANALOGFLAG Then
                    GUnitsTxtBox.Visible = True
                    GunitsLbl.Visible = True
                Else
                    GUnitsTxtBox.Visible = False
                    GunitsLbl.Visible = False
                End If
            ElseIf allchannellist_box_index >= Boundary And allchannellist_box_index < 19 Then
                Exit Function
            Else
                ' Rows from 19 up are digital channels. dig_index is looked up by the list row
                ' itself, and digital channels never show units.
                this_index = allchannellist_box_index
                dig_index = Mdpm(iCurrentDPM).DigrecIndex(this_index)
                InputDescriptionTextBox.Text = New String(dataDescriptor.digitalchannel(dig_index).ident)
                GraphLabelTextBox.Text = New String(dataDescriptor.digitalchannel(dig_index).glabel)
                GUnitsTxtBox.Visible = False
                GunitsLbl.Visible = False
            End If
            If flipTab Then
                ChannelInfoTabCtl.SelectedIndex = 1
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditChnl exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Makes sure a calibration row is selected before EditCalibData reads SelectedItems(0).
    ''' </summary>
    Private Sub ToCalibrationDataBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToCalibrationDataBtn.Click, ChannelInfoLV1.DoubleClick
        Try
            If sender Is Nothing Then Return
            If ChannelInfoLV1.SelectedItems.Count = 0 Then
                ChannelInfoLV1.SelectedIndices.Add(0)
            End If
            EditCalibData(True)
        Catch ex As Exception
            sw.WriteLine("ToCalibrationDataBtn_Click Exception:" + ex.Message)
        End Try
    End Sub

    Private Function EditCalibData(ByVal flipTab As Boolean)
        Try
            ' The five text boxes are copied from the selected row's columns 1 to 5, as
            ' DisplayAnalogChannelCalibration or ApplyCalibBtn last wrote them, not read back from
            ' dataDescriptor.
            CTPTPrimaryTextBox.Text = ChannelInfoLV1.SelectedItems(0).SubItems(1).Text
            CTPTSecondaryTextBox.Text = ChannelInfoLV1.SelectedItems(0).SubItems(2).Text
            MoveDecimalTextBox.Text = ChannelInfoLV1.SelectedItems(0).SubItems(3).Text
            SecondaryCalibrTextBox.Text = ChannelInfoLV1.SelectedItems(0).SubItems(4).Text
            PrimaryCalibrTextBox.Text = ChannelInfoLV1.SelectedItems(0).SubItems(5).Text
            Dim this_index As Short
            ' A calibration row number is a position among analog channels, not a channel number.
            ' It is mapped back to a channel before sig_index is looked up.
            this_index = ChannelInfoLV1.SelectedIndices(0)
            Dim one_great As Short
            one_great = ListBoxIndex_To_MyDpmIndex(this_index)
            ' Every later KeyUp and ApplyCalibBtn writes into the record at this sig_index. If the
            ' lookup throws, the catch leaves sig_index at the channel loaded before.
            sig_index = Mdpm(iCurrentDPM).SigrecIndex(one_great)
            If flipTab Then
                ChannelInfoTabCtl.SelectedIndex = 2
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ToCalibrationDataBtn exception : " + ex.Message)
        End Try
    End Function
    Function ListBoxIndex_To_MyDpmIndex(ByVal this_index As Integer) As Integer
        Try
            ' Returns -1 when no channel below Boundary has this position. That value is passed on
            ' unchanged to SigrecIndex by EditCalibData.
            Dim dpm_index As Integer = -1
            Dim i As Integer

            For i = 0 To Boundary - 1
                ' PosnInTypeOrder is 1-based and counted per channel type, and row numbers are
                ' 0-based, so row 0 matches the ChannelType 1 channel whose position is 1.
                If Mdpm(iCurrentDPM).ChannelType(i) = ANALOGFLAG AndAlso Mdpm(iCurrentDPM).PosnInTypeOrder(i) = (this_index + 1) Then
                    dpm_index = i
                    Exit For
                End If
            Next
            ' The match is correct only when PosnInTypeOrder numbers ANALOGFLAG channels in the
            ' same ascending order in which AnalogChannelCalib adds their rows.
            ListBoxIndex_To_MyDpmIndex = dpm_index
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ListBoxIndex_To_MyDpmIndex exception : " + ex.Message)
        End Try
    End Function
    Private Sub EditAnalogTriggerInfoBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAnalogTriggerInfoBtn.Click
        Try
            ' Hides the main form's other panels, then shows the trigger panel on its first tab.
            ' It highlights only the analog button and repopulates the trigger labels.
            PolyEditMainFrm.DisableUserControl()
            PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.Visible = True
            PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerInfoTabCtl.SelectedIndex = 0
            PolyEditMainFrm.EditAnalogInfoBtn.BackColor = System.Drawing.Color.PeachPuff
            PolyEditMainFrm.EditRecorderInfoBtn.BackColor = System.Drawing.Color.Empty
            PolyEditMainFrm.EditDpmInfoBtn.BackColor = System.Drawing.Color.Empty
            PolyEditMainFrm.EditChannelInfoBtn.BackColor = System.Drawing.Color.Empty
            PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.PopulateAnalogTriggerglabel()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditAnalogTriggerInfoBtn exception: " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' decrement ichecked dpm
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ChannelPrevDpmBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelPrevDpmBtn.Click
        Try
            ' Steps back one board with wraparound. With four boards, board 0 goes to board 3.
            iCurrentDPM = iCurrentDPM - 1
            If iCurrentDPM = -1 Then
                iCurrentDPM = ToatalBoardCount - 1
            End If
            ' If no program types are known, this returns after iCurrentDPM has already changed,
            ' so the lists still show the previous board.
            If hardware.BoardProgramType Is Nothing Then Return
            ' TCF boards get FinishBoardInfo before the lists are rebuilt for the new board.
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()
            End If

            PopulateAnalogDigitalChannelNames()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ChannelPrevDpmBtn exception: " + ex.Message)
        End Try
    End Sub

    Private Sub EditChannelCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditChannelCancelBtn.Click
        Try
            ' Only switches back to the list tab. Name edits reach the data only through ApplyBtn.
            ChannelInfoTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditChannelCancelBtn exception: " + ex.Message)
        End Try
    End Sub

    Private Sub CalibrationCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrationCancelBtn.Click
        Try
            ' Only switches tabs. Values the KeyUp handlers already wrote into dataDescriptor stay
            ' written.
            ChannelInfoTabCtl.SelectedIndex = 0
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " CalibrationCancelBtn exception: " + ex.Message)
        End Try
    End Sub

    Private Sub EditChannelInfoUserCtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The help file is attached only when it sits beside the executable. Otherwise
            ' HelpProvider1 keeps its designer setting.
            If IO.File.Exists(Application.StartupPath + "\POLYEDIT Help.chm") Then
                HelpProvider1.HelpNamespace = Application.StartupPath + "\POLYEDIT Help.chm"
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditChannelInfoUserCtl exception: " + ex.Message)
        End Try

    End Sub

    Private Sub ChannelInfoCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelInfoCancelBtn.Click
        Try
            ' Hides the three editing panels and restores the home list, the Home button highlight
            ' and the board buttons.
            PolyEditMainFrm.EditChannelInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditRecordInfoUserCtl1.Visible = False
            PolyEditMainFrm.EditDpmInfoUserCtl1.Visible = False
            PolyEditMainFrm.ButtonColorEmpty()
            PolyEditMainFrm.HomeBtn.BackColor = Color.PeachPuff
            PolyEditMainFrm.CheckScrollbar()
            PolyEditMainFrm.HomeListView.Visible = True
            PolyEditMainFrm.SetDPMBtnVisibility(True)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ChannelInfoCancelBtn exception: " + ex.Message)
        End Try

    End Sub

    Private Sub CTPTTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CTPTPrimaryTextBox.KeyPress
        Try
            If sender Is Nothing Then Return
            ' Accepts digits, the period (46) and backspace (8). Any other key is swallowed and a
            ' message box is shown, so a typed value can only be an unsigned decimal number.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " CTPTTextBox exception: " + ex.Message)
        End Try
    End Sub
    Private Sub CTPTSecondaryTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CTPTSecondaryTextBox.KeyPress
        Try
            If sender Is Nothing Then Return
            ' Same filter as CTPTPrimaryTextBox_KeyPress.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " CTPTSecondaryTextBox exception: " + ex.Message)
        End Try
    End Sub

    Private Sub MoveDecimalTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MoveDecimalTextBox.KeyPress
        Try
            If sender Is Nothing Then Return
            ' Same filter. It also rejects '-', so typing alone cannot give the negative shifts
            ' that InputDecimalPoint and ApplyCalibBtn accept.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MoveDecimalTextBox exception: " + ex.Message)
        End Try
    End Sub
    Private Sub SecondaryCalibrTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SecondaryCalibrTextBox.KeyPress
        Try
            If sender Is Nothing Then Return
            ' Same digit, period and backspace filter.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SecondaryCalibrTextBox exception: " + ex.Message)
        End Try
    End Sub
    Private Sub PrimaryCalibrTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PrimaryCalibrTextBox.KeyPress
        Try
            If sender Is Nothing Then Return
            ' Same digit, period and backspace filter.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PrimaryCalibrTextBox exception: " + ex.Message)
        End Try
    End Sub



    ''' <summary>
    ''' navigating to next channel and select the item
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NextChannelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextChannelBtn.Click
        Try
            If sender Is Nothing Then Return
            Dim index As Integer
            ' Throws when nothing is selected, and the catch logs it.
            index = ChannelInfoLV.SelectedIndices(0)
            ' On the last row, the button does nothing.
            If index = ChannelInfoLV.Items(ChannelInfoLV.Items.Count - 1).Index Then Return

            'check the index
            ChannelInfoLV.Items(index + 1).Selected = True

            ' Moving onto row Boundary jumps straight to row 19, skipping the unavailable rows. If
            ' Boundary were 16, Next on row 15 would select row 16 and then row 19.
            If index + 1 = Boundary Then

                ' After this, index + 1 is 20, so the else branch below also runs. It rewrites the
                ' same text and hides the units, which overrides the visibility set just below.
                index = 19
                ChannelInfoLV.Items(index).Selected = True
                InputDescriptionTextBox.Text = ChannelInfoLV.SelectedItems(0).Text
                GraphLabelTextBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(1).Text
                GUnitsTxtBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(2).Text
                If Mdpm(iCurrentDPM).ChannelType(index) = ANALOGFLAG Then
                    GUnitsTxtBox.Visible = True
                    GunitsLbl.Visible = True
                Else
                    GUnitsTxtBox.Visible = False
                    GunitsLbl.Visible = False
                End If

            End If

            ' The target row is still a sigrec row. Its channel type decides whether units are
            ' shown.
            If index + 1 < Boundary Then
                InputDescriptionTextBox.Text = ChannelInfoLV.SelectedItems(0).Text
                GraphLabelTextBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(1).Text
                GUnitsTxtBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(2).Text
                If Mdpm(iCurrentDPM).ChannelType(index + 1) = ANALOGFLAG Then
                    GUnitsTxtBox.Visible = True
                    GunitsLbl.Visible = True
                Else
                    GUnitsTxtBox.Visible = False
                    GunitsLbl.Visible = False
                End If

            Else
                ' Tests the row last loaded by EditChnl or ApplyChannelBtn, not the row just
                ' selected.
                If allchannellist_box_index >= Boundary And allchannellist_box_index < 19 Then
                    Exit Sub
                End If
                ' Digital rows have only a description and a graph label. The units box keeps its
                ' text but is hidden.
                InputDescriptionTextBox.Text = ChannelInfoLV.SelectedItems(0).Text
                GraphLabelTextBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(1).Text
                GUnitsTxtBox.Visible = False
                GunitsLbl.Visible = False
            End If

            ' Neither Next nor Prev updates sig_index, dig_index or allchannellist_box_index.
            ' ApplyChannelBtn reads the selection again itself.
            ChannelInfoTabCtl.SelectedIndex = 1


        Catch ex As Exception
            sw.WriteLine(Now.ToString + " NextChannelBtn exception: " + ex.Message)
        End Try
    End Sub
    Private Sub PrevChannelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrevChannelBtn.Click
        Try
            If sender Is Nothing Then Return
            Dim index As Integer
            ' Unlike NextChannelBtn, this uses SelectedItems. It throws when nothing is selected,
            ' and the catch logs it.
            index = ChannelInfoLV.SelectedItems(0).Index
            If index = 0 Then Return
            ChannelInfoLV.Items(index - 1).Selected = True
            ' Moving back from row 19 sets index to Boundary, so the branch below selects row
            ' Boundary - 1, the last sigrec row, stepping over the unavailable rows.
            If index = 19 Then
                index = Boundary
                ChannelInfoLV.Items(index + 1).Selected = True
            End If

            ' Any target row below 19 takes this path, including unavailable rows reached from
            ' just above them.
            If index - 1 < 19 Then
                ChannelInfoLV.Items(index - 1).Selected = True
                InputDescriptionTextBox.Text = ChannelInfoLV.SelectedItems(0).Text
                GraphLabelTextBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(1).Text
                GUnitsTxtBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(2).Text
                If Mdpm(iCurrentDPM).ChannelType(index - 1) = ANALOGFLAG Then
                    GUnitsTxtBox.Visible = True
                    GunitsLbl.Visible = True
                Else
                    GUnitsTxtBox.Visible = False
                    GunitsLbl.Visible = False
                End If
            Else
                ' Same test as in NextChannelBtn, on the row last loaded by EditChnl or
                ' ApplyChannelBtn.
                If allchannellist_box_index >= Boundary And allchannellist_box_index < 19 Then
                    Exit Sub
                End If
                InputDescriptionTextBox.Text = ChannelInfoLV.SelectedItems(0).Text
                GraphLabelTextBox.Text = ChannelInfoLV.SelectedItems(0).SubItems(1).Text
                GUnitsTxtBox.Visible = False
                GunitsLbl.Visible = False
            End If
            ChannelInfoTabCtl.SelectedIndex = 1
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " NextChannelBtn exception: " + ex.Message)
        End Try
    End Sub

    Private Sub ChannelInfoLV1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelInfoLV1.SelectedIndexChanged

        ' Fires on every selection change, including one that leaves nothing selected. In that
        ' case EditCalibData's catch logs the failed SelectedItems(0) read.
        EditCalibData(False)
    End Sub

    Private Sub ApplyChannelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyBtn.Click
        Try
            If sender Is Nothing Then Return
            Dim index As Integer
            index = ChannelInfoLV.SelectedItems(0).Index
            ' Read again here, so Apply always writes to the selected row, whichever way the boxes
            ' were filled.
            allchannellist_box_index = ChannelInfoLV.SelectedIndices(0)
            Dim this_index As Integer
            ' Stays 0 on the digital path. The ChannelInfoLV1 update below then runs only for
            ' sigrec channels of type 1.
            Dim analog_type As Short
            If allchannellist_box_index < Boundary Then
                index = allchannellist_box_index
                this_index = Mdpm(iCurrentDPM).SigrecIndex(index)
                ChannelInfoLV.Items(index).Selected = True
                this_index = Mdpm(iCurrentDPM).SigrecIndex(index)
                ' Each name is written twice: as ASCII bytes into WriteData and as text into
                ' dataDescriptor. The byte arrays are then resized to fixed lengths.
                WriteData.sigrec(this_index).ident = System.Text.Encoding.ASCII.GetBytes(InputDescriptionTextBox.Text)
                dataDescriptor.sigrec(this_index).ident = InputDescriptionTextBox.Text
                ' ReDim Preserve fixes ident at 30 bytes: a longer description is cut to 30 and a
                ' shorter one is zero-padded.
                ReDim Preserve WriteData.sigrec(this_index).ident(29)
                WriteData.sigrec(this_index).glable = System.Text.Encoding.ASCII.GetBytes(GraphLabelTextBox.Text)
                dataDescriptor.sigrec(this_index).glable = GraphLabelTextBox.Text
                ' glable is fixed at 9 bytes. "Volts" gives 5 ASCII bytes followed by 4 zero
                ' bytes.
                ReDim Preserve WriteData.sigrec(this_index).glable(8)
                analog_type = Mdpm(iCurrentDPM).ChannelType(index)
                ' Units are stored only for type 1 channels, in a 10-byte gunits array.
                If analog_type = 1 Then
                    WriteData.sigrec(this_index).vdata.asets.gunits = System.Text.Encoding.ASCII.GetBytes(GUnitsTxtBox.Text)
                    dataDescriptor.sigrec(this_index).vdata.asets.gunits = GUnitsTxtBox.Text
                    ReDim Preserve WriteData.sigrec(this_index).vdata.asets.gunits(9)
                End If
                ' Turns the channel into its row in ChannelInfoLV1. Position 3 becomes row 2,
                ' which is used at the end to refresh that row's label.
                index = Mdpm(iCurrentDPM).PosnInTypeOrder(index) - 1
            ElseIf allchannellist_box_index >= Boundary And allchannellist_box_index < 19 Then
                ' Unavailable rows are left unchanged, and saveflag is not set.
                Exit Sub
            Else
                ' Digital channels get the same 30-byte ident and 9-byte glabel arrays. The units
                ' box is cleared, so the list row gets an empty units column.
                index = allchannellist_box_index
                dig_index = Mdpm(iCurrentDPM).DigrecIndex(index)
                ChannelInfoLV.Items(index).Selected = True
                WriteData.digitalchannel(dig_index).ident = System.Text.Encoding.ASCII.GetBytes(InputDescriptionTextBox.Text)
                dataDescriptor.digitalchannel(dig_index).ident = InputDescriptionTextBox.Text
                ReDim Preserve WriteData.digitalchannel(dig_index).ident(29)
                WriteData.digitalchannel(dig_index).glabel = System.Text.Encoding.ASCII.GetBytes(GraphLabelTextBox.Text)
                dataDescriptor.digitalchannel(dig_index).glabel = GraphLabelTextBox.Text
                ReDim Preserve WriteData.digitalchannel(dig_index).glabel(8)
                GUnitsTxtBox.Text = ""
                GUnitsTxtBox.Visible = False
                GunitsLbl.Visible = False
                ' Set here but not used afterwards, because analog_type is 0 on this path.
                index = dig_index

            End If
            ' SubItems(0) is the item's own text, so all three visible columns of the name row are
            ' refreshed from the boxes.
            With ChannelInfoLV.Items(allchannellist_box_index)
                .SubItems(0).Text = InputDescriptionTextBox.Text
                .SubItems(1).Text = GraphLabelTextBox.Text
                .SubItems(2).Text = GUnitsTxtBox.Text
            End With
            ' The calibration list shows the graph label as its first column, so a renamed sigrec
            ' channel of type 1 is relabelled there too.
            If analog_type = 1 Then
                ChannelInfoLV1.Items(index).SubItems(0).Text = GraphLabelTextBox.Text
            End If
            ' Refreshes the home list and sets saveflag, which marks unsaved changes.
            PolyEditMainFrm.UpdataHomeListview()
            saveflag = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ApplyChannelBtn exception: " + ex.Message)
        End Try
    End Sub


    Private Sub ApplyCalibBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyCalibBtn.Click
        Try
            If sender Is Nothing Then Return
            Dim index As Integer
            ' Only used to pick the ChannelInfoLV1 row to refresh. The data is written at
            ' sig_index, which was set by EditCalibData.
            index = ChannelInfoLV1.SelectedIndices(0)
            If Double2UShort(CTPTPrimaryTextBox.Text) > Double.MaxValue Then Return
            If Double2UShort(CTPTSecondaryTextBox.Text) > Double.MaxValue Then Return
            ' Writes the low 14 bits of primary from CTPTPrimaryTextBox, keeping the top two bits.
            InputPrimaryWinding(sig_index)
            ' Replaces the whole of second with the typed number. Only its low byte survives the
            ' masking below, so 300 is kept as 44, and 0 is kept as 0, unlike
            ' InputSecondaryWinding.
            dataDescriptor.sigrec(sig_index).vdata.asets.second = CTPTSecondaryTextBox.Text

            Dim uwcg_two As Short
            ' An empty shift is taken as 0; a non-numeric shift makes CShort throw here, after
            ' primary and second were already written; the catch only logs.
            If MoveDecimalTextBox.Text = "" Then MoveDecimalTextBox.Text = 0
            uwcg_two = CShort(MoveDecimalTextBox.Text)
            ' The shift is clamped to -12..12. A typed 20 becomes 12, and the row then shows 12.
            If uwcg_two >= 0 And uwcg_two > 12 Then
                uwcg_two = 12
            End If

            If uwcg_two < 0 And uwcg_two < -12 Then
                uwcg_two = -12
            End If

            ' The shift goes into the high byte. A shift of 2 becomes &H200; -3 becomes -768,
            ' whose low 16 bits are &HFD00.
            uwcg_two = uwcg_two << 8
            ' The secondary winding in the low byte is kept, then the shift is ORed in. Secondary
            ' 5 with shift 2 gives &H205, or 517.
            dataDescriptor.sigrec(sig_index).vdata.asets.second = dataDescriptor.sigrec(sig_index).vdata.asets.second And &HFF
            dataDescriptor.sigrec(sig_index).vdata.asets.second = dataDescriptor.sigrec(sig_index).vdata.asets.second Or uwcg_two

            With ChannelInfoLV1.Items(index)
                .SubItems(1).Text = CTPTPrimaryTextBox.Text
                .SubItems(2).Text = CTPTSecondaryTextBox.Text
                ' Column 3 is decoded from the stored value. With 517 it shows 517 >> 8 = 2, the
                ' clamped shift rather than the typed text.
                .SubItems(3).Text = ((dataDescriptor.sigrec(sig_index).vdata.asets.second) >> 8)
                .SubItems(4).Text = SecondaryCalibrTextBox.Text
                .SubItems(5).Text = PrimaryCalibrTextBox.Text
            End With
            ' Columns 4 and 5 take the calibration boxes as typed. The stored secondary and calib
            ' values were already set by the KeyUp handlers.
            ChannelInfoTabCtl.SelectedIndex = 0
            saveflag = True
            PolyEditMainFrm.UpdataHomeListview()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ApplyCalibBtn exception: " + ex.Message)
        End Try
    End Sub
    Function DisplayAnalogChannelName(ByVal from_i As Short)
        Try
            Dim sigrec_index As Short
            ' Builds one row for list position from_i and appends it. The row's place in
            ' ChannelInfoLV therefore depends on every earlier call having added exactly one row.
            Dim item As New ListViewItem
            If from_i < Boundary Then
                sigrec_index = Mdpm(iCurrentDPM).SigrecIndex(from_i)
                ' A negative record index adds an empty row, so every later row keeps its channel
                ' number.
                If sigrec_index < 0 Then
                    item.SubItems.Add("")
                    item.SubItems.Add("")
                    ChannelInfoLV.Items.Add(item)
                    Exit Function
                End If
                ' A record whose ident starts with NUL gets blank text. Otherwise the whole char
                ' array, with any trailing NULs, becomes the text.
                If dataDescriptor.sigrec(sigrec_index).ident(0) = ChrW(0) Then
                    item.Text = ""
                Else
                    item.Text = New String(dataDescriptor.sigrec(sigrec_index).ident)
                End If
                item.SubItems.Add(New String(dataDescriptor.sigrec(sigrec_index).glable))
                item.SubItems.Add(New String(dataDescriptor.sigrec(sigrec_index).vdata.asets.gunits))
            ElseIf from_i >= Boundary And from_i < 19 Then
                item.SubItems.Add("Not available")
            Else
                ' On the digital path, a missing Mdpm or a negative DigrecIndex adds no row at
                ' all. Every later row then sits one place earlier than its position.
                If Mdpm Is Nothing Then Exit Function
                sigrec_index = Mdpm(iCurrentDPM).DigrecIndex(from_i)
                If sigrec_index < 0 Then Exit Function

                If dataDescriptor.digitalchannel(sigrec_index).ident(0) = ChrW(0) Then
                    item.Text = ""
                Else
                    item.Text = New String(dataDescriptor.digitalchannel(sigrec_index).ident)
                End If
                item.SubItems.Add(New String(dataDescriptor.digitalchannel(sigrec_index).glabel))
                item.SubItems.Add("")
            End If
            ' The list is wrapped in BeginUpdate/EndUpdate for each single add.
            ChannelInfoLV.BeginUpdate()
            ChannelInfoLV.Items.Add(item)
            ChannelInfoLV.EndUpdate()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayAnalogChannelName exception: " + ex.Message)
        End Try
    End Function

    '''
    ''' <summary>
    ''' reading 50 anologue channel from allchannelist and display it
    ''' </summary>
    ''' <remarks></remarks>
    Function AnalogChannelName()
        ' Requests positions 0 through 50, which is 51 rows. The loop counter and alg_channel_no
        ' advance together.
        Dim alg_channel_no As Short
        alg_channel_no = 0
        Try
            Dim k As Short
            For k = 0 To 50
                DisplayAnalogChannelName(alg_channel_no)
                alg_channel_no += 1
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InitChannelListView exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' populates the analog and digital names
    ''' </summary>
    ''' <remarks></remarks>
    Function PopulateAnalogDigitalChannelNames()
        Try
            ' Board index 0, 1 and 2 get their own label. Any other index, including ones above 3,
            ' is labelled "BOARD 4".
            If iCurrentDPM = 0 Then
                BoardinformTxtbox.Text = "BOARD 1"
            ElseIf iCurrentDPM = 1 Then
                BoardinformTxtbox.Text = "BOARD 2"
            ElseIf iCurrentDPM = 2 Then
                BoardinformTxtbox.Text = "BOARD 3"
            Else
                BoardinformTxtbox.Text = "BOARD 4"
            End If
            ' Both lists are cleared first, because the display functions only ever append rows.
            ChannelInfoLV.Items.Clear()
            ChannelInfoLV1.Items.Clear()
            ' Names are filled before calibration. Each call covers only the board currently in
            ' iCurrentDPM.
            AnalogChannelName()
            AnalogChannelCalib()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PopulateAnalogDigitalChannelNames: : " + ex.Message)
        End Try
    End Function
    Function DisplayAnalogChannelCalibration(ByVal from_i As Short)
        Try
            Dim sigrec_index As Short
            Dim item As New ListViewItem
            If Mdpm Is Nothing Then Exit Function
            ' from_i is a channel index, not a row. The row lands at the next free place in
            ' ChannelInfoLV1.
            sigrec_index = Mdpm(iCurrentDPM).SigrecIndex(from_i)
            item.Text = New String(dataDescriptor.sigrec(sigrec_index).glable)
            ' Column 1 is the winding in the low 14 bits of primary. Column 2 is the low byte of
            ' second, and column 3 is its high byte, the decimal shift.
            item.SubItems.Add(dataDescriptor.sigrec(sigrec_index).vdata.asets.primary And &H3FFF)
            item.SubItems.Add(dataDescriptor.sigrec(sigrec_index).vdata.asets.second And &HFF)
            item.SubItems.Add((dataDescriptor.sigrec(sigrec_index).vdata.asets.second) >> 8)
            ' secondary and calib are stored as 5 divided by the typed value, so dividing 5 by
            ' them again shows what was typed: 2.5 is stored as 2 and shown as 2.50.
            If (dataDescriptor.sigrec(sigrec_index).vdata.asets.secondary >= 0.000001) Then
                item.SubItems.Add((5.0 / dataDescriptor.sigrec(sigrec_index).vdata.asets.secondary).ToString("0.00"))
            Else
                item.SubItems.Add(dataDescriptor.sigrec(sigrec_index).vdata.asets.secondary.ToString("0.00"))
            End If
            If (dataDescriptor.sigrec(sigrec_index).vdata.asets.calib >= 0.000001) Then
                item.SubItems.Add((5.0 / dataDescriptor.sigrec(sigrec_index).vdata.asets.calib).ToString("0.00"))
            Else
                ' Values below the threshold are shown raw. With the "##.00" format, the 0.001
                ' fallback shows as ".00".
                item.SubItems.Add(dataDescriptor.sigrec(sigrec_index).vdata.asets.calib.ToString("##.00"))
            End If
            ChannelInfoLV1.BeginUpdate()
            ChannelInfoLV1.Items.Add(item)
            ChannelInfoLV1.EndUpdate()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayAnalogChannelCalibration exception: " + ex.Message)
        End Try
    End Function
    Function AnalogChannelCalib()
        Dim count As Short
        count = 0
        Try
            Dim i As Short
            ' Adds rows for ANALOGFLAG channels in ascending channel order.
            ' ListBoxIndex_To_MyDpmIndex depends on this order to map a row back to its channel.
            For i = 0 To Boundary - 1
                If Mdpm(iCurrentDPM).ChannelType(i) = ANALOGFLAG Then
                    DisplayAnalogChannelCalibration(i)
                    count += 1
                End If
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogChannelCalib exception: " + ex.Message)
        End Try
    End Function

    Private Sub ChannelNextDpmBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelNextDpmBtn.Click
        Try
            ' Steps forward one board, wrapping from the last board back to 0.
            iCurrentDPM = iCurrentDPM + 1
            If iCurrentDPM = ToatalBoardCount Then
                iCurrentDPM = 0
            End If
            ' As with the previous-board button, this returns after the board index has already
            ' moved.
            If hardware.BoardProgramType Is Nothing Then Return
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()
            End If
            PopulateAnalogDigitalChannelNames()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ChannelNextDpmBtn_Click exception: " + ex.Message)
        End Try

    End Sub
    Function InputPrimaryWinding(ByVal some_index As Short)
        Try
            Dim temp As Double
            Dim value As UShort
            ' An empty box is treated as 0, and the text is rewritten so the box shows it.
            If CTPTPrimaryTextBox.Text = "" Then CTPTPrimaryTextBox.Text = 0
            ' Implicit conversion from the text. Non-numeric text throws here, and the catch logs
            ' it, leaving primary unchanged.
            temp = CTPTPrimaryTextBox.Text

            ' Values that fit are converted by rounding. A negative value throws on that
            ' conversion and is logged.
            If temp > UShort.MaxValue Then
                value = Double2UShort(temp)
            Else
                value = temp
            End If
            ' Only 14 bits are kept: 20000 becomes 20000 And &H3FFF = 3616.
            value = value And &H3FFF
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' Clears the 14 winding bits and keeps the top two bits of primary as they were.
            dataDescriptor.sigrec(some_index).vdata.asets.primary = dataDescriptor.sigrec(some_index).vdata.asets.primary And &HC000
            ' A zero winding is stored as 1. This keeps the ratio in the calibration calculations
            ' defined.
            If value <> 0 Then
                dataDescriptor.sigrec(some_index).vdata.asets.primary = dataDescriptor.sigrec(some_index).vdata.asets.primary Or value
            Else
                dataDescriptor.sigrec(some_index).vdata.asets.primary = dataDescriptor.sigrec(some_index).vdata.asets.primary Or 1
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputPrimaryWinding exception: " + ex.Message)
        End Try
    End Function

    Function CalculatePrimaryCalibration(ByVal some_index As Short)
        Try
            Dim taper, tapel As Integer
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' Both windings must be non-zero before they are divided. Otherwise calib falls back
            ' to 0.001.
            taper = (dataDescriptor.sigrec(some_index).vdata.asets.primary) And &H3FFF
            tapel = (dataDescriptor.sigrec(some_index).vdata.asets.second) And &HFF

            ' calib = secondary / primary winding × secondary winding. With secondary 2.0, primary
            ' 100 and second 5, this gives 0.1.
            If taper > 0 And tapel > 0 Then
                dataDescriptor.sigrec(some_index).vdata.asets.calib = (dataDescriptor.sigrec(some_index).vdata.asets.secondary / ((dataDescriptor.sigrec(some_index).vdata.asets.primary And &H3FFF) _
                ) * ((dataDescriptor.sigrec(some_index).vdata.asets.second And &HFF)))
            Else
                dataDescriptor.sigrec(some_index).vdata.asets.calib = 0.001F
            End If
            Dim scale As Short
            Dim ind As Short
            ' The high byte of second holds the signed shift in two's complement. 253 is read as
            ' (256 - 253) × -1 = -3.
            scale = (dataDescriptor.sigrec(some_index).vdata.asets.second And &HFF00) \ &H100
            If scale > 12 Then
                scale = (256 - scale) * -1
            End If
            ' A positive shift multiplies calib by 10 per step. Shift 2 turns 0.1 into 10, which
            ' DisplayPrimaryCalibration shows as 5 / 10 = 0.50.
            If scale > 0 Then
                For ind = 1 To scale
                    dataDescriptor.sigrec(some_index).vdata.asets.calib *= 10
                Next
            ElseIf scale < 0 Then
                For ind = 1 To scale * -1
                    dataDescriptor.sigrec(some_index).vdata.asets.calib /= 10
                Next

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " CalculatePrimaryCalibration exception: " + ex.Message)
        End Try
    End Function

    Function DisplayPrimaryCalibration(ByVal some_index As Short)
        Try
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' Shows 5 / calib, the inverse of what InputPrimaryCalibration stores. Values below
            ' 0.000001 are shown raw.
            If dataDescriptor.sigrec(some_index).vdata.asets.calib >= 0.000001 Then
                PrimaryCalibrTextBox.Text = (5 / dataDescriptor.sigrec(some_index).vdata.asets.calib).ToString("0.00")

            Else
                PrimaryCalibrTextBox.Text = dataDescriptor.sigrec(some_index).vdata.asets.calib.ToString("0.00")

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplayPrimaryCalibration exception: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Secondary winding (0-255):
    ''' convert to short neglecting the decimal part if Int32.MaxValue> value else convert to Short
    ''' Takes the dataDescripter and store that value in it, based on the Mdpm of the index
    ''' </summary>
    ''' <param name="some_index"></param>
    ''' <remarks></remarks>
    Function InputSecondaryWinding(ByVal some_index As Short)
        Try
            ' Empty counts as 0. CShort throws on non-numeric text or values outside the Short
            ' range, and the catch logs it.
            If CTPTSecondaryTextBox.Text = "" Then CTPTSecondaryTextBox.Text = 0
            If CShort(CTPTSecondaryTextBox.Text) > Int16.MaxValue Then Exit Function
            Dim tT As Short = CTPTSecondaryTextBox.Text
            Dim value As Short
            ' Only the low byte is kept: 300 becomes 44.
            value = tT And &HFF
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' The decimal shift in the high byte is kept, and only the winding byte is replaced.
            dataDescriptor.sigrec(some_index).vdata.asets.second = dataDescriptor.sigrec(some_index).vdata.asets.second And &HFF00
            ' A zero winding is stored as 1, matching InputPrimaryWinding.
            If value <> 0 Then
                dataDescriptor.sigrec(some_index).vdata.asets.second = dataDescriptor.sigrec(some_index).vdata.asets.second Or value
            Else
                dataDescriptor.sigrec(some_index).vdata.asets.second = dataDescriptor.sigrec(some_index).vdata.asets.second Or 1
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputSecondaryWinding exception: " + ex.Message)
        End Try
    End Function
    Function InputDecimalPoint(ByVal some_index As Short)
        Try
            ' Empty counts as 0. The value is clamped to -12..12 before it is shifted into the
            ' high byte.
            If MoveDecimalTextBox.Text = "" Then MoveDecimalTextBox.Text = 0
            If CShort(MoveDecimalTextBox.Text) > Int16.MaxValue Then Exit Function
            Dim tT As Short = MoveDecimalTextBox.Text
            Dim value As Short
            value = tT
            If value >= 0 And value > 12 Then
                value = 12
            End If
            If value < -12 Then
                value = -12
            End If
            ' With -3, the Short shift gives -768. Once the high byte is masked, as
            ' CalculatePrimaryCalibration does, it reads as 253, which decodes back to -3.
            value = value << 8
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' The low byte, the secondary winding, is kept while the shift is replaced.
            dataDescriptor.sigrec(some_index).vdata.asets.second = dataDescriptor.sigrec(some_index).vdata.asets.second And &HFF
            dataDescriptor.sigrec(some_index).vdata.asets.second = dataDescriptor.sigrec(some_index).vdata.asets.second Or value
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputDecimalPoint exception: " + ex.Message)
        End Try

    End Function
    Function InputSecondaryCalibration(ByVal some_index As Short)
        Try
            ' Empty counts as 0. The typed value is then stored as 5 / value.
            If SecondaryCalibrTextBox.Text = "" Then SecondaryCalibrTextBox.Text = 0
            If CSng(SecondaryCalibrTextBox.Text) > Single.MaxValue Then Exit Function
            Dim value As Single
            value = SecondaryCalibrTextBox.Text
            ' Zero, negative and tiny values store 0.001 instead of dividing by them. Typing 2.5
            ' stores 2.
            If value >= 0.000001 Then
                dataDescriptor.sigrec(some_index).vdata.asets.secondary = 5 / value
            Else
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                dataDescriptor.sigrec(some_index).vdata.asets.secondary = 0.001F
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputSecondaryCalibration exception: " + ex.Message)
        End Try
    End Function
    Function InputPrimaryCalibration(ByVal some_index As Short)
        Try
            ' Same storage rule as InputSecondaryCalibration, applied to calib.
            If PrimaryCalibrTextBox.Text = "" Then PrimaryCalibrTextBox.Text = 0
            If CSng(PrimaryCalibrTextBox.Text) > Single.MaxValue Then Exit Function
            Dim value As Single
            value = PrimaryCalibrTextBox.Text
            ' Typing 0.5 stores 10, which DisplayPrimaryCalibration turns back into 0.50.
            If value >= 0.000001 Then
                dataDescriptor.sigrec(some_index).vdata.asets.calib = 5 / value
            Else
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                dataDescriptor.sigrec(some_index).vdata.asets.calib = 0.001F
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " InputPrimaryCalibration exception: " + ex.Message)
        End Try
    End Function

    Function DisplaySecondaryCalibration(ByVal some_index As Short)
        Try
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            ' Shows 5 / secondary. The threshold here is 0.00001, ten times the one used when
            ' storing.
            If dataDescriptor.sigrec(some_index).vdata.asets.secondary >= 0.00001 Then
                SecondaryCalibrTextBox.Text = (5 / dataDescriptor.sigrec(some_index).vdata.asets.secondary).ToString("0.00")
            Else
                SecondaryCalibrTextBox.Text = dataDescriptor.sigrec(some_index).vdata.asets.secondary.ToString("0.00")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplaySecondaryCalibration exception: " + ex.Message)
        End Try
    End Function

    Function CalculateSecondaryCalibration(ByVal some_index As Short)
        Try
            If dataDescriptor.sigrec Is Nothing Then Exit Function
            Dim taper, tapel As Integer
            ' The inverse of CalculatePrimaryCalibration: secondary = calib × primary winding /
            ' secondary winding. The "/" is floating-point division, so 100 / 3 is not truncated.
            taper = (dataDescriptor.sigrec(some_index).vdata.asets.primary) And &H3FFF
            tapel = (dataDescriptor.sigrec(some_index).vdata.asets.second) And &HFF
            ' With calib 10, primary 100 and second 5, this gives 200 before the shift.
            If taper > 0 And tapel > 0 Then
                dataDescriptor.sigrec(some_index).vdata.asets.secondary = (dataDescriptor.sigrec(some_index).vdata.asets.calib * ((dataDescriptor.sigrec(some_index).vdata.asets.primary And &H3FFF) _
                            / (dataDescriptor.sigrec(some_index).vdata.asets.second And &HFF)))

            Else
                dataDescriptor.sigrec(some_index).vdata.asets.secondary = 0.001F
            End If
            Dim scale As Short
            Dim ind As Short
            ' Same decoding of the shift byte as in CalculatePrimaryCalibration.
            scale = (dataDescriptor.sigrec(some_index).vdata.asets.second And &HFF00) \ &H100
            If scale > 12 Then
                scale = (256 - scale) * -1
            End If
            ' The shift works the opposite way here: shift 2 divides 200 by 100, giving 2.0, the
            ' secondary the forward calculation started from.
            If scale > 0 Then
                For ind = 1 To scale
                    dataDescriptor.sigrec(some_index).vdata.asets.secondary /= 10
                Next
            ElseIf scale < 0 Then
                For ind = 1 To scale * -1
                    dataDescriptor.sigrec(some_index).vdata.asets.secondary *= 10
                Next

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " DisplaySecondaryCalibration exception: " + ex.Message)
        End Try
    End Function

    Private Sub CTPTPrimaryTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CTPTPrimaryTextBox.KeyUp
        Try
            ' Every keystroke writes straight into dataDescriptor at sig_index and recalculates,
            ' before ApplyCalibBtn is pressed. The primary calibration box then shows the new
            ' calib.
            InputPrimaryWinding(sig_index)
            CalculatePrimaryCalibration(sig_index)
            DisplayPrimaryCalibration(sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " CTPTPrimaryTextBox_KeyUp exception: " + ex.Message)
        End Try
    End Sub

    Private Sub CTPTSecondaryTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CTPTSecondaryTextBox.KeyUp
        Try
            ' A change to the secondary winding updates the low byte of second, then recalculates
            ' and shows calib.
            InputSecondaryWinding(sig_index)
            CalculatePrimaryCalibration(sig_index)
            DisplayPrimaryCalibration(sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " CTPTSecondaryTextBox_KeyUp exception: " + ex.Message)
        End Try
    End Sub

    Private Sub MoveDecimalTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MoveDecimalTextBox.KeyUp
        Try
            ' A change to the shift updates the high byte of second, then recalculates and shows
            ' calib.
            InputDecimalPoint(sig_index)
            CalculatePrimaryCalibration(sig_index)
            DisplayPrimaryCalibration(sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " MoveDecimalTextBox_KeyUp exception: " + ex.Message)
        End Try
    End Sub

    Private Sub SecondaryCalibrTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SecondaryCalibrTextBox.KeyUp
        Try
            ' A typed secondary calibration drives calib, and so the primary calibration box.
            InputSecondaryCalibration(sig_index)
            CalculatePrimaryCalibration(sig_index)
            DisplayPrimaryCalibration(sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SecondaryCalibrTextBox_KeyUp exception: " + ex.Message)
        End Try
    End Sub

    Private Sub PrimaryCalibrTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PrimaryCalibrTextBox.KeyUp
        Try
            ' This is the only edit that runs the reverse direction: a typed primary calibration
            ' sets calib, then secondary is recalculated and shown.
            InputPrimaryCalibration(sig_index)
            CalculateSecondaryCalibration(sig_index)
            DisplaySecondaryCalibration(sig_index)
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " PrimaryCalibrTextBox_KeyUp exception: " + ex.Message)
        End Try
    End Sub

    Private Sub ChannelInfoTabCtl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChannelInfoTabCtl.SelectedIndexChanged
        Try
            If sender Is Nothing Then Return

            ' Switching back to the list tab loads nothing. Either edit tab is loaded with a row,
            ' using row 0 if none is selected.
            If Not (CType(sender, TabControl).SelectedTab Is ChannelinfoTab) Then
                If CType(sender, TabControl).SelectedTab Is EditChannelnameTab Then
                    If ChannelInfoLV.SelectedIndices.Count = 0 Then
                        ChannelInfoLV.SelectedIndices.Add(0)
                    End If
                    ' Also covers tab switches the user makes directly, not only those made
                    ' through the buttons.
                    EditChnl(True)
                ElseIf CType(sender, TabControl).SelectedTab Is CalibrationDataPanelTab Then
                    If ChannelInfoLV1.SelectedIndices.Count = 0 Then
                        ChannelInfoLV1.SelectedIndices.Add(0)
                    End If
                    EditCalibData(True)
                End If
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogTriggerInfoTabCtl exception: " + ex.Message)
        End Try
    End Sub
End Class
