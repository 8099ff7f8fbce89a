' The updater's jobs, run as a user runs them: the built updater and the stand-ins of stubs/, laid out by stubs/start.
Public Class UpdaterTests

    ' Also from a site slower than the start's five seconds.
    <Theory, InlineData(0), InlineData(7000)>
    Public Sub StartShowsTheSitesAndTheInstalledVersion(ByVal siteDelay As Integer)
        Using run As New Run()
            run.Open(siteDelay)
            run.WaitWindow("^Version som finns att h.*mta .*r 2013\.2\.14 som .*r skapad 14/2 2013$")
            run.WaitWindow("^Version som finns att h.*mta .*r 2012\.3\.1 som .*r skapad 1/3 2012$")
            run.WaitWindow("^Starta$")
            run.WaitWindow("^Installera RichTextBox")
            Assert.True(File.Exists(Path.Combine(run.App, "Infofile.txt")))
        End Using
    End Sub

    ' Plain, or packed as a zip ("Hämta packad fil" ticked) and unpacked.
    <Theory, InlineData(False), InlineData(True)>
    Public Sub StartaKeepsABackupAndStartsTheDownloadedProgram(ByVal packed As Boolean)
        Using run As New Run()
            run.Open()
            If packed Then run.Press("packad fil$")
            run.Press("^Starta$")
            run.WaitWindow("^bv2_2012\.exe 2013\.2\.14$")
            Assert.True(run.Updater.WaitForExit(10000))
            Assert.True(run.SameAs("bv2_2012.exe", "new"))
            Assert.True(run.SameAs("bv2_2012_backup.exe", "old"))
        End Using
    End Sub

    <Fact>
    Public Sub StartaInstallsTheProgramWhereNoneIsInstalled()
        Using run As New Run()
            File.Delete(Path.Combine(run.App, "bv2_2012.exe"))
            File.Delete(Path.Combine(run.App, "BV2_2012.EXE"))
            run.Open()
            run.Press("^Starta$")
            run.WaitWindow("^bv2_2012\.exe 2013\.2\.14$")
            Assert.True(run.SameAs("bv2_2012.exe", "new"))
            Assert.False(File.Exists(Path.Combine(run.App, "bv2_2012_backup.exe")))
        End Using
    End Sub

    ' Then Starta still updates the program.
    <Fact>
    Public Sub RichTextBoxIsFetchedAndStarted()
        Using run As New Run()
            run.Open()
            run.Press("^Installera RichTextBox")
            run.WaitWindow("^RichTextBox\.exe 2013\.2\.14$")
            Assert.True(run.SameAs("RichTextBox.exe", "new"))
            run.Press("^Starta$")
            run.WaitWindow("^bv2_2012\.exe 2013\.2\.14$")
        End Using
    End Sub

    <Fact>
    Public Sub AvbrytWithNoDownloadEndsTheUpdater()
        Using run As New Run()
            run.Open()
            run.Press("^Avbryt$")
            Assert.True(run.Updater.WaitForExit(10000))
            Assert.True(run.SameAs("bv2_2012.exe", "old"))
        End Using
    End Sub

    ' Avbryt, or the site's connection reset or closed midway.
    <Theory, InlineData("Avbryt"), InlineData("reset"), InlineData("closed")>
    Public Sub StoppedDownloadRestoresAndStartsTheInstalledProgram(ByVal how As String)
        Using run As New Run()
            Using large As FileStream = File.OpenWrite(Path.Combine(run.Site, "bv2_2012.exe"))
                large.SetLength(400000000)
            End Using
            run.Open()
            run.Press("^Starta$")
            run.WaitWindow("^Nedladdat [1-9]")
            If how = "Avbryt" Then run.Press("^Avbryt$") Else run.DropSite(how = "reset")
            run.WaitWindow("^Avruten updatering")
            run.WaitWindow("^bv2_2012\.exe 2012\.3\.1$")
            Assert.True(run.Updater.WaitForExit(10000))
            Assert.True(run.SameAs("bv2_2012.exe", "old"))
            Assert.False(File.Exists(Path.Combine(run.App, "bv2_2012_backup.exe")))
        End Using
    End Sub

    ' A file that the site lacks: the error message, then the installed program is restored and started.
    <Fact>
    Public Sub MissingFileRestoresAndStartsTheInstalledProgram()
        Using run As New Run()
            File.Delete(Path.Combine(run.Site, "bv2_2012.exe"))
            run.Open()
            run.Press("^Starta$")
            run.Press("^OK$")
            run.WaitWindow("^Avruten updatering")
            run.WaitWindow("^bv2_2012\.exe 2012\.3\.1$")
            Assert.True(run.SameAs("bv2_2012.exe", "old"))
            Assert.False(File.Exists(Path.Combine(run.App, "bv2_2012_backup.exe")))
        End Using
    End Sub

    ' A zip that the site lacks: the error message, then the updater ends with the installed file untouched.
    <Fact>
    Public Sub MissingZipLeavesTheInstalledProgram()
        Using run As New Run()
            File.Delete(Path.Combine(run.Site, "bv2_2012.zip"))
            run.Open()
            run.Press("packad fil$")
            run.Press("^Starta$")
            run.Press("^OK$")
            Assert.True(run.Updater.WaitForExit(10000))
            Assert.True(run.SameAs("bv2_2012.exe", "old"))
            Assert.False(File.Exists(Path.Combine(run.App, "bv2_2012_backup.exe")))
        End Using
    End Sub
End Class
