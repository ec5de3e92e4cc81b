''' <summary>
''' Edits the two 16-bit blocking words of one analog trigger folder as a list of digital points,
''' where each of up to 32 rows stands for one bit. On load, the words are read from SmallFolder for
''' the folder of the analog row selected in the main form. They are decoded into a Boolean buffer
''' and turned into row selections. Every selection change re-encodes the selected rows into
''' block1_16 and block17_32 and copies them into TempDispatX and the hex text boxes. Cancel puts
''' back the snapshot taken in temp_X and temp_Y, while the save button writes TempDispatX to
''' SmallFolder and remembers the selected rows.
''' </summary>
Public Class EditTriggerBlockingDialog
    ''' <summary>
    ''' Folder row in SmallFolder chosen by EditAnalogBlock; the save button reuses it, so the words
    ''' are written back to the same folder they were read from.
    ''' </summary>
    Public dispatch_table_index As Integer
    ''' <summary>
    ''' One flag per list row, 0 to 31, filled by TriggerBlockValueToSelectionList and read by
    ''' TriggerSelectionListToBarCursor.
    ''' </summary>
    Public Triggerselected_index_buffer() As Boolean
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Disposing on close means this instance cannot be shown again once it has closed.
    ''' </summary>
    Private Sub EditTriggerBlockingDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' The board name is set before the list is built and selected, and EditAnalogBlock ends by
    ''' taking the Cancel snapshot.
    ''' </summary>
    Private Sub EditTriggerBlockingDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '------------------to load help file------------------------'
        If System.IO.File.Exists(Application.StartupPath + "\" + "POLYEDIT Help.chm") Then
            Me.HelpProvider1.HelpNamespace = Application.StartupPath + "\" + "POLYEDIT Help.chm"
        End If
        AnalogTriggerBoardSelect()
        EditAnalogBlock(True)
    End Sub
    ''' <summary>
    ''' Reselects the rows recorded by the save button in selectedTriggerDigitalsList, and does
    ''' nothing while that list is Nothing; each Add raises SelectedIndexChanged, so the words are
    ''' rebuilt from the reselected rows.
    ''' </summary>
    Function SetSelectedTriggerDigitals()
        Try

            If selectedTriggerDigitalsList Is Nothing Then
                Exit Function
            End If

            ' Clearing first leaves only the recorded rows selected; it also fires the change
            ' handler, which zeroes the words before the rows are added.
            EditBlockingLV.SelectedIndices.Clear()
            For i As Integer = 0 To selectedTriggerDigitalsList.Length - 1
                EditBlockingLV.SelectedIndices.Add(selectedTriggerDigitalsList(i))
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " SetSelectedTriggerDigitals exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' iCurrentDPM values 0, 1 and 2 show BOARD 1 to 3; any other value, negative ones included,
    ''' shows BOARD 4.
    ''' </summary>
    Function AnalogTriggerBoardSelect()
        Try
            If iCurrentDPM = 0 Then
                BoardnamedisplayTxt.Text = "BOARD 1"
            ElseIf iCurrentDPM = 1 Then
                BoardnamedisplayTxt.Text = "BOARD 2"
            ElseIf iCurrentDPM = 2 Then
                BoardnamedisplayTxt.Text = "BOARD 3"
            Else
                BoardnamedisplayTxt.Text = "BOARD 4"
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " AnalogTriggerBoardSelect exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Loads the folder's words, lists the digital points, selects the rows whose bits are set,
    ''' then puts the stored words back and snapshots them for Cancel.
    ''' </summary>
    Function EditAnalogBlock(ByVal FlipTab As Boolean)

        Try
            ' With no analog trigger row selected in the main form, it returns before the index,
            ' the words or the list are touched, so the dialog stays empty.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then Exit Function

            dispatch_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index) 'array of 32 points to folders(max per dpm is 32) 
            ' Column 2 holds the word for rows 0 to 15 and column 3 the word for rows 16 to 31;
            ' ReverseTdispatX writes the same columns when SecIndex is 0.
            TempDispatX.BlockX = SmallFolder(dispatch_table_index, 2)
            TempDispatX.BlockY = SmallFolder(dispatch_table_index, 3)
            GLableEditTxt.Text = ""
            GLableEditTxt.Text = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Text
            block1_16 = TempDispatX.BlockX
            block17_32 = TempDispatX.BlockY
            ' Hex adds no leading zeros, so &H0400 shows as "400".
            DIG1TxtBox.Text = Hex(TempDispatX.BlockX)
            Dig2TxtBox.Text = Hex(TempDispatX.BlockY)

            EditBlockingLV.Items.Clear()
            'loop to get next DIGREC table
            For i As Short = 19 To 50

                Dim Digindex As Short
                ' pick up those digital points associated with the analog table of interest
                Digindex = Mdpm(iCurrentDPM).DigrecIndex(i)
                If Digindex = -1 Then Exit For

                EditBlockingLV.Items.Add(New String(dataDescriptor.digitalchannel(Digindex).glabel))

            Next

            ' Each row selected here fires SelectedIndexChanged, which rebuilds the words from the
            ' rows shown, so bits with no row are dropped until the stored words are put back
            ' below.
            TriggerBlockValueToSelectionList()
            TriggerSelectionListToBarCursor()
            ' Selection handling rebuilds the words from the rows shown, so the stored words are
            ' put back before the snapshot.
            block1_16 = SmallFolder(dispatch_table_index, 2)
            block17_32 = SmallFolder(dispatch_table_index, 3)
            TempDispatX.BlockX = block1_16
            TempDispatX.BlockY = block17_32
            DIG1TxtBox.Text = Hex(TempDispatX.BlockX)
            Dig2TxtBox.Text = Hex(TempDispatX.BlockY)
            ' Runs after the rows are selected and the stored words put back, so Cancel restores
            ' the stored words.
            TriggerStoreOriginalDataValues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " ToEditBlockBtn exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Decodes the words most significant bit first: block1_16 = &amp;HA001 sets flags 0, 2 and 15,
    ''' and block17_32 = &amp;H8000 sets flag 16.
    ''' </summary>
    Public Function TriggerBlockValueToSelectionList()
        Try
            ' A fresh array each call starts every flag at False, so flags from an earlier load do
            ' not carry over.
            Triggerselected_index_buffer = New Boolean(31) {}

            ' A nonzero And result converts to True; the masks run from 32768 (bit 15) down to 1
            ' (bit 0), so row 0 is the top bit.
            If (block1_16 And 32768) Then
                Triggerselected_index_buffer(0) = True
            End If

            If (block1_16 And 16384) Then
                Triggerselected_index_buffer(1) = True
            End If

            If (block1_16 And 8192) Then
                Triggerselected_index_buffer(2) = True
            End If

            If (block1_16 And 4096) Then
                Triggerselected_index_buffer(3) = True
            End If

            If (block1_16 And 2048) Then
                Triggerselected_index_buffer(4) = True
            End If

            If (block1_16 And 1024) Then
                Triggerselected_index_buffer(5) = True
            End If

            If (block1_16 And 512) Then
                Triggerselected_index_buffer(6) = True
            End If

            If (block1_16 And 256) Then
                Triggerselected_index_buffer(7) = True
            End If

            If (block1_16 And 128) Then
                Triggerselected_index_buffer(8) = True
            End If

            If (block1_16 And 64) Then
                Triggerselected_index_buffer(9) = True
            End If

            If (block1_16 And 32) Then
                Triggerselected_index_buffer(10) = True
            End If

            If (block1_16 And 16) Then
                Triggerselected_index_buffer(11) = True
            End If

            If (block1_16 And 8) Then
                Triggerselected_index_buffer(12) = True
            End If

            If (block1_16 And 4) Then
                Triggerselected_index_buffer(13) = True
            End If

            If (block1_16 And 2) Then
                Triggerselected_index_buffer(14) = True
            End If

            If (block1_16 And 1) Then
                Triggerselected_index_buffer(15) = True
            End If

            ' The second word maps the same way offset by 16: 32768 sets row 16 and 1 sets row 31.
            If (block17_32 And 32768) Then
                Triggerselected_index_buffer(16) = True
            End If

            If (block17_32 And 16384) Then
                Triggerselected_index_buffer(17) = True
            End If

            If (block17_32 And 8192) Then
                Triggerselected_index_buffer(18) = True
            End If

            If (block17_32 And 4096) Then
                Triggerselected_index_buffer(19) = True
            End If

            If (block17_32 And 2048) Then
                Triggerselected_index_buffer(20) = True
            End If

            If (block17_32 And 1024) Then
                Triggerselected_index_buffer(21) = True
            End If

            If (block17_32 And 512) Then
                Triggerselected_index_buffer(22) = True
            End If

            If (block17_32 And 256) Then
                Triggerselected_index_buffer(23) = True
            End If

            If (block17_32 And 128) Then
                Triggerselected_index_buffer(24) = True
            End If

            If (block17_32 And 64) Then
                Triggerselected_index_buffer(25) = True
            End If

            If (block17_32 And 32) Then
                Triggerselected_index_buffer(26) = True
            End If

            If (block17_32 And 16) Then
                Triggerselected_index_buffer(27) = True
            End If

            If (block17_32 And 8) Then
                Triggerselected_index_buffer(28) = True
            End If

            If (block17_32 And 4) Then
                Triggerselected_index_buffer(29) = True
            End If

            If (block17_32 And 2) Then
                Triggerselected_index_buffer(30) = True
            End If

            If (block17_32 And 1) Then
                Triggerselected_index_buffer(31) = True
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TriggerBlockValueToSelectionList exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Adds to the current selection without clearing it; EditAnalogBlock has just cleared the
    ''' items, so the selection starts empty there.
    ''' </summary>
    Public Function TriggerSelectionListToBarCursor()
        Try
            Dim index As Int16
            For index = 0 To 31
                ' Flags with no matching row are skipped: with five rows shown, flags 5 to 31 are
                ' ignored even if set.
                If Triggerselected_index_buffer(index) = True AndAlso index < EditBlockingLV.Items.Count Then
                    EditBlockingLV.SelectedIndices.Add(index)
                End If
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " TriggerSelectionListToBarCursor exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Cancel leaves SmallFolder untouched, since only the save button writes it, and resets
    ''' TempDispatX to the snapshot.
    ''' </summary>
    Private Sub EditBlockingCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlockingCancelBtn.Click
        Try

            ' With no row selected, the words are zeroed first, but the restore that follows
            ' overwrites TempDispatX with the snapshot either way.
            If EditBlockingLV.SelectedIndices.Count = 0 Then
                OnSelectClearListview1()
            End If
            TriggerRestoreOriginalDataValues()
            Close()
            Dispose()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditBlockingCancelBtn_Click exception: " + ex.Message)
        End Try

        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs on every selection change, including those made from code while the dialog loads.
    ''' </summary>
    Private Sub EditBlockingLV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBlockingLV.SelectedIndexChanged
        Try
            OnSelectChangeListBox()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditBlockingLV_SelectedIndexChanged Exception: " + ex.Message)
        End Try

        Exit Sub
    End Sub
    ''' <summary>
    ''' Rebuilds both words from scratch out of four-bit nibbles in temp_block: row r sets bit 3 -
    ''' (r Mod 4) of nibble r \ 4. Nibbles 0 and 4 shift by 12, 1 and 5 by 8, 2 and 6 by 4, and 3
    ''' and 7 not at all. Rows 1 and 5 give nibbles &amp;H4 and &amp;H4, so block1_16 = &amp;H4400;
    ''' row 17 gives block17_32 = &amp;H4000.
    ''' </summary>
    Public Function OnSelectChangeListBox()
        Dim px_block() As UShort
        Try
            block1_16 = 0
            block17_32 = 0

            ' temp_block is shared with OnSelectClearListview1 and reallocated here, so every
            ' nibble starts at zero.
            temp_block = Nothing
            temp_block = New UShort(7) {}
            px_block = New UShort(7) {}

            ' Each pass ORs every nibble into its word again, which adds nothing new; selected
            ' indices above 31 match no test and set no bit.
            For I = 0 To EditBlockingLV.SelectedIndices.Count - 1
                If EditBlockingLV.SelectedIndices(I) = 0 Then
                    temp_block(0) = temp_block(0) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 1 Then
                    temp_block(0) = temp_block(0) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 2 Then
                    temp_block(0) = temp_block(0) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 3 Then
                    temp_block(0) = temp_block(0) Or &H1
                End If
                px_block(0) = (temp_block(0) << 12)
                block1_16 = block1_16 Or px_block(0)

                If EditBlockingLV.SelectedIndices(I) = 4 Then
                    temp_block(1) = temp_block(1) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 5 Then
                    temp_block(1) = temp_block(1) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 6 Then
                    temp_block(1) = temp_block(1) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 7 Then
                    temp_block(1) = temp_block(1) Or &H1
                End If
                px_block(1) = (temp_block(1) << 8)
                block1_16 = (block1_16 Or px_block(1))

                If EditBlockingLV.SelectedIndices(I) = 8 Then
                    temp_block(2) = temp_block(2) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 9 Then
                    temp_block(2) = temp_block(2) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 10 Then
                    temp_block(2) = temp_block(2) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 11 Then
                    temp_block(2) = temp_block(2) Or &H1
                End If
                px_block(2) = (temp_block(2) << 4)
                block1_16 = (block1_16 Or px_block(2))

                If EditBlockingLV.SelectedIndices(I) = 12 Then
                    temp_block(3) = temp_block(3) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 13 Then
                    temp_block(3) = temp_block(3) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 14 Then
                    temp_block(3) = temp_block(3) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 15 Then
                    temp_block(3) = temp_block(3) Or &H1
                End If
                block1_16 = block1_16 Or temp_block(3)

                If EditBlockingLV.SelectedIndices(I) = 16 Then
                    temp_block(4) = temp_block(4) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 17 Then
                    temp_block(4) = temp_block(4) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 18 Then
                    temp_block(4) = temp_block(4) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 19 Then
                    temp_block(4) = temp_block(4) Or &H1
                End If
                px_block(4) = (temp_block(4) << 12)
                block17_32 = (block17_32 Or px_block(4))

                If EditBlockingLV.SelectedIndices(I) = 20 Then
                    temp_block(5) = temp_block(5) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 21 Then
                    temp_block(5) = temp_block(5) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 22 Then
                    temp_block(5) = temp_block(5) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 23 Then
                    temp_block(5) = temp_block(5) Or &H1
                End If
                px_block(5) = (temp_block(5) << 8)
                block17_32 = (block17_32 Or px_block(5))

                If EditBlockingLV.SelectedIndices(I) = 24 Then
                    temp_block(6) = temp_block(6) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 25 Then
                    temp_block(6) = temp_block(6) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 26 Then
                    temp_block(6) = temp_block(6) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 27 Then
                    temp_block(6) = temp_block(6) Or &H1
                End If
                px_block(6) = (temp_block(6) << 4)
                block17_32 = (block17_32 Or px_block(6))


                If EditBlockingLV.SelectedIndices(I) = 28 Then
                    temp_block(7) = temp_block(7) Or &H8
                End If
                If EditBlockingLV.SelectedIndices(I) = 29 Then
                    temp_block(7) = temp_block(7) Or &H4
                End If
                If EditBlockingLV.SelectedIndices(I) = 30 Then
                    temp_block(7) = temp_block(7) Or &H2
                End If
                If EditBlockingLV.SelectedIndices(I) = 31 Then
                    temp_block(7) = temp_block(7) Or &H1
                End If
                block17_32 = block17_32 Or temp_block(7)

            Next I

            ' Only TempDispatX and the text boxes change here; SmallFolder is written only when
            ' the save button calls ReverseTdispatX.
            TempDispatX.BlockX = block1_16
            TempDispatX.BlockY = block17_32
            DIG1TxtBox.Text = Hex(TempDispatX.BlockX)
            Dig2TxtBox.Text = Hex(TempDispatX.BlockY)

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " OnSelectChangeListBox Exception: " + ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' For DtIndex 0 to 31, writes BlockX and BlockY into SmallFolder columns SecIndex + 2 and
    ''' SecIndex + 3; above 31 it does nothing, and a negative index zeroes the TempDispatX fields
    ''' instead.
    ''' </summary>
    Function ReverseTdispatX(ByVal DtIndex As Short, ByVal SecIndex As Short)
        Try
            If DtIndex >= 0 Then
                If DtIndex <= 31 Then
                    SmallFolder(DtIndex, SecIndex + 2) = TempDispatX.BlockX
                    SmallFolder(DtIndex, SecIndex + 3) = TempDispatX.BlockY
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
            sw.WriteLine(Now.ToString + " TdispatX Exception: : " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Clearing the selection fires the change handler, which already zeroes the words;
    ''' OnSelectClearListview1 then zeroes them again and shows "0000".
    ''' </summary>
    Private Sub EditBlockClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlockClearBtn.Click
        Try
            EditBlockingLV.SelectedItems.Clear()
            OnSelectClearListview1()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " EditBlockClearBtn_Click Exception: " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Exits before zeroing the words if temp_block is still Nothing, that is, before any selection
    ''' change has allocated it.
    ''' </summary>
    Public Function OnSelectClearListview1()
        Try
            Dim I As Int16
            For I = 0 To 7
                If temp_block Is Nothing Then Exit Function
                temp_block(I) = 0
            Next

            block1_16 = 0
            block17_32 = 0
            TempDispatX.BlockX = 0
            TempDispatX.BlockY = 0
            ' The "0000" format shows four zeros, unlike Hex, which shows "0" for zero.
            DIG1TxtBox.Text = TempDispatX.BlockX.ToString("0000")
            Dig2TxtBox.Text = TempDispatX.BlockY.ToString("0000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString + " OnSelectChangeListBox Exception: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Saves only while an analog trigger row is still selected in the main form, since its row is
    ''' updated below.
    ''' </summary>
    Private Sub ToEditTypeGroupBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditTypeGroupBtn.Click
        Dim index As Integer
        If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Count = 0 Then Exit Sub
        ' SecIndex 0 targets columns 2 and 3, the same columns EditAnalogBlock reads.
        ReverseTdispatX(dispatch_table_index, 0)
        RedoDspStruct()
        RedoDspStruct()
        RedoDspStruct()
        index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Item(0)
        Dim lv As ListViewItem
        lv = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items.Item(index)
        ' Subitems 2 and 3 take the text box text, so the row shows the hex words, or "0000" after
        ' a clear.
        lv.SubItems.Item(2).Text = DIG1TxtBox.Text
        lv.SubItems.Item(3).Text = Dig2TxtBox.Text

        ' With no rows selected the array is ReDim'ed to -1, which makes it empty rather than
        ' Nothing, so SetSelectedTriggerDigitals then clears the selection and adds nothing.
        ReDim selectedTriggerDigitalsList(EditBlockingLV.SelectedIndices.Count - 1)
        For i As Integer = 0 To EditBlockingLV.SelectedIndices.Count - 1
            selectedTriggerDigitalsList(i) = EditBlockingLV.SelectedIndices(i)
        Next

        Me.Close()
        Me.Dispose()
        ' saveflag is set only on this path, not on Cancel.
        saveflag = True
    End Sub
    ''' <summary>
    ''' Must run after the stored words are back in TempDispatX, as EditAnalogBlock does, or Cancel
    ''' would restore words rebuilt from the visible rows.
    ''' </summary>
    Public Function TriggerStoreOriginalDataValues()
        temp_X = TempDispatX.BlockX
        temp_Y = TempDispatX.BlockY

    End Function
    ''' <summary>
    ''' Restores TempDispatX only; the text boxes and SmallFolder are left as they are.
    ''' </summary>
    Public Function TriggerRestoreOriginalDataValues()
        TempDispatX.BlockX = temp_X
        TempDispatX.BlockY = temp_Y

    End Function

End Class
