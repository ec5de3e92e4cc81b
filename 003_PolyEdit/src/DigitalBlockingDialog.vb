' Edits the two 16-bit block words kept in columns 2 and 3 of one SmallFolder row. The dialog
' shows them as a list of digital channel labels, where each list position stands for one bit. On
' load, EditBlock finds the row from the signal selected in the main form's digital list. It fills
' the list, turns the words into selections, and keeps a snapshot of the words in temp_X and
' temp_Y. Every selection change rebuilds BlockX and BlockY in the shared TempDispatX and shows
' them in hex. Apply writes TempDispatX back into SmallFolder and updates the main form's row,
' while cancel only puts the snapshot back into TempDispatX.
Option Explicit On

Imports System.IO
Imports System.Windows.Forms

Public Class DigitalBlockingDialog
    ''' <summary>
    ''' Row of SmallFolder being edited. EditBlock sets it, and the apply button later writes the
    ''' block words back to this row.
    ''' </summary>
    Public dispatch_table_index As Integer
    ''' <summary>
    ''' One flag per list position 0-31. A flag is true when the matching bit of the stored block
    ''' words is set.
    ''' </summary>
    Public Digital_selected_index_buffer() As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DigitalBlockingDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is only hooked up when it exists in the startup folder; otherwise
        ' HelpNamespace is left unset.
        If System.IO.File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
            HelpProvider1.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
        End If
        EditBlock()
    End Sub
    ''' <summary>
    ''' Reselects the list positions saved by the last apply, and does nothing when no list was
    ''' saved. Each added index raises SelectedIndexChanged, so BlockX and BlockY end up rebuilt
    ''' from these positions. An index past the end of the list throws and is only logged.
    ''' </summary>
    Public Function SetSelectedDigitals()
        Try
            If selectedDigitalsList Is Nothing Then Exit Function
            EditBlocLV.SelectedIndices.Clear()
            For Ctr = 0 To selectedDigitalsList.Length - 1
                EditBlocLV.SelectedIndices.Add(selectedDigitalsList(Ctr))
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetSelectedDigitals exception: " & ex.Message)
        End Try
    End Function
  

    Public Function EditBlock()
        Try
            Boardsname.Text = PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.Boardtxtbox.Text
            If PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.DigitalLV.Items.Count = 0 Then Exit Function
            ' A row must be selected in the main digital list. With none selected,
            ' SelectedIndices(0) throws and loading stops with only a log entry.
            Dim SelectedDigNo As Integer = PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.DigitalLV.SelectedIndices(0)
            ' The first tag element holds the signal number. Through the current Mdpm entry, it
            ' maps to both the SmallFolder row and the sigrec record used for the graph label.
            Dim SignalNo As Short = CShort(PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.DigitalLV.SelectedItems(0).Tag(0))
            dispatch_table_index = Mdpm(iCurrentDPM).FolderIndex(SignalNo)
            TempDispatX.BlockX = SmallFolder(dispatch_table_index, 2)
            TempDispatX.BlockY = SmallFolder(dispatch_table_index, 3)
            Dim indv_channel_index As Short = Mdpm(iCurrentDPM).SigrecIndex(SignalNo)
            GraphLabel.Text = New String(dataDescriptor.sigrec(indv_channel_index).glable)
            ' block1_16 and block17_32 carry the stored words into
            ' DigitalBlockValueToSelectionList.
            block1_16 = TempDispatX.BlockX
            block17_32 = TempDispatX.BlockY
            DIG1Text.Text = Hex(TempDispatX.BlockX)
            Dig2Txt.Text = Hex(TempDispatX.BlockY)
            EditBlocLV.Items.Clear()
            ' The channel records from 19 up to the first empty one (-1), at most 50, become list
            ' items 0-31. Their order fixes which bit each item controls.
            For ctr As Short = 19 To 50
                indv_dig_index = Mdpm(iCurrentDPM).DigrecIndex(ctr)
                If indv_dig_index = -1 Then Exit For
                EditBlocLV.Items.Add(New String(dataDescriptor.digitalchannel(indv_dig_index).glabel))
            Next ctr
            DigitalBlockValueToSelectionList()
            ' Each selection added here raises SelectedIndexChanged, which rebuilds the block
            ' words from the selection, so the stored words are put back before the snapshot.
            TriggerSelectionListToBarCursor()
            TempDispatX.BlockX = SmallFolder(dispatch_table_index, 2)
            TempDispatX.BlockY = SmallFolder(dispatch_table_index, 3)
            DIG1Text.Text = Hex(TempDispatX.BlockX)
            Dig2Txt.Text = Hex(TempDispatX.BlockY)
            ' The snapshot is taken after the stored words are put back, so cancel returns exactly
            ' the values read from SmallFolder.
            DigStoreOriginalDataValues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlock exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The most significant bit of each word maps to the lowest position. Bit 15 of block1_16 is
    ''' position 0 and bit 0 is position 15, and block17_32 covers positions 16-31 in the same way.
    ''' Example: block1_16 = &amp;H8001 sets positions 0 and 15.
    ''' </summary>
    Public Function DigitalBlockValueToSelectionList()
        Try
            ' A fresh all-False array is made on each call, so flags never carry over from an
            ' earlier call.
            ReDim Digital_selected_index_buffer(31)
            'First Block Check
            If (block1_16 And 32768) Then Digital_selected_index_buffer(0) = True
            If (block1_16 And 16384) Then Digital_selected_index_buffer(1) = True
            If (block1_16 And 8192) Then Digital_selected_index_buffer(2) = True
            If (block1_16 And 4096) Then Digital_selected_index_buffer(3) = True
            If (block1_16 And 2048) Then Digital_selected_index_buffer(4) = True
            If (block1_16 And 1024) Then Digital_selected_index_buffer(5) = True
            If (block1_16 And 512) Then Digital_selected_index_buffer(6) = True
            If (block1_16 And 256) Then Digital_selected_index_buffer(7) = True
            If (block1_16 And 128) Then Digital_selected_index_buffer(8) = True
            If (block1_16 And 64) Then Digital_selected_index_buffer(9) = True
            If (block1_16 And 32) Then Digital_selected_index_buffer(10) = True
            If (block1_16 And 16) Then Digital_selected_index_buffer(11) = True
            If (block1_16 And 8) Then Digital_selected_index_buffer(12) = True
            If (block1_16 And 4) Then Digital_selected_index_buffer(13) = True
            If (block1_16 And 2) Then Digital_selected_index_buffer(14) = True
            If (block1_16 And 1) Then Digital_selected_index_buffer(15) = True

            'Second Block Check
            If (block17_32 And 32768) Then Digital_selected_index_buffer(16) = True
            If (block17_32 And 16384) Then Digital_selected_index_buffer(17) = True
            If (block17_32 And 8192) Then Digital_selected_index_buffer(18) = True
            If (block17_32 And 4096) Then Digital_selected_index_buffer(19) = True
            If (block17_32 And 2048) Then Digital_selected_index_buffer(20) = True
            If (block17_32 And 1024) Then Digital_selected_index_buffer(21) = True
            If (block17_32 And 512) Then Digital_selected_index_buffer(22) = True
            If (block17_32 And 256) Then Digital_selected_index_buffer(23) = True
            If (block17_32 And 128) Then Digital_selected_index_buffer(24) = True
            If (block17_32 And 64) Then Digital_selected_index_buffer(25) = True
            If (block17_32 And 32) Then Digital_selected_index_buffer(26) = True
            If (block17_32 And 16) Then Digital_selected_index_buffer(27) = True
            If (block17_32 And 8) Then Digital_selected_index_buffer(28) = True
            If (block17_32 And 4) Then Digital_selected_index_buffer(29) = True
            If (block17_32 And 2) Then Digital_selected_index_buffer(30) = True
            If (block17_32 And 1) Then Digital_selected_index_buffer(31) = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DigitalBlockValueToSelectionList exception: " & ex.Message)
        End Try
    End Function

    Public Function TriggerSelectionListToBarCursor()
        Try
            For ctr As Short = 0 To 31
                ' Positions at or beyond the number of list items are skipped, so their bits are
                ' not selected. Such bits stay in the words only until the selection changes,
                ' because the rebuild then drops them.
                If Digital_selected_index_buffer(ctr) AndAlso ctr < EditBlocLV.Items.Count Then EditBlocLV.SelectedIndices.Add(ctr)
            Next ctr
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " TriggerSelectionListToBarCursor exception: " & ex.Message)
        End Try
    End Function

    Private Sub EditBlockCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlockCancelBtn.Click
        ' With nothing selected, the working words and nibbles are zeroed first. Either way, the
        ' restore below puts the snapshot back into TempDispatX. SmallFolder is not written on
        ' cancel.
        If EditBlocLV.SelectedIndices.Count = 0 Then OnDigitalSelectClearListview()
        DigRestoreOriginalDataValues()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fires for every selection change, including additions made from code in SetSelectedDigitals
    ''' and TriggerSelectionListToBarCursor.
    ''' </summary>
    Private Sub EditBlocLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlocLV.SelectedIndexChanged
        OnDigitalSelectChangeListBox()

    End Sub

    ''' <summary>
    ''' Rebuilds both words from scratch from the current selection. Each group of four positions
    ''' fills one nibble of temp_block, where the group's first position adds 8 and its last adds 1.
    ''' Groups 0-3 are shifted into block1_16 by 12, 8, 4 and 0, and groups 4-7 into block17_32 the
    ''' same way. Example: positions 0 and 5 give 8 &lt;&lt; 12 = &amp;H8000 and 4 &lt;&lt; 8 =
    ''' &amp;H400, so block1_16 = &amp;H8400, shown as 8400.
    ''' </summary>
    Public Function OnDigitalSelectChangeListBox()
        Try
            block1_16 = 0
            block17_32 = 0
            temp_block = Nothing
            ReDim temp_block(7)
            Dim Mask_16(7) As UInt16
            ' Nibbles only gain bits, so ORing every shifted nibble into the word on each pass
            ' gives the same result as doing it once after the loop.
            For h As Integer = 0 To EditBlocLV.SelectedIndices.Count - 1 'update the values in the temp_block array.
                If EditBlocLV.SelectedIndices(h) = 0 Then temp_block(0) = temp_block(0) Or 8
                If EditBlocLV.SelectedIndices(h) = 1 Then temp_block(0) = temp_block(0) Or 4
                If EditBlocLV.SelectedIndices(h) = 2 Then temp_block(0) = temp_block(0) Or 2
                If EditBlocLV.SelectedIndices(h) = 3 Then temp_block(0) = temp_block(0) Or 1
                Mask_16(0) = temp_block(0) << 12
                block1_16 = block1_16 Or Mask_16(0)

                If EditBlocLV.SelectedIndices(h) = 4 Then temp_block(1) = temp_block(1) Or 8
                If EditBlocLV.SelectedIndices(h) = 5 Then temp_block(1) = temp_block(1) Or 4
                If EditBlocLV.SelectedIndices(h) = 6 Then temp_block(1) = temp_block(1) Or 2
                If EditBlocLV.SelectedIndices(h) = 7 Then temp_block(1) = temp_block(1) Or 1
                Mask_16(1) = temp_block(1) << 8
                block1_16 = block1_16 Or Mask_16(1)

                If EditBlocLV.SelectedIndices(h) = 8 Then temp_block(2) = temp_block(2) Or 8
                If EditBlocLV.SelectedIndices(h) = 9 Then temp_block(2) = temp_block(2) Or 4
                If EditBlocLV.SelectedIndices(h) = 10 Then temp_block(2) = temp_block(2) Or 2
                If EditBlocLV.SelectedIndices(h) = 11 Then temp_block(2) = temp_block(2) Or 1
                Mask_16(2) = temp_block(2) << 4
                block1_16 = block1_16 Or Mask_16(2)

                If EditBlocLV.SelectedIndices(h) = 12 Then temp_block(3) = temp_block(3) Or 8
                If EditBlocLV.SelectedIndices(h) = 13 Then temp_block(3) = temp_block(3) Or 4
                If EditBlocLV.SelectedIndices(h) = 14 Then temp_block(3) = temp_block(3) Or 2
                If EditBlocLV.SelectedIndices(h) = 15 Then temp_block(3) = temp_block(3) Or 1
                block1_16 = block1_16 Or temp_block(3)

                If EditBlocLV.SelectedIndices(h) = 16 Then temp_block(4) = temp_block(4) Or 8
                If EditBlocLV.SelectedIndices(h) = 17 Then temp_block(4) = temp_block(4) Or 4
                If EditBlocLV.SelectedIndices(h) = 18 Then temp_block(4) = temp_block(4) Or 2
                If EditBlocLV.SelectedIndices(h) = 19 Then temp_block(4) = temp_block(4) Or 1
                Mask_16(4) = temp_block(4) << 12
                block17_32 = block17_32 Or Mask_16(4)

                If EditBlocLV.SelectedIndices(h) = 20 Then temp_block(5) = temp_block(5) Or 8
                If EditBlocLV.SelectedIndices(h) = 21 Then temp_block(5) = temp_block(5) Or 4
                If EditBlocLV.SelectedIndices(h) = 22 Then temp_block(5) = temp_block(5) Or 2
                If EditBlocLV.SelectedIndices(h) = 23 Then temp_block(5) = temp_block(5) Or 1
                Mask_16(5) = temp_block(5) << 8
                block17_32 = block17_32 Or Mask_16(5)

                If EditBlocLV.SelectedIndices(h) = 24 Then temp_block(6) = temp_block(6) Or 8
                If EditBlocLV.SelectedIndices(h) = 25 Then temp_block(6) = temp_block(6) Or 4
                If EditBlocLV.SelectedIndices(h) = 26 Then temp_block(6) = temp_block(6) Or 2
                If EditBlocLV.SelectedIndices(h) = 27 Then temp_block(6) = temp_block(6) Or 1
                Mask_16(6) = temp_block(6) << 4
                block17_32 = block17_32 Or Mask_16(6)

                If EditBlocLV.SelectedIndices(h) = 28 Then temp_block(7) = temp_block(7) Or 8
                If EditBlocLV.SelectedIndices(h) = 29 Then temp_block(7) = temp_block(7) Or 4
                If EditBlocLV.SelectedIndices(h) = 30 Then temp_block(7) = temp_block(7) Or 2
                If EditBlocLV.SelectedIndices(h) = 31 Then temp_block(7) = temp_block(7) Or 1
                block17_32 = block17_32 Or temp_block(7)
            Next
            ' The rebuilt words go into the shared TempDispatX, which apply later copies into
            ' SmallFolder.
            TempDispatX.BlockX = block1_16
            TempDispatX.BlockY = block17_32
            DIG1Text.Text = Hex(TempDispatX.BlockX)
            Dig2Txt.Text = Hex(TempDispatX.BlockY)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OnDigitalSelectChangeListBox Exception: " & ex.Message)
        End Try
    End Function

    Private Sub ClearEditBlockBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearEditBlockBtn.Click
        ' Deselecting raises SelectedIndexChanged, which rebuilds the words from an empty
        ' selection. The call below also zeroes temp_block and the shown text.
        EditBlocLV.SelectedItems.Clear()
        OnDigitalSelectClearListview()
    End Sub

    Public Function OnDigitalSelectClearListview()
        Try
            For i As Short = 0 To 7
                ' When temp_block has not been created yet, the method leaves before zeroing
                ' anything, so the words and the text stay as they were.
                If temp_block Is Nothing Then Exit Function
                temp_block(i) = 0
            Next
            block1_16 = 0
            block17_32 = 0
            TempDispatX.BlockX = 0
            TempDispatX.BlockY = 0
            ' Zero is shown here as 0000, while the other paths use Hex, which shows zero as 0.
            DIG1Text.Text = TempDispatX.BlockX.ToString("0000")
            Dig2Txt.Text = TempDispatX.BlockY.ToString("0000")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OnDigitalSelectClearListview Exception: " & ex.Message)
        End Try
    End Function

    Public Function DigStoreOriginalDataValues()
        Try
            ' The loaded words are kept in temp_X and temp_Y for DigRestoreOriginalDataValues.
            temp_X = TempDispatX.BlockX
            temp_Y = TempDispatX.BlockY
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DigStoreOriginalDataValues exception: " & ex.Message)
        End Try
    End Function

    Public Function DigRestoreOriginalDataValues()
        Try
            ' Only TempDispatX gets the snapshot back; the SmallFolder row keeps whatever apply
            ' last wrote.
            TempDispatX.BlockX = temp_X
            TempDispatX.BlockY = temp_Y
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DigRestoreOriginalDataValues exception: " & ex.Message)
        End Try
    End Function

    Private Sub EditBlockApplyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBlockApplyBtn.Click
        Try
            ' A column offset of 0 writes BlockX and BlockY into columns 2 and 3 of the edited
            ' row.
            ReverseTdispatX1(CShort(dispatch_table_index), 0)
            RedoDspStruct()
            RedoDspStruct()
            RedoDspStruct()
            saveflag = True
            Dim SelectedDigNo As Integer = PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.DigitalLV.SelectedIndices(0)
            Dim lvitem As ListViewItem = PolyEditMainFrm.EditDigitalTriggerInfoUserCtl1.DigitalLV.Items(SelectedDigNo)
            ' Subitems 2 and 3 of the main form's row take the hex text from the two word boxes.
            lvitem.SubItems(2).Text = DIG1Text.Text
            lvitem.SubItems(3).Text = Dig2Txt.Text
            ' Saves the selected positions for SetSelectedDigitals. With nothing selected, this
            ' makes an empty array, so SetSelectedDigitals later selects nothing.
            ReDim selectedDigitalsList(EditBlocLV.SelectedIndices.Count - 1)
            For Ctr = 0 To EditBlocLV.SelectedIndices.Count - 1
                selectedDigitalsList(Ctr) = EditBlocLV.SelectedIndices(Ctr)
            Next
            Me.Close()
            Me.Dispose()
            ' The main list is refreshed after this form is closed and disposed; no control of
            ' this form is touched after Dispose.
            PolyEditMainFrm.UpdataHomeListview()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditBlockApplyBtn_Click exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A row index of 0-31 writes the words into columns SecIndex+2 and SecIndex+3. A negative
    ''' index instead zeroes TempDispatX's dispatch fields, block words, OpLim0 and OpLim. An index
    ''' above 31 changes nothing.
    ''' </summary>
    Public Function ReverseTdispatX1(ByVal DtIndex As Short, ByVal SecIndex As Short)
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
            sw.WriteLine(Now.ToString & " TdispatX Exception: : " & ex.Message)
        End Try
    End Function


End Class
