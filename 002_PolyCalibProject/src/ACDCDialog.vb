''' <summary>
''' Collects a channel name, an engineering-units label, a signal input value and an AC or DC
''' choice, then runs DoAnalysis with them. On load it fills its controls from the shared fields
''' ctxt, gtxt, stxt, ar and dr, so each opening shows the last accepted values, and when
''' CC.automatic_processing is set it accepts them at once. Accepting copies the controls back into
''' those fields and rejects an empty units label or a zero signal input. It then sets Saveflag,
''' calls DoAnalysis and hides the form; OK, or Enter in either text box, accepts this way.
''' Cancelling or closing removes the entry matching the main form's selected channel from its
''' calibrated list and resets the inputs, and every handler writes any exception as a timestamped
''' line through sw.
''' </summary>
Public Class ACDCDialog

#Region "Button click events set return values and closes"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  OK_Button_Click exception: " & ex.Message)
        End Try

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  Cancel_Button_Click exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the first item in CalibratedChannelsListView whose text equals the item selected in
    ''' CalibrateChannelsListview, then marks the dialog as cancelled, closes it and clears the
    ''' inputs.
    ''' </summary>
    Private Sub ACDCCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACDCCancelBtn.Click

        Try

            Dim PC As New PolyCalibMainFrm
            Dim i As Integer
            For i = 0 To PolyCalibMainFrm.CalibratedChannelsListView.Items.Count - 1
                If PolyCalibMainFrm.CalibrateChannelsListview.SelectedItems(0).Text = PolyCalibMainFrm.CalibratedChannelsListView.Items(i).Text Then
                    PolyCalibMainFrm.CalibratedChannelsListView.Items(i).Remove()
                    Exit For
                End If
            Next
            CC.cancel_button = True
            CC.ok_button = False
            Me.Close()
            Cancelreturnvalues()
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  ACDCCancelBtn_Click exception: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the form's inputs and the three CC results; assigning Nothing to Checked yields
    ''' False, and assigning 0 to Text shows "0".
    ''' </summary>
    Function Cancelreturnvalues()
        Try

            Me.ACRadiobtn.Checked = Nothing
            Me.SignalInputTxtBox.Text = 0
            CC.Dcbias = Nothing
            CC.Trms = Nothing
            CC.Distortion = Nothing
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  Cancelreturnvalues exception: " & ex.Message)
        End Try

    End Function
