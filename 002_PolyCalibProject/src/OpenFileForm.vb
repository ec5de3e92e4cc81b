' Lets the user pick a folder, lists its .scf configuration files, and for the clicked one lists
' the recorder files that share its base name, picking the first by default. The chosen pair is
' kept in the shared fields selItem and X01Rec, which the OK handler reads. OK hides the form,
' runs the main form's load steps in order while advancing its progress bar, then rewrites the
' main form title with both file names and a header time. Errors from every handler are written to
' the shared log writer sw.
Imports System.IO
Public Class OpenFileForm

#Region "OnForm_MouseClick"


    Private Sub AllFileListbox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AllFileListbox.MouseClick
        Dim DirectoryFiles As String()
        Dim selX01Rec As String
        Try
            If e Is Nothing Then
                Return
            End If
            Dim s As Integer
            RecNameTxtBox.Text = ""
            RecordnameListBox.Items.Clear()
            ' The base name becomes the search prefix, e.g. "C:\d\run1.scf" gives "run1" and the
            ' pattern "run1*.x0?", which finds files such as run1.x01 in the same folder.
            selX01Rec = System.IO.Path.GetFileNameWithoutExtension(AllFileListbox.SelectedItem)

            DirectoryFiles = Directory.GetFiles(Path.GetDirectoryName(AllFileListbox.SelectedItem), selX01Rec & "*.x0?")
            ' After this warning the loop adds nothing, so control goes to the Else branch below.
            If DirectoryFiles.Length = 0 Then
                MessageBox.Show("There are no Recorder Files," + "Please choose a different file or choose a different folder ", "Calib Windows Application", _
          MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            For s = 0 To DirectoryFiles.Length - 1
                RecordnameListBox.Items.Add(DirectoryFiles(s))
            Next
            If RecordnameListBox.Items.Count > 0 Then
                ' Selecting index 0 makes SelectedItem non-null so the recorder and config boxes
                ' can be filled at once.
                RecordnameListBox.SelectedIndices.Add(0)

                RecNameTxtBox.Text = RecordnameListBox.SelectedItem
                ConfigFileTxtBox.Text = AllFileListbox.SelectedItem
            Else
                ' A cleared selItem makes the OK handler refuse; X01Rec gets the empty text set at
                ' the top of this handler.
                selItem = Nothing
                X01Rec = RecNameTxtBox.Text
                Return
            End If


            ' With no recorder file both were cleared above, so OK refuses. The OK button relies
            ' on selItem for its check.
            selItem = AllFileListbox.SelectedItem
            X01Rec = RecNameTxtBox.Text
        Catch ex As Exception
            ' Failures are only logged, so the lists may be left half filled without the user
            ' being told.
            sw.WriteLine(Now.ToString + ": AllFileListbox_MouseClick Exception" + ex.Message)
        End Try

    End Sub

#End Region
 
#Region "OnForm_Click"

    Private Sub SearchFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchFolderButton.Click
        Dim AllFileswithpath As String()
        Dim s As Integer
        Try
            ' The list is cleared before the dialog, so backing out leaves it empty.
            AllFileListbox.Items.Clear()

            FolderBrowser.ShowDialog()
            If FolderBrowser.SelectedPath = "" Then
                Exit Sub
            End If
            ' Only .scf files directly in the chosen folder are listed, not those in subfolders.
            AllFileswithpath = Directory.GetFiles(FolderBrowser.SelectedPath, "*.scf")

            If AllFileswithpath.Length = 0 Then
                MessageBox.Show("Please select the correct path, " + "where files exist", "Calib Windows Application", _
                   MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


            For s = 0 To AllFileswithpath.Length - 1
                AllFileListbox.Items.Add(AllFileswithpath(s))
            Next
        Catch ex As Exception
            sw.WriteLine(Now.ToString + ": SearchFolderButton_Click Exception" + ex.Message)
        End Try
    End Sub

    Private Sub FileOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOKButton.Click

        Dim NewDate As Date
        Dim datestr As String
        Try
            ' ClearAll runs before the selection check, so a refused OK still clears the main
            ' form.
            PolyCalibMainFrm.ClearAll()
            If selItem Is Nothing = True Then
                MessageBox.Show("Please Select Scf,Recorder  file", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Else

                Me.Hide()

                PolyCalibMainFrm.DataLoadProgressBar.Visible = True
                PolyCalibMainFrm.DataLoadProgressBar.Value = 10
                ' The scf load, start-time setup and channel calibration run in this fixed order,
                ' with the progress bar at 10, 35 and 50.
                PolyCalibMainFrm.OnScfFileOpen()
                PolyCalibMainFrm.DataLoadProgressBar.Value = 35
                PolyCalibMainFrm.OnSetStartTime()
                PolyCalibMainFrm.DataLoadProgressBar.Value = 50
                CalibrateChannelsOnInIt()
                Me.Close()
                If PolyCalibMainFrm.Text.Contains("(") Then
                    ' Drops any earlier "(...)" suffix so repeated opens don't stack, e.g.
                    ' "PolyCalib (a.scf ...)" becomes "PolyCalib ".
                    PolyCalibMainFrm.Text = Split(PolyCalibMainFrm.Text, "(")(0)
                End If
                Dim y As Integer = Convert.ToInt32(Yr)
                ' Yr counts years from 1980, e.g. Yr = 24 gives 2004.
                y = y + 1980
                NewDate = New Date(y, 1, 1)
                ' A zero day number takes the time string from Thetime instead of building a date.
                If DayofYear = 0 Then
                    datestr = Thetime.theDOSstring
                    HeadTime = datestr
                    DayofYear = 0
                Else
                    ' DayofYear is 1-based, e.g. 32 in 2004 gives February 1; DayofYear is reset
                    ' to 0 in both branches.
                    datestr = NewDate.AddDays(DayofYear - 1).ToString(timeformat)
                    HeadTime = datestr & "  " & Hours.ToString & ":" & Minutes.ToString & ":" & Sec.ToString
                    DayofYear = 0
                End If
                ' The title gets the scf name, the recorder name and HeadTime, e.g. "PolyCalib
                ' (run1.scf   run1.x01   ...)".
                PolyCalibMainFrm.Text = (PolyCalibMainFrm.Text.Trim & " (" & Path.GetFileName(selItem) & "   " & Path.GetFileName(X01Rec) & "   " & HeadTime & ")")
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString + ": FileOKButton_Click Exception" + ex.Message)
        End Try
    End Sub
 
    Private Sub Filecancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filecancel.Click

        Try
            ' Cancel closes without touching selItem or X01Rec.
            Me.Close()
        Catch ex As Exception
            sw.WriteLine(Now.ToString + ": Filecancel_Click Exception" + ex.Message)
        End Try

    End Sub

#End Region
 
#Region "OnListBoxClick"
  
    Private Sub RecordnameListBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RecordnameListBox.MouseClick
        Try


            ' Changes only the recorder choice; selItem keeps the configuration file picked in the
            ' other list.
            RecNameTxtBox.Text = RecordnameListBox.SelectedItem
            X01Rec = RecNameTxtBox.Text
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": RecordnameListBox_MouseClick exception: " & ex.Message)
        End Try

    End Sub


#End Region
 
End Class
