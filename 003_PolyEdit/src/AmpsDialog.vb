' Edits one analog trigger: its input description, over-trigger level, over-trigger minimum
' duration and operation limiter, for the signal in the selected row of the main form's analog
' trigger list. On load, AMPS1OnINITDialog loads the trigger's folder data into the shared amp1
' and TempDispatX structures, fills the text boxes and keeps a snapshot of the starting values in
' temp_value. Leaving a text box converts its value back into amp1 or TempDispatX at once and sets
' AmpsApply. Apply then writes the structures back into the folder tables and the list row, while
' Cancel puts the snapshot back. Most methods catch every exception and write it to the log
' through sw.
Imports System.IO
Public Class AmpsDialog
	''' <summary>
	''' Holds the blocking-edit dialog that AmpsEdit_Click opens modally over this one.
	''' </summary>
	Dim Amps As EditTriggerBlockingDialog
#Region "Amps Dialog Closing When We Click the Cancel Button "
	Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
		Try
			' Leave handlers have already written edits into amp1 and TempDispatX, so the snapshot
			' must be restored before closing or those edits would stay in place.
			Amps1RestoreOriginalDataValues()
			Me.Close()
			Me.Dispose()
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " CancelBtn_Click Exception" & ex.Message) 'log register
		End Try
	End Sub
#End Region
#Region "AMPSDisplayMaxValue method for Displaying Maximum Calibrated Value"
#Region "Method for Displaying Maximum Calibrated Value"
	''' <summary>
	''' Full scale is 5 divided by the signal's calibration factor, or by its secondary factor when
	''' triggers are shown in secondary units. For example, calib 0.5 gives 10.000.
	''' </summary>
	Function AMPSDisplayMaxValue()
		Try
			Dim sig_index As Short
			Dim current_value As Double

			' Selects row 0 when nothing is selected, so that SelectedItems(0) below has a row to
			' read.
			If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
				PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
			End If
			' The row's Tag holds the signal's index into sigrec.
			sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
			If display_triggers_in_secondary_units = False Then
				current_value = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib

			Else
				current_value = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
			End If

			MaximumCalibratedValueMStxtbox.Text = current_value.ToString("0.000")
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPSDisplayMaxValue Exception" & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region "AMPS 1 Method for INIT Dialog"
#Region "Method for Amps1 Dialog Box Initialization "
	''' <summary>
	''' Order matters here. The description and full scale need only the list selection, so they are
	''' shown before the Mdpm check. The folder data is loaded before the display methods read amp1
	''' and TempDispatX. The snapshot is taken last so that it records the loaded values. Returns
	''' True on success. An early exit or a caught exception leaves the Boolean default, False.
	''' </summary>
	Function AMPS1OnINITDialog() As Boolean
		Try
			' Pending-change flag. Apply writes the trigger back only when it is True.
			AmpsApply = False

			If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then
				PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices.Add(0)
			End If


			AMPS1DisplayInputDescription()
			AMPSDisplayMaxValue()

			If Mdpm Is Nothing Then Exit Function 'HV 4.50' exit if no mdpm array built yet

			' The same folder entry serves as both the trigger table index and the dispatch table
			' index.
			trigger_table_index = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
			dispatchtableindex = Mdpm(iCurrentDPM).FolderIndex(my_dpm_index)
			TdispatX(trigger_table_index, 0)
			'HV 4.50 Use saved AMPS position for folder number
			Small_folder_index = trigger_table_index
			SetStructFold(347, trigger_table_index)
			' The real and imaginary parts are cleared before the snapshot, so the stored and
			' restored values for them are zero.
			amp1.amps_one.Value.real = 0
			amp1.amps_one.Value.imag = 0

			AMPS1DisplayOverTrigger()
			AMPS1DisplayOverTriggerMinDuration()
			AMPS1DisplayOpLimiter()
			Call Amps1StoreOriginalDataValues()


			Return True
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1OnINITDialog Exception" & ex.Message) 'log register
		End Try
	End Function
#End Region

#Region "Reverse procedure for setting Structure Folder values"
	''' <summary>
	''' Copies six amp1 fields into one StructureFolder row in a fixed column order: code, real,
	''' imag, level, Fbase, Fcount. This matches slots 0 to 5 of temp_value.
	''' </summary>
	Function ReverseSetStructFold(ByVal trigger_table_index As Short)
		Try
			StructureFolder(trigger_table_index, 0) = amp1.amps_one.Flt_Code
			StructureFolder(trigger_table_index, 1) = amp1.amps_one.Value.real
			StructureFolder(trigger_table_index, 2) = amp1.amps_one.Value.imag
			StructureFolder(trigger_table_index, 3) = amp1.i1test.highi.level
			StructureFolder(trigger_table_index, 4) = amp1.i1test.highi.Count.Fbase
			StructureFolder(trigger_table_index, 5) = amp1.i1test.highi.Count.Fcount

		Catch ex As Exception
			sw.WriteLine(Now.ToString & " ReverseSetStructFold Exception" & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region "Amps 1 Method for Input Description"
#Region "Method for Diasplaying Input Description"
	Function AMPS1DisplayInputDescription()
		Try
			Dim sig_index As Short

			'Moving an item in the Edit trigger listbox does not reload this dialog. So we cannot use the values from the form. We must use the actual sig_index
			sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
			' ident is stored as characters and is turned into a string for the text box.
			InpDescTxt.Text = New String(dataDescriptor.sigrec(sig_index).ident)
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1DisplayInputDescription Exception" & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region "Amps 1 Method for Display Over Trigger"
#Region "Method for Display Over Trigger"
	Function AMPS1DisplayOverTrigger()
        Try
            Dim user_percent As Single
            Dim sig_index As Short

            sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
            user_percent = FunnyFloat2TriggerAmps1(amp1.i1test.highi.level, sig_index)
            OverTriggerAmpsTextbox.Text = user_percent.ToString("0.00")
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " AMPS1DisplayOverTrigger Exception" & ex.Message) 'log register
        End Try
	End Function
#Region "Method for Displaying Over Trigger as amp "
    ''' <summary>
    ''' Decodes the packed level. The low 4 bits give the exponent as 16 minus their value, bits 4
    ''' to 14 form the mantissa, and bit 15 is masked off. The result is sqrt(mantissa / 32768 /
    ''' 2^exp) times full scale. Example: &amp;H400F with full scale 10 gives low 15 and exp 1, then
    ''' sqrt(16384 / 32768 / 2) = 0.5, so the result is 5.
    ''' </summary>
    Private Function FunnyFloat2TriggerAmps1(ByVal funnyfloat As UInt16, ByVal sig_index As Short) As Single
        Try
            Dim low_bits, upper_bits As UInt16
            Dim exp, MaximumValue As Double
            If display_triggers_in_secondary_units = False Then
                ' With no signal records the function exits and returns 0.
                If dataDescriptor.sigrec Is Nothing Then Exit Function
                MaximumValue = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.calib
            Else
                MaximumValue = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If
            low_bits = CType(funnyfloat And &HF, System.UInt16)
            upper_bits = CType(funnyfloat And &H7FF0, System.UInt16)
            ' A zero mantissa means no level, whatever the exponent bits hold.
            If upper_bits = 0 Then
                FunnyFloat2TriggerAmps1 = 0
                Exit Function
            End If
            exp = 16 - low_bits
            If display_triggers_in_secondary_units = False Then
                MaximumValue = 5 / dataDescriptor.sigrec((sig_index)).vdata.asets.calib
            Else
                MaximumValue = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If
            FunnyFloat2TriggerAmps1 = Math.Sqrt(upper_bits / 32768 / 2 ^ exp) * MaximumValue
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " FunnyFloat2TriggerAmps1 Exception:" & ex.Message) 'log register
        End Try
    End Function
#End Region
#End Region
#End Region
#Region "Amps 1 Method for Over trigger Minimum Duration"
#Region "Method for Displaying Over trigger Minimum Duration"
	Function AMPS1DisplayOverTriggerMinDuration()
		Try
			Dim trigger_count As Single
			' The stored count is shown through CountExtract with one decimal place.
			trigger_count = CountExtract(amp1.i1test.highi.Count.Fbase)
			OverTriggerMindurationmsTxtBox.Text = trigger_count.ToString("0.0")
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1DisplayOverTriggerMinDuration Exception:" & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region "Amps 1 Method for Display Operation Limiter"
#Region "Method for Displaying Operation Limiter"
	''' <summary>
	''' Shows the limiter and returns True when it is effectively zero (below 1e-6), which the list
	''' row reports as DISABLED.
	''' </summary>
	Function AMPS1DisplayOpLimiter() As Boolean
		Try
			Dim oplim1 As Single

			oplim1 = CountExtract(TempDispatX.OpLim0)

			OperationLimiterMsTextBox.Text = oplim1.ToString("0.00")
			If oplim1 < 0.000001 Then ' oplim1=0
				Return True
			Else
				Return False
			End If

		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1DisplayOpLimiter Exception:" & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region "Handler For Apply Button Focus "
#Region "Handler For Apply Button Focus for Input and by clicking the Apply Button "
#Region "OK Button Handling"
	Private Sub ApplyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyBtn.Click
		Try
			' Apply writes the trigger back first. The home list view is then cleared and rebuilt,
			' and its earlier selection is restored when HmLSelectFlag is set.
			Apply()

			RedoDspStruct()
			RedoDspStruct()
			RedoDspStruct()
			UndoDspStruct()
			PolyEditMainFrm.HomeListView.Items.Clear()
			PolyEditMainFrm.UpdataHomeListview()
			If HmLSelectFlag = True Then
				PolyEditMainFrm.HomeListView.SelectedIndices.Add(HmLSelectedIndex)
			End If
			HmLSelectFlag = False
			' saveflag marks the document as changed. AmpsApply is cleared so no edits count as
			' pending after the dialog closes.
			saveflag = True
			AmpsApply = False
			Me.Close()

		Catch ex As Exception
			sw.WriteLine(Now.ToString & " ApplyBtn_Click Exception:" & ex.Message) 'log register
		End Try
	End Sub
#End Region
#End Region
#End Region
#Region "apply function for input dialog values"
#Region "Apply Function"
	''' <summary>
	''' The description is always written, even with no other edits pending. Without pending edits
	''' the dialog just closes. With them, the text boxes are read again, column 4 of the list row
	''' is updated, and amp1 and TempDispatX are written back into the dispatch and folder tables.
	''' </summary>
	Function Apply()
		Try
			AMPS1InputInputDescription()
			If AmpsApply = False Then
				Me.Close()
				Exit Function
			End If
			AMPS1InputOverTrigger()
			AMPS1InputOverTriggerMinDuration()
			AMPS1InputOpLimiter()
			' Needs a selected row. Without one, SelectedIndices(0) throws and the exception is
			' logged.
			Dim listindex As Integer = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedIndices(0)
			Dim selected As ListViewItem = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(listindex)
			Dim oplim1 As Double = CountExtract(TempDispatX.OpLim0)
			If fabs(oplim1) < 0.000001 Then
				selected.SubItems(4).Text = "DISABLED"
			Else
				selected.SubItems(4).Text = oplim1.ToString("0.00")
			End If
			' Fcount is reset to the new minimum duration, so the stored count starts from Fbase.
			amp1.i1test.highi.Count.Fcount = amp1.i1test.highi.Count.Fbase
			ReverseTdispatX(trigger_table_index, 0)
			ReverseSetStructFold(trigger_table_index)

		Catch ex As Exception
			sw.WriteLine(Now.ToString & " Apply Exception:" & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region "Functions for Applying Input Dialog Values"
#Region "Function for Inputing Input Description values"
	''' <summary>
	''' The description goes to both WriteData and dataDescriptor. WriteData gets ASCII bytes
	''' resized to exactly 30 (indices 0 to 29). Longer text is cut off, and shorter text is padded
	''' with zero bytes. For example, a 7-character name gets 23 zero bytes.
	''' </summary>
	Function AMPS1InputInputDescription()
		Try
			Dim sig_index As Short
			sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
			WriteData.sigrec(sig_index).ident = System.Text.Encoding.ASCII.GetBytes(InpDescTxt.Text)
			dataDescriptor.sigrec(sig_index).ident = InpDescTxt.Text
			ReDim Preserve WriteData.sigrec(sig_index).ident(29)


		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1InputInputDescription Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region
#Region "Function for Inputing Over Trigger values"
	Function AMPS1InputOverTrigger()
		Try
			Dim user_percent As Double
			Dim sig_index As Short
			' An empty box leaves the level unchanged. Text that CSng cannot parse throws, is
			' logged, and also leaves the level unchanged.
			If OverTriggerAmpsTextbox.Text = "" Then Exit Function
			user_percent = CSng(OverTriggerAmpsTextbox.Text)
			If PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems.Count = 0 Then Exit Function
			sig_index = PolyEditMainFrm.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.SelectedItems(0).Tag
			amp1.i1test.highi.level = UShort2Short(Trigger2FunnyFloatAmps1(user_percent, sig_index))
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1InputOverTrigger Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region
#Region "Method for InputOverTrigger as amp"
	''' <summary>
	''' Inverse of FunnyFloat2TriggerAmps1. Zero encodes as 0, and anything above full scale
	''' saturates to &amp;H7FFF. The loop tries exponents x from 16 down to 1 and keeps the first x
	''' whose largest decodable value, with mantissa 32752/32768 = 0.99951171875, reaches the
	''' request. It then builds the mantissa as (value / full scale)^2 * 32768 * 2^x, keeps bits 4
	''' to 14 and puts 16 - x in the low bits. Example: 5 with full scale 10 fails at x = 2 (4.999)
	''' and passes at x = 1. That gives mantissa 16384, so the code is &amp;H400F.
	''' </summary>
	Private Function Trigger2FunnyFloatAmps1(ByVal user_percent As Single, ByVal sig_index As UInt16) As UInt16
        Try
            Dim x, MaximumValue, mantissa As Double
            If TestFloatForZero(user_percent) Then
                Trigger2FunnyFloatAmps1 = 0
                Exit Function
            End If
            If display_triggers_in_secondary_units = False Then
                MaximumValue = 5 / dataDescriptor.sigrec((sig_index)).vdata.asets.calib
            Else
                MaximumValue = 5 / dataDescriptor.sigrec(sig_index).vdata.asets.secondary
            End If
            If Math.Abs(user_percent) > MaximumValue Then
                Trigger2FunnyFloatAmps1 = &H7FFF
                Exit Function
            End If
            x = 16
            While x > 0
                If Math.Sqrt(0.99951171875 / 2 ^ x) * MaximumValue >= user_percent Then
                    mantissa = user_percent / MaximumValue * (user_percent / MaximumValue)
                    mantissa = mantissa * 32768 * 2 ^ x
                    Exit While
                End If
                x = x - 1
            End While
            ' x reaches 0 only when the value is above about 0.707 of full scale, the largest
            ' decodable value at x = 1, so the code saturates.
            If x = 0 Then
                Trigger2FunnyFloatAmps1 = &H7FFF
                Exit Function
            End If
            Dim exp As UInt16 = CType((16 - CInt(x)), UInt16)
            exp = CType((exp And &HF), UInt16)
            Trigger2FunnyFloatAmps1 = CType(((CType(Math.Floor(mantissa), UInt16)) And &H7FF0), UInt16) Or exp
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Trigger2FunnyFloatAmps1 Exception:" & ex.Message) 'log register
        End Try
	End Function
#End Region
#Region "Function for Inputing Over Trigger Minimum Durtion as milli seconds(ms)values"
	''' <summary>
	''' An empty box keeps the old Fbase. Otherwise the typed value is turned into a count by
	''' CountMake.
	''' </summary>
	Function AMPS1InputOverTriggerMinDuration()
		Try
			Dim trigger_count As Double
			If OverTriggerMindurationmsTxtBox.Text = "" Then Exit Function
			trigger_count = CDbl(OverTriggerMindurationmsTxtBox.Text)
			amp1.i1test.highi.Count.Fbase = CountMake(trigger_count)
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1InputOverTriggerMinDuration Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region
#Region "Function for Inputing Operation Limiter Value"
	''' <summary>
	''' Writes the new limit to both OpLim0 and OpLim and returns True when it is zero. An empty box
	''' changes nothing and returns False.
	''' </summary>
	Function AMPS1InputOpLimiter() As Boolean
		Try
			Dim oplimit As Double
			If OperationLimiterMsTextBox.Text = "" Then Exit Function
			oplimit = CSng(OperationLimiterMsTextBox.Text)

			TempDispatX.OpLim0 = CountMake(oplimit)
			TempDispatX.OpLim = TempDispatX.OpLim0
			If oplimit < 0.000001 Then ' oplimit=Zero
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1InputOpLimiter Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region
#Region " On Loading dialog AMPS Contents Value are Initialised"
#Region "OnInIt Dialog function when we Dialog get Loading "

	''' <summary>
	''' The help file is linked only when it sits beside the executable. The dialog is then filled
	''' from the trigger data.
	''' </summary>
	Private Sub AmpsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			'Help File
			If File.Exists(Application.StartupPath & "\" & "POLYEDIT Help.chm") Then
				HelpProvider1.HelpNamespace = Application.StartupPath & "\" & "POLYEDIT Help.chm" 'HV 4.52
			End If
			' POLYEDIt help File Ending
			'Call Amps Dialog Initialise Function 
			AMPS1OnINITDialog()
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AmpsDialog_Load Exception: " & ex.Message) 'log register
		End Try
	End Sub
#End Region
#End Region
#Region "Focus Leave for OverTriggerAmpsTextbox"
	''' <summary>
	''' The value is encoded and then shown again, so the box shows the level as it will be stored.
	''' Because the low mantissa bits are dropped, this can differ slightly from what was typed.
	''' </summary>
	Private Sub OverTriggerAmpsTextbox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverTriggerAmpsTextbox.Leave
		Try
			AmpsApply = True
			AMPS1InputOverTrigger()
			AMPS1DisplayOverTrigger()
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " OverTriggerAmpsTextbox_Leave Exception: " & ex.Message) 'log register
		End Try
	End Sub
#End Region
#Region " TextBox Focus Leave Related Function"
#Region "OperationLimiterMsTextBox Leave"
	Private Sub OperationLimiterMsTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperationLimiterMsTextBox.Leave
		Try
			AmpsApply = True
			AMPS1InputOpLimiterDisplayOperationLimiter(CType(trigger_table_index, UShort))
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " OperationLimiterMsTextBox_Leave Exception: " & ex.Message) 'log register
		End Try
	End Sub
#End Region
#Region "AMPS1InputOpLimiterDisplayOperationLimiter"
	''' <summary>
	''' The old OpLim0 is kept so that a zero limit, which disables the trigger, can be refused. A
	''' result of 7 is DialogResult.No, and only OpLim0 is then put back. The box is then redrawn
	''' from OpLim0.
	''' </summary>
	Function AMPS1InputOpLimiterDisplayOperationLimiter(ByVal trigger_index As UInt16)
		Try
			Dim oplimit As UInt16 = TempDispatX.OpLim0
			If AMPS1InputOpLimiter() Then
				Dim result As Short = MessageBox.Show("Setting the OpLimit to zero disabled this trigger. Do you want to continue?", "Disable Trigger", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
				If result = 7 Then 'NO
					TempDispatX.OpLim0 = oplimit
				End If
			End If
			AMPS1DisplayOpLimiter()
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AMPS1InputOpLimiterDisplayOperationLimiter Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region
#End Region

#Region "Focus Leave Related Function"
#Region "Method for Storing Original Data Values Before Changing values in Structure Vari"
	''' <summary>
	''' Snapshot slots 0 to 6 are read back by Amps1RestoreOriginalDataValues in the same order. The
	''' real, imaginary and level values are stored as UShort and converted back with CShort.
	''' </summary>
	Function Amps1StoreOriginalDataValues()
		Try
			temp_value(0) = amp1.amps_one.Flt_Code
			temp_value(1) = CUShort(amp1.amps_one.Value.real)
			temp_value(2) = CUShort(amp1.amps_one.Value.imag)
			temp_value(3) = CUShort(amp1.i1test.highi.level)
			temp_value(4) = amp1.i1test.highi.Count.Fbase
			temp_value(5) = amp1.i1test.highi.Count.Fcount
			temp_value(6) = TempDispatX.OpLim0
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " Amps1StoreOriginalDataValues Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region
#Region "Restoring Data to Original State Before Changing  "
	Function Amps1RestoreOriginalDataValues()
		Try
			amp1.amps_one.Flt_Code = temp_value(0)
			amp1.amps_one.Value.real = CShort(temp_value(1))
			amp1.amps_one.Value.imag = CShort(temp_value(2))
			amp1.i1test.highi.level = CShort(temp_value(3))
			amp1.i1test.highi.Count.Fbase = temp_value(4)
			amp1.i1test.highi.Count.Fcount = temp_value(5)
			TempDispatX.OpLim0 = temp_value(6)
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " Amps1RestoreOriginalDataValues Exception: " & ex.Message) 'log register
		End Try
	End Function
#End Region

#End Region
#Region "Edit Blocking Button Focus Related Function"
	''' <summary>
	''' The display structure is undone and the folder is set for this trigger again before the
	''' blocking-edit dialog opens modally with this dialog as owner.
	''' </summary>
	Private Sub AmpsEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmpsEdit.Click

		Try
			UndoDspStruct()
			SetStructFold(347, trigger_table_index)
			Amps = New EditTriggerBlockingDialog
			Amps.ShowDialog(Me)
		Catch ex As Exception
			sw.WriteLine(Now.ToString & " AmpsEdit_Click Exception: " & ex.Message) 'log register
		End Try

	End Sub
#End Region
#Region "Apply Focus Related Function"
	Private Sub InpDescTxt_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InpDescTxt.ModifiedChanged
		' Any edit of the description marks the trigger as having pending changes.
		AmpsApply = True
	End Sub
#End Region
#Region "Focus Leave Related Function"
#Region "OverTriggerMindurationmsTxtBox"
	Private Sub OverTriggerMindurationmsTxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverTriggerMindurationmsTxtBox.Leave
		' Only flags a pending change. The duration itself is read from the box when Apply runs.
		AmpsApply = True
	End Sub
#End Region
#End Region
End Class
