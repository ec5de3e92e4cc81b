Imports System.Threading

''' <summary>
''' Runs form code on one UI thread with its own message loop, and answers the modal dialogs the
''' code opens, so that no test waits on a dialog.
''' </summary>
Friend Module Ui
    Private host As Control
    Private ReadOnly gate As New Object
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly handled As New List(Of Form)
    ''' <summary>Caption and text of each message box answered.</summary>
    Friend ReadOnly Messages As New List(Of String)

    Friend Sub Run(ByVal action As Action, Optional ByVal seconds As Integer = 60)
        SyncLock gate
            If host Is Nothing Then
                Dim ready As New ManualResetEvent(False)
                Dim t As New Thread(Sub()
                                        host = New Control()
                                        host.CreateControl()
                                        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                                        AddHandler timer.Tick, AddressOf AnswerModal
                                        timer.Start()
                                        ready.Set()
                                        Application.Run()
                                    End Sub)
                t.IsBackground = True
                t.SetApartmentState(ApartmentState.STA)
                t.Start()
                Assert.True(ready.WaitOne(seconds * 1000), "UI thread did not start")
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done = host.BeginInvoke(Sub()
                                        Try
                                            action()
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                    End Sub)
        Assert.True(done.AsyncWaitHandle.WaitOne(seconds * 1000), "UI action timed out")
        If failure IsNot Nothing Then Throw New Exception(failure.ToString())
    End Sub

    ''' <summary>Queues answers for the next modal forms, in the order they open.</summary>
    Friend Sub Expect(ByVal ParamArray handlers As Action(Of Form)())
        Messages.Clear()
        answers.Clear()
        For Each h In handlers
            answers.Enqueue(h)
        Next
    End Sub

    ''' <summary>Closes a message box after noting its caption and text (Mono keeps the text in msgbox_text).</summary>
    Friend ReadOnly CloseMessage As Action(Of Form) =
        Sub(f)
            Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(f.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(f))))
            f.Close()
        End Sub

    Private Sub AnswerModal(ByVal sender As Object, ByVal e As EventArgs)
        handled.RemoveAll(Function(f) Not f.Visible)
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f) Then
                handled.Add(f)
                Dim answer As Action(Of Form) = Sub(x)
                                                    Messages.Add("unexpected: " & x.Text)
                                                    x.Close()
                                                End Sub
                If answers.Count > 0 Then answer = answers.Dequeue()
                host.BeginInvoke(answer, f)
                Exit For
            End If
        Next
    End Sub
End Module
