' Edits the pair of 16-bit frequency blocking words for the analog trigger channel selected on the
' main form, showing each bit as a selectable digital channel row. On load, EditBlock copies the
' stored words from flt_freq_ops into TempDispatX, fills the list with channel labels, turns the
' bits into row selections and snapshots the words into temp_X and temp_Y. Every later selection
' change rebuilds the words from the selected rows through OnSelectChangeListBox and shows them in
' hex. The forward button commits TempDispatX back to flt_freq_ops and remembers the selected
' rows, while the cancel button puts the snapshot back into TempDispatX.
Option Strict Off
Option Explicit On

Imports System.IO

Public Class EditFreqBlockingDialog
    ''' <summary>
    ''' One flag per list row: entry i set means row i is to be selected. Bits map most significant
    ''' first, so &amp;H8000 of the first word is row 0 and &amp;H1 of the second word is row 31.
    ''' </summary>
    Public selected_index_buffer1() As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs however the form closes, including after the button handlers below have already called
    ''' Close and Dispose themselves.
    ''' </summary>
    Private Sub EditFreqBlockingDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub EditFreqBlockingDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The help file is attached only when it sits beside the executable; otherwise the
            ' help provider is left unchanged.
            If File.Exists(Application.StartupPath & "\" & "POLYEDIT Help.chm") Then
                HelpProvider1.HelpNamespace = Application.StartupPath & "\" & "POLYEDIT Help.chm"
            End If

            EditBlockLV.Items.Clear()
            DIG1TextBox.Text = ""
            DIG2TextBox.Text = ""

            AnalogTriggerBoardSelect()

            ' Loads the words and selection for the current trigger; if no trigger row is selected
            ' on the main form, the dialog opens with an empty list and blank text boxes.
            EditBlock(True)

        Catch ex As Exception
            ' A failure during load is written to the sw log with a timestamp rather than shown,
            ' so the dialog can still open partly filled.
            sw.WriteLine(Now.ToString & " EditFreqBlockingDialog_Load exception : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the row selection saved by the forward button. Each added index raises the list's
    ''' selection event, so the words are rebuilt from these rows; freqflag is cleared only when a
    ''' saved list existed.
    ''' </summary>
    Public Function SetSelectedDigitals()

        Try
            If selectedFreqDigitalsList IsNot Nothing Then
                Me.EditBlockLV.SelectedIndices.Clear()
                For LL = 0 To selectedFreqDigitalsList.Length - 1
                    Me.EditBlockLV.SelectedIndices.Add(selectedFreqDigitalsList(LL))
                Next

                freqflag = False
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetSelectedDigitals exception : " & ex.Message)
        End Try
    End Function

    Private Function EditBlock(ByVal FlipTab As Boolean)

        Dim desireddIndex As Integer

        Try

            ' Nothing is loaded unless a trigger row is selected, because item 0 of that selection
            ' supplies the label shown below.
            If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count <> 0 Then

                PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.InputDBUL()

                ' TempDispatX is the working copy; flt_freq_ops keeps the stored words until the
                ' forward button commits them.
                TempDispatX.BlockX = flt_freq_ops.BlockX
                TempDispatX.BlockY = flt_freq_ops.BlockY

                GLableTxt.Text = ""

                'This part displays the global label name of the channel currently selected in the trigger list
                GLableTxt.Text = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Item(0).Text

                ' These are the module-level words that BlockValueToSelectionList reads.
                block1_16 = TempDispatX.BlockX
                block17_32 = TempDispatX.BlockY

                'Convert block values to Hex string and display on the DIG1 and DIG2 text box
                DIG1TextBox.Text = Hex$(TempDispatX.BlockX)
                DIG2TextBox.Text = Hex$(TempDispatX.BlockY)

                EditBlockLV.Items.Clear()                   'This clears the items in the listview enabling new Items to be fetched
                Dim La As Short
                'Add global label name of each digital channel to the listview
                For La = 19 To 50
                    ' Entries 19 through 50 of DigrecIndex give up to 32 rows, one per bit. The
                    ' first -1 ends the list, so if entry 39 is -1 only rows 0 to 19 are added and
                    ' bits for rows 20 to 31 have no row.
                    desireddIndex = Mdpm(iCurrentDPM).DigrecIndex(La)    'Convert the selected dig info to the index of that digrec channel

                    If desireddIndex <> -1 Then
                        EditBlockLV.Items.Add(New String(DataDescriptor.digitalchannel(desireddIndex).glabel))
                    Else
                        Exit For
                    End If
                Next
                BlockValueToSelectionList()

                SelectionListToBarCursor()
                ' Selection handling rebuilds the words from the rows shown, so the stored words are
                ' put back before the snapshot.
                TempDispatX.BlockX = flt_freq_ops.BlockX
                TempDispatX.BlockY = flt_freq_ops.BlockY
                DIG1TextBox.Text = Hex$(TempDispatX.BlockX)
                DIG2TextBox.Text = Hex$(TempDispatX.BlockY)

                ' The snapshot must follow the reload of the stored words above, since it is
                ' exactly what the cancel button restores.
                FreqStoreOriginalDataValues()
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToEditBlockTabCtl exception : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets one flag per set bit and leaves the rest False, because ReDim creates a fresh all-False
    ''' array. Example: block1_16 = &amp;H8400 sets entries 0 and 5, and block17_32 = &amp;H1 sets
    ''' entry 31. With Option Strict Off, each And result counts as True when it is non-zero.
    ''' </summary>
    Public Function BlockValueToSelectionList()
        Try
            ReDim selected_index_buffer1(31)

            If block1_16 And &H8000 Then selected_index_buffer1(0) = True
            If block1_16 And &H4000 Then selected_index_buffer1(1) = True
            If block1_16 And &H2000 Then selected_index_buffer1(2) = True
            If block1_16 And &H1000 Then selected_index_buffer1(3) = True
            If block1_16 And &H800 Then selected_index_buffer1(4) = True
            If block1_16 And &H400 Then selected_index_buffer1(5) = True
            If block1_16 And &H200 Then selected_index_buffer1(6) = True
            If block1_16 And &H100 Then selected_index_buffer1(7) = True
            If block1_16 And &H80 Then selected_index_buffer1(8) = True
            If block1_16 And &H40 Then selected_index_buffer1(9) = True
            If block1_16 And &H20 Then selected_index_buffer1(10) = True
            If block1_16 And &H10 Then selected_index_buffer1(11) = True
            If block1_16 And &H8 Then selected_index_buffer1(12) = True
            If block1_16 And &H4 Then selected_index_buffer1(13) = True
            If block1_16 And &H2 Then selected_index_buffer1(14) = True
            If block1_16 And &H1 Then selected_index_buffer1(15) = True

            If block17_32 And &H8000 Then selected_index_buffer1(16) = True
            If block17_32 And &H4000 Then selected_index_buffer1(17) = True
            If block17_32 And &H2000 Then selected_index_buffer1(18) = True
            If block17_32 And &H1000 Then selected_index_buffer1(19) = True
            If block17_32 And &H800 Then selected_index_buffer1(20) = True
            If block17_32 And &H400 Then selected_index_buffer1(21) = True
            If block17_32 And &H200 Then selected_index_buffer1(22) = True
            If block17_32 And &H100 Then selected_index_buffer1(23) = True
            If block17_32 And &H80 Then selected_index_buffer1(24) = True
            If block17_32 And &H40 Then selected_index_buffer1(25) = True
            If block17_32 And &H20 Then selected_index_buffer1(26) = True
            If block17_32 And &H10 Then selected_index_buffer1(27) = True
            If block17_32 And &H8 Then selected_index_buffer1(28) = True
            If block17_32 And &H4 Then selected_index_buffer1(29) = True
            If block17_32 And &H2 Then selected_index_buffer1(30) = True
            If block17_32 And &H1 Then selected_index_buffer1(31) = True

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " BlockValueToSelectionList exception : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Selects row i for each true flag; flags for rows beyond the list are skipped so Add never
    ''' gets an index the list lacks. Nothing is cleared first, so rows already selected stay
    ''' selected.
    ''' </summary>
    Public Function SelectionListToBarCursor()

        Try
            Dim index As Short

            For index = 0 To 31
                If (selected_index_buffer1(index)) = True AndAlso index < Me.EditBlockLV.Items.Count Then
                    Me.EditBlockLV.SelectedIndices.Add(index)
                End If
            Next

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SelectionListToBarCursor exception : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Values 0, 1 and 2 name boards 1 to 3; any other value, negative ones included, shows board
    ''' 4.
    ''' </summary>
    Public Function AnalogTriggerBoardSelect()
        Try
            If iCurrentDPM = 0 Then
                BoardNametxtbox.Text = "BOARD 1"
            ElseIf iCurrentDPM = 1 Then
                BoardNametxtbox.Text = "BOARD 2"
            ElseIf iCurrentDPM = 2 Then
                BoardNametxtbox.Text = "BOARD 3"
            Else
                BoardNametxtbox.Text = "BOARD 4"
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " AnalogTriggerBoardSelect exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The list selection is cleared before the reset so that no row stays selected while the words
    ''' are zeroed.
    ''' </summary>
    Private Sub ClearSettingBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearSettingBtn.Click
        Try

            EditBlockLV.SelectedItems.Clear()
            OnSelectClearListBox()


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ClearSettingBtn_Click exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once, changing nothing, while temp_block is Nothing; within this class only
    ''' OnSelectChangeListBox allocates it.
    ''' </summary>
    Public Function OnSelectClearListBox()
        Dim X As Integer
        Try
            For X = 0 To 7
                If temp_block Is Nothing Then Exit Function
                temp_block(X) = 0
            Next

            For X = 0 To 31
                selected_index_buffer1(X) = False
            Next
            ' With every flag False this selects nothing and leaves any existing selection as it
            ' is.
            SelectionListToBarCursor()
            block1_16 = 0
            block17_32 = 0

            TempDispatX.BlockX = 0
            TempDispatX.BlockY = 0

            ' ToString("0000") pads the zero to four digits, whereas Hex$ elsewhere shows zero as
            ' a single 0.
            DIG1TextBox.Text = TempDispatX.BlockX.ToString("0000")
            DIG2TextBox.Text = TempDispatX.BlockY.ToString("0000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OnSelectChangeListBox Exception: " & ex.Message)
        End Try
    End Function

    Private Sub EditBlockLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlockLV.SelectedIndexChanged
        Try
            OnSelectChangeListBox()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlockLV_SelectedIndexChanged Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both words from scratch on each change. Rows are taken in groups of four, each
    ''' group gathers bits 8, 4, 2 and 1 in a temp_block nibble, and the nibble is shifted 12, 8, 4
    ''' or 0 places into its word. Example: rows 0 and 5 selected give temp_block(0) = 8 and
    ''' temp_block(1) = 4, so block1_16 = &amp;H8000 Or &amp;H400 = &amp;H8400, shown as 8400. Rows
    ''' 16 to 31 fill block17_32 the same way.
    ''' </summary>
    Public Function OnSelectChangeListBox()
        Dim X As Integer

        Dim temp_block1(7) As UShort

        Try
            block1_16 = 0
            block17_32 = 0
            ' A new eight-entry array on each call, so nibbles from the previous selection do not
            ' carry over.
            temp_block = Nothing
            ReDim temp_block(7)
            For X = 0 To EditBlockLV.SelectedIndices.Count - 1

                If EditBlockLV.SelectedIndices(X) = 0 Then temp_block(0) = temp_block(0) Or 8
                If EditBlockLV.SelectedIndices(X) = 1 Then temp_block(0) = temp_block(0) Or 4
                If EditBlockLV.SelectedIndices(X) = 2 Then temp_block(0) = temp_block(0) Or 2
                If EditBlockLV.SelectedIndices(X) = 3 Then temp_block(0) = temp_block(0) Or 1

                ' Every nibble is ORed in on every pass; since bits only accumulate, repeating the
                ' OR for an unchanged nibble does not alter the word.
                temp_block1(0) = temp_block(0) << 12

                block1_16 = block1_16 Or temp_block1(0)

                If EditBlockLV.SelectedIndices(X) = 4 Then temp_block(1) = temp_block(1) Or 8
                If EditBlockLV.SelectedIndices(X) = 5 Then temp_block(1) = temp_block(1) Or 4
                If EditBlockLV.SelectedIndices(X) = 6 Then temp_block(1) = temp_block(1) Or 2
                If EditBlockLV.SelectedIndices(X) = 7 Then temp_block(1) = temp_block(1) Or 1

                temp_block1(1) = temp_block(1) << 8

                block1_16 = block1_16 Or temp_block1(1)

                If EditBlockLV.SelectedIndices(X) = 8 Then temp_block(2) = temp_block(2) Or 8
                If EditBlockLV.SelectedIndices(X) = 9 Then temp_block(2) = temp_block(2) Or 4
                If EditBlockLV.SelectedIndices(X) = 10 Then temp_block(2) = temp_block(2) Or 2
                If EditBlockLV.SelectedIndices(X) = 11 Then temp_block(2) = temp_block(2) Or 1

                temp_block1(2) = temp_block(2) << 4

                block1_16 = block1_16 Or temp_block1(2)

                If EditBlockLV.SelectedIndices(X) = 12 Then temp_block(3) = temp_block(3) Or 8
                If EditBlockLV.SelectedIndices(X) = 13 Then temp_block(3) = temp_block(3) Or 4
                If EditBlockLV.SelectedIndices(X) = 14 Then temp_block(3) = temp_block(3) Or 2
                If EditBlockLV.SelectedIndices(X) = 15 Then temp_block(3) = temp_block(3) Or 1

                ' The lowest nibble of each word takes no shift.
                block1_16 = block1_16 Or temp_block(3)


                If EditBlockLV.SelectedIndices(X) = 16 Then temp_block(4) = temp_block(4) Or 8
                If EditBlockLV.SelectedIndices(X) = 17 Then temp_block(4) = temp_block(4) Or 4
                If EditBlockLV.SelectedIndices(X) = 18 Then temp_block(4) = temp_block(4) Or 2
                If EditBlockLV.SelectedIndices(X) = 19 Then temp_block(4) = temp_block(4) Or 1

                ' Same layout as block1_16: rows 16 to 19 land in bits &H8000 down to &H1000 of
                ' the second word.
                temp_block1(4) = temp_block(4) << 12

                block17_32 = block17_32 Or temp_block1(4)

                If EditBlockLV.SelectedIndices(X) = 20 Then temp_block(5) = temp_block(5) Or 8
                If EditBlockLV.SelectedIndices(X) = 21 Then temp_block(5) = temp_block(5) Or 4
                If EditBlockLV.SelectedIndices(X) = 22 Then temp_block(5) = temp_block(5) Or 2
                If EditBlockLV.SelectedIndices(X) = 23 Then temp_block(5) = temp_block(5) Or 1

                temp_block1(5) = temp_block(5) << 8

                block17_32 = block17_32 Or temp_block1(5)

                If EditBlockLV.SelectedIndices(X) = 24 Then temp_block(6) = temp_block(6) Or 8
                If EditBlockLV.SelectedIndices(X) = 25 Then temp_block(6) = temp_block(6) Or 4
                If EditBlockLV.SelectedIndices(X) = 26 Then temp_block(6) = temp_block(6) Or 2
                If EditBlockLV.SelectedIndices(X) = 27 Then temp_block(6) = temp_block(6) Or 1

                temp_block1(6) = temp_block(6) << 4

                block17_32 = block17_32 Or temp_block1(6)

                If EditBlockLV.SelectedIndices(X) = 28 Then temp_block(7) = temp_block(7) Or 8
                If EditBlockLV.SelectedIndices(X) = 29 Then temp_block(7) = temp_block(7) Or 4
                If EditBlockLV.SelectedIndices(X) = 30 Then temp_block(7) = temp_block(7) Or 2
                If EditBlockLV.SelectedIndices(X) = 31 Then temp_block(7) = temp_block(7) Or 1

                block17_32 = block17_32 Or temp_block(7)

            Next

            ' Only the working copy changes here; flt_freq_ops keeps its value until the forward
            ' button runs.
            TempDispatX.BlockX = block1_16
            TempDispatX.BlockY = block17_32

            DIG1TextBox.Text = Hex$(TempDispatX.BlockX)
            DIG2TextBox.Text = Hex$(TempDispatX.BlockY)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OnSelectChangeListBox Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Zeroes the working words when no row is selected, then overwrites TempDispatX with the
    ''' load-time snapshot either way; flt_freq_ops is not written here.
    ''' </summary>
    Private Sub EditBlockCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlockCancelBtn.Click
        Try

            If Me.EditBlockLV.SelectedIndices.Count = 0 Then
                OnSelectClearListBox()
            End If
            FreqRestoreOriginalDataValues()
            Me.Close()
            Me.Dispose()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlockCancelBtn exception: " & ex.Message)

        End Try
    End Sub

    Private Sub ToEditAnalogTriggerBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditAnalogTriggerBtn.Click
        Try
            ' Commits the working words before the rebuild calls, which therefore see the edited
            ' blocking values.
            flt_freq_ops.BlockX = TempDispatX.BlockX
            flt_freq_ops.BlockY = TempDispatX.BlockY
            RedoDspStruct()     'FOR MOVING THE BLOCKNG DATA INTO THE PROPER DISPAT BUFFER
            RedoDspStruct()
            RedoDspStruct()

            ' With no row selected this ReDim gives an empty array with upper bound -1, so
            ' SetSelectedDigitals later selects nothing instead of skipping.
            ReDim selectedFreqDigitalsList(EditBlockLV.SelectedIndices.Count - 1)
            For LL = 0 To EditBlockLV.SelectedIndices.Count - 1
                selectedFreqDigitalsList(LL) = EditBlockLV.SelectedIndices(LL)
            Next

            ' saveflag is set before the main form's home list is refreshed, so the refresh runs
            ' with the change already marked.
            saveflag = True

            PolyEditMainFrm.UpdataHomeListview()
            Me.Close()
            Me.Dispose()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToEditAnalogTriggerBtn_Click exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the working words into temp_X and temp_Y; EditBlock calls this once per successful
    ''' load.
    ''' </summary>
    Public Function FreqStoreOriginalDataValues()
        temp_X = TempDispatX.BlockX
        temp_Y = TempDispatX.BlockY
    End Function

    ''' <summary>
    ''' Called by the cancel button; if EditBlock loaded nothing, temp_X and temp_Y still hold
    ''' whatever an earlier store left in them.
    ''' </summary>
    Public Function FreqRestoreOriginalDataValues()

        TempDispatX.BlockX = temp_X
        TempDispatX.BlockY = temp_Y
    End Function


End Class
