Imports System.IO

Public Class PolyCalibMainFrm

#Region "Form Events"

    ''' <summary>
    ''' Opens the log writer sw first thing: every Catch in the part writes to it.
    ''' </summary>
    Private Sub PolyCalibMainFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetWinTempDir()
            sw = New StreamWriter(logFile)
            sw.AutoFlush = True
            If File.Exists(Application.StartupPath & "\PolycalbHelp.chm") Then
                Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\PolycalbHelp.chm"
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": PolyCalibMainFrm_Load exception: " & ex.Message)
        End Try
    End Sub

    Private Sub PolyCalibMainFrm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Saveflag AndAlso MessageBox.Show("Save changes before exiting?", "Calib Windows Application", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
            SaveToolStripMenuItem_Click(sender, e)
        End If
        sw.Close()
    End Sub

#End Region

#Region "Menu commands"

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Try
            ' A new form each time, so each open starts with empty lists.
            Dim openForm As New OpenFileForm
            openForm.ShowDialog()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": OpenToolStripMenuItem_Click exception: " & ex.Message)
        End Try
    End Sub

    Private Sub CalibrateChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateChannelToolStripMenuItem.Click
        CalibrateSelectedChannel()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        StoreCalibration()
        SaveSCF(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        StoreCalibration()
        SaveSCF(True)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub HelpPolyCalibToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpPolyCalibToolStripMenuItem.Click
        Try
            If File.Exists(Application.StartupPath & "\PolycalbHelp.chm") Then
                Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace)
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": HelpPolyCalibToolStripMenuItem_Click exception: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Loading a record"

    ''' <summary>
    ''' Empties both lists and forgets what was loaded, so nothing is saved until a new load.
    ''' </summary>
    Public Sub ClearAll()
        Try
            CalibrateChannelsListview.Items.Clear()
            CalibratedChannelsListView.Items.Clear()
            Check_Flag = False
            CRC_Flag = False
            BRecordLoaded = False
            Numberofanalogchannels = 0
            Array.Clear(Processedindexbuffer, 0, Processedindexbuffer.Length)
            Array.Clear(Buffoffset, 0, Buffoffset.Length)
            Array.Clear(Tempdcb, 0, Tempdcb.Length)
            Array.Clear(Temptrms, 0, Temptrms.Length)
            Array.Clear(Temphd, 0, Temphd.Length)
            Array.Clear(Tempsignalinput, 0, Tempsignalinput.Length)
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": ClearAll exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the SCF selItem, then the header of the record file X01Rec. The header is the first
    ''' seven 16-bit words of the file: number of header scans, line frequency in Hz, year - 1980,
    ''' day of year (1 = 1 January, 0 = none), hour, minute, second. The rest of the
    ''' Numheaderscans scans of ccnt words is not read.
    ''' </summary>
    Public Sub OnScfFileOpen()
        Dim i, j, k As Integer
        Dim header(6) As UShort
        Try
            If Not ReadScf(selItem) Then Exit Sub

            Using reader As New BinaryReader(New FileStream(X01Rec, FileMode.Open, FileAccess.Read))
                For k = 0 To 6
                    header(k) = reader.ReadUInt16
                Next
            End Using
            Numheaderscans = header(0)
            Hertz = header(1)
            Yr = header(2)
            DayofYear = header(3)
            Hours = header(4)
            Minutes = header(5)
            Sec = header(6)
            Thetime.theDOSstring = File.GetLastWriteTime(X01Rec).ToString(format)
            record_name = X01Rec

            ' j numbers the active analog channels; Buffoffset(j) is the channel's word in a scan,
            ' its place in the SCF's channel table.
            j = -1
            For i = 0 To dataDescriptor.o_data.ccnt - 1
                If dataDescriptor.sigrec(i).flags = SIGREC_FLAG.SIGF_ACTIVE Then
                    j = j + 1
                    Channelinsigrec(j) = i
                    Buffoffset(j) = Array.IndexOf(dataDescriptor.o_data.chan, dataDescriptor.sigrec(i).chanl, 0, dataDescriptor.o_data.ccnt)
                    Processedindexbuffer(j) = 0
                    For k = 0 To 8
                        Graphchannellabel(j, k) = dataDescriptor.sigrec(i).glable(k)
                    Next
                    For k = 0 To 9
                        Tempgraphunits(j, k) = dataDescriptor.sigrec(i).vdata.asets.gunits(k)
                    Next
                    Tempcalib(j) = dataDescriptor.sigrec(i).vdata.asets.calib
                    Tempsecondarycalib(j) = dataDescriptor.sigrec(i).vdata.asets.secondary
                    Tempprimary(j) = dataDescriptor.sigrec(i).vdata.asets.primary
                    Tempsecondary(j) = dataDescriptor.sigrec(i).vdata.asets.second
                    Tempsignalinput(j) = 0
                End If
            Next
            Numberofanalogchannels = j + 1
            Check_Flag = True
            BRecordLoaded = True
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": OnScfFileOpen exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The analysis starts at the first scan after the header.
    ''' </summary>
    Public Sub OnSetStartTime()
        Startscan = 1
    End Sub

    Public Sub AddItemToCalibrateChannelsListview(ByVal lvItem As ListViewItem)
        CalibrateChannelsListview.Items.Add(lvItem)
    End Sub

#End Region

#Region "Calibrating and saving"

    ''' <summary>
    ''' Shows ACDCDialog for the selected channel. OK keeps the new factor and units for the
    ''' channel and lists it as calibrated; Cancel takes it off that list.
    ''' </summary>
    Public Sub CalibrateSelectedChannel()
        Dim j, k As Integer
        Try
            If CalibrateChannelsListview.SelectedIndices.Count = 0 Then
                MessageBox.Show("Please select a channel to calibrate", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            j = CalibrateChannelsListview.SelectedIndices(0)
            ctxt = CalibrateChannelsListview.SelectedItems(0).Text
            CC.Buff_offset = Buffoffset(j)
            CC.Primary = Tempprimary(j)
            CC.Secondary = Tempsecondary(j)
            ' The channel decides AC or DC, as in CalibrateChannelsOnInIt.
            dr = CC.Primary And 32768
            ar = Not dr

            Using dialog As New ACDCDialog
                dialog.ShowDialog()
            End Using
            ' OK hides the dialog without closing it; Mono then leaves this form disabled.
            Me.Enabled = True

            If CC.ok_button Then
                Processedindexbuffer(j) = -1
                Tempsignalinput(j) = CDbl(stxt)
                Tempcalib(j) = CC.Calib
                Tempsecondarycalib(j) = CC.Secondarycalib
                Tempdcb(j) = CC.Dcbias / 16
                Temphd(j) = CC.Distortion
                For k = 0 To 9
                    Tempgraphunits(j, k) = If(k < gtxt.Length, gtxt.Chars(k), ChrW(0))
                Next
            Else
                Processedindexbuffer(j) = 0
            End If
            CalibratedChannelsListView.Items.Clear()
            DisplayCalibInProcessListBox()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": CalibrateSelectedChannel exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Puts each calibrated channel's factors and units into its sigrec, so that the SCF written
    ''' holds them. The units also go into WriteData, from which WriteScf writes them.
    ''' </summary>
    Public Sub StoreCalibration()
        Dim i, j, k As Integer
        Try
            For j = 0 To Numberofanalogchannels - 1
                If Processedindexbuffer(j) = -1 Then
                    i = Channelinsigrec(j)
                    dataDescriptor.sigrec(i).vdata.asets.calib = CSng(Tempcalib(j))
                    dataDescriptor.sigrec(i).vdata.asets.secondary = CSng(Tempsecondarycalib(j))
                    For k = 0 To 9
                        dataDescriptor.sigrec(i).vdata.asets.gunits(k) = Tempgraphunits(j, k)
                        WriteData.sigrec(i).vdata.asets.gunits(k) = CByte(AscW(Tempgraphunits(j, k)) And &HFF)
                    Next
                End If
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": StoreCalibration exception: " & ex.Message)
        End Try
    End Sub

#End Region

End Class
