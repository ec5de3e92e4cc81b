Imports PolyEdit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives the real main form through Gui.Run, so every test shares one UI thread and
''' therefore one default form instance and one set of module-level data. That shared state is why
''' test parallelization is off for the assembly, and why most tests open a freshly written file
''' before asserting anything. Once a test disposes the form (About, Exit), the next MainForm() call
''' gets a new instance, because My.Forms re-creates a disposed default instance.
''' </summary>
Public Class PolyEditTests
    ''' <summary>
    ''' The sum is 8096, the TCF byte offset where the recorder's station name starts (32 bytes,
    ''' read back as "NORTH YARD"). The record label follows at +32 (4 bytes) and the phone number
    ''' at +36 (50 bytes), and the port speeds byte sits 6 bytes before it.
    ''' </summary>
    Private Const StationAt As Integer = 5760 + 2048 + 256 + 32

    ''' <summary>Shows the main form and runs File > Open SCF, choosing scf in the file dialog.</summary>
    Private Shared Function Open(scf As String) As List(Of String)
        ' MainForm() is the same default instance the program's menus act on, so the assertions
        ' below see the program's own state, not a copy.
        Dim f = MainForm()
        ' Show is needed only the first time on this thread, or after a test disposed the form;
        ' showing again would be harmless but the Pump lets Load finish before the menu click.
        If Not f.Visible Then f.Show() : Pump()
        ' Any modal that is not the file dialog (for example a "save changes?" question left over
        ' from an earlier test) is closed, which the program treats as a refusal. The returned
        ' list therefore starts with the file dialog's caption and holds anything else that popped
        ' up.
        Return Answering(Sub(d) If d.GetType().Name = "DialogForm" Then ChooseFile(d, scf) Else d.Close(),
                         Sub() f.OpenSCFToolStripMenuItem.PerformClick())
    End Function

    ''' <summary>
    ''' Flattens each ListView row into "sub1|sub2|...". Trailing spaces and NUL characters are
    ''' trimmed because the program fills fixed-width fields from the files, so "Bus A volts" with
    ''' NUL padding compares as plain text.
    ''' </summary>
    Private Shared Function Rows(lv As ListView) As List(Of String)
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text.Trim(" "c, ChrW(0))))).ToList()
    End Function

    ''' <summary>
    ''' Reads a fixed-width ASCII field of n bytes at offset at, dropping only trailing NULs.
    ''' Padding spaces would stay, so expected values must match the stored text exactly.
    ''' </summary>
    Private Shared Function Ascii(b() As Byte, at As Integer, n As Integer) As String
        Return System.Text.Encoding.ASCII.GetString(b, at, n).TrimEnd(ChrW(0))
    End Function

    <Fact>
    Public Sub MainFormStartsAndLoads()
        Run(Sub()
                Dim f = MainForm()
                f.Show()
                Pump()
                ' Visible becoming True after one Pump shows the form's Load handler ran on this
                ' thread without throwing.
                Assert.True(f.Visible)
                Assert.NotNull(DeclarationsModule.sw)
                ' Only the first three column headers are checked, as the home list's layout
                ' marker.
                Assert.Equal({"Input Description", "Graph Label", "Trigger Type"}, f.HomeListView.Columns.Cast(Of ColumnHeader).Take(3).Select(Function(c) c.Text).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenFillsHomeListAndStepsThroughDpms()
        Run(Sub()
                ' WriteFiles writes site.scf with its site.tcf beside it and returns the SCF path.
                Dim scf = WriteFiles()
                ' The first caption is the file dialog itself; Skip(1) being empty means opening a
                ' good pair raised no warning or question.
                Assert.Empty(Open(scf).Skip(1))
                Dim f = MainForm()
                Assert.EndsWith("(site.scf)", f.Text)
                ' NUL characters are removed because the station name box is filled from a
                ' fixed-width field.
                Assert.Equal("SUBSTATION ONE 1 - FAULT DPM", f.StationNameTxt.Text.Replace(ChrW(0), ""))
                Dim r = Rows(f.HomeListView)
                Assert.Equal(35, r.Count)
                ' The sixth row shows only a label and "Not available", so a channel without a
                ' trigger type renders as two fields instead of three.
                Assert.Equal({"Phase C|VC|DISABLED", "Counter|CNT|DISABLED", "Bus A volts|VA|VOLTS1", "Breakers|DIG1|DIGITAL", "Line A amps|IA|AMPS1", "|Not available"}, r.Take(6).ToArray())
                Assert.Equal("Input 15|D15|DIGITAL", r(34))
                ' double-click opens the channel's trigger dialog
                f.HomeListView.Items(4).Selected = True
                ' The dialog's caption is the trigger type of the selected row, so closing it and
                ' reading the caption checks that row 4 (IA, AMPS1) opens the AMPS1 dialog.
                Dim seen = Answering(Sub(d) d.Close(), Sub() DoubleClick(f.HomeListView))
                Assert.Equal("AMPS1", Assert.Single(seen).Split(":"c)(0))
                ' Next moves to the second DPM in the file; the CDC board lists no channels in the
                ' home view.
                f.NextDPMBtn.PerformClick()
                Assert.Equal("SUBSTATION ONE 2 - CDC DPM", f.StationNameTxt.Text.Replace(ChrW(0), ""))
                Assert.Empty(f.HomeListView.Items)
                ' Back on the fault board the 35 rows are listed again, so switching boards
                ' rebuilds the list instead of keeping the last one.
                f.PrevDPMBtn.PerformClick()
                Assert.Equal(35, f.HomeListView.Items.Count)
                ' Prev onto the CDC board lists no channels either
                f.PrevDPMBtn.PerformClick()
                ' With two boards, Prev from the first board wraps around to the second, so the
                ' CDC name shows again.
                Assert.Equal("SUBSTATION ONE 2 - CDC DPM", f.StationNameTxt.Text.Replace(ChrW(0), ""))
                Assert.Empty(f.HomeListView.Items)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenWithoutTcfSaysSoAndLoadsNothing()
        Run(Sub()
                ' A good file is opened first so that the failing open below must undo loaded
                ' state, not just start from an empty form.
                Open(WriteFiles())
                ' Same site name written again, but with no TCF beside the SCF.
                Dim scf = WriteFiles(withTcf:=False)
                Dim seen = Open(scf)
                Assert.Contains(seen, Function(s) s.Contains("Could not find site.tcf"))
                Dim f = MainForm()
                ' The title no longer names site.scf even though the previous file had that name,
                ' so a failed open clears the title.
                Assert.DoesNotContain("site.scf", f.Text)
                Assert.Empty(f.HomeListView.Items)
                ' with no TCF read, Save writes nothing, after a file that had one
                Answering(Sub(d) d.Close(), Sub() f.SaveSCFToolStripMenuItem.PerformClick())
                ' Save must not create a TCF from data left over from the earlier successful open.
                Assert.False(File.Exists(Path.ChangeExtension(scf, ".tcf")))
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveAndSaveAsWriteBothFilesUnchanged()
        Run(Sub()
                Dim scf = WriteFiles()
                Open(scf)
                Dim f = MainForm()
                ' Save with a loaded file uses its path and shows no dialog, and both files must
                ' come back byte-for-byte equal to what WriteFiles wrote.
                f.SaveSCFToolStripMenuItem.PerformClick()
                Assert.Equal(MakeScf(), File.ReadAllBytes(scf))
                Assert.Equal(MakeTcf(), File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf")))
                Dim other = Path.Combine(Path.GetDirectoryName(scf), "copy.scf")
                ' ChooseFile types the full path into the Save As dialog's combo box, so the TCF
                ' name is derived from the typed SCF name.
                Answering(Sub(d) ChooseFile(d, other), Sub() f.SaveAsToolStripMenuItem.PerformClick())
                ' Exactly four files, sorted ordinally: Save As wrote both copy files and left the
                ' site pair alone.
                Assert.Equal({"copy.scf", "copy.tcf", "site.scf", "site.tcf"}, Directory.GetFiles(Path.GetDirectoryName(scf)).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
                Assert.Equal(MakeTcf(), File.ReadAllBytes(Path.ChangeExtension(other, ".tcf")))
                ' After Save As, the title and later saves follow the new name.
                Assert.EndsWith("(copy.scf)", f.Text)
                Assert.Equal(35, f.HomeListView.Items.Count)
                ' an SCF without the trailing check, opened after one with it, is saved without it
                Dim plain = Path.Combine(Path.GetDirectoryName(scf), "plain.scf")
                ' The SCF is written without its last four bytes, and the test expects the save to
                ' keep that shorter length.
                File.WriteAllBytes(plain, MakeScf().Take(MakeScf().Length - 4).ToArray())
                File.WriteAllBytes(Path.ChangeExtension(plain, ".tcf"), MakeTcf())
                Open(plain)
                f.SaveSCFToolStripMenuItem.PerformClick()
                Assert.Equal(MakeScf().Take(MakeScf().Length - 4), File.ReadAllBytes(plain))
            End Sub)
    End Sub

    ''' <summary>Opens site.scf, runs edit, saves, opens it again and returns the SCF path.</summary>
    Private Shared Function EditSaveReopen(edit As Action(Of PolyEditMainFrm)) As String
        ' Each call writes fresh files, so edits from a previous test on the shared form do not
        ' leak into the saved result.
        Dim scf = WriteFiles()
        Open(scf)
        edit(MainForm())
        ' Saving before the second Open means Open asks no save question; if one does appear,
        ' Open's answer closes it.
        MainForm().SaveSCFToolStripMenuItem.PerformClick()
        ' Reopening makes the later assertions read the values the program parses from disk, not
        ' the edited values still held in memory.
        Open(scf)
        Return scf
    End Function

    <Fact>
    Public Sub RatesRecalculateRescalesTheFaultBoard()
        Run(Sub()
                Dim scf = EditSaveReopen(Sub(f)
                                             f.EditRecorderInfoBtn.PerformClick()
                                             Dim rec = f.EditRecordInfoUserCtl1
                                             ' Tab 3 is the Rates and Speeds page, whose default
                                             ' scan rate is 6000.
                                             rec.RecordInfoTabCtl.SelectedIndex = 3
                                             Assert.Equal("6000", rec.ScanRateTextBox.Text)
                                             ' Setting Text directly does not raise Leave, so
                                             ' Recalc computes from the box as typed: 6000 with
                                             ' divisor 8 gives 3000.
                                             rec.SoftWareTextBox.Text = "8"
                                             rec.RecalcBtn.PerformClick()
                                             Assert.Equal("3000", rec.ScanRateTextBox.Text)
                                             ' Enter raises Leave, the way a user leaving the box
                                             ' commits it. The second Enter with "0" checks that
                                             ' leaving with a zero divisor does not replace the
                                             ' accepted 8.
                                             Enter(rec.SoftWareTextBox, "8")
                                             Enter(rec.SoftWareTextBox, "0")               ' a zero divisor is refused: 8 stays
                                             ' The slowdown goes from the file's 32 (&H20,
                                             ' restored by Cancel in another test) to 16 as the
                                             ' divisor goes to 8. Scan rate and slowdown halve
                                             ' together.
                                             Assert.Equal({"8", "3000", "16"}, {rec.SoftWareTextBox.Text, rec.ScanRateTextBox.Text, CStr(DeclarationsModule.TCF.dsp(0).slowdown)})
                                             rec.RatesandSpeedApplyBtn.PerformClick()
                                         End Sub)
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                ' TCF words are read from byte 32 onward, two bytes each, so word n is at 32 +
                ' 2*n.
                Assert.Equal(&H10, tcf(24))                                   ' slowdown of divisor 8
                ' 30 counts at 3000 samples per second is 10 ms, the same time the VOLTS1 dialog
                ' shows after the reopen.
                Assert.Equal(30, BitConverter.ToUInt16(tcf, 32 + 2 * 55))     ' VOLTS1 operation limit, counts
                Assert.Equal(15, BitConverter.ToUInt16(tcf, 32 + 2 * 16))     ' under trigger duration, counts
                Assert.Equal(2000, BitConverter.ToUInt16(tcf, 32 + 2 * 3))    ' smoothing time constant
                Assert.Equal(2000, BitConverter.ToUInt16(tcf, 1056 + 2 * 21)) ' band-pass time constant
                Assert.Equal({&H2057US, &H1F44US}, {BitConverter.ToUInt16(tcf, 1056 + 2 * 19), BitConverter.ToUInt16(tcf, 1056 + 2 * 20)}) ' base frequency: 60 Hz at 3000/s, to a count
                Assert.Equal(3000, BitConverter.ToUInt16(tcf, 8188))          ' IRIG-B rate
                ' 128*66 + 2 = 8450, an SCF offset that must also follow the new rate.
                Assert.Equal(750, BitConverter.ToUInt16(File.ReadAllBytes(scf), 128 * 66 + 2))
                ' The user control is taken before the button click, so the click must make this
                ' same instance visible and refresh it.
                Dim rec2 = MainForm().EditRecordInfoUserCtl1
                MainForm().EditRecorderInfoBtn.PerformClick()
                Assert.Equal("3000", rec2.ScanRateTextBox.Text)
                Assert.Equal("8", rec2.SoftWareTextBox.Text)
                MainForm().EditDpmInfoBtn.PerformClick()
                ' The stored base-frequency words were recomputed for 3000/s, yet the box still
                ' shows 60 Hz, so the display converts back from counts at the new rate.
                Assert.Equal("60", MainForm().EditDpmInfoUserCtl1.BaseFreqTextBox.Text)
                ' the dialog shows the same times as before: counts were rescaled, not the times
                MainForm().HomeBtn.PerformClick()
                ' Row 2 is VA, whose trigger type is VOLTS1, so the double-click opens a
                ' Volts1Dialog.
                MainForm().HomeListView.Items(2).Selected = True
                Dim shown As String = Nothing
                Answering(Sub(d)
                              shown = CType(d, Volts1Dialog).Volts1OperationLimiterTxtBox.Text
                              d.Close()
                          End Sub, Sub() DoubleClick(MainForm().HomeListView))
                ' 10.00 ms at the new 3000/s rate is the 30 counts asserted above. The time was
                ' kept and only the count changed.
                Assert.Equal("10.00", shown)
            End Sub)
    End Sub

    ''' <summary>Q is the determinant of four signed coefficient words over 2^15, in both views.</summary>
    <Fact>
    Public Sub BandPassQReadsTheSameInBothViews()
        Run(Sub()
                Open(WriteFiles())
                ' -0.5, 0.125, -0.125, -0.5: 0.25 + 0.015625
                DeclarationsModule.FltDegLocs.Crr = &HC000US : DeclarationsModule.FltDegLocs.Cri = &H1000US
                DeclarationsModule.FltDegLocs.Cir = &HF000US : DeclarationsModule.FltDegLocs.Cii = &HC000US
                ' The determinant is (-0.5)(-0.5) - (0.125)(-0.125) = 0.25 + 0.015625 = 0.265625,
                ' which rounds to 0.266 at three places. Both user controls must compute it from
                ' the same shared coefficients.
                Assert.Equal(0.266, MainForm().EditDpmInfoUserCtl1.get_q_value(), 3)
                Assert.Equal(0.266, MainForm().EditRecordInfoUserCtl1.get_q_value(), 3)
            End Sub)
    End Sub

    <Fact>
    Public Sub DpmInformationAppliesAndSaves()
        Run(Sub()
                EditSaveReopen(Sub(f)
                                   f.EditDpmInfoBtn.PerformClick()
                                   Dim dpm = f.EditDpmInfoUserCtl1
                                   ' Each box holds a different kind of value: a decimal, two
                                   ' hex-looking strings, a negative offset and a shift count.
                                   dpm.BandPassFilterTextBox.Text = "0.6"
                                   dpm.VUPTextBox.Text = "1A"
                                   dpm.VDNTextBox.Text = "C"
                                   dpm.ADOffsetTextBox.Text = "-12"
                                   dpm.FreqLeftShiftTextBox.Text = "3"
                                   dpm.BaseFreqTextBox.Text = ""              ' an empty base frequency keeps the stored one
                                   DeclarationsModule.DpmFlag = True          ' as a keystroke in a box sets it
                                   ' Apply acts only because DpmFlag was set above; without it,
                                   ' none of the typed boxes would reach the saved file.
                                   dpm.EditDpmApplyBtn.PerformClick()
                               End Sub)
                Dim f2 = MainForm()
                f2.EditDpmInfoBtn.PerformClick()
                Dim d2 = f2.EditDpmInfoUserCtl1
                ' After the reopen the band pass comes back formatted to three places ("0.600"),
                ' and the empty base frequency left the stored 60 unchanged.
                Assert.Equal({"0.600", "1A", "C", "-12", "3", "60"}, {d2.BandPassFilterTextBox.Text, d2.VUPTextBox.Text, d2.VDNTextBox.Text, d2.ADOffsetTextBox.Text, d2.FreqLeftShiftTextBox.Text, d2.BaseFreqTextBox.Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub ChannelNamesAndCalibrationApplyAndSave()
        Run(Sub()
                Dim scf = EditSaveReopen(Sub(f)
                                             f.EditAnalogInfoBtn.PerformClick()
                                             f.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(1).Selected = True
                                             ' The DC radio button may raise a message box, which
                                             ' is closed. Its only effect needed here is the flag
                                             ' bit checked in the saved SCF.
                                             Answering(Sub(m) m.Close(), Sub() f.EditAnalogTriggerInfoUserCtl1.DCVOLTSXRadioBtn.PerformClick())   ' sets VA's primary flag bit 15
                                             f.EditChannelInfoBtn.PerformClick()
                                             Dim ch = f.EditChannelInfoUserCtl1
                                             ' Rows 2 and 20 are VA and Input 1, so one analog and
                                             ' one digital channel are renamed through the same
                                             ' edit path.
                                             For Each row In {2, 20}
                                                 ' The selection is cleared first because ListView
                                                 ' selection is additive; two selected rows would
                                                 ' make ToEditChNameBtn act on the wrong one.
                                                 ch.ChannelInfoLV.SelectedIndices.Clear()
                                                 ch.ChannelInfoLV.Items(row).Selected = True
                                                 ch.ToEditChNameBtn.PerformClick()
                                                 ch.InputDescriptionTextBox.Text = "Renamed " & row
                                                 ch.GraphLabelTextBox.Text = "R" & row
                                                 If row = 2 Then ch.GUnitsTxtBox.Text = "kV"
                                                 ch.ApplyBtn.PerformClick()
                                             Next
                                             ' The calibration list holds only the three analog
                                             ' channels VC, VA, IA in home order. Its first column
                                             ' is the graph label, which already shows R2 before
                                             ' any save.
                                             Assert.Equal({"VC", "R2", "IA"}, Rows(ch.ChannelInfoLV1).Select(Function(r) r.Split("|"c)(0)).ToArray())   ' VA's calibration row takes the new label
                                             ch.ChannelInfoTabCtl.SelectedIndex = 0
                                             ch.ChannelInfoLV1.Items(1).Selected = True
                                             ' Index 1 in the calibration list is VA, so the CT/PT
                                             ' values land in VA's record, at 2*66 = 132 in the
                                             ' SCF.
                                             ch.ToCalibrationDataBtn.PerformClick()
                                             ch.CTPTPrimaryTextBox.Text = "2000"
                                             ch.CTPTSecondaryTextBox.Text = "1"
                                             ' 15 is typed on purpose; the saved word shows it is
                                             ' not stored as typed.
                                             ch.MoveDecimalTextBox.Text = "15"
                                             ch.ApplyCalibBtn.PerformClick()
                                         End Sub)
                Dim b = File.ReadAllBytes(scf)
                ' VA's record starts at 132: description at +36 (30 bytes), graph label at +4 (9
                ' bytes) and units at +26 (10 bytes).
                Assert.Equal("Renamed 2", Ascii(b, 132 + 36, 30))
                Assert.Equal("R2", Ascii(b, 132 + 4, 9))
                Assert.Equal("kV", Ascii(b, 132 + 26, 10))
                ' 2000 fits in the low 15 bits, so OR-ing &H8000 checks that writing the new
                ' primary value kept bit 15, set earlier by the DC radio button.
                Assert.Equal(&H8000 Or 2000, BitConverter.ToUInt16(b, 132 + 20))     ' the DC flag bit is kept
                Assert.Equal(&HC01, BitConverter.ToUInt16(b, 132 + 18))       ' winding 1, decimal shift held at 12
                ' 8448 + 264 + 10608 + 33 + 50 = 19403, the start of Input 1's record, with
                ' description at +20 and label at +10.
                Dim d = 128 * 66 + 264 + 10608 + 33 + 50
                Assert.Equal("Renamed 20", Ascii(b, d + 20, 30))
                Assert.Equal("R20", Ascii(b, d + 10, 9))
                ' The home list is rebuilt from the reopened file, so it shows VA's new
                ' description and label and the DCVOLTSX type.
                Assert.Equal("Renamed 2|R2|DCVOLTSX", Rows(MainForm().HomeListView)(2))
            End Sub)
    End Sub

    <Fact>
    Public Sub AnalogTriggerDialogAppliesAndViewSwitchesUnits()
        Run(Sub()
                EditSaveReopen(Sub(f)
                                   ' Row 2 is VA, whose VOLTS1 dialog is the one being edited.
                                   f.HomeListView.Items(2).Selected = True
                                   ' The blocking dialog opens after Apply in the VOLTS1 dialog,
                                   ' from within the answer. Answering posts each answer, so the
                                   ' nested dialog is caught on a later tick and closed.
                                   Dim blocking = Answering(Sub(d)
                                                                If TypeOf d Is EditTriggerBlockingDialog Then d.Close() : Return
                                                                Dim v = CType(d, Volts1Dialog)
                                                                ' Volts1Edit has to be clicked before the boxes are
                                                                ' edited; the values are then typed with Enter so
                                                                ' their Leave handlers convert them.
                                                                v.Volts1Edit.PerformClick()
                                                                Enter(v.Volts1OperationLimiterTxtBox, "20")
                                                                Enter(v.Volts1UnderTriggerMinDurTxtBox, "8")
                                                                v.Volts1ApplyBtn.PerformClick()
                                                            End Sub, Sub() DoubleClick(f.HomeListView))
                                   ' The order shows the VOLTS1 dialog opened first and the
                                   ' blocking dialog after it.
                                   Assert.Equal({"VOLTS1", "EditTriggerBlockingDialog"}, blocking.Select(Function(t) t.Split(":"c)(0)).ToArray())
                               End Sub)
                Dim shown As New List(Of String)
                ' look opens VA's dialog once and records three boxes: operation limiter,
                ' under-trigger minimum duration and maximum calibration.
                Dim look = Sub()
                               MainForm().HomeListView.Items(2).Selected = True
                               Answering(Sub(d)
                                             Dim v = CType(d, Volts1Dialog)
                                             shown.Add(v.Volts1OperationLimiterTxtBox.Text & " " & v.Volts1UnderTriggerMinDurTxtBox.Text & " " & v.Volts1MaxCalibrTextBox.Text)
                                             d.Close()
                                         End Sub, Sub() DoubleClick(MainForm().HomeListView))
                           End Sub
                ' The first look uses the current units. CalibMenuItem then switches the view, and
                ' the second click switches it back so later tests start from the same view.
                look()
                MainForm().CalibMenuItem.PerformClick()
                look()
                MainForm().CalibMenuItem.PerformClick()
                ' full scale 5 over the secondary calibration (120), then over the primary one (1)
                Assert.Equal({"20.00 8.0 0.042", "20.00 8.0 5.000"}, shown.ToArray())
                ' VOLTS1 blocked by input rows 0 and 31, past the 16 listed: Apply unchanged keeps both
                Dim scf = WriteFiles()
                ' The patched TCF is built from a fresh WriteFiles copy, not from the file saved
                ' above.
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                ' Word 53 becomes &H8000 and word 54 becomes 1 by writing bytes 32 + 2*53 + 1
                ' (high byte) and 32 + 2*54 (low byte) in little-endian order.
                tcf(32 + 2 * 53 + 1) = &H80 : tcf(32 + 2 * 54) = 1
                ' The check word is recomputed over the patched bytes and stored low byte first at
                ' 8190, the same place the saved file's Crc is compared in the recorder-name test.
                Dim crc = TestFiles.Crc(tcf) : tcf(8190) = CByte(crc And 255) : tcf(8191) = CByte(crc >> 8)
                File.WriteAllBytes(Path.ChangeExtension(scf, ".tcf"), tcf)
                Open(scf)
                MainForm().HomeListView.Items(2).Selected = True
                Answering(Sub(d)
                              ' Apply with the selection left as the dialog showed it. The
                              ' blocking set outside the listed rows must not be lost by this
                              ' round trip.
                              If TypeOf d Is EditTriggerBlockingDialog Then Press(d, "Apply") : Return
                              ' The VOLTS1 dialog is applied without changes, so only its handling
                              ' of the existing blocking words is under test.
                              CType(d, Volts1Dialog).Volts1Edit.PerformClick()
                              CType(d, Volts1Dialog).Volts1ApplyBtn.PerformClick()
                          End Sub, Sub() DoubleClick(MainForm().HomeListView))
                MainForm().SaveSCFToolStripMenuItem.PerformClick()
                tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                ' Both words must be read back exactly as patched.
                Assert.Equal({&H8000, 1}, {BitConverter.ToUInt16(tcf, 32 + 2 * 53), BitConverter.ToUInt16(tcf, 32 + 2 * 54)})
            End Sub)
    End Sub

    <Fact>
    Public Sub AnalogTriggerTypeChangesByRadioButton()
        Run(Sub()
                Dim seen As New List(Of String)
                Dim scf = EditSaveReopen(Sub(f)
                                             f.EditAnalogInfoBtn.PerformClick()
                                             Dim a = f.EditAnalogTriggerInfoUserCtl1
                                             a.AnalogTriggerLV.Items(1).Selected = True
                                             ' The DC dialog is applied as shown; any other modal,
                                             ' such as the frequency-trigger message, is only
                                             ' closed and its caption recorded.
                                             seen.AddRange(Answering(Sub(d) If TypeOf d Is DcVoltsx Then Press(d, "Apply") Else d.Close(),
                                                                     Sub()
                                                                         a.DCVOLTSXRadioBtn.PerformClick()
                                                                         a.EditAnalog.PerformClick()
                                                                         ' Tab 1 is the frequency trigger page. Its blocking
                                                                         ' button complains because VA, the board frequency
                                                                         ' source, is no longer an AC trigger.
                                                                         a.AnalogTriggerInfoTabCtl.SelectedIndex = 1
                                                                         a.EditFreqBlockingButton.PerformClick()
                                                                     End Sub))
                                         End Sub)
                Assert.Equal(2, seen.Count)
                ' The caption is the trigger type and the text is all control texts joined, so the
                ' label "Over Trigger Min Duration (ms)" shows the DC dialog's own layout.
                Assert.StartsWith("DCVOLTSX: ", seen(0))
                Assert.Contains("Over Trigger Min Duration (ms)", seen(0))
                Assert.Equal("PolyEdit: You need to set the board frequency trigger to a channel", seen(1))   ' VA was its source
                Assert.Equal("Bus A volts|VA|DCVOLTSX", Rows(MainForm().HomeListView)(2))
                ' After the reopen, VA's double-click must pick the dialog from the saved type.
                ' The type name DcVoltsx is checked, not the caption.
                MainForm().HomeListView.Items(2).Selected = True
                Dim dialog As String = Nothing
                Answering(Sub(d)
                              dialog = d.GetType().Name
                              d.Close()
                          End Sub, Sub() DoubleClick(MainForm().HomeListView))
                Assert.Equal("DcVoltsx", dialog)
                ' a description typed in VOLTS1X and then closed is not saved
                MainForm().EditAnalogInfoBtn.PerformClick()
                Dim a2 = MainForm().EditAnalogTriggerInfoUserCtl1
                a2.AnalogTriggerLV.Items(1).Selected = True
                ' Switching the radio to VOLTS1X does not open a dialog; EditAnalog below does.
                a2.VOLTS1XRadioBtn.PerformClick()
                seen = Answering(Sub(d)
                                     Dim v = CType(d, Volts1xDialog)
                                     v.InputDescTxt.Text = "Typed then closed"
                                     ' OnKeyUp is raised through reflection so the program sees
                                     ' the description as typed by a key, not just set, before the
                                     ' dialog is closed without Apply.
                                     GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(v.InputDescTxt, {New KeyEventArgs(Keys.D)})
                                     Press(d, "Close")
                                 End Sub, Sub() a2.EditAnalog.PerformClick())
                Assert.Equal("VOLTS1X", Assert.Single(seen).Split(":"c)(0))
                MainForm().SaveSCFToolStripMenuItem.PerformClick()
                ' VA's description lies at 2*66 + 36 for 30 bytes and must still equal the bytes
                ' WriteFiles wrote.
                Assert.Equal(MakeScf().Skip(2 * 66 + 36).Take(30), File.ReadAllBytes(scf).Skip(2 * 66 + 36).Take(30))   ' VA's description
            End Sub)
    End Sub

    ''' <summary>Reads the named boxes of a form, typing a value into each first when given.</summary>
    Private Shared Function Fields(f As Form, names As IEnumerable(Of String), Optional typed As IList(Of String) = Nothing) As List(Of String)
        ' All descendants are searched, because the boxes sit inside panels and tab pages, not
        ' directly on the form.
        Dim boxes = All(f).OfType(Of TextBox).ToList()
        ' The index i pairs each name with the value typed at the same position. First throws if a
        ' name is missing, which fails the test instead of reading the wrong box.
        Return names.Select(Function(n, i)
                                Dim t = boxes.First(Function(b) b.Name = n)
                                ' Enter raises Leave, so the program's conversion and range checks
                                ' run before Text is read back.
                                If typed IsNot Nothing Then Enter(t, typed(i))
                                Return t.Text
                            End Function).ToList()
    End Function

    ''' <summary>
    ''' On the C phase of group 1 each type opens its own dialog from Edit Analog Trigger (the
    ''' three-phase ones turn phases A and B to ALINE); Edit Blocking and every level and time
    ''' apply, save and show again. A packed level of 4 (over 0.71 of full scale 5) keeps the
    ''' largest packed value, and DC levels may be negative.
    ''' </summary>
    <Theory>
    <InlineData("VOLTS3", "NegativeSeqTrigTxtbox NegSeqTrigMinDurTxtBox ZeroseqTrigTxtBox ZeroSeqTrigMinDurTxtBox TimeConstVoltageSmoothingTxtBox DeadBanUpperLimitTxtBox RecloseHoldTxtBox RateOfChangeTrigTxtBox RateOfChangeTrigMinDurTxtBox HysteresisTxtBox UnderTrigTxtBox UnderTrigMinDurTxtBox OverTriggerTxtBox OperationLimiterTxtBox",
                "0.9 40 1.2 130 0.5 0.3 90 5 70 20 3 110 3.4 50")>
    <InlineData("VOLTS3X", "NegativeSeqTrigTxtbox NegSeqTrigMinDurTxtBox ZeroseqTrigTxtBox ZeroSeqTrigMinDurTxtBox TimeConstVoltageSmoothingTxtBox DeadBanUpperLimitTxtBox RecloseHoldOffTxtBox UnderTrigTxtBox UnderTigMinDurTxtBox OverTrigTxtBox OperationLimiterTxtBox",
                "0.6 30 1.2 100 0.5 0.3 60 2.7 80 3.3 40")>
    <InlineData("AMPS3", "Amps3NegSeqTxtBox Amps3NegSeqMinDurTxtBox Amps3ZSTrigTxtBox Amps3ZSTrigMinDurTxtBox Amps3OverTrigTxtBox Amps3OverTrigMinDurTxtBox Amps3opLimiterTxtBox",
                "0.6 10 2.1 60 1.5 40 30")>
    <InlineData("AMPS1", "OverTriggerAmpsTextbox OverTriggerMindurationmsTxtBox OperationLimiterMsTextBox", "2.5 40 20")>
    <InlineData("AMPS1", "OverTriggerAmpsTextbox OverTriggerMindurationmsTxtBox OperationLimiterMsTextBox", "4 40 20")>
    <InlineData("VOLTS3", "ZeroseqTrigTxtBox OperationLimiterTxtBox", "4 50")>
    <InlineData("VOLTS3X", "ZeroseqTrigTxtBox OperationLimiterTxtBox", "4 40")>
    <InlineData("AMPS3", "Amps3ZSTrigTxtBox Amps3opLimiterTxtBox", "4 30")>
    <InlineData("DCVOLTSX", "VoltsxTimeConstDcSmoothingTxtBox VoltsxOverTrigTxtBox VoltsxOverTrigMinDurTxtBox VoltsxUnderTrigTxtBox VoltsxUnderTrigMinDurTxtBox VoltsxOpLimiterTxtBox",
                "0.5 3.5 40 1.5 30 25")>
    <InlineData("DCVOLTSX", "VoltsxTimeConstDcSmoothingTxtBox VoltsxUnderTrigTxtBox VoltsxUnderTrigMinDurTxtBox VoltsxOverTrigTxtBox VoltsxOverTrigMinDurTxtBox VoltsxOpLimiterTxtBox",
                "0.5 -1.5 30 -0.5 40 25")>
    Public Sub TriggerDialogsWithBlockingApplyAndSave(kind As String, names As String, typed As String)
        Run(Sub()
                ' The box names and the typed values are parallel space-separated lists, so the
                ' counts in each InlineData must match.
                Dim boxes = names.Split(" "c)
                Dim shown As List(Of String) = Nothing
                ' edit is used both before the save and after the reopen, so both visits reach row
                ' 0 (VC) the same way.
                Dim edit = Function(f As PolyEditMainFrm)
                               f.CalibMenuItem.PerformClick()            ' primary units: full scale 5
                               f.EditAnalogInfoBtn.PerformClick()
                               f.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(0).Selected = True   ' VC, phase C
                               Return f.EditAnalogTriggerInfoUserCtl1
                           End Function
                EditSaveReopen(Sub(f)
                                   Dim a = edit(f)
                                   ' Single fails unless exactly one radio button has the type's
                                   ' name, so a renamed or duplicated control fails here instead
                                   ' of clicking the wrong type.
                                   a.Controls.Find(kind & "RadioBtn", True).Cast(Of RadioButton).Single().PerformClick()
                                   Dim seen = Answering(Sub(d)
                                                            ' The blocking dialog is opened from inside the
                                                            ' trigger dialog's answer. Answering catches it on a
                                                            ' later tick, and rows 0 and 5 are chosen before
                                                            ' Apply.
                                                            If TypeOf d Is EditTriggerBlockingDialog Then
                                                                Dim bl = CType(d, EditTriggerBlockingDialog)
                                                                bl.EditBlockingLV.Items(0).Selected = True
                                                                bl.EditBlockingLV.Items(5).Selected = True
                                                                Press(d, "Apply")
                                                                Return
                                                            End If
                                                            Press(d, "Edit Blocking")
                                                            ' The values are typed after Edit Blocking has
                                                            ' returned, and the boxes are read back in their
                                                            ' converted form, which is what the reopened dialog
                                                            ' must show.
                                                            shown = Fields(d, boxes, typed.Split(" "c))
                                                            Press(d, "Apply")
                                                        End Sub, Sub() a.EditAnalog.PerformClick())
                                   ' The captions show the type's own dialog opened first and the
                                   ' blocking dialog second, with nothing else in between.
                                   Assert.Equal({kind, "EditTriggerBlockingDialog"}, seen.Select(Function(t) t.Split(":"c)(0)).ToArray())
                               End Sub)
                Dim again = edit(MainForm())
                ' The last typed value is the operation limiter; for example "50" becomes "50.00",
                ' the form the trigger list shows.
                Dim opLimit = CDbl(typed.Split(" "c).Last()).ToString("0.00")
                Dim list = Rows(again.AnalogTriggerLV)
                ' Only the limiter column depends on the data row. The rest of VC's row (type,
                ' 8400, 0, units V, group 1, phase C) must be the same for every type.
                Assert.Equal("VC|" & kind & "|8400|0|" & opLimit & "|V|1|C", list(0))
                ' Types with "3" in the name are three-phase and turn VA and IA to ALINE. AMPS1
                ' and DCVOLTSX must leave both unchanged.
                Assert.Equal(kind.Contains("3"), list(1).StartsWith("VA|ALINE|") AndAlso list(2).StartsWith("IA|ALINE|"))
                Dim reread As List(Of String) = Nothing
                Answering(Sub(d)
                              reread = Fields(d, boxes)
                              d.Close()
                          End Sub, Sub() again.EditAnalog.PerformClick())
                ' The values are compared as numbers, since the dialog may format a typed "40" as
                ' "40.0".
                Assert.Equal(shown.Select(Function(t) CDbl(t)), reread.Select(Function(t) CDbl(t)))
                ' No box may read back as zero. This covers the level of 4 rows, where the packed
                ' value is kept at its largest instead of wrapping to 0.
                Assert.DoesNotContain(0.0, reread.Select(Function(t) CDbl(t)))
            End Sub)
    End Sub

    ''' <summary>The board frequency trigger (on VA) is edited on its tab, with EditFreqBlockingDialog, applied and saved.</summary>
    <Fact>
    Public Sub FrequencyTriggerTabAndBlockingApplyAndSave()
        Run(Sub()
                ' The five boxes are read and typed in this order, which the expected default and
                ' saved lists follow.
                Dim boxes = {"DeadBandTextBox", "RecloseHoldOffTextBox", "DiviationForTriggerTextBox", "MinDurationTextBox", "OperationLimiterTextBox"}
                Dim tab = Function(f As PolyEditMainFrm)
                              f.CalibMenuItem.PerformClick()
                              f.EditAnalogInfoBtn.PerformClick()
                              ' Row 1 is VA, the channel the file names as the board frequency
                              ' source.
                              f.EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items(1).Selected = True
                              f.EditAnalogTriggerInfoUserCtl1.AnalogTriggerInfoTabCtl.SelectedIndex = 1
                              Return f.EditAnalogTriggerInfoUserCtl1
                          End Function
                Dim shown As List(Of String) = Nothing
                Dim scf = EditSaveReopen(Sub(f)
                                             Dim a = tab(f)
                                             Assert.Equal("Board Frequency Trigger :  VA", a.BoardfreTriggerTxtbox.Text.TrimEnd(ChrW(0)))
                                             ' These are the values as read from the file
                                             ' WriteFiles wrote, formatted by the tab.
                                             Assert.Equal({"0.0", "0.0", "0.000", "0.0", "10.0"}, Fields(f, boxes))
                                             shown = Fields(f, boxes, {"0.4", "100", "0.5", "50", "200"})
                                             Dim seen = Answering(Sub(d)
                                                                      Dim bl = CType(d, EditFreqBlockingDialog)
                                                                      bl.EditBlockLV.Items(1).Selected = True
                                                                      bl.EditBlockLV.Items(2).Selected = True
                                                                      Press(d, "Apply")
                                                                  End Sub, Sub() a.EditFreqBlockingButton.PerformClick())
                                             Assert.Equal("EditFreqBlockingDialog", Assert.Single(seen).Split(":"c)(0))
                                             ' The frequency values take effect only through
                                             ' ApplyFreqBtn; the blocking dialog's Apply is
                                             ' separate.
                                             a.ApplyFreqBtn.PerformClick()
                                         End Sub)
                Dim x = Function(i As Integer) BitConverter.ToUInt16(File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf")), 32 + 2 * i)
                ' At the 6000/s rate the typed times become counts six times larger: 100 gives
                ' 600, 50 gives 300 and 200 gives 1200, each expected in two words.
                Assert.Equal({600, 600, 300, 300, &H6000, 0, 1200, 1200}, {x(36), x(37), x(43), x(44), x(47), x(48), x(49), x(50)})
                tab(MainForm())
                ' Reopening and reading the tab must give back exactly the text shown after
                ' typing.
                Assert.Equal(shown, Fields(MainForm(), boxes))
            End Sub)
    End Sub

    ''' <summary>
    ''' An OFF-LOSE B&amp;O entry is two words, with no blocking or limiter: turned on again after a
    ''' save and reopen, IA starts with none, not with the ones it had before in the same run.
    ''' </summary>
    <Fact>
    Public Sub TriggerOnFromOffLoseStartsWithoutBlockingOrLimiter()
        Run(Sub()
                ' setIA chooses IA (analog row 2) and a trigger type by the radio button's name;
                ' any message the choice raises is closed.
                Dim setIA = Sub(f As PolyEditMainFrm, kind As String)
                                f.EditAnalogInfoBtn.PerformClick()
                                Dim a = f.EditAnalogTriggerInfoUserCtl1
                                a.AnalogTriggerLV.Items(2).Selected = True
                                Answering(Sub(d) d.Close(), Sub() a.Controls.Find(kind & "RadioBtn", True).Cast(Of RadioButton).Single().PerformClick())
                            End Sub
                ' The file written with IA as OFF-LOSE is saved and reopened, so IA's old blocking
                ' exists only in memory from the earlier session.
                Dim scf = EditSaveReopen(Sub(f) setIA(f, "TriggerOffLoseBlocking"))
                ' IA is row 4 of the home list and shows DISABLED for the OFF-LOSE type.
                Assert.Equal("Line A amps|IA|DISABLED", Rows(MainForm().HomeListView)(4))
                setIA(MainForm(), "AMPS1")
                MainForm().SaveSCFToolStripMenuItem.PerformClick()
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                ' The whole 512-word trigger table starting at byte 32 is read, so the search
                ' below can find IA's entry wherever the save placed it.
                Dim x = Enumerable.Range(0, 512).Select(Function(i) BitConverter.ToUInt16(tcf, 32 + 2 * i)).ToArray()
                Dim at = Array.LastIndexOf(x, CUShort(&HFB5B))                 ' IA's entry: AMPS1, then blocking and limits
                ' The four words after the marker are the new entry's blocking and limit, and all
                ' must be zero.
                Assert.Equal({0US, 0US, 0US, 0US}, x.Skip(at + 1).Take(4).ToArray())
            End Sub)
    End Sub

    ''' <summary>
    ''' The type-group tab sets a channel's type, group and phase in the SCF; a three-phase trigger
    ''' is refused off the C phase and on a group without all of A, B and C.
    ''' </summary>
    <Fact>
    Public Sub TypeGroupTabAndThreePhaseRules()
        Run(Sub()
                Dim seen As New List(Of String)
                Dim scf = EditSaveReopen(Sub(f)
                                             f.EditAnalogInfoBtn.PerformClick()
                                             Dim a = f.EditAnalogTriggerInfoUserCtl1
                                             a.AnalogTriggerLV.Items(1).Selected = True                ' VA, phase A
                                             ' VA is on phase A, so a three-phase type is refused
                                             ' with the first message.
                                             seen.AddRange(Answering(Sub(d) d.Close(), Sub() a.VOLTS3RadioBtn.PerformClick()))
                                             a.AnalogTriggerLV.SelectedIndices.Clear()
                                             a.AnalogTriggerLV.Items(2).Selected = True                ' IA, phase B
                                             a.AnalogTriggerInfoTabCtl.SelectedIndex = 2
                                             ' The tab shows IA as type V, group 1, phase B before
                                             ' the edit.
                                             Assert.Equal({"IA", "V", "1", "B"}, {a.GLableTypeTxt.Text.TrimEnd(ChrW(0)), a.TypeComboBox.Text, a.GroupTextBox.Text, a.PhaseComboBox.Text})
                                             a.TypeComboBox.SelectedIndex = 1
                                             a.GroupTextBox.Text = "3"
                                             a.PhaseComboBox.SelectedIndex = 2
                                             ' Moving IA to group 3 leaves group 1 without a B
                                             ' phase. That is why VOLTS3 on VC is refused below
                                             ' with the second message.
                                             a.EdiTypeGroupApplybtn.PerformClick()
                                             a.AnalogTriggerInfoTabCtl.SelectedIndex = 0
                                             a.AnalogTriggerLV.SelectedIndices.Clear()
                                             a.AnalogTriggerLV.Items(0).Selected = True                ' VC, phase C
                                             seen.AddRange(Answering(Sub(d) d.Close(), Sub() a.VOLTS3RadioBtn.PerformClick()))
                                             Assert.True(a.TriggerOffLoseBlockingRadioBtn.Checked)      ' refused: VC shows OFF/LOSE B&O again
                                         End Sub)
                ' Each caption is split at the first ": " to keep only the message text; the
                ' caption is the program's title.
                Assert.Equal({"Three phase Triggers must be set on the C phase channel of this group", "You need to give phases A, B and C the same GROUP NUMBER"},
                             seen.Select(Function(t) t.Split({": "}, StringSplitOptions.None)(1)).ToArray())
                ' Byte 3 of IA's record at 4*66: group 3 in the high nibble, and phase B in the
                ' low one, matching phase A giving 1 for VA below.
                Assert.Equal(&H32, File.ReadAllBytes(scf)(4 * 66 + 3))                    ' IA: type I, group 3, phase B
                MainForm().EditAnalogInfoBtn.PerformClick()
                Assert.Equal({"VC|OFF/LOSE B&O||||V|1|C", "VA|VOLTS1|0|0|10.00|V|1|A", "IA|AMPS1|0|0|10.00|I|3|B"}, Rows(MainForm().EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV).ToArray())
                ' An empty group box keeps the group; the type still applies and is saved
                Dim va = MainForm().EditAnalogTriggerInfoUserCtl1
                va.AnalogTriggerLV.SelectedIndices.Clear()
                va.AnalogTriggerLV.Items(1).Selected = True                             ' VA, phase A
                va.AnalogTriggerInfoTabCtl.SelectedIndex = 2
                va.TypeComboBox.SelectedIndex = 1
                ' An empty group box keeps group 1, while the type change from the same Apply
                ' still reaches the file.
                va.GroupTextBox.Text = ""
                va.EdiTypeGroupApplybtn.PerformClick()
                MainForm().SaveSCFToolStripMenuItem.PerformClick()
                Assert.Equal(&H11, File.ReadAllBytes(scf)(2 * 66 + 3))                   ' VA: type I, group 1, phase A
            End Sub)
    End Sub

    <Fact>
    Public Sub DigitalGroupAndInputTriggersApplyAndSave()
        Run(Sub()
                Dim scf = EditSaveReopen(Sub(f)
                                             ' Row 3 is the digital group DIG1. Its double-click
                                             ' shows the digital user control in the main form,
                                             ' not a modal dialog.
                                             f.HomeListView.Items(3).Selected = True
                                             DoubleClick(f.HomeListView)
                                             Dim dg = f.EditDigitalTriggerInfoUserCtl1
                                             Enter(dg.WhileAbnormalTextBox, "20")
                                             ' Leaving the limit box with 0 asks one question;
                                             ' answering No restores the previous limit.
                                             Assert.Single(Answering(Sub(d) Press(d, "No"), Sub() Enter(dg.OpLimitTextBox, "0")))
                                             Assert.Equal("10.00", dg.OpLimitTextBox.Text)  ' No keeps the limit
                                             Enter(dg.OpLimitTextBox, "30")
                                             ' The group trigger values take effect only on this
                                             ' Apply. The blocking dialog below has its own Apply.
                                             dg.EditGroupTriggerApplyBtn.PerformClick()
                                             Answering(Sub(d)
                                                           CType(d, DigitalBlockingDialog).EditBlocLV.Items(1).Selected = True
                                                           CType(d, DigitalBlockingDialog).EditBlocLV.Items(2).Selected = True
                                                           Press(d, "Apply")
                                                       End Sub, Sub() dg.EditDigitalBlockingButton.PerformClick())
                                             f.HomeListView.SelectedIndices.Clear()
                                             ' Selecting Input 1 in the same control switches it
                                             ' to the individual-input fields.
                                             f.HomeListView.Items(20).Selected = True       ' Input 1: normal state 1
                                             DoubleClick(f.HomeListView)
                                             Assert.Equal("Input 1", dg.DigitalChnlDescTxtBox.Text.Trim(ChrW(0)))
                                             dg.NormalComboBox.SelectedIndex = 1
                                             dg.EditIndividualApplyBtn.PerformClick()
                                         End Sub)
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                ' 20 ms at 6000 samples per second is 120 counts.
                Assert.Equal(120, BitConverter.ToUInt16(tcf, 32 + 2 * 25))    ' while abnormal, counts at 6000/s
                ' 30 ms at 6000/s is 180 counts.
                Assert.Equal(180, BitConverter.ToUInt16(tcf, 32 + 2 * 61))    ' operation limit, counts
                Assert.Equal(&H4000, BitConverter.ToUInt16(tcf, 32 + 2 * 20)) ' group's normal states: input 1
                ' Input 1's record starts at 19403, as in the channel-name test, and its normal
                ' state is at +4.
                Assert.Equal(1, File.ReadAllBytes(scf)(128 * 66 + 264 + 10608 + 33 + 50 + 4))
                MainForm().HomeListView.Items(3).Selected = True
                DoubleClick(MainForm().HomeListView)
                ' The count of 120 reads back as 20.0 ms, so the time round-trips through the
                ' rate.
                Assert.Equal("20.0", MainForm().EditDigitalTriggerInfoUserCtl1.WhileAbnormalTextBox.Text)
                Dim rows As Integer() = Nothing
                Dim blocking = Answering(Sub(d)
                                             rows = CType(d, DigitalBlockingDialog).EditBlocLV.SelectedIndices.Cast(Of Integer).ToArray()
                                             d.Close()
                                         End Sub, Sub() MainForm().EditDigitalTriggerInfoUserCtl1.EditDigitalBlockingButton.PerformClick())
                Assert.Equal("DigitalBlockingDialog", Assert.Single(blocking).Split(":"c)(0))
                ' The dialog opens with the saved rows selected, rather than only keeping them
                ' when applied.
                Assert.Equal({1, 2}, rows)                                     ' the saved blocking shows selected
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutHelpAndCloseAsking()
        Run(Sub()
                Dim f = MainForm()
                If Not f.Visible Then f.Show() : Pump()
                ' Both menu items run while the timer is active, so any modal from either one is
                ' captured.
                Dim seen = Answering(Sub(d) d.Close(), Sub()
                                                           f.AboutPolyEditToolStripMenuItem.PerformClick()
                                                           f.HelpPolyEditToolStripMenuItem.PerformClick()   ' no .chm beside the program: nothing opens
                                                       End Sub)
                Dim version = GetType(PolyEditMainFrm).Assembly.GetName().Version
                ' Only the About box appeared. Its text and button are joined after the caption.
                Assert.Equal("About PolyEdit: PolyEdit Version " & version.ToString() & " OK", Assert.Single(seen))
                ' The title shows the version to three parts, while the About box shows all four.
                Assert.StartsWith("PolyEdit Version " & version.ToString(3) & " ", f.Text)      ' the version the title shows
                Open(WriteFiles())
                f.EditRecorderInfoBtn.PerformClick()
                ' Applying recorder info, even unchanged, marks the data as changed, so leaving
                ' asks about saving.
                f.EditRecordInfoUserCtl1.RecorderAppBtn.PerformClick()
                ' The answer No leaves without saving, and the form is disposed once the question
                ' is answered.
                seen = Answering(Sub(d) Press(d, "No"), Sub() f.HomeCancelBtn.PerformClick())
                Assert.Equal("Save changes before exiting?", Assert.Single(seen).Split({": "}, StringSplitOptions.None)(1))
                Assert.True(f.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub RecorderNameAppliesAndSavesAndCancelRestores()
        Run(Sub()
                Dim scf = WriteFiles()
                Open(scf)
                Dim f = MainForm()
                Dim rec = f.EditRecordInfoUserCtl1
                f.EditRecorderInfoBtn.PerformClick()
                Assert.True(rec.Visible)
                rec.StationNameTxtBox.Text = "NORTH YARD"
                rec.RecordLabelTextBox.Text = "NY2"
                rec.RecorderAppBtn.PerformClick()
                ' Apply marks the data unsaved before any file is written.
                Assert.True(DeclarationsModule.saveflag)
                ' Save As cancelled keeps the edits, still unsaved
                Answering(Sub(d) d.Close(), Sub() f.SaveAsToolStripMenuItem.PerformClick())
                Assert.True(DeclarationsModule.saveflag)
                f.SaveSCFToolStripMenuItem.PerformClick()
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                Assert.Equal("NORTH YARD", Ascii(tcf, StationAt, 32))
                Assert.Equal("NY2", Ascii(tcf, StationAt + 32, 4))
                ' The check word at 8190 must match Crc over the rewritten file.
                Assert.Equal(Crc(tcf), BitConverter.ToUInt16(tcf, 8190))
                ' The first 5760 bytes are not touched by a station-name change.
                Assert.Equal(MakeTcf().Take(5760), tcf.Take(5760))

                ' Cancel on Rates and Speeds puts the old divisor back
                f.EditRecorderInfoBtn.PerformClick()
                ' The divisor is changed and recalculated, then Cancel must undo it before Save.
                rec.RecordInfoTabCtl.SelectedIndex = 3
                rec.SoftWareTextBox.Text = "8"
                rec.RecalcBtn.PerformClick()
                rec.RatesSpeedCancelBtn.PerformClick()
                f.SaveSCFToolStripMenuItem.PerformClick()
                ' &H20 is the file's original slowdown, so Cancel restored it, where divisor 8
                ' would have given &H10.
                Assert.Equal(&H20, File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))(24))
            End Sub)
    End Sub

    <Fact>
    Public Sub ModemMemoryAndIrigTabsApplyAndSave()
        Run(Sub()
                Dim scf = EditSaveReopen(Sub(f)
                                             f.EditRecorderInfoBtn.PerformClick()
                                             Dim rec = f.EditRecordInfoUserCtl1
                                             ' Tabs 1, 2 and 4 are modem, memory and IRIG-B. Each
                                             ' has its own Apply, so each value is applied on its
                                             ' own page.
                                             rec.RecordInfoTabCtl.SelectedIndex = 1
                                             rec.PhoneNumberTextBox.Text = "5559999"
                                             rec.ModemApplyBtn.PerformClick()
                                             rec.RecordInfoTabCtl.SelectedIndex = 2
                                             rec.PrefaultTextBox.Text = "15"
                                             rec.MemoryAppButton.PerformClick()
                                             rec.RecordInfoTabCtl.SelectedIndex = 4
                                             Assert.Equal(3, rec.IRIGStateComboBox.SelectedIndex)    ' AUTO
                                             ' The box shows the value read from the SCF as a
                                             ' number.
                                             Assert.Equal("1700000000", rec.ScfTime.Text)
                                             rec.IRIGOffsetTextBox.Text = "4"
                                             rec.IrigBApplyBtn.PerformClick()
                                         End Sub)
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                Assert.Equal("5559999", Ascii(tcf, StationAt + 36, 50))
                Assert.Equal(&H63, tcf(StationAt - 6))                       ' port speeds as they were
                Assert.Equal(16, tcf(0))                                     ' prefault, stored one higher
                ' Apart from the prefault byte at 0, the first 5760 bytes are unchanged.
                Assert.Equal(MakeTcf().Skip(1).Take(5759), tcf.Skip(1).Take(5759))
                Assert.Equal(4, tcf(8186))                                   ' IRIG-B offset, also in the SCF
                Assert.Equal(0, tcf(8187))                                   ' IRIG-B mask as it was
                ' 8448 + 264 + 10608 = 19320, where the SCF keeps its copy of the IRIG-B offset.
                Assert.Equal(4, BitConverter.ToUInt16(File.ReadAllBytes(scf), 128 * 66 + 264 + 10608))
                MainForm().EditRecorderInfoBtn.PerformClick()
                Assert.Equal("15", MainForm().EditRecordInfoUserCtl1.PrefaultTextBox.Text)
                ' saved on Open's question, the file choice cancelled: the data stays as edited, and Save writes it again unchanged
                Dim f2 = MainForm()
                ' Apply marks the data as changed, so Open asks to save first.
                f2.EditRecordInfoUserCtl1.RecorderAppBtn.PerformClick()
                ' Yes saves before the file dialog, and closing that dialog cancels the open. The
                ' loaded data stays as it was.
                Answering(Sub(d) If d.GetType().Name = "DialogForm" Then d.Close() Else Press(d, "Yes"), Sub() f2.OpenSCFToolStripMenuItem.PerformClick())
                f2.SaveSCFToolStripMenuItem.PerformClick()
                Assert.Equal(16, File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))(0))
                ' input 1 chosen after input 8: its own offset (the group's high byte) and mask, and it alone selected
                f2.EditRecorderInfoBtn.PerformClick()
                Dim rec2 = f2.EditRecordInfoUserCtl1
                rec2.RecordInfoTabCtl.SelectedIndex = 4
                ' Input 8 is chosen first and then input 1, each time clearing the selection
                ' first, so the boxes must follow the last choice alone.
                For Each item In {8, 1}
                    rec2.IrigbIndDigLvItem.SelectedIndices.Clear()
                    rec2.IrigbIndDigLvItem.Items(item).Selected = True
                Next
                ' The combo box index matches the offset of 7, and a single selected index of 1
                ' shows input 8's selection was cleared.
                Assert.Equal({"7", "64", "7", "1"}, {rec2.IRIGOffsetTextBox.Text, rec2.IRIGMaskTextBox.Text, CStr(rec2.IrigMaskComboBox.SelectedIndex), String.Join(",", rec2.IrigbIndDigLvItem.SelectedIndices.Cast(Of Integer))})
                rec2.IrigBApplyBtn.PerformClick()
                f2.SaveSCFToolStripMenuItem.PerformClick()
                ' Bytes 8186 and 8187 are the IRIG-B offset and mask, now 7 and 64.
                Assert.Equal({7, 64}, File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf")).Skip(8186).Take(2).Select(Function(v) CInt(v)).ToArray())
            End Sub)
    End Sub

    <Theory>
    <InlineData("Yes")>
    <InlineData("No")>
    Public Sub ExitAsksOnceAndSavesOnYes(answer As String)
        Run(Sub()
                Dim scf = WriteFiles()
                Open(scf)
                Dim f = MainForm()
                f.EditRecorderInfoBtn.PerformClick()
                f.EditRecordInfoUserCtl1.StationNameTxtBox.Text = "NORTH YARD"
                f.EditRecordInfoUserCtl1.RecorderAppBtn.PerformClick()
                ' Exit asks exactly one question whatever the answer, and closes the form in both
                ' cases.
                Dim seen = Answering(Sub(d) Press(d, answer), Sub() f.ExitToolStripMenuItem.PerformClick())
                Assert.Single(seen)
                Assert.True(f.IsDisposed)
                Dim tcf = File.ReadAllBytes(Path.ChangeExtension(scf, ".tcf"))
                ' Yes writes the new station name. No leaves the TCF as WriteFiles wrote it, with
                ' "SUBSTATION ONE" at StationAt.
                Assert.Equal(If(answer = "Yes", "NORTH YARD", "SUBSTATION ONE"), Ascii(tcf, StationAt, 32))
            End Sub)
    End Sub
End Class
