''' <summary>Updates from a folder or HTTP repository, and the rules that choose the files to take.</summary>
Public Class UpdateTests
    ''' <summary>
    ''' Builds a command line with the product first, the caller's words next, then -D with the
    ''' destination, -BU with the repository folder and NOSELFUPDATE last; for example Folder(s,
    ''' "SILENT") gives Product, SILENT, -D plus Dest, -BU plus Repo, NOSELFUPDATE.
    ''' </summary>
    Private Shared Function Folder(ByVal s As Sandbox, ByVal ParamArray words() As String) As String()
        Return {Sandbox.Product}.Concat(words).Concat({"-D" & s.Dest, "-BU" & s.Repo, "NOSELFUPDATE"}).ToArray()
    End Function

    <Fact>
    Public Sub CheckOnlyWritesTheFilesToTakeAndEndsWithTheirCount()
        Using s As New Sandbox
            s.Ini("GROUP=G1;Group one")
            s.AddFile("a.txt", "A")
            s.AddFile("b.txt", "B", folder:="sub")

            ' A check with two files missing locally returns 255 and writes nothing to the
            ' destination; the result file starts with the count 2 and the group line, followed by
            ' one name=... line per file.
            Assert.Equal(255, s.Run(Folder(s, "CHECKONLY", "result.txt")))
            Dim lines() As String = s.Result()
            Assert.Equal({"2", "GROUP=G1;Group one"}, lines.Take(2))
            Assert.StartsWith("a.txt=", lines(2))
            Assert.StartsWith("b.txt=", lines(3))
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))

            ' Once local copies with the same contents exist, the same check returns 0 and the
            ' result file holds only the count.
            s.Local("a.txt", "A")
            s.Local("sub/b.txt", "B")
            Assert.Equal(0, s.Run(Folder(s, "CHECKONLY", "result.txt")))
            Assert.Equal({"0"}, s.Result())
        End Using
    End Sub

    <Fact>
    Public Sub SilentUpdateFromAFolderInstallsEachFileWithItsRemoteDate()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            ' The folder "sub.inner" is installed as the nested path sub/inner, as the assertion
            ' on the next lines shows.
            s.AddFile("b.txt", "B", folder:="sub.inner")

            Assert.Equal(0, s.Run(Folder(s, "SILENT")))
            s.AssertInstalled("a.txt", "A")
            s.AssertInstalled("sub/inner/b.txt", "B")
            ' The update leaves no zip in the destination and no temporary executable beside the
            ' application.
            Assert.Empty(Directory.GetFiles(s.Dest, "*.zip"))
            Assert.False(File.Exists(Path.Combine(s.App, "UPDATECENTER.TEMP.EXE")))
        End Using
    End Sub

    <Fact>
    Public Sub SilentUpdateFromAnHttpRepositoryAndAMissingFileListOrACutDownloadIsAnError()
        Using s As New Sandbox
            s.Ini()
            Dim port As Integer = s.ServeHttp(s.Repo)
            ' This first run comes before any file is added, so the repository has no file list
            ' and the log must report the update error.
            s.Run(Sandbox.Product, "-D" & s.Dest, "-BUhttp://127.0.0.1:" & port & "/", "NOSELFUPDATE")
            Assert.Contains("ERR Error while updating!", s.DebugLogSince())

            s.AddFile("a.txt", "A")
            s.AddFile("b.txt", "B", folder:="sub")
            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest, "-BUhttp://127.0.0.1:" & port & "/", "NOSELFUPDATE")
            s.AssertInstalled("a.txt", "A")
            s.AssertInstalled("sub/b.txt", "B")

            ' While the window shows the error of a cut download, no process holds a file of the destination open.
            Directory.Delete(s.Dest, True)
            Directory.CreateDirectory(s.Dest)
            ' This server cuts zip downloads short. The run is started without waiting so that the
            ' window can still be open while /proc is inspected.
            s.Start(Sandbox.Product, "-D" & s.Dest, "-BUhttp://127.0.0.1:" & s.ServeHttpCuttingZips(s.Repo) & "/", "NOSELFUPDATE")
            Dim deadline As DateTime = Now.AddSeconds(30)
            ' Splitting on the message gives one piece more than it has occurrences, so three
            ' pieces means the logged text holds the error twice. The loop polls every 200 ms and
            ' gives up after 30 seconds.
            Do Until s.DebugLogSince().Split({"ERR Error while updating!"}, StringSplitOptions.None).Length = 3 OrElse Now > deadline
                Threading.Thread.Sleep(200)
            Loop
            ' Lists /proc links up to three levels deep whose target lies under the destination,
            ' which covers every open file descriptor of every process; empty output means nothing
            ' there is held open.
            Dim find As Process = Process.Start(New ProcessStartInfo("find", "/proc -maxdepth 3 -lname """ & s.Dest & "/*""") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Assert.Equal("", find.StandardOutput.ReadToEnd())
            s.WaitChain()
            ' The cut download must leave a.txt uninstalled.
            Assert.Null(s.Installed("a.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub ProxyFromUpdateCenterIniIsUsedAndABadPortIgnored()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            Directory.CreateDirectory(Path.Combine(s.Root, "http:"))
            ' Moves the repository to Root/http:/repo.example, so that serving Root finds it under
            ' the path of the full BASEURL address.
            Directory.Move(s.Repo, Path.Combine(s.Root, "http:", "repo.example"))
            Dim ini As String = Path.Combine(s.App, "UpdateCenter.ini")
            ' The text ends with "PROXYPORT=", so each write below only has to append the port
            ' value.
            Dim settings As String = "BASEURL=http://repo.example/" & vbCrLf & "PROXYUSEIE=0" & vbCrLf & "PROXYSERVER=127.0.0.1" & vbCrLf & "SELFUPDATE=0" & vbCrLf & "PROXYPORT="

            ' A port that is not a number logs PROXY ERROR and installs nothing.
            File.WriteAllText(ini, settings & "eighty" & vbCrLf)
            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest)
            Assert.Contains("PROXY ERROR", s.DebugLogSince())
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))

            ' With the real port of a server on Root, the download through the proxy succeeds.
            File.WriteAllText(ini, settings & s.ServeHttp(s.Root) & vbCrLf)
            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest)
            s.AssertInstalled("a.txt", "A")
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmationAsksBeforeUpdatingAndNoInstallsNothing()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            s.AddFile("b.txt", "B")
            Dim args() As String = Folder(s, "CONFIRMATION")

            s.Start(args)
            Sandbox.Window("UPDATECENTER")
            ' Tab followed by Return answers the question with no, so the destination stays empty.
            Sandbox.Xdo("key", "Tab", "Return")
            s.WaitChain()
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))

            s.Start(args)
            Sandbox.Window("UPDATECENTER")
            ' Return alone takes the default answer, and both files are installed.
            Sandbox.Xdo("key", "Return")
            s.WaitChain()
            s.AssertInstalled("a.txt", "A")
            s.AssertInstalled("b.txt", "B")
        End Using
    End Sub

    <Fact>
    Public Sub MainWindowCountsDownThenStartsTheExecuteFileInTheDestination()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            ' The script records its working directory and its first argument in ran.txt.
            File.WriteAllText(Path.Combine(s.Dest, "run.sh"), "#!/bin/sh" & vbLf & "echo ""$PWD $1"" > ran.txt" & vbLf)
            Process.Start("chmod", "+x " & Path.Combine(s.Dest, "run.sh")).WaitForExit()

            Dim started As DateTime = Now
            s.Run(Folder(s, "-EFrun.sh", "-EAnow"))
            s.AssertInstalled("a.txt", "A")
            Dim ran As String = Path.Combine(s.Dest, "ran.txt")
            Assert.Equal(s.Dest & " now", File.ReadAllText(ran).Trim())
            ' The script must run at least 9 seconds after the start, which shows the countdown
            ' ran first.
            Assert.True((File.GetLastWriteTime(ran) - started).TotalSeconds >= 9, "started before the countdown")
        End Using
    End Sub

    <Fact>
    Public Sub UpdateWaitsUntilTheProductsExecutableEnds()
        Using s As New Sandbox
            s.Ini("EXECUTABLES=prog.exe")
            s.AddFile("a.txt", "A")
            Dim prog As String = Path.Combine(s.Dest, "prog.exe")
            ' /bin/sleep copied under the name listed in EXECUTABLES gives a process of that name
            ' that lives for 4 seconds.
            File.Copy("/bin/sleep", prog)
            Process.Start("chmod", "+x " & prog).WaitForExit()
            Dim running As Process = Process.Start(prog, "4")

            s.Start(Folder(s, "SILENT"))
            ' While that process runs, nothing may be installed.
            Do Until running.HasExited
                Assert.Null(s.Installed("a.txt"))
                Threading.Thread.Sleep(200)
            Loop
            Assert.Contains("Checking open executables...", s.DebugLogSince())
            s.WaitChain()
            s.AssertInstalled("a.txt", "A")
        End Using
    End Sub

    <Fact>
    Public Sub VitalFilesAreBackUnderTheirNames()
        Using s As New Sandbox
            s.Ini("VITALFILENAMES=new.txt|same.txt")
            s.AddFile("new.txt", "new")
            s.AddFile("same.txt", "same")
            ' new.txt differs from the remote copy and is older, while same.txt matches it; both
            ' end with the remote contents and leave no .tmp file.
            s.Local("new.txt", "old", #1/1/2020#)
            s.Local("same.txt", "same")

            s.Run(Folder(s, "SILENT"))
            s.AssertInstalled("new.txt", "new")
            s.AssertInstalled("same.txt", "same")
            Assert.Empty(Directory.GetFiles(s.Dest, "*.tmp"))
        End Using
    End Sub

    <Fact>
    Public Sub VersionsDatesDoNotUpdateAndForceChooseTheFilesToTake()
        Using s As New Sandbox
            Dim library As String = Path.Combine(s.App, "System.Resources.Extensions.dll")
            Dim version As String = FileVersionInfo.GetVersionInfo(library).FileVersion
            ' The later choice of files relies on this library having exactly this file version.
            Assert.Equal("8.0.23.53103", version)
            s.Ini("DONOTUPDATE=keep.txt")
            s.AddFile("older.dll", "older", "1.0.0.0")
            s.AddFile("equal.dll", "equal", version)
            s.AddFile("keep.txt", "keep")
            s.AddFile("new.txt", "new")
            File.Copy(GetType(UpdateTests).Assembly.Location, Path.Combine(s.Dest, "older.dll"))
            File.Copy(library, Path.Combine(s.Dest, "equal.dll"))
            File.SetLastWriteTime(Path.Combine(s.Dest, "older.dll"), #1/1/2020#)
            File.SetLastWriteTime(Path.Combine(s.Dest, "equal.dll"), #1/1/2020#)
            s.Local("keep.txt", "old", #1/1/2020#)

            s.Run(Folder(s, "CHECKONLY", "result.txt"))
            Dim lines() As String = s.Result()
            Assert.Equal("2", lines(0))
            ' After the count and the next line, only equal.dll and new.txt remain: older.dll is
            ' left out, and so is keep.txt because it is in DONOTUPDATE.
            Assert.Equal({"equal.dll", "new.txt"}, lines.Skip(2).Select(Function(l) l.Split("="c)(0)))

            s.Run(Folder(s, "FORCE", "CHECKONLY", "result.txt"))
            ' FORCE takes all four files, overriding both the version rule and DONOTUPDATE.
            Assert.Equal("4", s.Result()(0))
        End Using
    End Sub

    <Fact>
    Public Sub ExcludedGroupsAndBackupChooseWhatIsRead()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("one.txt", "one", groups:="G1")
            s.AddFile("two.txt", "two", groups:="G2")
            s.AddFile("both.txt", "both", groups:="G1;G2")
            ' old.txt lies under the product's _backup path, so it is read only when BACKUP is
            ' given.
            s.AddFile("old.txt", "old", productPath:=Sandbox.Product & "/_backup")

            s.Run(Folder(s, "G2", "SILENT"))
            ' With G2 excluded, two.txt is skipped but both.txt is still installed through G1, and
            ' old.txt is absent.
            Assert.Equal({"both.txt", "one.txt"}, Directory.GetFiles(s.Dest).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))

            s.Run(Folder(s, "BACKUP", "SILENT"))
            s.AssertInstalled("old.txt", "old")
        End Using
    End Sub
End Class
