' Stand-in for Chrome, built as chrome.exe with the FileVersion of its Version property.
' As chrome.exe it prints the command line it got (the page it would open). Copied to
' <version>\Installer\setup.exe and started with --uninstall, it removes the install it belongs to:
' Application\chrome.exe and the <version> folder.
Module Chrome
    Sub Main()
        Dim self = Reflection.Assembly.GetEntryAssembly().Location
        Console.WriteLine(IO.Path.GetFileName(self) & " " & Command())
        If Command().Contains("--uninstall") Then
            Dim versionFolder = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(self))
            IO.File.Delete(IO.Path.Combine(IO.Path.GetDirectoryName(versionFolder), "chrome.exe"))
            IO.Directory.Delete(versionFolder, True)
        End If
    End Sub
End Module
