Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip

' Runs share the program's log files and the X display: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A copy of the built program in a temporary folder, with a repository and a destination that a
''' test writes, the servers it starts, and runs of UPDATECENTER.EXE there with mono.
''' </summary>
Public Class Sandbox
    Implements IDisposable

    Public Const Product As String = "PROD"
    Public Shared ReadOnly RemoteDate As New DateTime(2024, 1, 2, 3, 4, 5)
    Public Shared ReadOnly Stubs As String = FindStubs(AppDomain.CurrentDomain.BaseDirectory)

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "uc" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As String = Path.Combine(Root, "app")
    Public ReadOnly Repo As String = Path.Combine(Root, "repo")
    Public ReadOnly Dest As String = Path.Combine(Root, "dest")
    Public Proxy As String = ""
    Public Output As New Text.StringBuilder
    Private ReadOnly _servers As New List(Of Process)
    Private ReadOnly _logMark As Integer

    Public Sub New()
        Directory.CreateDirectory(App)
        Directory.CreateDirectory(Path.Combine(Repo, Product))
        Directory.CreateDirectory(Dest)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(App, Path.GetFileName(f)))
        Next
        If File.Exists(DebugLog) Then _logMark = File.ReadAllText(DebugLog).Length
    End Sub

    Private Shared Function FindStubs(ByVal folder As String) As String
        Do Until Directory.Exists(Path.Combine(folder, "stubs"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        Loop
        Return Path.Combine(folder, "stubs")
    End Function

    Public Shared ReadOnly Property DebugLog() As String
        Get
            Return Log.GetFilename(Log.TypeEnum.Debug)
        End Get
    End Property

    ''' <summary>What the program wrote to its debug log since this sandbox was made.</summary>
    Public Function DebugLogSince() As String
        Dim text As String = File.ReadAllText(DebugLog)
        Return If(text.Length >= _logMark, text.Substring(_logMark), text)
    End Function

    ''' <summary>Writes the product's iniv3.txt: a NAME line and the lines given.</summary>
    Public Sub Ini(ByVal ParamArray lines() As String)
        File.WriteAllText(Path.Combine(Repo, Product, "iniv3.txt"), "NAME=Product" & vbCrLf & String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    ''' <summary>Puts a file's zip in the repository and its line in the product's filesv3.txt.</summary>
    Public Sub AddFile(ByVal name As String, ByVal content As String, Optional ByVal version As String = "1.0.0.0", Optional ByVal folder As String = "", Optional ByVal groups As String = "G1", Optional ByVal productPath As String = Product)
        Dim productFolder As String = Path.Combine(Repo, productPath)
        Directory.CreateDirectory(productFolder)
        Dim zipPath As String = Path.Combine(productFolder, If(folder = "", "", folder & ".") & name & ".zip")
        WriteZip(zipPath, name, Text.Encoding.ASCII.GetBytes(content))
        File.AppendAllText(Path.Combine(productFolder, "filesv3.txt"), name & "=2024-01-02 03:04:05|" & content.Length & "|" & New FileInfo(zipPath).Length & "|" & version & "|" & folder & "|" & groups & vbCrLf)
    End Sub

    ''' <summary>Writes a zip holding one entry.</summary>
    Public Shared Sub WriteZip(ByVal zipPath As String, ByVal entryName As String, ByVal bytes() As Byte)
        Using zip As New ZipOutputStream(File.Create(zipPath))
            zip.PutNextEntry(New ZipEntry(entryName))
            zip.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    ''' <summary>Writes a file in the destination folder with the given date (the remote one if none).</summary>
    Public Sub Local(ByVal relativePath As String, ByVal content As String, Optional ByVal fileDate As DateTime = Nothing)
        Dim fullPath As String = Path.Combine(Dest, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
        File.WriteAllText(fullPath, content)
        File.SetLastWriteTime(fullPath, If(fileDate = Nothing, RemoteDate, fileDate))
    End Sub

    ''' <summary>The content of a destination file, or Nothing where there is none.</summary>
    Public Function Installed(ByVal relativePath As String) As String
        Dim fullPath As String = Path.Combine(Dest, relativePath)
        Return If(File.Exists(fullPath), File.ReadAllText(fullPath), Nothing)
    End Function

    Public Sub AssertInstalled(ByVal relativePath As String, ByVal content As String)
        Assert.Equal(content, Installed(relativePath))
        Assert.Equal(RemoteDate, File.GetLastWriteTime(Path.Combine(Dest, relativePath)))
    End Sub

    Public Function Result() As String()
        Return File.ReadAllLines(Path.Combine(App, "result.txt"))
    End Function

    ''' <summary>Starts UPDATECENTER.EXE from the copy with the arguments given.</summary>
    Public Function Start(ByVal ParamArray args() As String) As Process
        Dim p As New Process
        With p.StartInfo
            .FileName = "mono"
            .Arguments = """" & Path.Combine(App, "UPDATECENTER.EXE") & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))
            .WorkingDirectory = App
            .UseShellExecute = False
            .RedirectStandardOutput = True
            .EnvironmentVariables("MONO_IOMAP") = "all"
            .EnvironmentVariables("PATH") = Stubs & ":" & Environment.GetEnvironmentVariable("PATH")
            For Each name As String In {"http_proxy", "HTTP_PROXY", "no_proxy", "NO_PROXY"}
                .EnvironmentVariables.Remove(name)
            Next
            If Proxy.Length > 0 Then .EnvironmentVariables("http_proxy") = Proxy
        End With
        AddHandler p.OutputDataReceived, Sub(sender, e)
                                             SyncLock Output
                                                 Output.AppendLine(e.Data)
                                             End SyncLock
                                         End Sub
        p.Start()
        p.BeginOutputReadLine()
        Return p
    End Function

    ''' <summary>Runs the program to the end of its whole start chain and gives the first process's exit code.</summary>
    Public Function Run(ByVal ParamArray args() As String) As Integer
        Dim p As Process = Start(args)
        p.WaitForExit()
        WaitChain()
        Return p.ExitCode
    End Function

    ''' <summary>Waits until no process runs from this copy of the program, ending them after a minute.</summary>
    Public Sub WaitChain()
        Dim deadline As DateTime = Now.AddSeconds(60)
        Do While ChainProcesses().Count > 0
            If Now > deadline Then
                For Each p As Process In ChainProcesses()
                    p.Kill()
                Next
                Throw New TimeoutException("the program did not end")
            End If
            Thread.Sleep(200)
        Loop
    End Sub

    Private Function ChainProcesses() As List(Of Process)
        Dim found As New List(Of Process)
        For Each folder As String In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Integer.TryParse(Path.GetFileName(folder), pid) Then
                Try
                    If File.ReadAllText(Path.Combine(folder, "cmdline")).Contains(App & "/") Then found.Add(Process.GetProcessById(pid))
                Catch ex As Exception
                End Try
            End If
        Next
        Return found
    End Function

    ''' <summary>Runs xdotool with the arguments given and gives what it printed.</summary>
    Public Shared Function Xdo(ByVal ParamArray args() As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("xdotool", String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text.Trim()
    End Function

    ''' <summary>Waits for a window with this exact title, focuses it and gives its id.</summary>
    Public Shared Function Window(ByVal title As String) As String
        Dim deadline As DateTime = Now.AddSeconds(30)
        Dim id As String = ""
        Do While id.Length = 0
            If Now > deadline Then Throw New TimeoutException("no window '" & title & "'")
            Thread.Sleep(300)
            id = Xdo("search", "--name", "^" & title & "$").Split(CChar(vbLf))(0)
        Loop
        Thread.Sleep(500)
        Xdo("windowfocus", "--sync", id)
        Return id
    End Function

    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>Serves a folder over HTTP on 127.0.0.1 and gives the port.</summary>
    Public Function ServeHttp(ByVal folder As String) As Integer
        Return Serve("-m http.server {0} --bind 127.0.0.1 --directory """ & folder & """")
    End Function

    ''' <summary>Serves a folder like ServeHttp, but resets the connection after the first bytes of each zip.</summary>
    Public Function ServeHttpCuttingZips(ByVal folder As String) As Integer
        Dim script As String = Path.Combine(Root, "cut.py")
        File.WriteAllLines(script, {
            "import http.server, os, socket, struct, sys",
            "class Handler(http.server.SimpleHTTPRequestHandler):",
            "    def do_GET(self):",
            "        if not self.path.endswith('.zip'): return super().do_GET()",
            "        self.send_response(200); self.send_header('Content-Length', '100000'); self.end_headers()",
            "        self.wfile.write(b'PK' * 100); self.wfile.flush(); self.close_connection = True",
            "        self.connection.setsockopt(socket.SOL_SOCKET, socket.SO_LINGER, struct.pack('ii', 1, 0))",
            "        self.connection.close()",
            "os.chdir(sys.argv[2])",
            "http.server.HTTPServer(('127.0.0.1', int(sys.argv[1])), Handler).serve_forever()"})
        Return Serve("""" & script & """ {0} """ & folder & """")
    End Function

    ''' <summary>Answers for http://updates.example/UpdateCenter/ through http_proxy from the folder it gives.</summary>
    Public Function ServeUpdateCenter() As String
        Dim site As String = Path.Combine(Root, "site")
        Dim folder As String = Path.Combine(site, "http:", "updates.example", "UpdateCenter")
        Directory.CreateDirectory(folder)
        Proxy = "http://127.0.0.1:" & ServeHttp(site)
        Return folder
    End Function

    ''' <summary>Serves a folder to anonymous FTP users on 127.0.0.1 and gives the port.</summary>
    Public Function ServeFtp(ByVal folder As String) As Integer
        Return Serve("-m pyftpdlib -i 127.0.0.1 -p {0} -d """ & folder & """")
    End Function

    Private Function Serve(ByVal args As String) As Integer
        Dim port As Integer = FreePort()
        Dim server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format(args, port)) With {.UseShellExecute = False, .RedirectStandardError = True})
        server.BeginErrorReadLine()
        _servers.Add(server)
        Dim deadline As DateTime = Now.AddSeconds(15)
        Do
            Try
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Return port
            Catch ex As SocketException
                If Now > deadline Then Throw
                Thread.Sleep(200)
            End Try
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each server As Process In _servers
            server.Kill()
        Next
        Try
            Directory.Delete(Root, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
