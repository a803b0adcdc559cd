''' <summary>The Manual, Review and Validate dialogs, driven with xdotool as a user would.</summary>
Public Class DialogTests
    <Fact>
    Public Sub ManualShowsTheLoadedSettingsAndUpdatesTheTypedPackage()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            ' The ini sets only BASEURL and SELFUPDATE=0, and no -BU is passed. An install
            ' therefore shows that the Manual form's loaded base URL was the one used.
            File.WriteAllText(Path.Combine(s.App, "UpdateCenter.ini"), "BASEURL=" & s.Repo & vbCrLf & "SELFUPDATE=0" & vbCrLf)

            s.Start("SILENT", "-D" & s.Dest)
            Sandbox.Window("Update Center")
            ' The typed text goes to the focused control, expected to be the product box. Return
            ' is then expected to act as Update.
            Sandbox.Xdo("type", Sandbox.Product)
            Sandbox.Xdo("key", "Return")
            s.WaitChain()
            s.AssertInstalled("a.txt", "A")
        End Using
    End Sub

    <Fact>
    Public Sub ManualSavesTheConfigurationThatTheNextStartLoads()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            Dim ini As String = Path.Combine(s.App, "UpdateCenter.ini")

            s.Start("-BU" & s.Repo, "-Ksecret", "NOSELFUPDATE")
            Sandbox.Window("Update Center")
            ' shift+Tab wraps focus back to the last control in tab order, and space presses it.
            ' The test expects that control to be Save Configuration.
            Sandbox.Xdo("key", "shift+Tab", "space")
            ' The save happens in the program's process, so the test polls up to ten seconds for
            ' the ini to appear before going on.
            Dim deadline As DateTime = Now.AddSeconds(10)
            Do Until File.Exists(ini) OrElse Now > deadline
                Threading.Thread.Sleep(200)
            Loop
            Sandbox.Xdo("key", "Escape")
            s.WaitChain()
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))
            Dim lines() As String = File.ReadAllLines(ini)
            ' The saved BASEURL gains a trailing slash that -BU lacked, and the password is stored
            ' in Engine.Encode's form rather than as typed.
            Assert.Contains("BASEURL=" & s.Repo & "/", lines)
            Assert.Contains("PASSWORD=" & Engine.Encode("secret"), lines)
            Assert.Contains("SELFUPDATE=0", lines)

            ' This run passes no -BU and still installs, so the next start does load the saved
            ' BASEURL.
            s.Run(Sandbox.Product, "SILENT", "-D" & s.Dest)
            s.AssertInstalled("a.txt", "A")
        End Using
    End Sub

    <Fact>
    Public Sub ReviewInstallsOnlyTheCheckedFilesAndCancelNone()
        Using s As New Sandbox
            s.Ini()
            s.AddFile("a.txt", "A")
            s.AddFile("b.txt", "B")
            Dim args() As String = {Sandbox.Product, "SILENT", "REVIEW", "-D" & s.Dest, "-BU" & s.Repo, "NOSELFUPDATE"}

            s.Start(args)
            Sandbox.Window("Update Center - Product")
            Sandbox.Xdo("key", "Escape")
            s.WaitChain()
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))

            s.Start(args)
            Sandbox.Window("Update Center - Product")
            ' Space toggles the focused entry, expected to be a.txt, so only b.txt stays checked
            ' and gets installed.
            Sandbox.Xdo("key", "space")
            Sandbox.Xdo("key", "Return")
            s.WaitChain()
            Assert.Null(s.Installed("a.txt"))
            s.AssertInstalled("b.txt", "B")
        End Using
    End Sub

    <Fact>
    Public Sub ValidateShowsTheRefusalAndCancelStopsTheUpdate()
        Using s As New Sandbox
            ' The box server is a plain HTTP server over the stubs folder. Product 7 is expected
            ' to get a no-license answer there, which opens the Validate dialog.
            s.Ini("VALIDATE=1", "BOXSERVER=127.0.0.1:" & s.ServeHttp(Sandbox.Stubs), "BOXPRODUCT=7")
            s.AddFile("a.txt", "A")

            s.Start(Sandbox.Product, "-D" & s.Dest, "-BU" & s.Repo, "NOSELFUPDATE")
            Sandbox.Window(New Language_English().Validate_Title)
            Sandbox.Xdo("key", "Escape")
            s.WaitChain()
            Assert.Empty(Directory.GetFileSystemEntries(s.Dest))
            Assert.Contains("(" & New Language_English().Status_ValidationNoLicense & ")", s.DebugLogSince())
        End Using
    End Sub
End Class
