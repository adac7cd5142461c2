Imports System.ComponentModel
Imports System.Net
''' <summary>
''' Checks for an installed browser, silently uninstalls versions below 86, otherwise downloads the
''' MSI, installs it with msiexec, then launches it in kiosk mode and ends the process.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Download URL, chosen in Form1_Shown by bitness and optionally redirected by the DlHost
    ''' environment variable.
    ''' </summary>
    Public DlLink As String
    ''' <summary>
    ''' Expected chrome.exe path, also polled by InstallChrome to detect a finished install.
    ''' </summary>
    Public LocLink As String
    Public DlLoc As String
    Public Noupgrade As Integer
    Public WithEvents downloader As WebClient
    Private WithEvents _wc As WebClient
    Private _desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    Private Const _url As String = "http://dl.google.com/edgedl/chrome/install/GoogleChromeStandaloneEnterprise.msi"
    ''' <summary>
    ''' Content length from the HEAD request, used as the denominator for progress reporting.
    ''' </summary>
    Private _remoteFileSize As Long

    Public Sub Uninstallchrome()
        ' The version folder comes from lbl_version, so this only targets a real folder after
        ' Form1_Shown has filled the label. Wait=True blocks until setup.exe exits.
        Shell(Environ("ProgramFiles") & "\Google\Chrome\Application\" & lbl_version.Text.Trim & "\Installer\setup.exe --uninstall --channel=stable --system-level --verbose-logging --force-uninstall", AppWinStyle.MinimizedFocus, True)
    End Sub
    Private Sub btn_start_chrome_Click(sender As Object, e As EventArgs) Handles btn_start_chrome.Click
        Shell(Environ("ProgramFiles") & "\Google\Chrome\Application\chrome.exe https://www.signup-portal.example/signup/?utm_source=windows-app --kiosk")
    End Sub

    ''' <summary>
    ''' Returns 1 only when both the SysWOW64 folder and the x86 Program Files folder exist,
    ''' otherwise 0.
    ''' </summary>
    Public Function isit64() As Integer
        If IO.Directory.Exists("c:\windows\syswow64") And IO.Directory.Exists("c:\program files (x86)") Then
            Return 1
        Else
            Return 0
        End If

    End Function
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        LocLink = Environ("ProgramFiles") & "\Google\Chrome\Application\chrome.exe"
        If isit64() = 0 Then
            DlLink = "https://dl.google.com/edgedl/chrome/install/GoogleChromeStandaloneEnterprise.msi"
        Else
            DlLink = "https://dl.google.com/edgedl/chrome/install/GoogleChromeStandaloneEnterprise64.msi"
        End If
        ' Swaps the scheme-and-host prefix for the DlHost value, keeping the rest of the path.
        If Environ("DlHost") <> "" Then DlLink = DlLink.Replace("https://dl.google.com", Environ("DlHost"))

        If System.IO.File.Exists(LocLink) Then
            lbl_installed.Text = "Installed"

            lbl_version.Text = FileVersionInfo.GetVersionInfo(LocLink).FileVersion
            If Val(lbl_version.Text.Trim) < 86 Then
                Uninstallchrome()
                btn_StartDownload.Visible = True
                ' PerformClick runs the download handler synchronously here, after the uninstall
                ' above has finished.
                btn_StartDownload.PerformClick()
            Else
                Shell(Environ("ProgramFiles") & "\Google\Chrome\Application\chrome.exe https://www.signup-portal.example/signup/?utm_source=windows-app --kiosk")
                End
            End If
        Else
            btn_StartDownload.Visible = True
            lbl_installed.Text = "Not Installed !"
            btn_StartDownload.PerformClick()
        End If


    End Sub
    Public Sub RemChrome()


    End Sub
    ''' <summary>
    ''' The progress bar stays hidden until the first progress event; its 0–100 range matches
    ''' Progress_ForProgressBar.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btn_CancelDownload.Enabled = False
        With ProgressBar1
            .Minimum = 0
            .Maximum = 100
            .Visible = False
        End With
        lbl_DownloadStatus.Text = ""
    End Sub
    Private Sub btn_StartDownload_Click(sender As Object, e As EventArgs) Handles btn_StartDownload.Click
        btn_StartDownload.Visible = False 'This set visibility to False
        With btn_StartDownload
            .Enabled = False
            .Refresh()
        End With
        ' Same path that InstallChrome passes to msiexec, so both must stay in step.
        DlLoc = Environ("userprofile") + "\chromesetup.msi"

        Dim dlFile As New IO.FileInfo(DlLoc)
        If dlFile.Exists Then
            ' An existing file is reused only when its length is exactly this byte count; any
            ' other size is deleted and downloaded again. InstallChrome ends the process, so the
            ' download below runs only when no usable file was found.
            If dlFile.Length = 96141312 Then
                InstallChrome()
            Else
                dlFile.Delete()
            End If


        End If
        ' If the HEAD request fails, nothing is downloaded and the start button is shown again for
        ' a retry.
        Dim fileSize = Utilities.GetRemoteFileSize(DlLink)
        If fileSize.HasValue Then
            _remoteFileSize = fileSize.Value
            ' A fresh WithEvents client, so the progress and completion handlers below are
            ' attached to it.
            _wc = New WebClient
            btn_CancelDownload.Enabled = True

            'Start Download  
            _wc.DownloadFileAsync(New Uri(DlLink), dlFile.FullName)
        Else
            lbl_DownloadStatus.Text = "Something went wrong"
            btn_StartDownload.Visible = True
            btn_StartDownload.Enabled = True
        End If
    End Sub
    Private Sub btn_CancelDownload_Click(sender As Object, e As EventArgs) Handles btn_CancelDownload.Click
        'Cancel Button Clicked  
        With btn_CancelDownload
            .Enabled = False
            .Refresh()
        End With

        ' CancelAsync only applies to a running download; the completed handler then sees
        ' e.Cancelled.
        If _wc IsNot Nothing AndAlso _wc.IsBusy Then
            _wc.CancelAsync()
        End If
    End Sub
    Private Sub _wc_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) Handles _wc.DownloadFileCompleted
        ' Cancellation only updates the status; an error re-enables the start button; success
        ' waits briefly, installs and ends the process.
        Select Case e.Cancelled

            Case True
                lbl_DownloadStatus.Text = "Download cancelled"
            Case False
                If e.Error IsNot Nothing Then
                    lbl_DownloadStatus.Text = "Something went wrong"
                    btn_StartDownload.Visible = True
                    btn_StartDownload.Enabled = True
                Else
                    'Success  
                    Call DeLay(3)
                    InstallChrome()
                    End
                End If
        End Select

    End Sub
    Private Sub _wc_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles _wc.DownloadProgressChanged
        ' Bytes are divided by the HEAD size; a size of zero or less yields 0%, and overshoot is
        ' clamped to 100%.
        Dim progress As New Utilities.Progress(e.BytesReceived, _remoteFileSize)
        ProgressBar1.Visible = True
        ProgressBar1.Value = progress.Progress_ForProgressBar
        lbl_DownloadStatus.Text = Utilities.GetFileSizeString(e.BytesReceived) & " of " & Utilities.GetFileSizeString(_remoteFileSize) & " (" & progress.Progress_String & ")"
    End Sub
    Private Sub btn_unins_Click(sender As Object, e As EventArgs) Handles btn_unins.Click

        Uninstallchrome()

    End Sub
    Public Sub InstallChrome()
        lbl_DownloadStatus.Text = "Installing ...... "
        ' /qn runs the MSI install with no UI; the path must match DlLoc.
        Dim msiexec = Process.Start("MsiExec.exe", "/i """ & Environ("userprofile") + "\chromesetup.msi"" /qn")
        ' Polls until chrome.exe appears or msiexec exits, pumping messages so the form keeps
        ' repainting meanwhile.
        Do Until System.IO.File.Exists(LocLink) OrElse msiexec.HasExited
            Application.DoEvents()
        Loop


        ' Gives the installer extra time after chrome.exe appears before launching it.
        DeLay(10)
        If System.IO.File.Exists(LocLink) Then
            Shell(Environ("ProgramFiles") & "\Google\Chrome\Application\chrome.exe https://www.signup-portal.example/signup/?utm_source=windows-app --kiosk")

        End If
        End
    End Sub
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' PerformClick raises Click only when the button can be selected, so it is made visible
        ' first; this cancels any running download on close.
        btn_CancelDownload.Visible = True
        btn_CancelDownload.PerformClick()
    End Sub
