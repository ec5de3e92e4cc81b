' Main window of an editor for a recorder configuration kept as two files, an SCF and a TCF with
' the same base name in one folder. Opening reads both files into shared module state (TCF,
' dataDescriptor, hardware, Mdpm and the flags SCFOpen_Flag, Check_Flag and saveflag), then fills
' the home list and the five edit panels. Saving writes both files and then rereads them through
' OpenFile(True). Each navigation handler first clears every button highlight and hides every
' panel, then shows and highlights its own, so only one edit panel is visible at a time. The home
' list shows one board (iCurrentDPM) at a time, and the Previous/Next buttons step through the
' boards with wrap-around. Most handlers catch their errors and write them with a timestamp to the
' log writer sw, which Load opens and FormClosed closes.
Imports System.IO

Public Class PolyEditMainFrm

#Region "Declarations"
    Dim pstart As New Process
    Dim startinfo As ProcessStartInfo
    ''' <summary>
    ''' Full path of the SCF being edited. The open dialog sets it, and so does the save dialog in
    ''' SaveSCF. OpenFile(True) rereads from it, and the TCF path is always derived from it by
    ''' changing the extension.
    ''' </summary>
    Dim scfFileName As String
    ''' <summary>
    ''' Used by SetDPMBtnVisibility to re-enter itself on the UI thread when it is called from
    ''' another thread.
    ''' </summary>
    Public Delegate Sub SetDPMBtnVisibilityDelegate(ByVal isVisible As Boolean)
#End Region

#Region "Form Events"

    ''' <summary>
    ''' Last chance to save when the window closes. ExitToolStripMenuItem_Click clears saveflag
    ''' before it calls Close, so the user is not asked twice. HomeCancelBtn does not clear it, so
    ''' closing from there can still prompt here.
    ''' </summary>
    Private Sub PolyEditMainFrm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim MsgValue As Int16
        If saveflag Then
            MsgValue = MessageBox.Show("Save changes before exiting?", "POLYEDIT Version 2.0.1", _
                       MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If MsgValue = DialogResult.No Then
                sw.Close()
                sw.Dispose()
            ElseIf MsgValue = DialogResult.Yes Then
                ' SaveSCF(False) reuses scfFileName without a dialog unless the name is Nothing.
                ' The log writer is closed only afterwards, so SaveSCF can still log a failure.
                SaveSCF(False)
                sw.Close()
                sw.Dispose()
            End If
        Else
            ' With no unsaved changes, only the log writer is released.
            sw.Close()
            sw.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Puts the window into its idle state before any file is open: all highlights cleared, the
    ''' home panel scrollable, and every edit panel hidden.
    ''' </summary>
    Private Sub PolyEditMainFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ChmHelpProvider.SetHelpNavigator(Me, HelpNavigator.TableOfContents)
            ButtonColorEmpty()
            ' Help is wired up only when the CHM sits beside the executable. Without it the
            ' provider keeps no namespace and F1 shows nothing.
            If File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then
                ChmHelpProvider.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"

            End If
            CheckScrollbar()
            DisableUserControl()
            SetWinTempDir()
            ' The log writer is opened after SetWinTempDir. Every later handler writes to sw, so
            ' nothing that logs may run before this line.
            sw = New StreamWriter(logFile)


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " Form1_load exception:: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Main Menu Options to Edit Information"
    ''' <summary>
    ''' Shows the recorder-info panel on its first tab. The software text box value is copied into
    ''' old_m_SSRD before PopulateRecorderInfo refills the box, so the value on display before the
    ''' refresh is kept. The copy is taken even when no file is open.
    ''' </summary>
    Private Sub EditRecorderInfoBtn1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRecorderInfoBtn.Click
        Try
            old_m_SSRD = EditRecordInfoUserCtl1.SoftWareTextBox.Text
            EditRecordInfoUserCtl1.RecordInfoTabCtl.SelectedIndex = 0
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' Clear all highlights and hide all panels first, then highlight and show this
                ' one. Reversing the order would leave this button or panel cleared again. Every
                ' editor handler below uses the same sequence.
                ButtonColorEmpty()
                DisableUserControl()

                EditRecorderInfoBtn.BackColor = Color.PeachPuff

                ' Autoscroll on HomeListPanel is turned off while an edit panel is shown; HomeBtn
                ' turns it back on.
                UnCheckScrollBar()
                EditRecordInfoUserCtl1.Visible = True
                EditRecordInfoUserCtl1.PopulateRecorderInfo()

                ' Board navigation is hidden while an edit panel is open, because switching boards
                ' under the panel would make its contents stale. Only Home, the calibration toggle
                ' and OpenFile show the buttons again.
                SetDPMBtnVisibility(False)
            End If

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditRecorderInfoBtn1 exception:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the DPM editor for the current board.
    ''' </summary>
    Private Sub EditDpmInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDpmInfoBtn.Click
        Try
            ' Two guards run before any UI change. A file must be open, and the current board's
            ' program type must be TCF; the other board kinds get a message and the current view
            ' stays as it was.
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            'Inlink 4 scf
            If hardware.BoardProgramType(iCurrentDPM) <> BoardProgrammingEnumeration.TCF Then
                MsgBox("Edit DPM Info is not available for CONTINUOUS DATA DPM BOARDS")
                Exit Sub
            End If


            ButtonColorEmpty()
            DisableUserControl()
            EditDpmInfoBtn.BackColor = Color.PeachPuff
            EditDpmInfoUserCtl1.Visible = True

            UnCheckScrollBar()
            DpmFlag = False

            EditDpmInfoUserCtl1.PopulateDPMFields()

            SetDPMBtnVisibility(False)

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditDpmInfoBtn2 exception:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Channel editor. The tab is reset to the first page before the open-file check, so the reset
    ''' happens even when the panel cannot be shown.
    ''' </summary>
    Private Sub EditChannelInfoBtn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditChannelInfoBtn.Click
        Try
            EditChannelInfoUserCtl1.ChannelInfoTabCtl.SelectedIndex = 0
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            SetDPMBtnVisibility(False)
            ButtonColorEmpty()
            DisableUserControl()
            EditChannelInfoBtn.BackColor = Color.PeachPuff
            UnCheckScrollBar()
            EditChannelInfoUserCtl1.Visible = True
            EditChannelInfoUserCtl1.PopulateAnalogDigitalChannelNames()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditChannelInfoBtn3 exception:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Analog-trigger editor. It follows the same guard, hide, highlight and populate sequence as
    ''' the channel editor, and it refreshes the trigger labels every time it is shown.
    ''' </summary>
    Private Sub EditAnalogInfoBtn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAnalogInfoBtn.Click
        Try
            EditAnalogTriggerInfoUserCtl1.AnalogTriggerInfoTabCtl.SelectedIndex = 0
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            SetDPMBtnVisibility(False)
            ButtonColorEmpty()
            DisableUserControl()
            EditAnalogInfoBtn.BackColor = Color.PeachPuff
            UnCheckScrollBar()
            EditAnalogTriggerInfoUserCtl1.Visible = True
            EditAnalogTriggerInfoUserCtl1.PopulateAnalogTriggerglabel()
        Catch ex As Exception

            sw.WriteLine(Now.ToString & " EditAnalogInfoBtn4 exception:: " & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the Previous and Next board buttons together. Exceptions are logged, not
    ''' raised.
    ''' </summary>
    Function SetDPMBtnVisibility(ByVal isVisible As Boolean)
        Try
            ' Both buttons live on this form, so checking one of them tells whether the call must
            ' be marshalled. Invoke blocks until the UI-thread call returns, and the isVisible
            ' argument is passed boxed in an object array.
            If Me.PrevDPMBtn.InvokeRequired Then
                Dim IvkDPMBtn As New SetDPMBtnVisibilityDelegate(AddressOf SetDPMBtnVisibility)
                Me.Invoke(IvkDPMBtn, New Object() {isVisible})
                Exit Function
            End If
            Me.PrevDPMBtn.Visible = isVisible
            Me.NextDPMBtn.Visible = isVisible
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SetDPMBtnVisibility exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Digital-trigger editor, opened on its first tab. It uses the same sequence as the other
    ''' editor buttons.
    ''' </summary>
    Private Sub EditDigitalInfoBtn5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDigitalInfoBtn.Click
        Try
            EditDigitalTriggerInfoUserCtl1.ToEditIndividualDigitalTabCtl.SelectedIndex = 0
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            SetDPMBtnVisibility(False)
            ButtonColorEmpty()
            DisableUserControl()
            EditDigitalInfoBtn.BackColor = Color.PeachPuff
            UnCheckScrollBar()
            EditDigitalTriggerInfoUserCtl1.Visible = True
            EditDigitalTriggerInfoUserCtl1.PopulateDigitalTriggerglabel()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " EditDigitalInfoBtn5 exception:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the board overview. The list view is made visible, autoscroll is restored and
    ''' board navigation is shown again.
    ''' </summary>
    Private Sub HomeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomeBtn.Click
        Try
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ButtonColorEmpty()
            DisableUserControl()
            HomeBtn.BackColor = Color.PeachPuff
            HomeListView.Visible = True
            CheckScrollbar()
            SetDPMBtnVisibility(True)
            ' Rebuilds the list and station title for the current board. This does something only
            ' when the board's program type is TCF.
            OnEditAnalogTriggerHome()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " HomeBtn:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the recorder-info panel without calling PopulateRecorderInfo, so the panel keeps what
    ''' was last loaded into it. Use EditRecorderInfoBtn when a refresh is needed.
    ''' </summary>
    Private Sub ToEditRecorderInfoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToEditRecorderInfoBtn.Click
        Try
            If Not SCFOpen_Flag Then
                ' With no file open, leftover text from any earlier view is wiped before the
                ' warning.
                ClearAll()
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ButtonColorEmpty()
            DisableUserControl()
            EditRecordInfoUserCtl1.Visible = True
            EditRecordInfoUserCtl1.RecordInfoTabCtl.SelectedIndex = 0
            SetDPMBtnVisibility(False)
            EditRecorderInfoBtn.BackColor = Color.PeachPuff

            UnCheckScrollBar()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ToEditRecorderInfoBtn:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the data read from the previous file before a new one is read. Any exception is
    ''' swallowed, so a partly built or never-built structure cannot stop the open.
    ''' </summary>
    Function ClearStructs()
        Try
            ' The xseg member of the first four dsp entries (0 to 3) is released explicitly before
            ' TCF itself is reset.
            For i As Integer = 0 To 3
                TCF.dsp(i).xseg = Nothing
            Next
            TCF = Nothing
            dataDescriptor = Nothing
        Catch ex As Exception

        End Try
    End Function

    Private Sub OpenSCFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenSCFToolStripMenuItem.Click
        OpenFile()
    End Sub

    ''' <summary>
    ''' Loads an SCF and its TCF and fills the whole UI. With saveafteropenflag True the dialog is
    ''' skipped and scfFileName is reread; the save menu items use this to reload what they just
    ''' wrote. Check_Flag becomes True only after both files read successfully, and SaveSCF refuses
    ''' to write until then.
    ''' </summary>
    Function OpenFile(Optional ByVal saveafteropenflag As Boolean = False)
        Try
            Dim MsgValue As Int16
            ' Unsaved edits are offered for saving before anything is replaced. Whatever the
            ' answer, saveflag is cleared on the next line, so declining discards the edits.
            If saveflag Then
                MsgValue = MessageBox.Show("Save changes before exiting?", "POLYEDIT Version 2.0.1", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If MsgValue = DialogResult.Yes Then
                    SaveSCF(False)
                End If
            End If
            saveflag = False
            DisableUserControl()
            ButtonColorEmpty()
            ' The navigation buttons are shown again here because an edit panel may have hidden
            ' them.
            SetDPMBtnVisibility(True)

            ' Cancelling the dialog leaves the previous file's data and flags untouched, but its
            ' panels are already hidden by the lines above.
            If Not saveafteropenflag Then
                If (Me.SCFOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    ' Old data and UI contents are cleared only after the user has picked a file.
                    ' Check_Flag stays False until the TCF read below succeeds.
                    ClearStructs()
                    ClearAll()
                    Check_Flag = False
                    SCFOpen_Flag = True
                    scfFileName = SCFOpenFileDialog.FileName
                Else
                    Exit Function
                End If
            End If

            ' A failed SCF read is only logged. SCFOpen_Flag is already True at this point, so the
            ' editor buttons stay enabled over whatever ReadScf left behind.
            If ReadScf(scfFileName) = False Then
                sw.WriteLine(Now.ToString & " Error in reading SCF: Please try again.")
                Return Nothing
            End If

            'show filename along with with revision date if exist
            If Me.Text.Contains("(") Then
                ' Keeps the base title and replaces any earlier file name in parentheses. Example:
                ' "POLYEDIT (a.scf)" splits at the first "(" to "POLYEDIT ", which is trimmed and
                ' becomes "POLYEDIT (b.scf)".
                Me.Text = Split(Me.Text, "(")(0)
            End If
            Me.Text = Me.Text.Trim & " (" & Path.GetFileName(scfFileName) & ")"

            'read tcf, if file exists
            Dim tcfFileName As String
            ' The TCF must sit beside the SCF with the same base name. Example: C:\cfg\station.scf
            ' pairs with C:\cfg\station.tcf.
            tcfFileName = Path.ChangeExtension(scfFileName, ".tcf")
            If File.Exists(tcfFileName) Then
                If ReadTcf(tcfFileName) = False Then
                    Exit Function
                End If
            Else
                ' A missing TCF removes the file name from the title and stops here. Check_Flag
                ' keeps the False set above, so saving is refused until a complete pair is opened.
                Me.Text = Split(Me.Text, "(")(0)
                MsgBox("Could not find " & Path.GetFileName(tcfFileName) & ". Please make sure that the tcf file exists in the same folder as the scf file.")
                Exit Function
            End If

            'set global flag to enable saving to tcf
            Check_Flag = True

            ' Runs only after both files were read and Check_Flag was raised.
            PopulateGUIFields()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " OpenFile: : " & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Saves to the current name and then reloads from disk through OpenFile(True), so the UI shows
    ''' what was written. saveflag is cleared first, so the reload does not ask again.
    ''' </summary>
    Private Sub SaveSCFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSCFToolStripMenuItem.Click
        If Not SaveSCF(False) Then Exit Sub
        saveflag = False
        OpenFile(True)

    End Sub

    ''' <summary>
    ''' Same as Save except that askUser True always shows the save dialog. A new name chosen there
    ''' becomes scfFileName, and the reload reads from it.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        If Not SaveSCF(True) Then Exit Sub
        saveflag = False
        OpenFile(True)
    End Sub

    ''' <summary>
    ''' Writes the SCF and then its matching TCF. It returns True only when both writes succeed.
    ''' Every other exit, including a caught exception, returns the default False, and the callers
    ''' then skip clearing saveflag and reloading.
    ''' </summary>
    Function SaveSCF(ByVal askUser As Boolean) As Boolean
        Try

            ' Saving requires a fully opened pair, because Check_Flag is set only at the end of
            ' OpenFile.
            If (Check_Flag <> True) Then
                MsgBox("Error in Writting SCF: Please try again.")
                Exit Function
            End If

            ' The dialog is forced for Save As, and it also appears when no file name is known
            ' yet.
            If askUser Or scfFileName Is Nothing Then
                'to save, we need to know the filename
                SCFSaveFileDialog.AddExtension = True
                SCFSaveFileDialog.DefaultExt = ".scf"
                If Me.SCFSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    scfFileName = SCFSaveFileDialog.FileName
                Else
                    Exit Function
                End If
            End If

            'save scf
            If WriteScf(scfFileName) = False Then
                MsgBox("Error in Writting SCF: Please try again.")
                Exit Function
            End If

            'save tcf
            If WriteTcf(Path.ChangeExtension(scfFileName, ".tcf")) = False Then
                MsgBox("Error in Writting TCF: Please try again.")
                Exit Function
            End If
            ' Reached only after the SCF and then the TCF (same path with a .tcf extension) were
            ' both written. When the TCF write fails, the SCF already written stays on disk and
            ' the result is False.
            Return True

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " SaveSCFToolStripMenuItem: : " & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Prepares TCF data for writing. Any exception is swallowed.
    ''' </summary>
    Function SaveTCF()
        Dim buf As String
        Try
            'Save TCF Variables.
            TCF.dsp(0).prefault = TCF.dsp(0).prefault
            TCF.dsp(0).postfault = TCF.dsp(0).postfault
            TCF.dsp(0).minfault = TCF.dsp(0).minfault
            TCF.dsp(0).maxfault = TCF.dsp(0).maxfault

            ' Every "_" in the phone character array is turned into a carriage return (Chr(13)) in
            ' place, so the array is changed for later readers too.
            For i As Int16 = 0 To TCF.recorder.phone.Length - 1
                If (TCF.recorder.phone(i) = "_") Then
                    TCF.recorder.phone(i) = Chr(13)
                End If
            Next

            ' Stops when LoadRecorderData's result converts to False.
            If CBool(LoadRecorderData()) = False Then
                Return Nothing
            End If


            ' The loop below runs 8190 passes (inloop 0 to 8189). Each pass loads old_data from
            ' buf, runs eight shift steps on old_data and loop1, then adds 1 to buf. After the
            ' loop, buf ends up holding loop1 shifted right by 8.
            Dim loop1, bit_pos As UInt16
            Dim old_data As UInt16

            For inloop As UInt16 = 0 To 8189                            'loop prefault + postfault for CS
                old_data = buf
                For Shift As UInt16 = 0 To 7                            'Calculate a checksum value for the. 
                    bit_pos = old_data And &H80
                    old_data = old_data << 1
                    bit_pos = loop1 And &H8000
                    loop1 = loop1 << 1
                    loop1 = loop1 + 1
                    loop1 = (loop1 ^ &H1021S)
                Next Shift
                buf = CDbl(buf) + 1.0                                   'Increment checksum counter.
            Next inloop
            buf = (loop1) And 255                                       'write checksum value .
            buf = CDbl(buf) + 1.0
            buf = (loop1 >> 8)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Empties the list views and text boxes of the home view and every panel, so nothing from the
    ''' previous file stays on screen. The data structures are cleared separately by ClearStructs.
    ''' </summary>
    Private Function ClearAll()
        StationNameTxt.Text = ""
        HomeListView.Items.Clear()

        EditChannelInfoUserCtl1.ChannelInfoLV.Items.Clear()
        EditChannelInfoUserCtl1.ChannelInfoLV1.Items.Clear()
        EditChannelInfoUserCtl1.InputDescriptionTextBox.Text = ""
        EditChannelInfoUserCtl1.GraphLabelTextBox.Text = ""
        EditChannelInfoUserCtl1.GUnitsTxtBox.Text = ""
        EditChannelInfoUserCtl1.CTPTSecondaryTextBox.Text = ""
        EditChannelInfoUserCtl1.SecondaryCalibrTextBox.Text = ""

        EditAnalogTriggerInfoUserCtl1.AnalogTriggerLV.Items.Clear()

        EditDigitalTriggerInfoUserCtl1.DigitalLV.Items.Clear()
        EditDigitalTriggerInfoUserCtl1.DigitalLV1.Items.Clear()
        EditRecordInfoUserCtl1.RecordLabelTextBox.Text = ""
        EditRecordInfoUserCtl1.StationNameTxtBox.Text = ""
    End Function

    ''' <summary>
    ''' Hides all five edit panels. HomeListView is not touched here, so callers that go home must
    ''' show it themselves.
    ''' </summary>
    Public Function DisableUserControl()
        EditRecordInfoUserCtl1.Visible = False
        EditDpmInfoUserCtl1.Visible = False
        EditChannelInfoUserCtl1.Visible = False
        EditAnalogTriggerInfoUserCtl1.Visible = False
        EditDigitalTriggerInfoUserCtl1.Visible = False

    End Function

    ''' <summary>
    ''' Color.Empty gives each button its default back color again. Callers then mark the active one
    ''' with PeachPuff.
    ''' </summary>
    Public Function ButtonColorEmpty()
        HomeBtn.BackColor = Color.Empty
        EditDigitalInfoBtn.BackColor = Color.Empty
        EditDpmInfoBtn.BackColor = Color.Empty
        EditChannelInfoBtn.BackColor = Color.Empty
        EditAnalogInfoBtn.BackColor = Color.Empty
        EditRecorderInfoBtn.BackColor = Color.Empty
    End Function

    ''' <summary>
    ''' Fills the home list and every panel from the freshly read data. Each step logs its own
    ''' failure through the shared catch, and a failure stops the steps after it.
    ''' </summary>
    Private Function PopulateGUIFields()
        Try
            ' Goes first. It runs LoadRecorderData, GetGlobalValues and InitializeDisplayListData,
            ' so those have already run when the panel populate calls below execute.
            PopulateListView()

            EditRecordInfoUserCtl1.PopulateRecorderInfo()
            EditRecordInfoUserCtl1.PopulateModemSettings()
            EditRecordInfoUserCtl1.PopulateMemorySettings()
            EditRecordInfoUserCtl1.PopulateRatesSpeeds()
            EditRecordInfoUserCtl1.PopulateIrigB()

            EditChannelInfoUserCtl1.PopulateAnalogDigitalChannelNames()

            EditAnalogTriggerInfoUserCtl1.PopulateAnalogTriggerglabel()

            EditDigitalTriggerInfoUserCtl1.PopulateDigitalTriggerglabel()

            EditDpmInfoUserCtl1.PopulateDPMFields()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateGUIFields: : " & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Fills HomeListView for the current fault board with up to 51 rows (0 to 50). Analog rows
    ''' come first, placeholders fill up to row 18, and digital rows start at row 19. Row numbers
    ''' are kept aligned with the Mdpm per-row arrays, and HomeListView_DoubleClick relies on that.
    ''' </summary>
    Public Function DisplayAllChannelsPerDPM()
        Try
            Dim xdigxanalog_index As Integer
            ' Guards the division below against a zero or negative divisor and asks the user to
            ' reopen the file.
            If iNumFaults + iNumFreqs <= 0 Then
                MsgBox("Number of digitals per board is computed wrongly. Please reopen the SCF file. If problem persists, please contact Belvatia Tech Support")
                Exit Function
            End If
            ' Assigning the "/" result to an Integer rounds it. Example: 64 digitals over 2 faults
            ' plus 2 frequencies gives 16.
            xdigxanalog_index = iNumDigitals / (iNumFaults + iNumFreqs)

            Dim index As Integer
            Dim lvi As ListViewItem = Nothing

            For i = 0 To 50
                lvi = New ListViewItem
                ' Rows below Boundary are analog signals, looked up through SigrecIndex. Rows from
                ' Boundary up to 18 are placeholders, and rows from 19 on are digital channels,
                ' looked up through DigrecIndex.
                If i < Boundary Then

                    '19 is the number of start of analog group trigger if that
                    'group is empty, then it will begin for the 3rd digital board

                    index = Mdpm(iCurrentDPM).SigrecIndex(i)
                    ' An empty slot (-1) gets an empty row, so later rows keep their channel number.
                    If index >= 0 Then
                        ' The sigrec entry supplies the identifier and graph label columns.
                        lvi.Text = dataDescriptor.sigrec(index).ident
                        lvi.SubItems.Add(dataDescriptor.sigrec(index).glable)
                    End If
                ElseIf i >= Boundary And i < 19 Then
                    ' index -1 keeps these placeholder rows out of the trigger check below, so
                    ' they have only two columns.
                    index = -1
                    lvi.Text = " "
                    lvi.SubItems.Add("Not available")
                Else
                    ' The first empty digital slot ends the list. Digital rows are never padded
                    ' the way analog rows are.
                    index = Mdpm(iCurrentDPM).DigrecIndex(i)
                    If index = -1 Then Exit For
                    lvi.Text = dataDescriptor.digitalchannel(index).ident
                    lvi.SubItems.Add(dataDescriptor.digitalchannel(index).glabel)
                End If

                ' Third column: for an analog row with a signal, any trigger type except 6 loads
                ' its dispatch data from FolderIndex first. An operating limit whose magnitude is
                ' below 0.000001 shows as DISABLED instead of the trigger name.
                If i < Boundary And index >= 0 Then
                    If Mdpm(iCurrentDPM).TriggerType(i) <> 6 Then
                        UndoDspStruct()
                        TdispatX(Mdpm(iCurrentDPM).FolderIndex(i), 0)
                        If fabs(CountExtract(TempDispatX.OpLim0)) < 0.000001 Then
                            lvi.SubItems.Add("DISABLED")
                        Else
                            lvi.SubItems.Add(TriggerText(Mdpm(iCurrentDPM).TriggerType(i)))
                        End If
                    Else
                        lvi.SubItems.Add(TriggerText(Mdpm(iCurrentDPM).TriggerType(i)))
                    End If

                ElseIf i >= (19) Then
                    ' Every digital row gets a trigger column, which is why SubItems(2) can be
                    ' read for digital rows in the double-click handler.
                    lvi.SubItems.Add(TriggerText(Mdpm(iCurrentDPM).TriggerType(i)))
                End If


                HomeListView.BeginUpdate()
                ' StopAtDisplayLine tracks the index of the last row added.
                StopAtDisplayLine = i
                HomeListView.Items.Add(lvi)
                HomeListView.EndUpdate()
                lvi = Nothing
            Next i
            ' Turns the last index into a row count. Example: if the digital slot at row 25 is
            ' empty, rows 0 to 24 are added, StopAtDisplayLine is 24 and ends at 25. A full list
            ' ends at 51.
            StopAtDisplayLine += 1
            Exit Function

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " DisplayAllChannelsPerDPM: : " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Opens the trigger editor that matches the double-clicked row. The row index is used directly
    ''' as the index into Mdpm's per-row arrays, which works because DisplayAllChannelsPerDPM keeps
    ''' one row per slot.
    ''' </summary>
    Private Sub HomeListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HomeListView.DoubleClick
        Try
            If HomeListView.SelectedIndices.Count = 0 Then
                Exit Sub
            Else
                HmLSelectFlag = True
            End If

            Dim savescanflag As Boolean
            Dim triggerid As Int16

            ' The selection is also published through HmLSelectFlag and HmLSelectedIndex for the
            ' panels that read them.
            Dim selectedindex As Int16 = Me.HomeListView.SelectedIndices(0)
            HmLSelectedIndex = selectedindex

            ' Board data is brought up to date before the per-row arrays are read.
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()
            End If

            If Mdpm(iCurrentDPM).ChannelType(selectedindex) = ANALOGFLAG Then
                'Analog Channel
                Dim scanflag As Boolean = TestFloatForZero(DickScanRate)
                ' When either the current or the saved scan-rate test returns True, no dialog
                ' opens for an analog row.
                savescanflag = TestFloatForZero(savedickscanrate)
                If scanflag Then
                    Exit Sub
                ElseIf savescanflag Then
                    'a fix to not allow GF timer to be displayed in the Home List view since there are no sensor scan rate for the GF timer. 
                    'Therefore there is no point in displaying it.
                    Exit Sub
                End If

                ' Each handled analog trigger type opens its own dialog after the selected row is
                ' handed to the panel. Any type not listed falls through and does nothing.
                triggerid = Mdpm(iCurrentDPM).TriggerType(selectedindex)

                If triggerid = 5 Then
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpVOLTS1()
                ElseIf triggerid = 13 Then
                    ButtonColorEmpty()
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpVOLTS1X()
                ElseIf triggerid = 8 Then
                    ButtonColorEmpty()
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpVOLTS3()
                ElseIf triggerid = 14 Then
                    ButtonColorEmpty()
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpVOLTS3X()
                ElseIf triggerid = 9 Then
                    ButtonColorEmpty()
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpDCVOLTSX()
                ElseIf triggerid = 4 Then
                    ButtonColorEmpty()
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpAMPS1()
                ElseIf triggerid = 7 Then
                    ButtonColorEmpty()
                    EditAnalogTriggerInfoUserCtl1.SetSelectedAnalogItemIndex(HomeListView.SelectedIndices(0))
                    EditAnalogTriggerInfoUserCtl1.PopUpAMPS3()
                End If
            ElseIf Mdpm(iCurrentDPM).ChannelType(selectedindex) = DIGGROUPFLAG Then
                'Digital Channel
                ButtonColorEmpty()
                ' A digital group row highlights the digital button and records the row in
                ' linenum. Only trigger types 2, 10 and 11 then open the panel.
                EditDigitalInfoBtn.BackColor = Color.PeachPuff
                UnCheckScrollBar()

                linenum = selectedindex

                If Mdpm(iCurrentDPM).TriggerType(selectedindex) = 2 Then
                    'Digital Group Trigger
                    EditDigitalTriggerInfoUserCtl1.Visible = True
                    ' Type 2 is edited with the while-abnormal timer fields visible and Xdig_Flag
                    ' False. Types 10 and 11 hide those fields and set Xdig_Flag True. Both open
                    ' tab 1.
                    EditDigitalTriggerInfoUserCtl1.SetSelectedDigitalGroupIndex(HomeListView.SelectedIndices(0))
                    Xdig_Flag = False
                    EditDigitalTriggerInfoUserCtl1.WhileAbnormalTimerlabel.Visible = True
                    EditDigitalTriggerInfoUserCtl1.WhileAbnormalTextBox.Visible = True
                    EditDigitalTriggerInfoUserCtl1.EditGroupTrigger()
                    EditDigitalTriggerInfoUserCtl1.ToEditIndividualDigitalTabCtl.SelectedIndex = 1
                    SetDPMBtnVisibility(False)
                ElseIf Mdpm(iCurrentDPM).TriggerType(selectedindex) = 10 Or Mdpm(iCurrentDPM).TriggerType(selectedindex) = 11 Then
                    EditDigitalTriggerInfoUserCtl1.Visible = True
                    EditDigitalTriggerInfoUserCtl1.SetSelectedDigitalGroupIndex(HomeListView.SelectedIndices(0))
                    EditDigitalTriggerInfoUserCtl1.WhileAbnormalTimerlabel.Visible = False
                    EditDigitalTriggerInfoUserCtl1.WhileAbnormalTextBox.Visible = False
                    Xdig_Flag = True
                    EditDigitalTriggerInfoUserCtl1.EditGroupTrigger()
                    EditDigitalTriggerInfoUserCtl1.ToEditIndividualDigitalTabCtl.SelectedIndex = 1
                    SetDPMBtnVisibility(False)
                End If


            ElseIf Mdpm(iCurrentDPM).ChannelType(selectedindex) = INDDIGFLAG Then
                'Digital Frequency
                linenum1 = selectedindex
                ' An individual digital row is recorded in linenum1 and edited on tab 2 of the
                ' digital panel.
                ButtonColorEmpty()
                EditDigitalInfoBtn.BackColor = Color.PeachPuff
                UnCheckScrollBar()
                EditDigitalTriggerInfoUserCtl1.Visible = True
                ' Digital rows start at list row 19, so the digital index is the row minus 19.
                ' Example: row 22 selects digital 3.
                EditDigitalTriggerInfoUserCtl1.SetSelectedDigitalIndex(HomeListView.SelectedIndices(0) - 19)
                EditDigitalTriggerInfoUserCtl1.EditDigitalFreq(True)
                EditDigitalTriggerInfoUserCtl1.ToEditIndividualDigitalTabCtl.SelectedIndex = 2
                SetDPMBtnVisibility(False)

                ' The state combo boxes are hidden for these two trigger settings, read from the
                ' row's third column.
                If HomeListView.SelectedItems(0).SubItems(2).Text = "OFF-SAVE ALL" Or HomeListView.SelectedItems(0).SubItems(2).Text = "OFF-LOSE B&O" Then
                    EditDigitalTriggerInfoUserCtl1.NormalStateLabel.Visible = False
                    EditDigitalTriggerInfoUserCtl1.NormalComboBox.Visible = False
                    EditDigitalTriggerInfoUserCtl1.Changetoabnormal.Visible = False
                    EditDigitalTriggerInfoUserCtl1.ChangeAbnormalComboBox.Visible = False
                    EditDigitalTriggerInfoUserCtl1.AnychangeLbl.Visible = False
                    EditDigitalTriggerInfoUserCtl1.AnyChangeComboBox.Visible = False
                    EditDigitalTriggerInfoUserCtl1.Whileabnormal.Visible = False
                    EditDigitalTriggerInfoUserCtl1.WhileAbnormalComboBox.Visible = False
                End If
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " HomeListView Exception:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds shared values and the home view for the current board after a file is read. Only a
    ''' board whose program type is TCF gets list rows; other kinds get only the station title.
    ''' </summary>
    Function PopulateListView()
        Try
            LoadRecorderData()

            'Just for debugging purpose, the DEFAULT for this will be False
            display_triggers_in_secondary_units = True

            'set the label on the Primary/Seconday Calibration menubar
            'to show the option for the opposite of the current calibration
            If (display_triggers_in_secondary_units = True) Then
                ' Because the flag is forced on above, every open or reload starts in secondary
                ' units, and the menu offers the opposite choice.
                CalibMenuItem.Text = "Use primary calibration"
            End If

            SetScanRate()

            bDirty = 0

            ' Without board program types there is no board to show, so the station title and list
            ' are left as they are.
            If hardware.BoardProgramType Is Nothing Then
                Return Nothing
            End If

            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                FinishBoardInfo()
            End If

            GetGlobalValues()
            InitializeDisplayListData()

            StationNameTxt.Text = ""
            ' Title is the station name, the one-based board number and the board kind. Example:
            ' station "NORTH" on board index 0 of fault type reads "NORTH 1 - FAULT DPM".
            StationNameTxt.Text = New String(TCF.recorder.station_name)

            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                StationNameTxt.Text &= " - FAULT DPM"
            ElseIf hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF1 Then
                StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                StationNameTxt.Text &= " - FREQUENCY  DPM"
            ElseIf hardware.BoardProgramType(iCurrentDPM) = CDC_DPM Then
                StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                StationNameTxt.Text &= " - CDC DPM"
            ElseIf hardware.BoardProgramType(iCurrentDPM) = OSCILLATOR_DPM Then
                StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                StationNameTxt.Text &= " - OSCILLATOR DPM"
            End If
            HomeListView.Items.Clear()
            ' The list is cleared for every board kind and refilled only for TCF boards.
            If hardware.BoardProgramType(iCurrentDPM) = BoardProgrammingEnumeration.TCF Then
                DisplayAllChannelsPerDPM()
            End If

            Exit Function

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PopulateListView Exception:: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Steps to the previous board, wrapping from the first to the last. The three panels are
    ''' refilled afterwards so they follow the newly selected board.
    ''' </summary>
    Private Sub PrevDPMBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevDPMBtn.Click
        Try
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            iCurrentDPM = iCurrentDPM - 1
            HomeListView.Items.Clear()


            ' Example: with ToatalBoardCount 4, stepping back from board 0 lands on board 3.
            If iCurrentDPM = -1 Then
                iCurrentDPM = ToatalBoardCount - 1
            End If

            ' Only program type 1 calls FinishBoardInfo and fills the list. Types 2, 5 and 255
            ' only set the title, and any other value leaves StationNameTxt as it was.
            Select Case hardware.BoardProgramType(iCurrentDPM)

                Case 1
                    FinishBoardInfo()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FAULT DPM"
                    DisplayAllChannelsPerDPM()
                Case 2
                    Me.HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FREQUENCY  DPM"
                Case 5
                    Me.HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - CDC DPM"
                Case 255
                    Me.HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - OSCILLATOR DPM"
            End Select
            ' The three panels are refilled for the new board even though they are hidden now, so
            ' they are current when they are next opened.
            EditChannelInfoUserCtl1.PopulateAnalogDigitalChannelNames()
            EditAnalogTriggerInfoUserCtl1.PopulateAnalogTriggerglabel()
            EditDigitalTriggerInfoUserCtl1.PopulateDigitalTriggerglabel()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " PrevDPMBtn_Click exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the station title and home list for the current board when Home is pressed. It
    ''' returns early when no board types are loaded or when the current board's type is not TCF.
    ''' </summary>
    Function OnEditAnalogTriggerHome()
        Try
            If hardware.BoardProgramType Is Nothing Then
                Exit Function
            End If
            ' After this guard, the Select below picks the title text by numeric program type,
            ' using the same cases as the navigation handlers.
            If hardware.BoardProgramType(iCurrentDPM) <> BoardProgrammingEnumeration.TCF Then
                Exit Function
            End If
            Select Case hardware.BoardProgramType(iCurrentDPM)
                Case 1
                    HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FAULT DPM"
                    DisplayAllChannelsPerDPM()
                Case 2
                    HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FREQUENCY  DPM"
                Case 5
                    HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - CDC DPM"
                Case 255
                    HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - OSCILLATOR DPM"
            End Select
        Catch ex As Exception
            sw.WriteLine("OnEditAnalogTriggerHome Exception:" & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Steps to the next board, wrapping from the last back to the first, then refills the three
    ''' panels like PrevDPMBtn_Click.
    ''' </summary>
    Private Sub NextDPMBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextDPMBtn.Click
        Try
            If Not SCFOpen_Flag Then
                MessageBox.Show("Go to File > Open SCF to open a configuration file.", "POLYEDIT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            iCurrentDPM = iCurrentDPM + 1
            HomeListView.Items.Clear()
            ' Example: with ToatalBoardCount 4, stepping forward from board 3 gives 4, which wraps
            ' to 0.
            If iCurrentDPM = ToatalBoardCount Then
                iCurrentDPM = 0
            End If

            Select Case hardware.BoardProgramType(iCurrentDPM)

                Case 1
                    FinishBoardInfo()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FAULT DPM"
                    DisplayAllChannelsPerDPM()
                Case 2
                    Me.HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FREQUENCY  DPM"
                Case 5
                    Me.HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - CDC DPM"
                Case 255
                    Me.HomeListView.Items.Clear()
                    StationNameTxt.Text = ""
                    StationNameTxt.Text = New String(TCF.recorder.station_name)
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - OSCILLATOR DPM"
            End Select

            EditChannelInfoUserCtl1.PopulateAnalogDigitalChannelNames()
            EditAnalogTriggerInfoUserCtl1.PopulateAnalogTriggerglabel()
            EditDigitalTriggerInfoUserCtl1.PopulateDigitalTriggerglabel()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " NextDPMBtn_Click exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exit with an optional save. saveflag is cleared before Close in both answer branches, so
    ''' FormClosed does not ask a second time.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            Dim MsgValue As Int16
            If saveflag Then
                MsgValue = MessageBox.Show("Save changes before exiting?", "POLYEDIT Version 2.0.1", _
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If MsgValue = DialogResult.No Then
                    saveflag = False
                    Me.Close()
                    Me.Dispose()
                ElseIf MsgValue = DialogResult.Yes Then
                    ' The form closes whether or not SaveSCF succeeded.
                    SaveSCF(False)
                    saveflag = False
                    Me.Close()
                    Me.Dispose()
                End If
            Else
                Me.Close()
                Me.Dispose()
            End If


        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ExitToolStripMenuItem_Click  exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching saveflag, so FormClosed still offers to save unsaved changes.
    ''' </summary>
    Private Sub HomeCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomeCancelBtn.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the help file three times in a row, at its contents, its index and its search page.
    ''' Nothing happens when the CHM is not beside the executable.
    ''' </summary>
    Private Sub HelpPolyEditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpPolyEditToolStripMenuItem.Click
        Try
            If File.Exists(Application.StartupPath & "\POLYEDIT Help.chm") Then

                ChmHelpProvider.HelpNamespace = Application.StartupPath & "\POLYEDIT Help.chm"
                Help.ShowHelp(Me, ChmHelpProvider.HelpNamespace)
                Help.ShowHelpIndex(Me, ChmHelpProvider.HelpNamespace)
                Help.ShowHelp(Me, ChmHelpProvider.HelpNamespace, HelpNavigator.Find, "")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " HelpPolyEditToolStripMenuItem_Click exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the About dialog modally; control returns only when it is closed.
    ''' </summary>
    Private Sub AboutPolyEditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutPolyEditToolStripMenuItem.Click
        Try
            Dim about As AboutPEditFrm = New AboutPEditFrm
            about.ShowDialog()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " AboutPolyEditToolStripMenuItem_Click exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches trigger display between primary and secondary calibration units. Both branches then
    ''' hide the trigger, DPM and channel panels and return to Home, so no panel keeps values in the
    ''' old units. Errors are ignored without logging.
    ''' </summary>
    Private Sub UseSeconToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibMenuItem.Click
        Try
            ' The branches differ only in the value given to display_triggers_in_secondary_units.
            If display_triggers_in_secondary_units = True Then
                'toggle the calibration units displayed
                display_triggers_in_secondary_units = False

                'make sure we don't have any windows up that will
                'become stale with the change in units
                EditDigitalTriggerInfoUserCtl1.Visible = False
                EditAnalogTriggerInfoUserCtl1.Visible = False
                EditDpmInfoUserCtl1.Visible = False
                EditChannelInfoUserCtl1.Visible = False

                'now let's jump  back to the main Home window
                ButtonColorEmpty()
                HomeBtn.BackColor = Color.PeachPuff
                CheckScrollbar()
                HomeListView.Visible = True

                SetDPMBtnVisibility(True)


            Else
                'toggle the calibration units displayed
                display_triggers_in_secondary_units = True

                'make sure we don't have any windows up that will
                'become stale with the change in units
                EditDigitalTriggerInfoUserCtl1.Visible = False
                EditAnalogTriggerInfoUserCtl1.Visible = False
                EditDpmInfoUserCtl1.Visible = False
                EditChannelInfoUserCtl1.Visible = False

                'now let's jump  back to the main Home window
                ButtonColorEmpty()
                HomeBtn.BackColor = Color.PeachPuff
                CheckScrollbar()
                HomeListView.Visible = True

                SetDPMBtnVisibility(True)

            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The calibration item's text is refreshed whenever the pointer enters the View menu, so it
    ''' always names the units not currently in use.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewToolStripMenuItem.MouseEnter
        Try
            If (display_triggers_in_secondary_units = True) Then
                CalibMenuItem.Text = "Use primary calibration"
            Else
                CalibMenuItem.Text = "Use secondary calibration"
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " ViewToolStripMenuItem_MouseEnter exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the board number and kind to whatever StationNameTxt already holds, and for program
    ''' type 1 adds rows to HomeListView without clearing it. Callers must reset the title to the
    ''' bare station name, and clear the list, before calling it, or the suffix and rows repeat.
    ''' </summary>
    Public Function UpdataHomeListview()
        Try
            Select Case hardware.BoardProgramType(iCurrentDPM)
                Case 1
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FAULT DPM"
                    'call the routine that "builds" the users display list
                    'and get that junk on the screen
                    DisplayAllChannelsPerDPM()
                Case 2
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - FREQUENCY  DPM"
                Case 5
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - CDC DPM"
                Case 255
                    StationNameTxt.Text = StationNameTxt.Text & " " & (iCurrentDPM + 1).ToString
                    StationNameTxt.Text &= " - OSCILLATOR DPM"
            End Select

        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UpdataHomeListview exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns off autoscroll on HomeListPanel; the edit-panel handlers call it before showing a
    ''' panel.
    ''' </summary>
    Public Function UnCheckScrollBar()
        Try
            Me.HomeListPanel.AutoScroll = False
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " UnCheckScrollBar exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns autoscroll back on for the home view; Load, Home and the calibration toggle call it.
    ''' </summary>
    Public Function CheckScrollbar()
        Try
            Me.HomeListPanel.AutoScroll = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & " CheckScrollBar exception: " & ex.Message)
        End Try
    End Function
#End Region

End Class
