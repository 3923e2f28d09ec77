<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs Program.Main on the test thread and drives the real form from timers, so tests
''' must run one at a time, as the assembly attribute makes them.
''' </summary>
Public Class DownloadFormTests
    ' Runs the start with a link on this thread. Once the prompt is up, does what the user
    ' does to it; each dialog that comes up is noted and answered on the X display with the
    ' next of the replies (shell commands; Return once they run out). A prompt still up
    ' after eight seconds is closed, and ClosedByItself is then False.
    Private Function Start(link As String, user As Action(Of DownloadForm), ParamArray replies As String()) As (ClosedByItself As Boolean, Dialogs As List(Of String))
        Dim form As DownloadForm = Nothing
        Dim dialogs As New List(Of String)
        Dim answered As Form = Nothing
        Dim closedByItself = True
        Dim clock = Stopwatch.StartNew()
        ' Tick events fire every 200 ms on this thread once Main's message loop is pumping,
        ' including the loops of modal dialogs.
        Using prompt As New Timer With {.Interval = 200}, answer As New Timer With {.Interval = 200}
            AddHandler prompt.Tick,
                Sub()
                    ' The first tick finds the prompt, and Single throws unless exactly one is
                    ' open; the user action runs only that once.
                    If form Is Nothing Then
                        form = Application.OpenForms.OfType(Of DownloadForm).Single()
                        user(form)
                    ElseIf clock.ElapsedMilliseconds > 8000 Then
                        closedByItself = False
                        form.Close()
                    End If
                End Sub
            AddHandler answer.Tick,
                Sub()
                    ' The last open form that is not the prompt is taken as the newest dialog;
                    ' remembering it in answered keeps a dialog still closing from getting a
                    ' second reply.
                    Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) Not TypeOf f Is DownloadForm)
                    If dialog Is Nothing OrElse dialog Is answered Then Return
                    answered = dialog
                    dialogs.Add(dialog.Text)
                    ' With replies Typed(path) and "xdotool key Return", the first dialog gets the
                    ' typed path, the second Return, and any third the default Return.
                    Dim reply = If(dialogs.Count <= replies.Length, replies(dialogs.Count - 1), "xdotool key Return")
                    ' The reply is wrapped in double quotes for sh -c, so a reply must not contain
                    ' any itself.
                    Process.Start("sh", "-c """ & reply & """").WaitForExit()
                End Sub
            prompt.Start()
            answer.Start()
            ' Main returns only when the prompt closes, and only then are the timers disposed.
            Program.Main({link})
        End Using
        Return (closedByItself, dialogs)
    End Function

    ' Serves the body once on a free port of 127.0.0.1, with its length or chunked, in pieces
    ' of 1000 bytes a pause apart; the task ends when all is sent or the client has left.
    Private Function Serve(body As Byte(), chunked As Boolean, pause As Integer) As (Link As String, Sent As Task)
        ' Binding port 0 lets the system pick a free port, which is released so the HttpListener
        ' can claim it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim prefix = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim sent = Task.Run(
            Sub()
                ' Only one request is ever answered, so each link serves a single download.
                Dim response = listener.GetContext().Response
                response.SendChunked = chunked
                ' With a declared length the client knows the total from the start; chunked sends
                ' none.
                If Not chunked Then response.ContentLength64 = body.Length
                ' A write to a client that has gone throws, and catching it lets the task end
                ' normally rather than faulted.
                Try
                    ' For 20000 bytes and a pause of 100, that is 20 writes taking about two
                    ' seconds.
                    For i = 0 To body.Length - 1 Step 1000
                        response.OutputStream.Write(body, i, Math.Min(1000, body.Length - i))
                        Threading.Thread.Sleep(pause)
                    Next
                    response.Close()
                Catch ex As Exception
                End Try
            End Sub)
        Return (prefix & "fichier.bin", sent)
    End Function

    Private Shared Function Typed(path As String) As String
        ' Used as the reply to the save dialog: types the path into its name field, then confirms
        ' with Return.
        Return "xdotool type --delay 20 " & path & "; xdotool key Return"
    End Function

    Private Shared Function NewPath() As String
        ' A name of 32 hex digits under the temp folder, not yet present on disk.
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    End Function

    Private Shared Function Body(length As Integer) As Byte()
        Dim bytes(length - 1) As Byte
        ' Seeding with the length makes the same length give the same bytes on every run.
        Call New Random(length).NextBytes(bytes)
        Return bytes
    End Function

    <Fact>
    Public Sub StartFillsTheLabelsAndAnnulerClosesThePrompt()
        Dim labels As String() = Nothing
        Dim visibleAfterAnnuler = True
        Start("http://127.0.0.1:8000/dossier/rapport.pdf",
            Sub(f)
                labels = {f.FileNameLabel.Text, f.FileURLLabel.Text, f.FileTypeLabel.Text}
                ' The labels are read before the click, and the form must be hidden right after
                ' it.
                f.CancelFileButton.PerformClick()
                visibleAfterAnnuler = f.Visible
            End Sub)
        ' Each label keeps its own prefix, with Main's value appended to it.
        Assert.Equal({"Nom du fichier : rapport.pdf", "Emplacement du fichier : http://127.0.0.1:8000/dossier/rapport.pdf", "Type de fichier : .pdf"}, labels)
        Assert.False(visibleAfterAnnuler)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SaveWritesTheServedFileAndClosesThePrompt(chunked As Boolean)
        Dim served = Body(200000)
        Dim server = Serve(served, chunked, 0)
        Dim path = NewPath()
        Dim form As DownloadForm = Nothing
        Dim run = Start(server.Link,
            Sub(f)
                form = f
                f.SaveFileButton.PerformClick()
            End Sub, Typed(path))
        ' The form closed itself after saving, well before the eight-second limit.
        Assert.True(run.ClosedByItself)
        ' Only the save dialog appeared; an error box would add a second one.
        Assert.Single(run.Dialogs)
        Assert.Equal(served, IO.File.ReadAllBytes(path))
        ' Without a length, Mono's WebClient gives the total only in its last report.
        Assert.Equal(100, form.ProgressBar1.Value)
    End Sub

    <Fact>
    Public Sub ProgressWithAnUnknownTotalLeavesTheBarAlone()
        ' Mono drops what a handler throws when WebClient posts it, so this one is called directly.
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Built through the non-public constructor: 0 percent, no user state, 1000 bytes received
        ' and a total of -1.
        Dim unknownTotal = Activator.CreateInstance(GetType(Net.DownloadProgressChangedEventArgs), flags, Nothing, {0, Nothing, 1000L, -1L}, Nothing)
        Using form As New DownloadForm
            GetType(DownloadForm).GetMethod("DownloadClient_ProgressChanged", flags).Invoke(form, {Nothing, unknownTotal})
            Assert.Equal(0, form.ProgressBar1.Value)
        End Using
    End Sub

    <Fact>
    Public Sub BadLinkIsReportedInAMessageBox()
        Dim path = NewPath()
        Dim escaped As Exception = Nothing
        ' The save dialog gets the typed path and the error box gets Return; Annuler then closes
        ' the prompt, which stays open after the error.
        Dim run = Start("pas une adresse",
            Sub(f)
                escaped = Record.Exception(Sub() f.SaveFileButton.PerformClick())
                f.CancelFileButton.PerformClick()
            End Sub, Typed(path), "xdotool key Return")
        Assert.Null(escaped)
        Assert.Equal(2, run.Dialogs.Count)
        Assert.Equal("Téléchargement du fichier impossible", run.Dialogs(1))
        Assert.False(IO.File.Exists(path))
    End Sub

    <Fact>
    Public Sub AnnulerStopsTheDownload()
        Dim served = Body(20000)
        ' Twenty pieces 100 ms apart leave about two seconds in which to click Annuler
        ' mid-download.
        Dim server = Serve(served, False, 100)
        Dim path = NewPath()
        Dim visibleAfterAnnuler = True
        Start(server.Link,
            Sub(f)
                f.SaveFileButton.PerformClick()
                ' Waits up to five seconds for the first bytes to reach the disk, so the cancel
                ' lands during the transfer.
                Threading.SpinWait.SpinUntil(Function() IO.File.Exists(path) AndAlso New IO.FileInfo(path).Length > 0, 5000)
                f.CancelFileButton.PerformClick()
                visibleAfterAnnuler = f.Visible
            End Sub, Typed(path))
        Assert.False(visibleAfterAnnuler)
        ' Gives the server time to finish or see the client leave, then half a second for the
        ' partial file to be removed.
        server.Sent.Wait(10000)
        Threading.Thread.Sleep(500)
        Assert.False(IO.File.Exists(path))
    End Sub

    <Fact>
    Public Sub FailedDownloadIsReportedAndLeavesNoFile()
        Dim path = NewPath()
        ' The download is expected to fail to connect; the failure box then takes the default
        ' Return reply.
        Dim run = Start("http://127.0.0.1:1/rapport.pdf", Sub(f) f.SaveFileButton.PerformClick(), Typed(path))
        Assert.True(run.ClosedByItself)
        Assert.Equal(2, run.Dialogs.Count)
        Assert.Equal("Téléchargement du fichier impossible", run.Dialogs(1))
        Assert.False(IO.File.Exists(path))
    End Sub

    <Fact>
    Public Sub EscapeInTheSaveDialogStartsNoDownload()
        Dim shown As Boolean() = Nothing
        ' Escape dismisses the save dialog, so nothing is fetched from this address.
        Dim run = Start("http://127.0.0.1:8000/rapport.pdf",
            Sub(f)
                f.SaveFileButton.PerformClick()
                shown = {f.SaveFileButton.Visible, f.ProgressBar1.Visible}
                ' Nothing else closes the prompt here, so Annuler ends the run.
                f.CancelFileButton.PerformClick()
            End Sub, "xdotool key Escape")
        Assert.Single(run.Dialogs)
        Assert.Equal({True, False}, shown)
    End Sub
End Class
