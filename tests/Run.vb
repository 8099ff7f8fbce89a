' One run of the updater as stubs/start lays it out, in a temporary folder: the site stand-in on a free loopback port,
' the updater on the X display with the site as its proxy, its controls found and pressed with xdotool.
Public Class Run
    Implements IDisposable

    Public Shared ReadOnly Top As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As String = Path.Combine(Folder, "app")
    Public ReadOnly Site As String = Path.Combine(Folder, "site", "Program")
    Public Updater As Process
    Private server As Process
    Private port As String

    Public Sub New()
        Start("bash", Path.Combine(Top, "stubs", "start") & " layout " & Folder).WaitForExit()
    End Sub

    ' Starts the site and the updater, and waits until the updater has read the site's version. A slow site answers
    ' only after siteDelay milliseconds: it is stopped meanwhile.
    Public Sub Open(Optional ByVal siteDelay As Integer = 0)
        server = Start("mono", Path.Combine(Top, "run", "build", "site", "SiteServer.exe") & " " & Path.Combine(Folder, "site"))
        port = server.StandardOutput.ReadLine()
        Dim updaterStart As ProcessStartInfo = Info("mono", Path.Combine(App, "SimpleDownloadFile.exe"))
        updaterStart.EnvironmentVariables("MONO_IOMAP") = "all"
        updaterStart.EnvironmentVariables("http_proxy") = "http://127.0.0.1:" & port
        If siteDelay > 0 Then Start("kill", "-STOP " & server.Id).WaitForExit()
        Updater = Process.Start(updaterStart)
        If siteDelay > 0 Then
            Threading.Thread.Sleep(siteDelay)
            Start("kill", "-CONT " & server.Id).WaitForExit()
        End If
        WaitWindow("^Version som finns att h.*mta .*r 2013")
    End Sub

    ' Drops the site's connections midway: reset, as a broken network does (ss -K), or closed, as the site ends.
    Public Sub DropSite(ByVal reset As Boolean)
        If reset Then
            Start("ss", "-K sport = :" & port).WaitForExit()
        Else
            server.Kill()
        End If
    End Sub

    ' Waits for a visible window whose name matches the pattern and gives its id.
    Public Function WaitWindow(ByVal pattern As String) As String
        Dim timer As Stopwatch = Stopwatch.StartNew()
        Do
            Dim xdotool As Process = Start("xdotool", "search --onlyvisible --name """ & pattern & """")
            Dim found As String = xdotool.StandardOutput.ReadLine()
            xdotool.WaitForExit()
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(200)
        Loop While timer.Elapsed.TotalSeconds < 30
        Throw New TimeoutException("no window " & pattern)
    End Function

    Public Sub Press(ByVal pattern As String)
        Start("xdotool", "mousemove --window " & WaitWindow(pattern) & " 5 5 click 1").WaitForExit()
    End Sub

    ' Whether the program's file in the app folder is the stand-in built as build ("old" or "new").
    Public Function SameAs(ByVal name As String, ByVal build As String) As Boolean
        Return File.ReadAllBytes(Path.Combine(App, name)).SequenceEqual(File.ReadAllBytes(Path.Combine(Top, "run", "build", build, "Program.exe")))
    End Function

    Private Shared Function Info(ByVal file As String, ByVal arguments As String) As ProcessStartInfo
        Return New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
    End Function

    Private Shared Function Start(ByVal file As String, ByVal arguments As String) As Process
        Return Process.Start(Info(file, arguments))
    End Function

    ' Ends the processes that this run started, the programs that the updater started among them, by their ids.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim pgrep As Process = Start("pgrep", "-f " & Folder)
        Dim id As String = pgrep.StandardOutput.ReadLine()
        Do While id IsNot Nothing
            Try
                Process.GetProcessById(CInt(id)).Kill()
            Catch ex As ArgumentException       ' it ended by itself meanwhile
            Catch ex As InvalidOperationException
            End Try
            id = pgrep.StandardOutput.ReadLine()
        Loop
        Directory.Delete(Folder, True)
    End Sub
End Class
