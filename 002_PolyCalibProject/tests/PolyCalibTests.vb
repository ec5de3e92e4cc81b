Imports PolyCalib_Project

''' <summary>
''' The jobs of PolyCalib run from its main window on files built by TestFiles. Expected values are
''' the code's formulas worked by hand for that input: a sine of peak 1024 * 16 counts and a DC of
''' 500 * 16 counts, with secondary 0.25, primary 1000 and second 4 (gauge factor 250).
''' </summary>
Public Class PolyCalibTests
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared ReadOnly Property Main As PolyCalibMainFrm
        Get
            Return PolyCalib_Project.My.MyProject.Forms.PolyCalibMainFrm
        End Get
    End Property

    Shared Sub New()
        Dim logDir = Path.Combine(Path.GetTempPath(), "polycalib-log-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(logDir)
        Environment.SetEnvironmentVariable("tmp", logDir)
    End Sub

    ''' <summary>Open command: Search Folders on folder, a click on its first SCF, then OK.
    ''' more answers the message boxes on the way.</summary>
    Private Shared Sub Open(ByVal folder As String, ByVal ParamArray more As Action(Of Form)())
        Dim answers As New List(Of Action(Of Form)) From {
            Sub(f)
                Dim o = DirectCast(f, OpenFileForm)
                o.FolderBrowser.SelectedPath = folder
                o.SearchFolderButton.PerformClick()
                If o.AllFileListbox.Items.Count > 0 Then
                    o.AllFileListbox.SelectedIndex = 0
                    GetType(OpenFileForm).GetMethod("AllFileListbox_MouseClick", Flags).Invoke(o, {o.AllFileListbox, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                End If
                o.FileOKButton.PerformClick()
                If o.Visible Then o.Close()
            End Sub,
            Sub(f) f.Close()}
        answers.AddRange(more)
        Ui.Expect(answers.ToArray())
        Main.Show()
        Main.OpenToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>Calibrate command on list row with ACDCDialog filled in and OK or Cancel; ac Nothing
    ''' leaves the AC/DC choice as the dialog opens.</summary>
    Private Shared Sub Calibrate(ByVal row As Integer, ByVal ac As Boolean?, ByVal input As String, ByVal units As String, ByVal ok As Boolean, ByVal ParamArray more As Action(Of Form)())
        Dim answers As New List(Of Action(Of Form)) From {
            Sub(f)
                Dim d = DirectCast(f, ACDCDialog)
                If ac.HasValue Then d.ACRadiobtn.Checked = ac : d.DCRadioBtn.Checked = Not ac
                d.SignalInputTxtBox.Text = input
                d.GraphUnitsTxtBox.Text = units
                If ok Then d.ACDCOKBtn.PerformClick()
                If d.Visible Then d.ACDCCancelBtn.PerformClick()
            End Sub}
        answers.AddRange(more)
        Ui.Expect(answers.ToArray())
        Main.CalibrateChannelsListview.Items(row).Selected = True
        Main.CalibrateChannelToolStripMenuItem.PerformClick()
    End Sub

    Private Shared Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(";", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text.TrimEnd(ChrW(0), " "c)))).ToArray()
    End Function

    <Fact>
    Public Sub ProgramStartsAndLoadsItsMainForm()
        Dim logDir = Path.Combine(Path.GetTempPath(), "polycalib-start-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(logDir)
        ' Under Mono the exe runs through the runtime that runs the tests.
        Dim exe = GetType(PolyCalibMainFrm).Assembly.Location
        Dim start = If(Type.GetType("Mono.Runtime") Is Nothing, New ProcessStartInfo(exe),
                       New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & exe & """"))
        start.UseShellExecute = False
        start.EnvironmentVariables("tmp") = logDir
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using program = Process.Start(start)
            Try
                ' Load opens the log; the program is still running after it.
                Dim waited = Stopwatch.StartNew()
                While Not File.Exists(Path.Combine(logDir, "Polycalb_Net.log")) AndAlso waited.Elapsed.TotalSeconds < 60
                    Threading.Thread.Sleep(200)
                End While
                Assert.True(File.Exists(Path.Combine(logDir, "Polycalb_Net.log")), "main form not loaded")
                Assert.False(program.HasExited)
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OpenListsActiveChannelsWithReadingsAndTitle()
        Dim dir = TestFiles.Make()
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub()
                   ' AC: 5 / 0.25 / 2048 * (1024 * 16 / 16 / sqrt 2) * sqrt 2 = 10; DC: 5 / 0.25 / 2048 * (8000 / 16) = 4.88
                   Assert.Equal({"VA;10.0", "DC1;4.9"}, Rows(Main.CalibrateChannelsListview))
                   Assert.Equal("POLYCALIB (test.scf   test.x01   14-Feb-2011  13:14:15)", Main.Text)
                   Assert.Empty(Ui.Messages)
                   ' bytes of 128 and more and words of &H8000 and more are read, not refused
                   Assert.Equal(CSByte(-112), dataDescriptor.oddcrap.time_high_mark)
                   Assert.Equal({&H8001US, &HFFFFUS, &H8000US}, {dataDescriptor.oddcrap.active_digitals, dataDescriptor.oddcrap.hrd_mag, dataDescriptor.oddcrap.hard_graph})
               End Sub)
        ' 50 Hz at scan rate 8640: half the samples a cycle, 86, is more harmonics than are held (78)
        dir = TestFiles.Make(1728, 8640, 50)
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub() Assert.Equal({"VA;10.0", "DC1;4.9"}, Rows(Main.CalibrateChannelsListview)))
        ' secondary 25 and a sine of one count: the peak 5 / 25 / 2048 = 0.0000977 shows as 0.0
        dir = TestFiles.Make(peak:=1)
        Dim scf = Path.Combine(dir, "test.scf"), bytes = File.ReadAllBytes(scf)
        BitConverter.GetBytes(25.0F).CopyTo(bytes, 66 + 14) : File.WriteAllBytes(scf, bytes)
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub() Assert.Equal({"VA;0.0", "DC1;4.9"}, Rows(Main.CalibrateChannelsListview)))
    End Sub

    <Fact>
    Public Sub OpenWithNothingChosenGivesItsMessage()
        Dim empty = Path.Combine(Path.GetTempPath(), "polycalib-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(empty)
        Ui.Run(Sub()
                   selItem = Nothing
                   Open(empty, Ui.CloseMessage, Ui.CloseMessage)
                   Assert.Equal({"Calib Windows Application: Please select the correct path, where files exist",
                                 "Calib Windows Application: Please Select Scf,Recorder  file"}, Ui.Messages)
                   Assert.False(Check_Flag)
               End Sub)
        ' a click on an SCF with a record file, then on one without: OK loads neither
        Dim dir = TestFiles.Make()
        File.Copy(Path.Combine(dir, "test.scf"), Path.Combine(dir, "other.scf"))
        Ui.Run(Sub()
                   Ui.Expect(Sub(f)
                                 Dim o = DirectCast(f, OpenFileForm)
                                 o.FolderBrowser.SelectedPath = dir
                                 o.SearchFolderButton.PerformClick()
                                 For Each name In {"test.scf", "other.scf"}
                                     o.AllFileListbox.SelectedItem = Path.Combine(dir, name)
                                     GetType(OpenFileForm).GetMethod("AllFileListbox_MouseClick", Flags).Invoke(o, {o.AllFileListbox, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                                 Next
                                 o.FileOKButton.PerformClick()
                                 If o.Visible Then o.Close()
                             End Sub, Sub(f) f.Close(), Ui.CloseMessage, Ui.CloseMessage)
                   Main.Show()
                   Main.OpenToolStripMenuItem.PerformClick()
                   Assert.Equal({"Calib Windows Application: There are no Recorder Files,Please choose a different file or choose a different folder ",
                                 "Calib Windows Application: Please Select Scf,Recorder  file"}, Ui.Messages)
                   Assert.False(Check_Flag)
                   ' an SCF that cannot be opened reads as False
                   Assert.False(ReadScf(Path.Combine(dir, "gone.scf")))
               End Sub)
    End Sub

    <Fact>
    Public Sub RecordShorterThanTheWindowGivesInsufficientScans()
        Dim dir = TestFiles.Make(39)
        Ui.Run(Sub() Open(dir, Ui.CloseMessage, Ui.CloseMessage))
        Ui.Run(Sub()
                   Assert.Equal(2, Ui.Messages.Count)
                   Assert.StartsWith("Calib Windows Application: Insufficient data scans following starting time in", Ui.Messages(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub CalibrateListsTheFactorAndCancelTakesTheChannelOff()
        Dim dir = TestFiles.Make()
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub()
                   ' A new session has no AC/DC choice and no factor yet: each channel gives its own.
                   ar = False : dr = False : CC.Secondarycalib = 0
                   ' AC: Secondarycalib = rms * 10 * sqrt 2 / (input * 65536) = 16384 * 10 / (120 * 65536)
                   Calibrate(0, Nothing, "120", "V", True)
                   Assert.Equal(16384.0 * 10 / (120 * 65536), CC.Secondarycalib, 6)
                   Assert.Equal(CC.Secondarycalib / 250, CC.Calib, 8)
                   ' DC: Secondarycalib = mean * 10 / (input * 65536); the DC listed, the mean scaled by it, is the input
                   Calibrate(1, Nothing, "50", "A", True)
                   Assert.Equal(8000.0 * 10 / (50 * 65536), CC.Secondarycalib, 8)
                   Assert.Equal({"VA;0.0;0.0;120.0;240.0;V", "DC1;50.0;0.0;50.0;204.8;A"}, Rows(Main.CalibratedChannelsListView))
                   Assert.True(Main.Enabled)
                   Calibrate(0, True, "120", "V", False)
                   Assert.Equal({"DC1;50.0;0.0;50.0;204.8;A"}, Rows(Main.CalibratedChannelsListView))
                   ' the record file gone since Open: the analysis stops rather than analysing zeros
                   File.Delete(Path.Combine(dir, "test.x01"))
                   Assert.Equal(-1, DoSingleFourier(4))
               End Sub)
    End Sub

    <Theory>
    <InlineData("", "5", "Enter an ENGINEERING UNITS lable")>
    <InlineData("V", "0", "Enter a SIGNAL INPUT")>
    Public Sub CalibrateRefusesEmptyUnitsAndZeroInputAndLeavesNothingToSave(ByVal units As String, ByVal input As String, ByVal message As String)
        Dim dir = TestFiles.Make()
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub()
                   Saveflag = False
                   Calibrate(0, True, input, units, True, Ui.CloseMessage)
                   Assert.Equal({"Calib Windows Application: " & message}, Ui.Messages)
                   Assert.Empty(Main.CalibratedChannelsListView.Items)
                   ' nothing accepted: Exit has nothing to ask about
                   Assert.False(Saveflag)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAndSaveAsWriteTheNewFactorsAndUnitsAndNothingElse()
        Dim dir = TestFiles.Make()
        Dim scf = Path.Combine(dir, "test.scf")
        Dim before = File.ReadAllBytes(scf)
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub()
                   Calibrate(0, True, "120", "V", True)
                   Calibrate(1, False, "50", "A", True)
                   Main.SaveToolStripMenuItem.PerformClick()
                   Main.SaveSCFFile.FileName = Path.Combine(dir, "copy.scf")
                   Ui.Expect(Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick())
                   Main.SaveAsToolStripMenuItem.PerformClick()
               End Sub)
        Dim after = File.ReadAllBytes(scf)
        Assert.Equal(after, File.ReadAllBytes(Path.Combine(dir, "copy.scf")))
        Assert.Equal(before.Length, after.Length)
        For k = 0 To before.Length - 1
            ' records 1 and 2: secondary at 14 to 17, calib at 22 to 25, units at 26 to 35
            Dim r = k \ 66, f = k Mod 66
            If (r = 1 OrElse r = 2) AndAlso ((f >= 14 AndAlso f < 18) OrElse (f >= 22 AndAlso f < 36)) Then Continue For
            Assert.True(before(k) = after(k), "byte " & k & " changed")
        Next
        Ui.Run(Sub()
                   Assert.True(ReadScf(scf))
                   Dim va = dataDescriptor.sigrec(1).vdata.asets, dc = dataDescriptor.sigrec(2).vdata.asets
                   Assert.Equal(CSng(16384.0 * 10 / (120 * 65536)), va.secondary, 5)
                   Assert.Equal(CSng(16384.0 * 10 / (120 * 65536) / 250), va.calib, 7)
                   Assert.Equal(CSng(8000.0 * 10 / (50 * 65536)), dc.secondary)
                   Assert.Equal(CSng(8000.0 * 10 / (50 * 65536) / 250), dc.calib)
                   Assert.Equal("V", New String(va.gunits).TrimEnd(ChrW(0)))
                   Assert.Equal("A", New String(dc.gunits).TrimEnd(ChrW(0)))
               End Sub)
        ' Opened again, each channel reads the input it was calibrated at.
        File.Delete(Path.Combine(dir, "copy.scf"))
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub() Assert.Equal({"VA;120.0", "DC1;50.0"}, Rows(Main.CalibrateChannelsListview)))
    End Sub

    ''' <summary>Exit closes the main window; logFile is emptied after it, so that the next main
    ''' window loads as at a new start of the program.</summary>
    <Fact>
    Public Sub ExitAsksOnceToSaveCalibrationsNotSaved()
        Dim dir = TestFiles.Make()
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub()
                   Calibrate(1, False, "50", "A", True)
                   Main.SaveToolStripMenuItem.PerformClick()
                   Ui.Expect()
                   Main.ExitToolStripMenuItem.PerformClick()
                   logFile = ""
                   Assert.Empty(Ui.Messages)
               End Sub)
        Ui.Run(Sub() Open(dir))
        Ui.Run(Sub()
                   Calibrate(1, False, "25", "A", True)
                   Ui.Expect(Sub(f) f.Close())     ' Save As cancelled: nothing saved
                   Main.SaveAsToolStripMenuItem.PerformClick()
                   Ui.Expect(Sub(f)
                                 Ui.Messages.Add(f.Text)
                                 f.Controls.OfType(Of Button).First(Function(b) b.Text = "Yes").PerformClick()
                             End Sub)
                   Main.ExitToolStripMenuItem.PerformClick()
                   logFile = ""
                   Assert.Equal({"Calib Windows Application"}, Ui.Messages)
                   Assert.True(ReadScf(Path.Combine(dir, "test.scf")))
                   Assert.Equal(CSng(8000.0 * 10 / (25 * 65536)), dataDescriptor.sigrec(2).vdata.asets.secondary)
               End Sub)
    End Sub
End Class