#End Region


    Private Sub ACDCOKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACDCOKBtn.Click
        Try
            OnAcDcok()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  ACDCOKBtn_Click exception:: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared accept path for the OK button and for automatic processing. Ref keeps the previous
    ''' units label so that an empty entry can be put back in the text box, though gtxt itself keeps
    ''' the empty value. Returning on a failed check leaves the form visible for correction.
    ''' </summary>
    Function OnAcDcok()
        Try
            Dim Ref As String = gtxt
            CC.cancel_button = False
            CC.ok_button = True
            ctxt = Me.ChannelTxtBox.Text
            gtxt = Me.GraphUnitsTxtBox.Text
            stxt = Me.SignalInputTxtBox.Text

            ' An empty signal input becomes 0, so it reaches the zero check below as a number.
            If stxt = "" Then stxt = 0
            If gtxt.Length = 0 Then
                MessageBox.Show("Enter an ENGINEERING UNITS lable", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GraphUnitsTxtBox.Text = Ref
                Return Nothing
            End If


            ' stxt is a string compared with a number, so it is converted first: "0" and "0.0"
            ' both count as zero, while text that cannot be converted throws and is only logged.
            If stxt = 0 Then
                MessageBox.Show("Enter a SIGNAL INPUT", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End If


            Saveflag = True
            ' The AC/DC choice is saved only after both checks pass; DoAnalysis reads it.
            ar = ACRadiobtn.Checked
            dr = DCRadioBtn.Checked

            DoAnalysis()
            CC.do_it_again_flag = 2
            ' Hiding rather than closing keeps FormClosed from running, so the calibrated-list
            ' entry and the CC results stay in place.
            Me.Visible = False

        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  OnAcDcok exception:: " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Runs on every real close, including the one made by the cancel button, and repeats the same
    ''' list search and reset.
    ''' </summary>
    Private Sub ACDCDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Dim i As Integer
            For i = 0 To PolyCalibMainFrm.CalibratedChannelsListView.Items.Count - 1
                If PolyCalibMainFrm.CalibrateChannelsListview.SelectedItems(0).Text = PolyCalibMainFrm.CalibratedChannelsListView.Items(i).Text Then
                    PolyCalibMainFrm.CalibratedChannelsListView.Items(i).Remove()
                    Exit For
                End If
            Next
            Cancelreturnvalues()
            CC.cancel_button = True
            CC.ok_button = False
            Me.Close()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & ":  ACDCDialog_FormClosed exception: " & ex.Message)
        End Try
    End Sub

    Private Sub ACDCDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The help file is attached only if it exists in the application's startup folder.
            If System.IO.File.Exists(Application.StartupPath & "\PolycalbHelp.chm") Then
                Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\PolycalbHelp.chm"
            End If
            ACDCOnInIt()

        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": ACDCDialog_Load exception: " & ex.Message)
        End Try

    End Sub

    Function ACDCOnInIt()
        Try
            CC.ok_button = False
            CC.cancel_button = False

            ' Restores the values accepted last time, so reopening the dialog shows them again.
            Me.ChannelTxtBox.Text = ctxt
            Me.GraphUnitsTxtBox.Text = gtxt
            Me.SignalInputTxtBox.Text = stxt

            Me.ACRadiobtn.Checked = ar
            Me.DCRadioBtn.Checked = dr

            ' Under automatic processing the restored values are accepted at once, with no user
            ' input.
            If CC.automatic_processing Then
                OnAcDcok()
            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": ACDCOnInIt exception: " & ex.Message)
        End Try

    End Function

    Private Sub SignalInputTxtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SignalInputTxtBox.KeyPress
        Try
            If e Is Nothing Then Return
            ' Codes 3 and 22 are Ctrl+C and Ctrl+V, let through so copy and paste still work.
            If Asc(e.KeyChar) = 3 Or Asc(e.KeyChar) = 22 Then
                e.Handled = False
                Return
            End If
            ' Allows digits, '.' (46), backspace (8) and Enter (13); any other key is swallowed
            ' and a message is shown.
            If Char.IsDigit(e.KeyChar) Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 13 Then
                e.Handled = False
            Else
                e.Handled = True
                MsgBox("Characters are not  allowed ")
            End If
            ' Enter repeats OnAcDcok's accept steps here, except that an empty signal input is not
            ' first turned into 0.
            If Asc(e.KeyChar) = 13 Then
                Dim Ref As String = gtxt
                CC.cancel_button = False
                CC.ok_button = True
                ctxt = Me.ChannelTxtBox.Text
                gtxt = Me.GraphUnitsTxtBox.Text
                stxt = Me.SignalInputTxtBox.Text

                If gtxt.Length = 0 Then
                    MessageBox.Show("Enter an ENGINEERING UNITS lable", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    GraphUnitsTxtBox.Text = Ref
                    Return
                End If

                If stxt = 0 Then
                    MessageBox.Show("Enter a SIGNAL INPUT", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If


                Saveflag = True
                ar = ACRadiobtn.Checked
                dr = DCRadioBtn.Checked

                DoAnalysis()
                CC.do_it_again_flag = 2
                Me.Visible = False

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": SignalInputTxtBox_KeyPress Exception" & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Enter in the units box accepts the same way; every other key is left unhandled, so any text
    ''' may be typed.
    ''' </summary>
    Private Sub GraphUnitsTxtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GraphUnitsTxtBox.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                Dim Ref As String = gtxt
                CC.cancel_button = False
                CC.ok_button = True
                ctxt = Me.ChannelTxtBox.Text
                gtxt = Me.GraphUnitsTxtBox.Text
                stxt = Me.SignalInputTxtBox.Text

                If gtxt.Length = 0 Then
                    MessageBox.Show("Enter an ENGINEERING UNITS lable", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    GraphUnitsTxtBox.Text = Ref
                    Return
                End If

                If stxt = 0 Then
                    MessageBox.Show("Enter a SIGNAL INPUT", "Calib Windows Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If


                Saveflag = True
                ar = ACRadiobtn.Checked
                dr = DCRadioBtn.Checked

                DoAnalysis()
                CC.do_it_again_flag = 2
                Me.Visible = False

            End If
        Catch ex As Exception
            sw.WriteLine(Now.ToString & ": GraphUnitsTxtBox_KeyPress exception: " & ex.Message)
        End Try


    End Sub
End Class
