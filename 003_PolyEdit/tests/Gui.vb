Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Runs form work on one long-lived UI thread (the program's default form instances are per
''' thread), with a time limit, and answers modal dialogs from a timer.
''' </summary>
Module Gui
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread

    Public Sub Run(action As Action, Optional seconds As Integer = 60)
        If UiThread Is Nothing Then
            ' The program puts its log (and clears its old logs) in %tmp%: keep it in a folder of our own.
            Dim logDir = Path.Combine(Path.GetTempPath(), "polyedit-log")
            Directory.CreateDirectory(logDir)
            Environment.SetEnvironmentVariable("tmp", logDir)
            ' Mono's file dialog falls back to the desktop when the folder it last used is gone.
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Path.GetTempPath())
            UiThread = New Thread(Sub()
                                      For Each a In Work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub)
            UiThread.IsBackground = True
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim(False)
        Work.Add(Sub()
                     Try
                         action()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(TimeSpan.FromSeconds(seconds)) Then Throw New TimeoutException("UI work did not finish")
        If failure IsNot Nothing Then Throw New Exception("UI work failed", failure)
    End Sub

    ''' <summary>The main form as the program reaches it: its default instance on this thread.</summary>
    Public Function MainForm() As PolyEdit.PolyEditMainFrm
        Return PolyEdit.My.MyProject.Forms.PolyEditMainFrm
    End Function

    ''' <summary>
    ''' While body runs, each modal form that opens (dialog or message box) is handed to answer,
    ''' which must close it. Returns the captions of the forms seen.
    ''' </summary>
    Public Function Answering(answer As Action(Of Form), body As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal AndAlso f.Visible AndAlso handled.Add(f) Then
                                           seen.Add(f.Text & ": " & TextOf(f))
                                           Dim target = f
                                           ' Posted, so that a dialog opened by the answer gets a timer of its own.
                                           f.BeginInvoke(New Action(Sub() answer(target)))
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    Public Function TextOf(f As Control) As String
        ' Mono's message box draws its text, keeping it in a field rather than a label.
        Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If msg IsNot Nothing Then Return CStr(msg.GetValue(f))
        Return String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text))
    End Function

    ''' <summary>Clicks the button with the given text on a message box or dialog.</summary>
    Public Sub Press(f As Form, text As String)
        For Each c In All(f)
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then CType(c, Button).PerformClick() : Return
        Next
        f.Close()
    End Sub

    ''' <summary>Answers a file dialog with a full path, as a user types it.</summary>
    Public Sub ChooseFile(f As Form, fileName As String)
        Dim box = All(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        box.Text = fileName
        Dim ok = All(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save")
        ok.PerformClick()
    End Sub

    Public Function All(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(All(k)))
    End Function

    ''' <summary>Raises a control's DoubleClick, as the mouse does.</summary>
    Public Sub DoubleClick(c As Control)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Types text into a box and leaves it, as the user does before pressing Apply.</summary>
    Public Sub Enter(t As TextBox, text As String)
        t.Text = text
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {EventArgs.Empty})
    End Sub

    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
        Next
    End Sub
End Module