End Class
Public NotInheritable Class Utilities
    Private Sub New()
    End Sub
    '-----------------------------------------------------------  
    Public Shared Function GetRemoteFileSize(ByVal url As String) As Long?
        ' Stays Nothing if the request throws, so callers can tell failure from a size.
        Dim returnValue As Long? = Nothing
        Try
            Dim request As WebRequest = WebRequest.Create(url)
            ' HEAD fetches headers only, so the size is known without downloading the body.
            request.Method = "HEAD"
            Using response As WebResponse = request.GetResponse()
                ' ContentLength is -1 when the server sends no length header.
                Dim headerValue As Long = response.ContentLength
                returnValue = New Long?(headerValue)
            End Using
        Catch ex As Exception
            '-- Failure. No data available.  
        End Try
        Return returnValue
    End Function
    '-----------------------------------------------------------  
    Public Shared Function GetFileSizeString(ByVal bytes As Long) As String
        ' Each range divides by the matching power of 1024. For example, 1,536 bytes gives "2 kB"
        ' and 5,242,880 gives "5.0 Megs".
        Dim returnValue As String = ""

        If bytes < 1024 Then
            '-- bytes  
            returnValue = bytes.ToString("n0") & " bytes"
        ElseIf bytes < 1048576 Then
            '-- There are 1,048,576 bytes in a MegaByte  
            returnValue = (bytes / 1024).ToString("n0") & " kB"
        ElseIf bytes >= 1048576 AndAlso bytes < 1073741824 Then
            '-- There are 1,073,741,824 bytes in a Gig  
            returnValue = (bytes / 1048576).ToString("n1") & " Megs"
        ElseIf bytes >= 1073741824 AndAlso bytes < 1099511627776 Then
            '-- There are 1,099,511,627,776 bytes in a TerraByte  
            '   Note: Not many internet file sizes are in this range  
            returnValue = (bytes / 1073741824).ToString("n2") & " Gigs"
        Else
            returnValue = (bytes / 1099511627776).ToString("n1") & " TeraBytes"
        End If

        Return returnValue
    End Function
    '-----------------------------------------------------------  
    Public Structure Progress 'used for reporting progress on file download  
        ''' <summary>
        ''' A fraction from 0 to 1, not 0 to 100; every constructor clamps it into that range.
        ''' </summary>
        Private _progressValue As Decimal
        '-----------------------------------------------------------  
        Public Sub New(ByVal progressPercent As Decimal)
            '-- The progress value is represented as a percent value without the "%" symbol  
            '   In other words, a value of 5% is represented in the struct as 0.05  
            If progressPercent > 1 Then
                _progressValue = 1
            ElseIf progressPercent < 0 Then
                _progressValue = 0
            Else
                _progressValue = progressPercent
            End If

        End Sub
        '-----------------------------------------------------------  
        Public Sub New(ByVal part As Decimal, ByVal whole As Decimal)
            If whole > 0 Then
                ' For example, 50 of 200 gives 0.25, so the bar value is 25.
                _progressValue = part / whole
            Else
                _progressValue = 0
            End If
            If _progressValue > 1 Then
                _progressValue = 1
            ElseIf _progressValue < 0 Then
                _progressValue = 0
            End If
        End Sub
        '-----------------------------------------------------------  
        Public ReadOnly Property PercentComplete As Decimal
            Get
                Return _progressValue
            End Get
        End Property
        '-----------------------------------------------------------  
        Public ReadOnly Property Progress_ForProgressBar As Integer
            Get
                ' CInt rounds to even, so 0.125 gives 12, not 13.
                Return CInt(_progressValue * 100)
            End Get
        End Property
        '-----------------------------------------------------------  
        Public ReadOnly Property Progress_String(Optional ByVal numberOfDecimalPlaces As Integer = 0) As String
            Get
                ' Decimal places outside 0–6 fall back to 0 before building the "p" format.
                If numberOfDecimalPlaces < 0 OrElse numberOfDecimalPlaces > 6 Then
                    numberOfDecimalPlaces = 0
                End If
                Dim formatString As String = "p" & numberOfDecimalPlaces
                Return _progressValue.ToString(formatString)
            End Get
        End Property
        '-----------------------------------------------------------  
    End Structure
End Class
