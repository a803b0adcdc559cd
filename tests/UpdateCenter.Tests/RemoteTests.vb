''' <summary>FTP repositories, self-update, product validation and the log viewer.</summary>
Public Class RemoteTests
    <Fact>
    Public Sub FtpUpdateInstallsInPassiveAndActiveMode()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            s.AddFile("b.txt", "B", folder:="sub")
            ' One FTP server over the repository serves both modes. The loop empties the
            ' destination before each run, so the second mode's install is checked from scratch.
            Dim port As Integer = s.ServeFtp(s.Repo)

            For Each passive As String In {"1", "0"}
                Directory.Delete(s.Dest, True)
                Directory.CreateDirectory(s.Dest)
                ' FPASSIVE 1 and then 0 select passive and active mode. The sub/b.txt check shows
                ' that AddFile's folder field places the file in a subfolder.
                s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest, "-BUftp://127.0.0.1/", "-FPORT" & port, "-FPASSIVE" & passive, "NOSELFUPDATE")
                s.AssertInstalled("a.txt", "A")
                s.AssertInstalled("sub/b.txt", "B")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FtpUpdateWithNoFileListOrNoServerInstallsNothing()
        Using s As New Sandbox
            s.Ini()
            ' No AddFile has run yet, so the product has an iniv3.txt but no filesv3.txt. Without
            ' SILENT, this run is expected to log the update error.
            s.Run(Sandbox.Product, "-D" & s.Dest, "-BUftp://127.0.0.1/", "-FPORT" & s.ServeFtp(s.Repo), "NOSELFUPDATE")
            Assert.Contains("ERR Error while updating!", s.DebugLogSince())

            s.AddFile("a.txt", "A")

            ' FreePort returns a port nothing listens on, so the FTP connection fails and the
            ' destination must stay empty.
            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest, "-BUftp://127.0.0.1/", "-FPORT" & Sandbox.FreePort(), "NOSELFUPDATE")
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))
        End Using
    End Sub

    <Fact>
    Public Sub SelfUpdateReplacesTheProgramAndTheNewStartUpdatesTheProduct()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            Dim program As String = Path.Combine(s.App, "UPDATECENTER.EXE")
            Dim version As String = FileVersionInfo.GetVersionInfo(program).FileVersion
            Dim updateCenter As String = s.ServeUpdateCenter()
            Sandbox.WriteZip(Path.Combine(updateCenter, "UPDATECENTER.EXE.zip"), "UPDATECENTER.EXE", File.ReadAllBytes(program))
            ' The served program is this same build listed with its own version, so only the date
            ' differs. The local file is dated 2020, and the list gives the remote date.
            File.WriteAllText(Path.Combine(updateCenter, "filesv3.txt"), "UPDATECENTER.EXE=2024-01-02 03:04:05|1|1|" & version & "||" & vbCrLf)
            File.SetLastWriteTime(program, #1/1/2020#)

            ' There is no NOSELFUPDATE here. ServeUpdateCenter has set Proxy, so Start points
            ' http_proxy at the local server for the program's update-center requests.
            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest, "-BU" & s.Repo)
            ' A matching date shows the program file was replaced. The product install after it
            ' shows the new start carried on with the update.
            Assert.Equal(Sandbox.RemoteDate, File.GetLastWriteTime(program))
            s.AssertInstalled("a.txt", "A")
        End Using
    End Sub

    <Fact>
    Public Sub AMissingZipLibraryIsDownloadedBeforeTheFilesAreInstalled()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            Dim library As String = Path.Combine(s.App, "ICSharpCode.SharpZipLib.dll")
            Dim updateCenter As String = s.ServeUpdateCenter()
            ' Moving the zip library into the update-center folder makes it missing locally but
            ' downloadable. The empty filesv3.txt there offers no program update.
            File.Move(library, Path.Combine(updateCenter, "ICSharpCode.SharpZipLib.dll"))
            File.WriteAllText(Path.Combine(updateCenter, "filesv3.txt"), "")

            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest, "-BU" & s.Repo)
            Assert.True(File.Exists(library))
            s.AssertInstalled("a.txt", "A")
        End Using
    End Sub

    <Fact>
    Public Sub SilentUpdateOfAProductTheBoxServerRefusesInstallsNothing()
        Using s As New Sandbox
            s.Ini("VALIDATE=1", "BOXSERVER=127.0.0.1:" & s.ServeHttp(Sandbox.Stubs), "BOXPRODUCT=7")
            s.AddFile("a.txt", "A")

            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest, "-BU" & s.Repo, "NOSELFUPDATE")
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))
            Assert.Contains("(" & New Language_English().Status_ValidationNoLicense & ")", s.DebugLogSince())
        End Using
    End Sub

    <Fact>
    Public Sub ClickOnTheErrorStatusShowsTheLog()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            ' The added line's zip-size field is not a number. That is expected to end the update
            ' in the error status that the click below targets.
            File.AppendAllText(Path.Combine(s.Repo, Sandbox.Product, "filesv3.txt"), "b.txt=2024-01-02 03:04:05|1|no size|1.0.0.0||G1" & vbCrLf)
            Dim marker As String = "log viewer " & Guid.NewGuid().ToString("N")
            ' A unique marker written to the general log lets the test tell that the viewer
            ' printed this log.
            Log.AddEntry(Log.TypeEnum.General, marker)

            s.Start(Sandbox.Product, "-D" & s.Dest, "-BU" & s.Repo, "NOSELFUPDATE")
            Dim id As String = Sandbox.Window("Update Center - Product")
            Threading.Thread.Sleep(1000)
            ' Clicks a fixed spot in the window, expected to be the error status; the second of
            ' sleep before it gives the status time to appear. The marker must then show in the
            ' program's standard output.
            Sandbox.Xdo("mousemove", "--window", id, "288", "108", "click", "1")
            s.WaitChain()
            Assert.Contains(marker, s.Output.ToString())
        End Using
    End Sub
End Class
