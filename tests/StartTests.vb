Imports Xunit

' The program as the start command, stubs/run, starts it, in a stand-in machine folder of the test's own.
Public Class StartTests
    Implements IDisposable
    ''' <summary>
    ''' The line chrome.exe prints when started: its file name followed by the command line it got.
    ''' </summary>
    Private Const Kiosk As String = "chrome.exe https://www.signup-portal.example/signup/?utm_source=windows-app --kiosk"
    Private ReadOnly _machine As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Private ReadOnly _chrome As String = IO.Path.Combine(_machine, "ProgramFiles/Google/Chrome/Application/chrome.exe")

    ''' <summary>
    ''' Walks up from the test binary's folder until stubs/run is found, then runs it through bash
    ''' under a 180 s timeout; version is passed as the script's argument, and MACHINE tells it
    ''' which folder to use.
    ''' </summary>
    Private Function Run(Optional version As String = "") As String
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(root, "stubs/run"))
            root = IO.Path.GetDirectoryName(root)
        Loop
        Dim start As New ProcessStartInfo("timeout", "180 bash """ & IO.Path.Combine(root, "stubs/run") & """ " & version) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        start.EnvironmentVariables("MACHINE") = _machine
        Using proc = Process.Start(start)
            ' Standard error is read asynchronously while standard output is read to the end, so
            ' neither pipe can fill and stall the child.
            Dim errors = proc.StandardError.ReadToEndAsync()
            Dim output = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            ' timeout exits with 124 when it had to kill the command.
            Assert.NotEqual(124, proc.ExitCode) ' the program ended
            Return output & errors.Result
        End Using
    End Function

    Private Sub CompleteTheMsi()
        ' FileStream does not create folders, so userprofile must exist first; SetLength gives a
        ' zero-filled file of exactly that length, whatever the file held before.
        Using msi As New IO.FileStream(IO.Path.Combine(_machine, "userprofile/chromesetup.msi"), IO.FileMode.OpenOrCreate)
            msi.SetLength(96141312)
        End Using
    End Sub

    <Fact>
    Public Sub ANewEnoughChromeIsStartedInKioskModeWithNoDownload()
        ' The first run installs; the second must find that install and request nothing.
        Run()
        Dim output = Run()
        Assert.Contains(Kiosk, output)
        Assert.DoesNotContain("GET", output)
    End Sub

    <Theory>
    <InlineData(False, "GoogleChromeStandaloneEnterprise.msi")>
    <InlineData(True, "GoogleChromeStandaloneEnterprise64.msi")>
    Public Sub AMissingChromeIsDownloadedInstalledAndStarted(is64 As Boolean, msi As String)
        ' The mkdir creates the folders only in the 64-bit case; the other case leaves them
        ' absent, and the expected package name differs.
        If is64 Then ' folders of these literal names: under MONO_IOMAP, IO.Directory would split them
            IO.Directory.CreateDirectory(_machine)
            Process.Start(New ProcessStartInfo("mkdir", """c:\windows\syswow64"" ""c:\program files (x86)""") With {
                .WorkingDirectory = _machine, .UseShellExecute = False}).WaitForExit()
        End If
        Dim output = Run()
        ' The leading quote and trailing space make the whole request path match, not just a part
        ' of it.
        Assert.Contains("""GET /edgedl/chrome/install/" & msi & " ", output)
        Assert.Contains(Kiosk, output)
        Assert.True(IO.File.Exists(_chrome))
    End Sub

    <Fact>
    Public Sub AnOldChromeIsUninstalledThenTheNewOneInstalled()
        ' Run with a version argument leaves that older version installed, as the FileVersion
        ' check confirms.
        Run("85.0.4183.121")
        Assert.Equal("85.0.4183.121", FileVersionInfo.GetVersionInfo(_chrome).FileVersion)
        Dim output = Run()
        Assert.Contains("setup.exe --uninstall", output)
        Assert.Contains(Kiosk, output)
        Assert.Equal("120.0.6099.71", FileVersionInfo.GetVersionInfo(_chrome).FileVersion)
        ' The old version folder is gone, removed by its setup.exe when started with --uninstall.
        Assert.False(IO.Directory.Exists(IO.Path.Combine(_machine, "ProgramFiles/Google/Chrome/Application/85.0.4183.121")))
    End Sub

    <Fact>
    Public Sub ACompleteMsiInTheProfileIsInstalledWithNoDownload()
        Run()
        ' Removing the install makes the next run install again, this time from the file in the
        ' profile.
        IO.Directory.Delete(IO.Path.Combine(_machine, "ProgramFiles/Google"), True)
        CompleteTheMsi()
        Dim output = Run()
        Assert.DoesNotContain("GET", output)
        Assert.Contains(Kiosk, output)
        Assert.True(IO.File.Exists(_chrome))
    End Sub

    <Fact>
    Public Sub AnOldChromeIsUninstalledBeforeACompleteMsiIsInstalled()
        Run("85.0.4183.121")
        CompleteTheMsi()
        Dim output = Run()
        Assert.Contains("setup.exe --uninstall", output)
        Assert.Contains(Kiosk, output)
        Assert.True(IO.File.Exists(IO.Path.Combine(_machine, "ProgramFiles/Google/Chrome/Application/85.0.4183.121/Installer/setup.exe")))
    End Sub

    <Fact>
    Public Sub AnMsiThatInstallsNoChromeEndsTheProgram()
        ' CompleteTheMsi needs this folder to exist.
        IO.Directory.CreateDirectory(IO.Path.Combine(_machine, "userprofile"))
        CompleteTheMsi() ' of the right size, but no package
        ' With nothing installed, chrome.exe is never started, so its kiosk line is absent.
        Assert.DoesNotContain(Kiosk, Run())
        Assert.False(IO.File.Exists(_chrome))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("rm", "-rf " & _machine).WaitForExit() ' IO.Directory can't remove the literal folders
    End Sub
End Class
