Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' Form1 made in process, with Chrome missing and a server on 127.0.0.1 that sends half of a 40 kB package,
' or fails the HEAD or the GET: Mono's WebClient takes a connection closed early for a complete download.
Public Class DownloadTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance gets its own random temp folder; Show points ProgramFiles and userprofile
    ''' inside it, so the form finds no installed browser and Dispose can delete everything with one
    ''' call.
    ''' </summary>
    Private ReadOnly _machine As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    ''' <summary>
    ''' The GET handler blocks on this after writing half the body, which holds the download at 50
    ''' %; Dispose sets it, and without that the handler's pool thread would wait forever.
    ''' </summary>
    Private ReadOnly _release As New ManualResetEvent(False)
    Private _server As Server
    Private _form As Form

    Private Sub Show(failing As String, done As Func(Of Boolean))
        ' failing names the HTTP method that is answered with status 500; with an empty string no
        ' request fails.
        _server = New Server(
            Sub(context)
                ' Every response announces 40960 bytes, so the form's total reads 40 kB even when
                ' fewer bytes follow.
                context.Response.ContentLength64 = 40960
                If context.Request.HttpMethod = failing Then context.Response.StatusCode = 500
                ' HEAD requests, and every request in a failing test, end with headers only; with
                ' failing = "HEAD" the GET still closes empty, with status 200.
                If context.Request.HttpMethod = "HEAD" OrElse failing <> "" Then
                    context.Response.Close()
                    Return
                End If
                ' New Byte(20479) holds 20480 zero bytes, half of 40960, which the form is
                ' expected to show as "20 kB of 40 kB (50 %)".
                context.Response.OutputStream.Write(New Byte(20479) {}, 0, 20480)
                _release.WaitOne()
                context.Response.Abort()
            End Sub)
        Environment.SetEnvironmentVariable("ProgramFiles", IO.Directory.CreateDirectory(IO.Path.Combine(_machine, "ProgramFiles")).FullName)
        Environment.SetEnvironmentVariable("userprofile", IO.Directory.CreateDirectory(IO.Path.Combine(_machine, "userprofile")).FullName)
        Environment.SetEnvironmentVariable("DlHost", _server.Url.TrimEnd("/"c))
        ' The invariant culture fixes the number format of the status texts that are asserted.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        ' Callbacks posted to this context run on the test thread inside Pump's DoEvents calls.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        _form = New CS.Form1
        _form.Show()
        Pump(done)
    End Sub

    Private Shared Sub Pump(done As Func(Of Boolean))
        Dim deadline = Now.AddSeconds(30)
        ' A 30 s deadline stops a condition that never holds from hanging the run; the caller's
        ' Assert then reports it.
        Do Until done() OrElse Now > deadline
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    <Fact>
    Public Sub TheDownloadShowsItsProgressAndClosingTheFormCancelsIt()
        Dim status As Control = Nothing, bar As ProgressBar = Nothing
        Show("", Function()
                        ' The controls are looked up on every poll, and the last ones found stay
                        ' in bar and status for the asserts.
                        bar = _form.Controls("ProgressBar1")
                        status = _form.Controls("lbl_DownloadStatus")
                        Return bar.Value = 50
                    End Function)
        Assert.True(bar.Visible)
        Assert.Equal("20 kB of 40 kB (50 %)", status.Text)
        ' Closing happens while the server is still holding the download at half.
        _form.Close()
        Pump(Function() status.Text = "Download cancelled")
        Assert.Equal("Download cancelled", status.Text)
        Assert.Empty(IO.Directory.GetFileSystemEntries(IO.Path.Combine(_machine, "ProgramFiles")))
    End Sub

    <Theory>
    <InlineData("HEAD")>
    <InlineData("GET")>
    Public Sub AFailedDownloadSaysSomethingWentWrongAndCanBeStartedAgain(failing As String)
        Dim status As Control = Nothing
        Show(failing, Function()
                       status = _form.Controls("lbl_DownloadStatus")
                       Return status.Text = "Something went wrong"
                   End Function)
        Assert.Equal("Something went wrong", status.Text)
        Assert.True(_form.Controls("btn_StartDownload").Visible AndAlso _form.Controls("btn_StartDownload").Enabled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Close()
        ' Releasing the blocked handler before disposing lets its thread end; the environment
        ' variables are then removed so no other test in the process sees them.
        _release.Set()
        _server.Dispose()
        IO.Directory.Delete(_machine, True)
        For Each name In {"ProgramFiles", "userprofile", "DlHost"}
            Environment.SetEnvironmentVariable(name, Nothing)
        Next
    End Sub
End Class
