Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading.Tasks
Imports TestSupport
Imports Xunit

''' <summary>
''' UI tests for the POP3 demo window. Each test drives FormMain on the UI thread through Ui.Run.
''' xUnit builds a new instance of the class for every test, so the constructor makes sure the trial
''' key is in place before each one.
''' </summary>
Public Class Pop3DemoTests
    Public Sub New()
        TrialKey.Ensure()
    End Sub

    ''' <summary>
    ''' The form is shown before its boxes are filled so that its controls exist when Ui.Find looks
    ''' them up. The server box is left alone; ListsTheHeaders checks that it reads "localhost" by
    ''' default.
    ''' </summary>
    Private Shared Function Open() As FormMain
        Dim form As New FormMain()
        form.Show()
        Ui.Find(Of TextBox)(form, "textBoxPop3User").Text = User
        Ui.Find(Of TextBox)(form, "textBoxPop3Password").Text = "secret"
        Return form
    End Function

    ''' <summary>
    ''' The status label is the only completion signal the helpers use, and it must match exactly,
    ''' so a job that ends with any other text keeps this waiting.
    ''' </summary>
    Private Shared Sub WaitForStatus(form As FormMain, status As String)
        Ui.WaitUntil(Function() Ui.Find(Of Label)(form, "labelStatus").Text = status)
    End Sub

    ' Clicks "Get List of Messages" and waits for the list.
    Private Shared Function List(form As FormMain, newerFirst As Boolean) As ListView
        ' The order box is set before the click because the job reads it when it starts.
        Ui.Find(Of CheckBox)(form, "checkBoxNewerFirst").Checked = newerFirst
        Ui.Find(Of Button)(form, "buttonGetMailList").PerformClick()
        WaitForStatus(form, "Completed successfully")
        Return Ui.Find(Of ListView)(form, "listViewMsgs")
    End Function

    ' Waits for the "View Message" window that the download opens.
    Private Shared Function ShownViewer() As Form
        ' The viewer is captured inside the polled lambda. A FormViewMsg only counts once it is
        ' Visible, so a window that exists but is not yet shown does not end the wait.
        Dim viewer As Form = Nothing
        Ui.WaitUntil(Function()
                         viewer = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is FormViewMsg AndAlso f.Visible)
                         Return viewer IsNot Nothing
                     End Function)
        Return viewer
    End Function

    ' Activates the first row, as a double-click does.
    Private Shared Sub Activate(view As ListView)
        ' ListView.OnItemActivate is protected, so it is called through reflection. It raises
        ' ItemActivate for the current selection without a real mouse event, which is why the row
        ' must be selected first.
        view.Items(0).Selected = True
        GetType(ListView).GetMethod("OnItemActivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs once for each list order.
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub ListsTheHeaders(newerFirst As Boolean)
        Ui.Run(
            Sub()
                Fill(Message("Older"), Message("Newer", "notes.txt"))
                Using form As FormMain = Open()
                    ' Sub-item 3 holds the subject, so reversing the order must reverse the
                    ' subjects.
                    Dim rows = List(form, newerFirst).Items.Cast(Of ListViewItem)().ToArray()
                    Assert.Equal(If(newerFirst, {"Newer", "Older"}, {"Older", "Newer"}), rows.Select(Function(r) r.SubItems(3).Text))
                    ' The state image follows the message that has an attachment. With newerFirst
                    ' True, row 0 is "Newer", which carries notes.txt, so the result is {0, -1};
                    ' with False it is {-1, 0}.
                    Assert.Equal(If(newerFirst, {0, -1}, {-1, 0}), rows.Select(Function(r) r.StateImageIndex))
                    Dim row As ListViewItem = rows(0)
                    ' Sub-items 1 and 2 hold the sender and recipient of the first row.
                    Assert.Equal({"""Ann"" <ann@security.test>", User}, {row.SubItems(1).Text, row.SubItems(2).Text})
                    ' The date column shows the header time converted to local time with the
                    ' default format, so the expectation is built the same way and passes in any
                    ' time zone.
                    Assert.Equal(New DateTime(2026, 12, 1, 10, 0, 0, DateTimeKind.Utc).ToLocalTime().ToString(), row.SubItems(4).Text)
                    ' The size is checked only as a range, so the exact byte count of the stored
                    ' message does not matter.
                    Assert.InRange(Integer.Parse(row.SubItems(5).Text), 200, 2000)
                    Assert.Equal("localhost", Ui.Find(Of TextBox)(form, "textBoxPop3Server").Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheWholeMessage()
        Ui.Run(
            Sub()
                Fill(Message("Older"), Message("Newer", "notes.txt"))
                Using form As FormMain = Open()
                    ' With newer-first order, activating row 0 downloads "Newer", the message with
                    ' the attachment.
                    Activate(List(form, True))
                    Dim viewer As Form = ShownViewer()
                    ' The texts are read before the viewer closes. The assertion comes after Close
                    ' so that a failing check does not leave the window open.
                    Dim shown = {"textBoxFrom", "textBoxSubject", "textBoxBody", "textBoxAttachments"}.Select(Function(n) Ui.Find(Of TextBox)(viewer, n).Text).ToArray()
                    ' The viewer is opened from the worker thread, so it is closed through Invoke
                    ' on its own thread.
                    viewer.Invoke(New MethodInvoker(AddressOf viewer.Close))
                    ' The attachment box lists each file name followed by "; ".
                    Assert.Equal({"""Ann"" <ann@security.test>", "Newer", "Body of Newer", "notes.txt; "}, shown)
                    ' Waits until the download job reports completion before the Using block
                    ' disposes the form.
                    WaitForStatus(form, "Completed successfully")
                End Using
            End Sub)
    End Sub

    ' The progress handlers set the status label directly, so the events must come on the form's thread.
    <Fact>
    Public Sub ProgressReachesTheStatusOnTheFormsThread()
        Ui.Run(
            Sub()
                Fill(Message("Only", "notes.txt"))
                ' This setting is process-wide, and it makes any touch of a control from a thread
                ' other than its creator throw. The test passes only if Ui.Messages stays empty.
                Control.CheckForIllegalCrossThreadCalls = True
                Try
                    Using form As FormMain = Open()
                        Dim view = List(form, False)
                        ' The viewer is opened from the worker thread, so the check ends with the download.
                        Dim status = Ui.Find(Of Label)(form, "labelStatus")
                        ' The handler runs on every status change and turns the check back on for
                        ' any other text, so only the final status disables it.
                        AddHandler status.TextChanged, Sub() Control.CheckForIllegalCrossThreadCalls = status.Text <> "Completed successfully"
                        Activate(view)
                        Dim viewer As Form = ShownViewer()
                        viewer.Invoke(New MethodInvoker(AddressOf viewer.Close))
                        Assert.Empty(Ui.Messages)
                    End Using
                Finally
                    ' Resets the process-wide flag even when an assertion fails, so later tests
                    ' are not affected.
                    Control.CheckForIllegalCrossThreadCalls = False
                End Try
            End Sub)
    End Sub

    ' Runs the program on this server and account; work starts a job and closes the window during
    ' it. The program must end without a message box.
    Private Shared Sub EndsWithoutABox(server As String, work As Action(Of FormMain))
        Ui.Run(Sub()
                   ' RunMain starts the program's Main and hands the created form to the callback.
                   ' False means the program was still running when the wait gave up.
                   Assert.True(Ui.RunMain(Of FormMain)(AddressOf FormMain.Main,
                                                       Sub(form)
                                                           Ui.Find(Of TextBox)(form, "textBoxPop3Server").Text = server
                                                           Ui.Find(Of TextBox)(form, "textBoxPop3User").Text = User
                                                           Ui.Find(Of TextBox)(form, "textBoxPop3Password").Text = "secret"
                                                           work(form)
                                                       End Sub), "The program did not end.")
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    ' The window is closed while the header list (TOP) or the message (RETR) is downloading.
    <Theory, InlineData("TOP"), InlineData("RETR")>
    Public Sub ClosingTheWindowDuringADownloadEndsTheProgram(command As String)
        Fill(Message("Only"))
        ' Passes POP3 on to the mail host and goes silent once the program sends the command.
        Dim proxy As New TcpListener(IPAddress.Parse("127.0.0.4"), 110)
        proxy.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        proxy.Start()
        Dim reached As Boolean = False
        Dim done As New Threading.ManualResetEvent(False)
        ' Loops over connections, each with a new host connection. Host-to-client bytes are copied
        ' asynchronously, while client lines are forwarded one at a time so that the command can
        ' be spotted.
        Task.Run(Sub()
                     While True
                         Using client = proxy.AcceptTcpClient(), host As New TcpClient("127.0.0.1", 110), reader As New StreamReader(client.GetStream())
                             host.GetStream().CopyToAsync(client.GetStream())
                             Dim line = reader.ReadLine()
                             ' In the RETR case, TOP lines pass through, so the list can complete
                             ' before the download stalls.
                             While line IsNot Nothing AndAlso Not line.StartsWith(command)
                                 Dim bytes = Text.Encoding.ASCII.GetBytes(line & vbCrLf)
                                 host.GetStream().Write(bytes, 0, bytes.Length)
                                 line = reader.ReadLine()
                             End While
                             ' The command line is never forwarded, so the program waits for a
                             ' reply that never comes. The thread then blocks on done and keeps
                             ' both connections open. If the client hangs up first, reached stays
                             ' False and the loop accepts the next connection.
                             reached = line IsNot Nothing
                             If reached Then done.WaitOne()
                         End Using
                     End While
                 End Sub)
        Try
            EndsWithoutABox("127.0.0.4",
                            Sub(form)
                                ' For TOP the list cannot complete, so the click is not followed
                                ' by a wait for status.
                                If command = "TOP" Then
                                    Ui.Find(Of Button)(form, "buttonGetMailList").PerformClick()
                                Else
                                    Activate(List(form, False))
                                End If
                                ' Waits, with a limit of 30, until the proxy has swallowed the
                                ' command, so the close falls inside the stalled job.
                                Ui.WaitUntil(Function() reached, 30)
                                ' The closing window stays a moment, as on a slow machine, so what the program does then shows.
                                AddHandler form.FormClosed, Sub()
                                                                ' Holds the closing form for up to 2 seconds, or
                                                                ' less once any message appears, so a box shown
                                                                ' during shutdown is caught by Assert.Empty.
                                                                Dim closeBy = DateTime.Now.AddSeconds(2)
                                                                Ui.WaitUntil(Function() Ui.Messages.Any() OrElse DateTime.Now > closeBy)
                                                            End Sub
                                form.Close()
                            End Sub)
        Finally
            ' done is set before Stop. That releases the blocked proxy thread, whose Using then
            ' closes both connections; Stop frees the port, and the next AcceptTcpClient throws,
            ' which ends the loop.
            done.Set()
            proxy.Stop()
        End Try
    End Sub

    ' The window is closed between two rows of a long list, where the fill lets clicks through.
    <Fact>
    Public Sub ClosingTheWindowWhileTheListFillsEndsTheProgram()
        ' Fifteen messages make the fill long enough to interrupt. The 1-interval timer ticks
        ' whenever the UI thread processes messages, and it closes the form on the first tick that
        ' sees at least one row.
        Fill(Enumerable.Range(1, 15).Select(Function(i) Message("Message " & i)).ToArray())
        Dim rowsAtClose As Integer = 0
        EndsWithoutABox("localhost",
                        Sub(form)
                            Dim view = Ui.Find(Of ListView)(form, "listViewMsgs")
                            Dim timer As New Timer With {.Interval = 1}
                            AddHandler timer.Tick, Sub()
                                                       If view.Items.Count = 0 Then Return
                                                       ' The timer is disposed before Close so that the
                                                       ' close happens only once.
                                                       timer.Dispose()
                                                       rowsAtClose = view.Items.Count
                                                       form.Close()
                                                   End Sub
                            timer.Start()
                            Ui.Find(Of Button)(form, "buttonGetMailList").PerformClick()
                        End Sub)
        ' A count of 0 would mean no tick saw a row, and 15 would mean the list was already
        ' complete, so only 1 to 14 proves the close came mid-fill.
        Assert.InRange(rowsAtClose, 1, 14)
    End Sub

    <Fact>
    Public Sub AbortAndCloseClosesTheForm()
        Ui.Run(
            Sub()
                Fill(Message("Only"))
                Using form As FormMain = Open()
                    List(form, False)
                    ' The form is expected to be disposed by the time PerformClick returns,
                    ' without any message.
                    Ui.Find(Of Button)(form, "buttonAbortAndClose").PerformClick()
                    Assert.True(form.IsDisposed)
                    Assert.Empty(Ui.Messages)
                End Using
            End Sub)
    End Sub
End Class
