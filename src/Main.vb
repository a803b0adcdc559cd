Imports System.Drawing.Drawing2D

Public Class Main

    ''' <summary>
    ''' Holds one Object array per file chosen for update, in the layout built by ProcessIni: 0
    ''' name, 1 third pipe field, 2 folder with trailing backslash, 3 remote date, 4 product folder,
    ''' 5 group list, 6 remote FileVersion, 7 update-center flag, 8 all six pipe fields, 9 local
    ''' FileVersion, 10 local write time text. The same array instances serve as keys in the lock
    ''' table and as list item Tags, so removals and lookups depend on reference identity, not on
    ''' equal contents.
    ''' </summary>
    Dim _files As ArrayList
    ''' <summary>
    ''' Set by the Close button and by the review or process-list dialogs. UpdateNow,
    ''' CheckExecutables and the FTP progress handler poll it between steps, so a cancel only takes
    ''' effect at those checkpoints.
    ''' </summary>
    Dim _cancelDownload As Boolean = False
    ''' <summary>
    ''' Countdown for the closing timer. Each tick shows the current number and then decrements it,
    ''' so the status counts 10 down to 1 and the eleventh tick runs the executables and closes the
    ''' form.
    ''' </summary>
    Dim _closing As Byte = 10
    ''' <summary>
    ''' Becomes True only when UpdateNow finishes in interactive mode. Until then, ticking the
    ''' auto-close box does not start the timer.
    ''' </summary>
    Dim _closingActive As Boolean = False
    Private _baseUpdateCenterUrl As String = "http://updates.example/"
    ''' <summary>
    ''' Upper-case names compared by GetDestinationFolder. A name equal to one of these entries
    ''' resolves to the update-center folder, and any other name resolves to the product's
    ''' destination folder.
    ''' </summary>
    Private _updateCenterFiles() As String = {"UPDATECENTER.EXE", "UPDATECENTER.TEMP.EXE", "ICSHARPCODE.SHARPZIPLIB.DLL", "EDTFTPNET.DLL"}
    Private _name As String
    ''' <summary>
    ''' Filename keys whose running processes CheckExecutables waits for. InitSettings seeds
    ''' UpdateCenter.exe before the INI adds more.
    ''' </summary>
    Private _executables As Hashtable
    ''' <summary>
    ''' Maps an executable filename to its command-line arguments. It is filled from RUN and
    ''' per-file argument lines, or replaced by the single Engine.ExecuteFile entry.
    ''' </summary>
    Private _run As Hashtable
    ''' <summary>
    ''' Folder-plus-name keys whose existing local copies ProcessIni does not queue, unless
    ''' Engine.Force applies to a product listing.
    ''' </summary>
    Private _doNotUpdate As Hashtable
    ''' <summary>
    ''' Folder-plus-name keys of files moved to ".tmp" before the update and restored or discarded
    ''' at the end of UpdateNow.
    ''' </summary>
    Private _vitalFilenames As Hashtable
    ''' <summary>
    ''' Maps a group name to the text after the first semicolon on its GROUP line; written back out
    ''' in check-only result files.
    ''' </summary>
    Private _groups As Hashtable
    Private _isAShell As Boolean
    Private _validate As Boolean
    Private _boxServer As String
    Private _boxProduct As Integer
    Dim _proxy As System.Net.IWebProxy
    Dim _showLog As Boolean = False
    Dim _newUpdateCenter As Boolean = False
    ''' <summary>
    ''' Set when ProcessIni meets a SUBFOLDERNODOTS line and reset at the start of every ProcessIni
    ''' call, so it only affects later lines of the same listing.
    ''' </summary>
    Private _SUBFOLDERNODOTS As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These styles make the custom gradient from Main_Paint redraw on each resize and paint
        ' through an off-screen buffer, so the panel does not flicker.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        'Translate
        Me.Text = Language.Current.Main_Title
        Me.lblStatus.Text = Language.Current.Status_Initializing
        Me.lblAdvanced.Text = Language.Current.Main_Advanced
        Me.btnClose.Text = Language.Current.Main_Close
        Me.lstFilesFilename.Text = Language.Current.Main_List_Filename
        Me.lstFilesDate.Text = Language.Current.Main_List_Date
        Me.lstFilesVersion.Text = Language.Current.Main_List_Version
        Me.lstFilesSize.Text = Language.Current.Main_List_Size
        Me.lstFilesFolder.Text = Language.Current.Main_List_Folder
        Me.chkCloseTimer.Text = Language.Current.Status_CloseAutomatically
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Downloading, BytesTransferred and Downloaded handlers at the end
    ''' drive the progress bar. It is created only by InitFTP and cleared by CloseFTP.
    ''' </summary>
    Dim WithEvents _ftp As EnterpriseDT.Net.Ftp.FTPConnection

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is shown and messages are pumped before UpdateNow starts. The whole update runs
        ' on the UI thread and relies on Application.DoEvents for repainting and for the Close
        ' button to respond.
        Me.Show()
        Application.DoEvents()

        UpdateNow()
    End Sub

    ''' <summary>
    ''' Resets every per-run table and flag before the remote INI is read, so LoadRemoteIni only
    ''' ever adds to empty tables.
    ''' </summary>
    Private Sub InitSettings()
        _executables = New Hashtable
        _run = New Hashtable
        _doNotUpdate = New Hashtable
        _vitalFilenames = New Hashtable
        _groups = New Hashtable

        ' Because this key is seeded, an EXECUTABLES entry with exactly the same name makes
        ' Hashtable.Add throw during LoadRemoteIni.
        _executables.Add("UpdateCenter.exe", "")

        ' A trailing slash keeps later joins such as BaseUrl & Product & "/iniv3.txt" to a single
        ' separator. In backup mode Product gains "/_backup", so every remote path built from it
        ' points into that subfolder.
        If (Not Engine.BaseUrl.EndsWith("/")) Then Engine.BaseUrl &= "/"
        If Engine.Backup Then Engine.Product &= "/_backup"

        _isAShell = False
        _validate = False
        _boxServer = ""
        _boxProduct = 0
    End Sub

    ''' <summary>
    ''' Fetches the product's iniv3.txt from the HTTP, FTP or UNC repository and fills the settings
    ''' tables from its KEY=VALUE lines. Each transport failure is caught and logged with the text
    ''' left empty, so the result is True exactly when some text was read.
    ''' </summary>
    Private Function LoadRemoteIni() As Boolean
        lblStatus.Text = Language.Current.Status_ConnectingRemote
        Application.DoEvents()
 
        Dim ok As Boolean = False
        Dim iniText As String = ""

        Select Case Engine.RepositoryType
            Case Engine.RepositoryTypeEnum.HTTP
                Try
                    ' The Cache-Control header asks intermediate caches for a fresh copy, so a
                    ' setting that was just published is seen.
                    Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Engine.BaseUrl & Engine.Product & "/iniv3.txt")
                    request.Headers.Set("Cache-Control", " no-cache")
                    request.Proxy = _proxy
                    Dim response As System.Net.HttpWebResponse = request.GetResponse
                    Dim stream As System.IO.Stream = response.GetResponseStream
                    ' The HTTP body is decoded with the system's default ANSI code page, while the
                    ' FTP and UNC branches use StreamReader's default encoding.
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(stream, System.Text.Encoding.Default)
                    iniText = reader.ReadToEnd()
                    reader = Nothing
                    stream = Nothing
                    response.Close()
                    request = Nothing
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Normal, "ERROR while reading REMOTE ini file '" & Engine.BaseUrl & Engine.Product & "/iniv3.txt' (" & ex.Message & ")")
                End Try
            Case Engine.RepositoryTypeEnum.FTP
                Try
                    ' FTP_GetToTemp returns a path even when the transfer failed. That file is
                    ' then empty, so iniText stays empty and the function returns False.
                    Dim tempFile As String = FTP_GetToTemp(Engine.FTPPath & Engine.Product & "/iniv3.txt")
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(tempFile)
                    iniText = reader.ReadToEnd
                    reader.Close()
                    reader = Nothing
                    System.IO.File.Delete(tempFile)
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Debug, "ERROR while checking product updates (" & ex.Message & ")")
                End Try
            Case Engine.RepositoryTypeEnum.UNC
                Try
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(Engine.UNCPath & Engine.Product & "\iniv3.txt")
                    iniText = reader.ReadToEnd
                    reader.Close()
                    reader = Nothing
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Debug, "ERROR while checking product updates (" & ex.Message & ")")
                End Try
        End Select

        If iniText.Length > 0 Then
            ' CRLF is folded to CR before splitting on CR, so a file with bare LF line ends is
            ' read as one line. Each line is split at the first "=" only, so values may themselves
            ' contain "=".
            iniText = iniText.Replace(vbCrLf, vbCr)
            For Each line As String In iniText.Split(vbCr)
                Dim keyValue() As String = line.Split(New Char() {"="c}, 2)
                If keyValue.Length = 2 Then
                    Select Case keyValue(0).ToUpper
                        Case "NAME"
                            Me._name = keyValue(1)
                            Me.Text &= " - " & Me._name
                        Case "EXECUTABLES"
                            ' Pipe-separated names with empty pieces skipped, so "A.exe||B.exe|"
                            ' adds two keys. A name already present makes Hashtable.Add throw, and
                            ' this parsing runs outside any Try; the same holds for RUN,
                            ' DONOTUPDATE and VITALFILENAMES below.
                            Dim executablesStr() As String = keyValue(1).Split("|")
                            For Each filename As String In executablesStr
                                If filename.Length > 0 Then
                                    Me._executables.Add(filename, "")
                                End If
                            Next
                        Case "RUN"
                            Dim runStr() As String = keyValue(1).Split("|")
                            For Each filename As String In runStr
                                If filename.Length > 0 Then
                                    Me._run.Add(filename, "")
                                End If
                            Next
                        Case "DONOTUPDATE"
                            Dim doNotUpdateStr() As String = keyValue(1).Split("|")
                            For Each fileAndFolder As String In doNotUpdateStr
                                If fileAndFolder.Length > 0 Then
                                    Me._doNotUpdate.Add(fileAndFolder, "")
                                End If
                            Next
                        Case "VITALFILENAMES"
                            Dim vitalFilenamesStr() As String = keyValue(1).Split("|")
                            For Each filename As String In vitalFilenamesStr
                                If filename.Length > 0 Then
                                    Me._vitalFilenames.Add(filename, "")
                                End If
                            Next
                        Case "GROUP"
                            ' GROUP values look like "name;description". A value without a
                            ' semicolon leaves a one-element array, so indexing groupStr(1)
                            ' throws; a repeated group name also throws.
                            Dim groupStr() As String = keyValue(1).Split(New Char() {";"c}, 2)
                            Me._groups.Add(groupStr(0), groupStr(1))
                        Case "ISASHELL"
                            ' Only the exact text "1" turns this or VALIDATE on. Any other value
                            ' keeps the False set by InitSettings.
                            If keyValue(1) = "1" Then Me._isAShell = True
                        Case "VALIDATE"
                            If keyValue(1) = "1" Then Me._validate = True
                        Case "BOXSERVER"
                            Me._boxServer = keyValue(1)
                        Case "BOXPRODUCT"
                            ' CInt throws on non-numeric text, and nothing in this method catches
                            ' it.
                            Me._boxProduct = CInt(keyValue(1))
                        Case Else
                            ' A key matching a filename already listed under RUN supplies its
                            ' arguments. "RUN=App.exe" followed by "App.exe=/q" starts App.exe
                            ' with "/q", while an argument line that comes before its RUN entry is
                            ' ignored.
                            If Me._run.ContainsKey(keyValue(0)) Then Me._run(keyValue(0)) = keyValue(1)
                    End Select
                End If
            Next
            ok = True
        End If

        Return ok
    End Function

    ''' <summary>
    ''' Blocks until none of the configured executables is running. It compares each process's main
    ''' module path, upper-cased, with the full destination path of every listed name, and rescans
    ''' every 200 ms while pumping messages.
    ''' </summary>
    Private Sub CheckExecutables()
        lblStatus.Text = Language.SetArgs(Language.Current.Status_WaitingExecutables, Me._name)
        Application.DoEvents()

        Try
            Dim noOpen As Boolean = True
            Do
                noOpen = True
                For Each proc As Process In Process.GetProcesses
                    Application.DoEvents()

                    For Each exeName As String In Me._executables.Keys
                        Try
                            ' Reading MainModule throws for processes that cannot be inspected;
                            ' the empty Catch skips those. Exit For leaves only the name loop, so
                            ' the scan of the remaining processes continues.
                            If proc.MainModule.FileName.ToUpper = IO.Path.GetFullPath(GetDestinationFolder(exeName) & exeName).ToUpper Then
                                noOpen = False
                                Exit For
                            End If
                        Catch innerEx As Exception
                        End Try
                    Next
                Next

                ' Cancelling ends the wait even though a program is still open. UpdateNow checks
                ' the flag right after this call.
                If Me._cancelDownload Then
                    noOpen = True
                End If

                Application.DoEvents()
                Threading.Thread.Sleep(200)
            Loop Until noOpen

        Catch ex As Exception
            ' If the process list itself cannot be read, the user chooses: Yes continues without
            ' waiting, and No cancels the update.
            If MsgBox(Language.Current.Question_ProcessListError, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Me._cancelDownload = True
            End If
        End Try

        ' The user may have switched away to close programs, so the updater is brought back to the
        ' foreground. Failures here are ignored because they do not affect the update.
        If Not Engine.Silent Then
            Try
                AppActivate(Process.GetCurrentProcess.Id)
            Catch ex As Exception
            End Try

            Try
                If Not Me.IsDisposed Then
                    Me.Select()
                    Me.Focus()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole update in order: settings and proxy, an optional self-update check,
    ''' connecting and reading the remote INI, optional licence validation, waiting for open
    ''' programs, renaming vital files, building the file list, an optional review, and then either
    ''' check-only output or lock, download, install and unlock. Failures and cancels jump to
    ''' errorExit, where vital files are restored, downloaded zips deleted, the remote connection
    ''' closed and the outcome reported. The local variables ok and endMessage carry the result to
    ''' that point.
    ''' </summary>
    Public Sub UpdateNow()
        Dim showLog As Boolean = False
        Dim endMessage As String = Language.Current.Status_UpdateComplete
        Dim ok As Boolean = True
        Dim renamedVitalFiles As Boolean = False

        'check for updatecenter updates
        Log.AddEntry(Log.TypeEnum.Debug, "Initializing UpdateCenter...")
        InitSettings()
        _files = New ArrayList
        ' Cancellation is tested between stages, so a click on Close skips straight to the
        ' cleanup.
        If Me._cancelDownload Then GoTo errorExit

        'proxy
        Log.AddEntry(Log.TypeEnum.Debug, "Initializing proxy...")
        ' The system proxy is used when configured. Otherwise a manual proxy is built only when a
        ' server name is given. If building it throws, for example when CInt rejects the port, the
        ' error is logged and _proxy stays Nothing.
        If Engine.ProxyUseIE Then
            Me._proxy = System.Net.WebRequest.GetSystemWebProxy
        ElseIf Engine.ProxyServer.Length > 0 Then
            Try
                _proxy = New System.Net.WebProxy(Engine.ProxyServer, CInt(Engine.ProxyPort))
                With DirectCast(_proxy, System.Net.WebProxy)
                    'bypass
                    .BypassProxyOnLocal = False

                    'username and password
                    If Engine.ProxyUsername <> "" Then
                        ' Explicit credentials are used when a proxy username is configured;
                        ' otherwise the current logon's default credentials are used.
                        .Credentials = New System.Net.NetworkCredential(Engine.ProxyUsername, Engine.ProxyPassword)
                    Else
                        .Credentials = System.Net.CredentialCache.DefaultCredentials
                    End If
                End With
            Catch ex As Exception
                Log.AddEntry(Log.TypeEnum.Debug, "PROXY ERROR... ignoring proxy settings (" & ex.Message & ")")
            End Try
        End If
        If Me._cancelDownload Then GoTo errorExit

        ' Self-update check: the updater's own file listing is read from the fixed base address
        ' and passed through ProcessIni in update-center mode. Any resulting file sets
        ' _newUpdateCenter, which skips all product work below and makes the cleanup relaunch the
        ' updater. The check is skipped when the product being updated is UpdateCenter itself.
        If Engine.SelfUpdate Then
            Log.AddEntry(Log.TypeEnum.Debug, "Checking UpdateCenter updates...")

            Try
                If (Engine.Product <> "UpdateCenter") Then
                    Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Me._baseUpdateCenterUrl & "UpdateCenter/filesv3.txt")
                    request.Headers.Set("Cache-Control", " no-cache")
                    request.Proxy = _proxy
                    Dim response As System.Net.HttpWebResponse = request.GetResponse
                    Dim stream As System.IO.Stream = response.GetResponseStream
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    Dim iniText As String = reader.ReadToEnd()
                    reader = Nothing
                    stream = Nothing
                    response.Close()
                    request = Nothing

                    Me._files.AddRange(ProcessIni("UpdateCenter", iniText, True))
                    If Me._files.Count > 0 Then Me._newUpdateCenter = True
                End If
            Catch ex As Exception
                Log.AddEntry(Log.TypeEnum.Debug, "ERROR while checking UpdateCenter (" & ex.Message & ")")
            End Try
        End If
        If Me._cancelDownload Then GoTo errorExit

        'check for product updates
        If (Not Me._newUpdateCenter) Then
            'ftp connect
            Log.AddEntry(Log.TypeEnum.Debug, "Connecting to '" & Engine.BaseUrl & "'...")
            ' For FTP this opens the connection. HTTP and UNC need no setup and report success.
            If Not InitRemote() Then
                endMessage = Language.Current.Status_ErrorConnecting
                ok = False
                GoTo errorExit
            End If

            Log.AddEntry(Log.TypeEnum.Debug, "Loading remote INI...")
            ' A missing remote INI is fatal only in an interactive full update. In check-only or
            ' silent mode the run continues with the defaults from InitSettings.
            If Not LoadRemoteIni() AndAlso (Not Engine.CheckOnly And Not Engine.Silent) Then
                endMessage = Language.Current.Status_ErrorConnecting
                ok = False
                GoTo errorExit
            End If

            ' Validation loop: the box server's reply is scanned for a RESULT line. 0 marks the
            ' product valid, and 100, 200 or 300 select the message shown. Any other code, or no
            ' RESULT line, leaves endMessage as it was and the loop asks again.
            If _validate Then
                Log.AddEntry(Log.TypeEnum.Normal, "Validating product " & Me._boxProduct & " on box server '" & Me._boxServer & "'...")

                Dim valid As Boolean = False
                Do
                    Try
                        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://" & _boxServer & "/validate.aspx?product=" & Me._boxProduct & "&u=" & Engine.BoxUsername & "&p=" & Engine.BoxPassword & "&c=UpdateCenter")
                        request.Headers.Set("Cache-Control", " no-cache")
                        request.Proxy = _proxy
                        Dim response As System.Net.HttpWebResponse = request.GetResponse
                        Dim stream As System.IO.Stream = response.GetResponseStream
                        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(stream)
                        Dim iniLine As String
                        ' The whole reply is read line by line. Each trimmed line is split at the
                        ' first "=", and only the RESULT key is acted on.
                        Do While reader.Peek <> -1
                            iniLine = reader.ReadLine.Trim
                            Dim keyValue() As String = iniLine.Split(New Char() {"="c}, 2)
                            If keyValue.Length = 2 Then
                                Select Case keyValue(0).ToUpper
                                    Case "RESULT"
                                        Select Case keyValue(1)
                                            Case "0" : valid = True
                                            Case "100" : endMessage = Language.Current.Status_ValidationInvalidUser
                                            Case "200" : endMessage = Language.Current.Status_ValidationInvalidProduct
                                            Case "300" : endMessage = Language.Current.Status_ValidationNoLicense
                                        End Select
                                End Select
                            End If
                        Loop
                        reader = Nothing
                        stream = Nothing
                        response.Close()
                        request = Nothing
                    Catch ex As Exception
                        ' A network or read error ends the update at once without offering to
                        ' re-enter credentials.
                        endMessage = Language.Current.Status_ErrorValidating
                        ok = False
                        GoTo errorExit
                    End Try

                    If valid Then Exit Do
                    ' Silent runs cannot prompt, so an invalid result ends the update.
                    If Engine.Silent Then
                        ok = False
                        GoTo errorExit
                    End If

                    ' The dialog shows the failure message and the current credentials. OK stores
                    ' the edited values in Engine and repeats the request; any other answer ends
                    ' the update.
                    With New Validate
                        .lblResult.Text = endMessage
                        .txtUsername.Text = Engine.BoxUsername
                        .txtPassword.Text = Engine.BoxPassword
                        If .ShowDialog(Me) = DialogResult.OK Then
                            'continue validation, but set the new username and password
                            Engine.BoxUsername = .txtUsername.Text
                            Engine.BoxPassword = .txtPassword.Text
                        Else
                            ok = False
                            GoTo errorExit
                        End If
                    End With
                Loop
            End If
        End If
        If Me._cancelDownload Then GoTo errorExit

        ' An executable given to Engine replaces every RUN entry from the INI, so afterwards only
        ' that file is started, with Engine.ExecuteArgs.
        If (Engine.ExecuteFile.Length > 0) Then
            Me._run.Clear()
            Me._run.Add(Engine.ExecuteFile, Engine.ExecuteArgs)
        End If
        If Me._cancelDownload Then GoTo errorExit

        ' Product steps run only when no updater self-update is pending. Waiting for programs and
        ' renaming files happen only when files will really be replaced.
        If Not Me._newUpdateCenter Then
            If Not Engine.CheckOnly Then
                'check executables
                Log.AddEntry(Log.TypeEnum.Debug, "Checking open executables...")
                CheckExecutables()
                If Me._cancelDownload Then GoTo errorExit

                'rename VITAL files
                Log.AddEntry(Log.TypeEnum.Debug, "Renaming vital files to temporary names...")
                ' Set before the loop, so the cleanup at errorExit also handles a rename that
                ' stopped partway.
                renamedVitalFiles = True
                ' Each existing vital file is moved to "<name>.tmp" to free its original path for
                ' the new copy; ProcessIni then compares versions against the .tmp file. There are
                ' up to three attempts, two seconds apart. After the third failure the update
                ' stops unless it runs silently.
                For Each filename As String In Me._vitalFilenames.Keys
                    If IO.File.Exists(GetDestinationFolder(filename) & filename) Then
                        Dim renameCount As Integer = 0, errorMessage As String = ""
                        Do While renameCount < 3
                            Try
                                ' A leftover .tmp from an earlier run is deleted first because
                                ' File.Move fails when the target already exists.
                                If IO.File.Exists(GetDestinationFolder(filename) & filename & ".tmp") Then IO.File.Delete(GetDestinationFolder(filename) & filename & ".tmp")
                                System.IO.File.Move(GetDestinationFolder(filename) & filename, GetDestinationFolder(filename) & filename & ".tmp")
                                Exit Do
                            Catch ex As Exception
                                renameCount += 1
                                errorMessage = ex.Message
                                System.Threading.Thread.Sleep(2000)
                            End Try
                        Loop
                        If renameCount = 3 Then
                            Log.AddEntry(Log.TypeEnum.Normal, "ERROR renaming vital file '" & filename & "'... (" & errorMessage & ")")
                            If Not Engine.CheckOnly And Not Engine.Silent Then
                                endMessage = Language.Current.Status_ErrorRenamingVitalFiles
                                ok = False
                                GoTo errorExit
                            End If
                        End If
                    End If
                Next
            End If
            If Me._cancelDownload Then GoTo errorExit

            'check for updates
            Log.AddEntry(Log.TypeEnum.Debug, "Checking product updates...")
            ' Same tolerance as for the INI: a missing file listing is fatal only in an
            ' interactive full update.
            If Not CheckProduct() AndAlso (Not Engine.CheckOnly And Not Engine.Silent) Then
                endMessage = Language.Current.Status_ErrorConnecting
                ok = False
                GoTo errorExit
            End If
        End If
        If Me._cancelDownload Then GoTo errorExit

        Log.AddEntry(Log.TypeEnum.Debug, "Starting update process...")
        Dim localDate As String
        Dim fileV() As String
        ' Review mode lists each candidate with its remote and local details, all rows checked.
        ' Unchecked rows are removed from _files through their Tag, which is the same array
        ' instance. Cancelling the dialog counts as a user cancel.
        If Engine.Review Then
            With New Review
                .Text &= " - " & Me._name

                For Each fileData() As Object In Me._files
                    fileV = CType(fileData(8), String())

                    Dim item As ListViewItem = .lstFiles.Items.Add(fileData(0))
                    Dim remoteVersion As FileVersion = fileData(6)
                    Dim localVersion As FileVersion = fileData(9)
                    localDate = CType(fileData(10), String)
                    With item.SubItems
                        .Add(IO.Path.GetExtension(fileData(0)).ToUpper)
                        .Add(remoteVersion.ToRealString)
                        .Add(fileV(0))
                        ' fileV(1) is shown in kilobytes with integer division: "204800" becomes
                        ' "200kb", and larger values get digit grouping.
                        .Add(FormatNumber(CLng(fileV(1)) \ 1024, 0, TriState.True, TriState.True, TriState.True) & "kb")
                        .Add(fileData(2))
                        .Add(localVersion.ToRealString)
                        .Add(localDate)
                    End With
                    item.Tag = fileData
                    item.Checked = True
                Next

                If .ShowDialog = DialogResult.OK Then
                    For Each item As ListViewItem In .lstFiles.Items
                        If Not item.Checked Then Me._files.Remove(item.Tag)
                    Next
                Else
                    Me._cancelDownload = True
                    GoTo errorExit
                End If
                .Dispose()
            End With
        End If

        ' The main list is filled in the same order as _files. LockFiles, DownloadFiles and
        ' InstallFiles rely on this when they select rows by their loop index.
        For Each fileData() As Object In Me._files
            fileV = CType(fileData(8), String())
            
            Dim item As ListViewItem = Me.lstFiles.Items.Add(fileData(0))
            Dim remoteVersion As FileVersion = fileData(6)
            With item.SubItems
                .Add(fileV(0))
                .Add(remoteVersion.ToRealString)
                .Add(FormatNumber(CLng(fileV(1)) \ 1024, 0, TriState.True, TriState.True, TriState.True) & "kb")
                .Add(fileData(2))
            End With
            item.Tag = fileData
        Next

        Try
            ' Check-only mode writes a result file when a name is given and sets the
            ' UpdatesAvailable exit code when anything is pending. It then jumps to cleanup
            ' without touching any local file.
            If Engine.CheckOnly Then
                If Engine.CheckFilename.Length > 0 Then
                    'get groups
                    Log.AddEntry(Log.TypeEnum.Debug, "Saving results to filename...")
                    ' The file starts with the count of pending files. Next comes one
                    ' GROUP=name;description line per distinct non-empty group used by those
                    ' files; a group missing from the INI gets an empty description because the
                    ' Hashtable lookup yields Nothing. Last comes one line per file:
                    ' name=field3|folder|date|version|groups.
                    Dim fs As New System.IO.StreamWriter(Engine.UpdateCenterFolder & Engine.CheckFilename, False, System.Text.Encoding.Default)
                    fs.WriteLine(Me._files.Count)
                    Dim groupsA As New ArrayList
                    Dim groupsLines As String()
                    For Each fileData() As Object In Me._files
                        groupsLines = fileData(5).split(";")
                        For Each groupLine As String In groupsLines
                            If Not groupsA.Contains(groupLine) And groupLine.Length > 0 Then
                                groupsA.Add(groupLine)
                            End If
                        Next
                    Next
                    For Each group As String In groupsA
                        fs.WriteLine("GROUP=" & group & ";" & Me._groups(group))
                    Next

                    For Each fileData() As Object In Me._files
                        Dim remoteVersion As FileVersion = fileData(6)

                        ' fileData(3) is the parsed DateTime, so its text follows the current
                        ' culture's default format.
                        fs.WriteLine(fileData(0) & "=" & fileData(1) & "|" & fileData(2) & "|" & fileData(3) & "|" & remoteVersion.ToRealString & "|" & fileData(5))
                    Next
                    fs.Flush()
                    fs.Close()
                    fs = Nothing
                End If

                If Me._files.Count > 0 Then
                    Engine.ExitCode = Engine.ExitCodes.UpdatesAvailable
                End If
                GoTo errorExit
            End If

            If Me._files.Count > 0 Then

                Dim startUpdate As Boolean = True
                ' With confirmation on, declining leaves ok False and sets showLog. At the end
                ' this makes the auto-close path press Close immediately.
                If Engine.Confirmation Then
                    startUpdate = False
                    If MsgBox(Language.SetArgs(Language.Current.Question_StartUpdate, Me._files.Count), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        startUpdate = True
                    Else
                        endMessage = Language.Current.Status_UpdateCancelled
                        ok = False : showLog = True
                    End If
                End If

                If startUpdate Then
                    If Not Engine.Silent Then
                        ' Single selection makes each stage's highlight show exactly the file
                        ' being handled.
                        Me.lstFiles.MultiSelect = False
                        Me.lstFiles.Items(0).Selected = True
                        Me.lstFiles.Items(0).EnsureVisible()
                    End If

                    'check if zip library exists and download it
                    Log.AddEntry(Log.TypeEnum.Debug, "Checking ZIP library...")
                    ' Installing needs the zip library. If it cannot be fetched, locking,
                    ' downloading and installing are all skipped.
                    If CheckAndDownloadZIPLibrary() Then
                        'lock files (make sure they can be written)
                        Log.AddEntry(Log.TypeEnum.Debug, "Locking files...")
                        Dim locks As Hashtable = LockFiles(Me._files)

                        ' A lock table shorter than the file list means LockFiles stopped early on
                        ' Abort, a silent failure or a closed prompt, so nothing is downloaded.
                        ' Unlocking below runs after every outcome, so no file stays held open.
                        If (locks.Count = Me._files.Count) Then
                            'download files
                            Log.AddEntry(Log.TypeEnum.Debug, "Downloading files...")
                            If DownloadFiles(Me._files, locks) Then
                                If Me._cancelDownload Then GoTo errorExit

                                'install update
                                Log.AddEntry(Log.TypeEnum.Debug, "Installing files...")
                                If Not InstallFiles(Me._files, locks) Then
                                    endMessage = Language.Current.Status_ErrorInstallingFiles
                                    ok = False
                                End If
                            Else
                                endMessage = Language.Current.Status_ErrorDownloadingFiles
                                ok = False
                            End If
                        Else
                            endMessage = Language.Current.Status_ErrorLockingFiles
                            ok = False
                        End If

                        Log.AddEntry(Log.TypeEnum.Debug, "Unlocking files...")
                        UnlockFiles(locks)
                        locks = Nothing
                    End If
                End If
            Else
                ' Nothing is pending. The message box and showLog apply only in confirmation mode.
                endMessage = Language.Current.Status_AlreadyUpdated
                If Engine.Confirmation Then
                    MsgBox(Language.Current.Question_AlreadyUpdated, MsgBoxStyle.Information)
                    showLog = True
                End If
            End If

        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Debug, "ERROR while updating! (" & ex.Message & ")")

            ' Unexpected errors set the ErrorUpdating exit code. A non-zero exit code makes the
            ' Close button warn instead of offering to start programs.
            Engine.ExitCode = Engine.ExitCodes.ErrorUpdating

            If Not Engine.Silent Then
                endMessage = Language.Current.Status_ErrorUpdating
                ' Only this path sets the field read by lblStatus_Click, so the log opens from the
                ' status label only after an unexpected error.
                ok = False : Me._showLog = True
                Beep()
            End If
        End Try

' Common target for every early exit and for the normal end of the update.
errorExit:
        'rename VITAL files (back)
        If renamedVitalFiles Then
            Log.AddEntry(Log.TypeEnum.Debug, "Renaming vital files to original names...")
            For Each filename As String In Me._vitalFilenames.Keys
                If IO.File.Exists(GetDestinationFolder(filename) & filename) Then
                    'Remove TMP file
                    Try
                        IO.File.Delete(GetDestinationFolder(filename) & filename & ".tmp")
                    Catch ex As Exception
                        Log.AddEntry(Log.TypeEnum.Debug, "ERROR removing temporary vital file! (" & ex.Message & ")")
                    End Try
                Else
                    If IO.File.Exists(GetDestinationFolder(filename) & filename & ".tmp") Then
                        Try
                            System.IO.File.Move(GetDestinationFolder(filename) & filename & ".tmp", GetDestinationFolder(filename) & filename)
                        Catch ex As Exception
                            Log.AddEntry(Log.TypeEnum.Debug, "ERROR renaming vital file! (" & ex.Message & ")")
                        End Try
                    End If
                End If
            Next
        End If

        'remove files
        Log.AddEntry(Log.TypeEnum.Debug, "Deleting temporary files...")
        ' Removes the downloaded .zip of every listed file, whether or not it was installed.
        DeleteTempFiles(Me._files)
        Me._files = Nothing

        Me.btnClose.Enabled = True
        Me._proxy = Nothing

        ' A cancel overrides any earlier outcome message.
        If Me._cancelDownload Then
            ok = False
            endMessage = Language.Current.Status_UserCancelled
        End If

        If (Not Me._newUpdateCenter) Then
            CloseRemote()
        End If

        ' After a successful updater self-update, Engine.ReRun is called and this window closes. A
        ' failed start is logged and, when interactive, reported.
        If Me._newUpdateCenter And Not Engine.CheckOnly Then
            If ok Then
                Try
                    Engine.ReRun(False, True)
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Debug, "ERROR starting UpdateCenter.exe! (" & ex.Message & ")")
                    If Not Engine.Silent Then
                        MsgBox(Language.SetArgs(Language.Current.Question_ErrorStartingExecutable, "UpdateCenter.exe", ex.Message), MsgBoxStyle.Exclamation)
                    End If
                End Try
            Else
                Log.AddEntry(Log.TypeEnum.Debug, "ERR Error updating UpdateCenter! (" & endMessage & ")")
            End If

            If Not Engine.Silent Then Me.Close()
        Else
            If ok Then
                Log.AddEntry(Log.TypeEnum.Debug, "OK Product updated successfully. (" & endMessage & ")")
            Else
                Log.AddEntry(Log.TypeEnum.Debug, "ERR Error while updating! (" & endMessage & ")")
            End If

            If Not Engine.Silent Then
                ' The status turns green or red. On failure the hand cursor marks the label as
                ' clickable.
                Me.lblStatus.ForeColor = IIf(ok, Color.DarkGreen, Color.DarkRed)
                Me.lblStatus.Text = endMessage
                If Not ok Then Me.lblStatus.Cursor = Cursors.Hand
                Beep()
                Me._closingActive = True
                ' The countdown starts only when the auto-close box is ticked.
                ' chkCloseTimer_CheckedChanged can start it later because _closingActive is now
                ' set.
                If Me.chkCloseTimer.Checked Then
                    Me.tmrClosing.Enabled = True
                    If showLog Then Me.btnClose.PerformClick()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the product's filesv3.txt from the repository and appends ProcessIni's candidates to
    ''' _files. It returns True whenever text was read, even when no file needs updating.
    ''' </summary>
    Private Function CheckProduct() As Boolean
        Dim hasFiles As Boolean = False
        Dim iniText As String = ""

        Select Case Engine.RepositoryType
            Case Engine.RepositoryTypeEnum.HTTP
                Try
                    Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Engine.BaseUrl & Engine.Product & "/filesv3.txt")
                    request.Headers.Set("Cache-Control", " no-cache")
                    request.Proxy = _proxy
                    Dim response As System.Net.HttpWebResponse = request.GetResponse
                    Dim stream As System.IO.Stream = response.GetResponseStream
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    iniText = reader.ReadToEnd()
                    reader = Nothing
                    stream = Nothing
                    response.Close()
                    request = Nothing
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Debug, "ERROR while checking product updates (" & ex.Message & ")")
                End Try
            Case Engine.RepositoryTypeEnum.FTP
                Try
                    Dim tempFile As String = FTP_GetToTemp(Engine.FTPPath & Engine.Product & "/filesv3.txt")
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(tempFile)
                    iniText = reader.ReadToEnd
                    reader.Close()
                    reader = Nothing
                    System.IO.File.Delete(tempFile)
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Debug, "ERROR while checking product updates (" & ex.Message & ")")
                End Try
            Case Engine.RepositoryTypeEnum.UNC
                Try
                    Dim reader As System.IO.StreamReader = New System.IO.StreamReader(Engine.UNCPath & Engine.Product & "\filesv3.txt")
                    iniText = reader.ReadToEnd
                    reader.Close()
                    reader = Nothing
                Catch ex As Exception
                    Log.AddEntry(Log.TypeEnum.Debug, "ERROR while checking product updates (" & ex.Message & ")")
                End Try
        End Select

        If iniText.Length > 0 Then
            ' ProcessIni is called outside the transport Try blocks, so a malformed date in the
            ' listing propagates from here.
            Me._files.AddRange(ProcessIni(Engine.Product, iniText, False))
            hasFiles = True
        End If

        Return hasFiles
    End Function

    ''' <summary>
    ''' Downloads a remote FTP file into a new empty temp file and returns its path. A failed
    ''' transfer is logged and the path is still returned, leaving an empty file for the caller.
    ''' </summary>
    Private Function FTP_GetToTemp(ByVal remotePath As String) As String
        Me.barStatus.Value = 0
        Dim localPath As String = IO.Path.GetTempFileName

        Try
            Me._ftp.DownloadFile(localPath, remotePath)
        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Normal, "ERROR while getting remote FTP file '" & remotePath & "' (" & ex.Message & ")")
        End Try

        Return localPath
    End Function

    ''' <summary>
    ''' Fetches the zip library from the update-center address into the update-center folder when it
    ''' is missing; only its presence is checked. It returns False only when the check or the
    ''' download threw.
    ''' </summary>
    Private Function CheckAndDownloadZIPLibrary() As Boolean
        Dim ok As Boolean = True
        Dim zipLibrary As String = "ICSharpCode.SharpZipLib.dll"

        Try
            If Not (System.IO.File.Exists(GetDestinationFolder(zipLibrary) & zipLibrary)) Then
                Log.AddEntry(Log.TypeEnum.Debug, "Downloading ZIP library...")

                'download it
                Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Me._baseUpdateCenterUrl & "UpdateCenter/" & zipLibrary)
                request.Headers.Set("Cache-Control", " no-cache")
                request.Proxy = _proxy
                Dim response As System.Net.HttpWebResponse = request.GetResponse
                Dim stream As System.IO.Stream = response.GetResponseStream
                Dim fs As New System.IO.FileStream(GetDestinationFolder(zipLibrary) & zipLibrary, IO.FileMode.Create)
                Try
                    Dim len As Integer
                    Dim size As Integer = 4096
                    Dim buffer(size - 1) As Byte
                    Dim currProcess As Integer = 0
                    Do
                        ' Copies in 4 KB blocks. The running byte count can exceed the bar's
                        ' Maximum, which makes the assignment throw, so that assignment is wrapped
                        ' and ignored.
                        len = stream.Read(buffer, 0, size)
                        If len = 0 Then Exit Do

                        currProcess += len
                        fs.Write(buffer, 0, len)
                        fs.Flush()
                        Try
                            Me.barStatus.Value = currProcess
                        Catch ex As Exception
                        End Try

                        Application.DoEvents()
                    Loop
                Finally
                    ' The Finally closes the file and the response even if reading fails; the
                    ' outer Catch then reports False.
                    fs.Close()
                    response.Close()
                End Try
                fs = Nothing
                stream = Nothing
                request = Nothing
            End If
        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Debug, "ERROR checking and downloading ZIP library! (" & ex.Message & ")")
            ok = False
        End Try

        Return ok
    End Function

    ''' <summary>
    ''' Turns a file listing into update candidates. Each line "name=f0|f1|f2|version|folder|groups"
    ''' with a single "=" and six fields is compared with the local copy, and other shapes are
    ''' ignored. A file is queued when it is missing locally, newer by version, or equal or unknown
    ''' by version but at least five seconds newer by date. In product listings, Force re-adds any
    ''' file not already dropped by the group or root-level rules.
    ''' </summary>
    Private Function ProcessIni(ByVal product As String, ByVal text As String, ByVal updateCenter As Boolean) As ArrayList
        Me._SUBFOLDERNODOTS = False

        Dim files As New ArrayList

        For Each line As String In text.Split(vbCr)
            line = line.Trim
            If line.Length > 0 Then
                ' Splitting on every "=" means a line with a second "=" yields more than two parts
                ' and is skipped.
                Dim keyValue() As String = line.Split("=")
                If keyValue.Length = 2 Then
                    Dim fileV() As String = keyValue(1).Split("|")
                    If fileV.Length = 6 Then
                        ' Convert.ToDateTime uses the current culture and throws on unparsable
                        ' text; nothing in this method catches that.
                        Dim checkDate As DateTime = System.Convert.ToDateTime(fileV(0))
                        Dim remoteVersion As FileVersion = FileVersion.FromString(keyValue(0), fileV(3), Me._isAShell)
                        Dim checkFolder As String = fileV(4)
                        ' Folder example: "lib.x64" becomes "lib\x64\", or "lib.x64\" after a
                        ' SUBFOLDERNODOTS line. An empty folder stays empty and means the
                        ' destination root.
                        If (Not Me._SUBFOLDERNODOTS) Then checkFolder = checkFolder.Replace(".", "\")
                        If checkFolder <> "" Then checkFolder &= "\"
                        Dim groups() As String = fileV(5).Split(";")
                        Dim checkUpdate As Boolean = True

                        ' At the destination root the zip library is never queued, and
                        ' UpdateCenter.exe only from the update-center listing, so a product
                        ' listing cannot replace either one.
                        If checkFolder = "" And _
                            ((keyValue(0).ToUpper = "UPDATECENTER.EXE" And Not updateCenter) Or _
                            (keyValue(0).ToUpper = "ICSHARPCODE.SHARPZIPLIB.DLL")) Then
                            checkUpdate = False
                        End If

                        ' A file is kept when at least one of its groups is not excluded. With
                        ' NotGroups {"A"}, groups "A;B" stay and "A" alone is dropped. An empty
                        ' group field splits into one empty name, which stays unless the empty
                        ' name is itself excluded.
                        If Engine.NotGroups.Length > 0 Then
                            checkUpdate = False
                            For Each group As String In groups
                                If Array.IndexOf(Engine.NotGroups, group) = -1 Then
                                    checkUpdate = True
                                    Exit For
                                End If
                            Next
                        End If

                        If checkUpdate Then
                            'ok, check with local file or temp file
                            Dim localVersion As FileVersion = New FileVersion(False)
                            Dim localLastWriteTime As String = ""
                            ' GetDestinationFolder receives folder plus name, so only root-level
                            ' update-center files match its list.
                            Dim checkFilename As String = GetDestinationFolder(checkFolder & keyValue(0)) & checkFolder & keyValue(0)

                            'Check VITAL FILE
                            If Not Engine.CheckOnly Then
                                For Each vitalFile As String In Me._vitalFilenames.Keys
                                    If (checkFolder & keyValue(0) = vitalFile) Then
                                        checkFilename &= ".tmp"
                                        Exit For
                                    End If
                                Next
                            End If

                            If IO.File.Exists(checkFilename) Then
                                'now check version/date
                                Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(checkFilename)
                                ' The local write time is built as text for the review list. The
                                ' date part is zero-padded but the time part is not, so 09:05:03
                                ' becomes "9:5:3".
                                Dim fiLastWriteTimeD As String = String.Concat(New String() {fileInfo.LastWriteTime.Year, "-", fileInfo.LastWriteTime.Month.ToString.PadLeft(2, "0"), "-", fileInfo.LastWriteTime.Day.ToString.PadLeft(2, "0")})
                                Dim fiLastWriteTimeT As String = String.Concat(New String() {fileInfo.LastWriteTime.Hour, ":", fileInfo.LastWriteTime.Minute, ":", fileInfo.LastWriteTime.Second})
                                localLastWriteTime = fiLastWriteTimeD & " " & fiLastWriteTimeT

                                ' The do-not-update rule applies only when a local file exists; a
                                ' missing file is still queued.
                                For Each notDoFile As String In Me._doNotUpdate.Keys
                                    If (checkFolder & keyValue(0) = notDoFile) Then
                                        checkUpdate = False
                                        Exit For
                                    End If
                                Next

                                If checkUpdate Then
                                    localVersion = New FileVersion(checkFilename, Me._isAShell)

                                    ' Unknown and Equal both fall back to comparing dates. Newer
                                    ' keeps the file queued and Older drops it.
                                    Select Case remoteVersion.CompareTo(localVersion)
                                        Case FileVersion.CompareToResult.Unknown
                                            Log.AddEntry(Log.TypeEnum.Debug, "File '" & checkFolder & keyValue(0) & "' version is UKNNOWN, checking date...")
                                            ' The difference is remote minus local. A remote time
                                            ' 10 seconds after the local one gives 10, which is
                                            ' not under 5, so the file stays queued; 3 seconds, or
                                            ' an older remote time, drops it.
                                            If checkDate.Subtract(fileInfo.LastWriteTime).TotalSeconds < 5 Then
                                                checkUpdate = False
                                            End If
                                            Log.AddEntry(Log.TypeEnum.Normal, "Local last write time: " & fileInfo.LastWriteTime.ToString("yyyy-MM-dd hh:mm"))
                                            Log.AddEntry(Log.TypeEnum.Debug, "Remote last write time: " & checkDate.ToString("yyyy-MM-dd hh:mm"))
                                        Case FileVersion.CompareToResult.Newer
                                            Log.AddEntry(Log.TypeEnum.Debug, "Remote file '" & checkFolder & keyValue(0) & "' version is NEWER, checked for download...")
                                        Case FileVersion.CompareToResult.Equal
                                            Log.AddEntry(Log.TypeEnum.Debug, "Remote file '" & checkFolder & keyValue(0) & "' version is SAME, checking last write time...")
                                            If checkDate.Subtract(fileInfo.LastWriteTime).TotalSeconds < 5 Then
                                                checkUpdate = False
                                            End If
                                            Log.AddEntry(Log.TypeEnum.Normal, "Local last write time: " & fileInfo.LastWriteTime.ToString("yyyy-MM-dd hh:mm"))
                                            Log.AddEntry(Log.TypeEnum.Debug, "Remote last write time: " & checkDate.ToString("yyyy-MM-dd hh:mm"))
                                        Case FileVersion.CompareToResult.Older
                                            Log.AddEntry(Log.TypeEnum.Debug, "Remote file '" & checkFolder & keyValue(0) & "' version is OLDER, UNchecked for download...")
                                            checkUpdate = False
                                    End Select
                                End If
                            End If

                            ' Force overrides the version, date and do-not-update checks for
                            ' product files but not the group and root-level rules, because those
                            ' already skipped this block.
                            If Engine.Force And Not updateCenter Then checkUpdate = True

                            If checkUpdate Then
                                ' The array's slot order is the contract read by UpdateNow,
                                ' DownloadFiles, InstallFiles and DeleteTempFiles; fileV is stored
                                ' whole at slot 8 for the list columns.
                                files.Add(New Object() {keyValue(0), fileV(2), checkFolder, checkDate, product, fileV(5), remoteVersion, updateCenter, fileV, localVersion, localLastWriteTime})
                            End If
                        End If
                    End If
                ElseIf keyValue.Length = 1 Then
                    ' Lines without "=" can be directives. Only SUBFOLDERNODOTS is recognized, and
                    ' it affects only the lines after it.
                    Select Case keyValue(0).ToUpper
                        Case "SUBFOLDERNODOTS"
                            Me._SUBFOLDERNODOTS = True
                    End Select
                End If
            End If
        Next

        Return files
    End Function

    ''' <summary>
    ''' Downloads the zip of every file except those whose lock entry is False (the user chose
    ''' Ignore). Entries holding a FileStream or Nothing are downloaded. The first exception stops
    ''' the loop and returns False, leaving the remaining files unfetched.
    ''' </summary>
    Private Function DownloadFiles(ByVal files As ArrayList, ByRef locks As Hashtable) As Boolean
        Dim ok As Boolean = True

        Try
            Dim currFile As Integer = 0
            Dim doDownload As Boolean
            Dim curr As Object
            Dim filename As String, filesize As Integer, checkFolder As String

            For Each fileData() As Object In files
                doDownload = True

                If Not Engine.Silent Then
                    lstFiles.Items(currFile).Selected = True
                    lstFiles.Items(currFile).EnsureVisible()
                End If

                ' The lookup uses the same array instance LockFiles stored, so only
                ' reference-equal entries match.
                If locks.ContainsKey(fileData) Then
                    curr = locks(fileData)
                    If Not TypeOf curr Is IO.FileStream Then
                        If TypeOf curr Is Boolean Then doDownload = CBool(curr)
                    End If
                End If

                If doDownload Then
                    filename = CType(fileData(0), String)
                    filesize = CType(fileData(1), Integer)
                    checkFolder = CType(fileData(2), String)
                    ' The zip name flattens the folder into the filename: "lib\x64\" and "Foo.dll"
                    ' give "lib.x64.Foo.dll", and DownloadFile adds ".zip".
                    filename = checkFolder.Replace("\", ".") & filename
                    
                    If Not Engine.Silent Then
                        lblStatus.Text = Language.SetArgs(Language.Current.Status_Downloading, filename)
                        barStatus.Minimum = 0
                        barStatus.Value = 0
                        ' The progress maximum comes from the third pipe field stored in slot 1;
                        ' CType throws if that text is not numeric, which ends the loop through
                        ' the Catch.
                        barStatus.Maximum = filesize
                    End If
                    Application.DoEvents()

                    ' Slot 7 selects the update-center source and slot 4 the product folder on the
                    ' server.
                    DownloadFile(fileData(7), fileData(4), filename)
                End If

                currFile += 1
            Next
        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Debug, "ERROR downloading files! (" & ex.Message & ")")
            ok = False
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Copies "&lt;flattened name&gt;.zip" from the remote folder into the local destination
    ''' folder: update-center files and HTTP repositories by web request, FTP through the
    ''' connection, and UNC by a plain file copy. Exceptions are not caught here, so they end
    ''' DownloadFiles' loop.
    ''' </summary>
    Private Sub DownloadFile(ByVal updateCenter As Boolean, ByVal folder As String, ByVal filename As String)
        ' The folder is resolved from the flattened name, so only a root-level update-center file
        ' lands in the update-center folder.
        Dim destinationFolder As String = GetDestinationFolder(filename)

        filename &= ".zip"
        Dim localPath As String = destinationFolder & filename

        If updateCenter Or Engine.RepositoryType = Engine.RepositoryTypeEnum.HTTP Then
            ' Example: product "Prod" and file "lib.x64.Foo.dll.zip" give BaseUrl &
            ' "Prod/lib.x64.Foo.dll.zip"; update-center files use the fixed base address instead.
            Dim remoteFullPath As String = IIf(updateCenter, Me._baseUpdateCenterUrl, Engine.BaseUrl) & folder & "/" & filename
            Log.AddEntry(Log.TypeEnum.Normal, "Downloading '" & remoteFullPath & "' to '" & localPath & "'")

            ' Any zip left from an earlier run is removed before the new download.
            If System.IO.File.Exists(localPath) Then IO.File.Delete(localPath)
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(remoteFullPath)
            request.Headers.Set("Cache-Control", " no-cache")
            request.Proxy = _proxy
            Dim response As System.Net.HttpWebResponse = request.GetResponse
            Dim stream As System.IO.Stream = response.GetResponseStream
            Dim fs As New System.IO.FileStream(localPath, IO.FileMode.Create)
            Try
                Dim len As Integer
                Dim size As Integer = 4096
                Dim buffer(size - 1) As Byte
                Dim currProcess As Integer = 0
                Do
                    len = stream.Read(buffer, 0, size)
                    If len = 0 Then Exit Do

                    currProcess += len
                    fs.Write(buffer, 0, len)
                    fs.Flush()
                    Try
                        Me.barStatus.Value = currProcess
                    Catch ex As Exception
                    End Try

                    Application.DoEvents()
                Loop
            Finally
                fs.Close()
                response.Close()
            End Try
            fs = Nothing
            stream = Nothing
            request = Nothing
        ElseIf Engine.RepositoryType = Engine.RepositoryTypeEnum.FTP Then
            ' Progress for this path comes from the _ftp event handlers rather than from a copy
            ' loop here.
            DownloadFileFTP(localPath, Engine.FTPPath & folder & "/" & filename)
        ElseIf Engine.RepositoryType = Engine.RepositoryTypeEnum.UNC Then
            ' The UNC share is read with backslash separators, and the remote folder name is the
            ' product folder from slot 4.
            Dim in_fs As New IO.FileStream(Engine.UNCPath & folder & "\" & filename, IO.FileMode.Open, IO.FileAccess.Read)
            Dim out_fs As New IO.FileStream(localPath, IO.FileMode.Create)

            Dim len As Integer
            Dim size As Integer = 4096
            Dim buffer(size - 1) As Byte
            Dim currProcess As Integer = 0
            Do
                len = in_fs.Read(buffer, 0, size)
                If len = 0 Then Exit Do

                currProcess += len
                out_fs.Write(buffer, 0, len)
                out_fs.Flush()
                Try
                    Me.barStatus.Value = currProcess
                Catch ex As Exception
                End Try

                Application.DoEvents()
            Loop

            out_fs.Close()
            out_fs = Nothing
            in_fs.Close()
            in_fs = Nothing
        End If
    End Sub

    Private Sub DownloadFileFTP(ByVal localPath As String, ByVal remoteFile As String)
        Me._ftp.DownloadFile(localPath, remoteFile)
    End Sub

    ''' <summary>
    ''' Opens each existing target file with exclusive read/write access, so nothing else can change
    ''' it before installing. The table maps each file's array to its open FileStream, to False when
    ''' the user chose Ignore, or to Nothing when the file does not exist yet. Returning early
    ''' leaves the table shorter than the list, which UpdateNow treats as a locking failure.
    ''' </summary>
    Private Function LockFiles(ByVal files As ArrayList) As Hashtable
        Dim locks As New Hashtable

        barStatus.Minimum = 0
        barStatus.Value = 0
        barStatus.Maximum = files.Count

        Dim currFile As Integer = 0
        For Each fileData() As Object In files
            If Not Engine.Silent Then
                lstFiles.Items(currFile).Selected = True
                lstFiles.Items(currFile).EnsureVisible()
            End If

            Dim filename As String = CType(fileData(0), String)
            Dim fsize As Integer = CType(fileData(1), Integer)
            Dim checkFolder As String = CType(fileData(2), String)
            lblStatus.Text = Language.SetArgs(Language.Current.Status_Locking, filename)
            Application.DoEvents()

            If IO.File.Exists(GetDestinationFolder(checkFolder & filename) & checkFolder & filename) Then
                Dim fs As System.IO.FileStream
                Do
                    Try
                        fs = New IO.FileStream(GetDestinationFolder(checkFolder & filename) & checkFolder & filename, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                        locks.Add(fileData, fs)
                        Exit Do
                    Catch ex As Exception
                        Log.AddEntry(Log.TypeEnum.Normal, "ERROR locking '" & checkFolder & filename & "'! (" & ex.Message & ")")
                        If Not Engine.Silent Then
                            ' Retry loops and tries again. Abort returns the table as it is.
                            ' Ignore records False, so the file is neither downloaded nor
                            ' installed. Any other answer leaves the file without an entry, which
                            ' also fails the count check.
                            Select Case MsgBox(Language.SetArgs(Language.Current.Question_FileLocked, GetDestinationFolder(checkFolder & filename) & checkFolder & filename), MsgBoxStyle.AbortRetryIgnore)
                                Case MsgBoxResult.Retry  'Do nothing
                                Case MsgBoxResult.Abort : Return locks
                                Case MsgBoxResult.Ignore
                                    locks.Add(fileData, False)
                                    Log.AddEntry(Log.TypeEnum.Debug, "IGNORING file '" & checkFolder & filename & "'!")
                                    Exit Do
                                Case Else
                                    Exit Do
                            End Select
                        Else
                            Return locks
                        End If
                    End Try
                Loop
            Else
                locks.Add(fileData, Nothing)
            End If

            currFile += 1
            Try
                Me.barStatus.Value = currFile
            Catch ex As Exception
            End Try
        Next

        Return locks
    End Function

    ''' <summary>
    ''' Closes every FileStream still held in the table and then empties it. Entries holding False
    ''' or Nothing are only counted for progress. The returned value is True on every path.
    ''' </summary>
    Private Function UnlockFiles(ByRef locks As Hashtable) As Boolean
        Dim ok As Boolean = True

        barStatus.Minimum = 0
        barStatus.Value = 0
        barStatus.Maximum = locks.Count

        Dim currFile As Integer = 0
        For Each value As Object In locks.Values
            If TypeOf value Is IO.FileStream Then
                UnlockFile(CType(value, IO.FileStream))
            End If
            currFile += 1
            Try
                Me.barStatus.Value = currFile
            Catch ex As Exception
            End Try
        Next

        locks.Clear()
        Return ok
    End Function

    ''' <summary>
    ''' Closes one lock stream and returns False if closing threw. The variable passed by reference
    ''' is cleared; InstallFiles passes a converted expression, so it clears its table entry itself.
    ''' </summary>
    Private Function UnlockFile(ByRef fs As IO.FileStream) As Boolean
        Dim ok As Boolean = True

        lblStatus.Text = Language.SetArgs(Language.Current.Status_Unlocking, fs.Name)
        Application.DoEvents()
        Try
            fs.Close()
        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Normal, "ERROR unlocking '" & fs.Name & "'! (" & ex.Message & ")")
            ok = False
        End Try
        fs = Nothing

        Return ok
    End Function

    ''' <summary>
    ''' Installs each downloaded zip over its target file and stamps the remote date on it. The
    ''' first exception stops the remaining files and returns False.
    ''' </summary>
    Private Function InstallFiles(ByVal files As ArrayList, ByRef locks As Hashtable) As Boolean
        ' Disabling Close also makes Main_Closing refuse to close the window while files are being
        ' replaced; UpdateNow re-enables it at errorExit.
        btnClose.Enabled = False

        barStatus.Minimum = 0
        barStatus.Value = 0
        barStatus.Maximum = files.Count

        Dim ok As Boolean = True

        Try
            Dim currFile As Integer = 0
            Dim currValue As Object
            Dim doInstall As Boolean
            Dim filename As String, checkFolder As String, fileDate As DateTime
            Dim zipFile As ICSharpCode.SharpZipLib.Zip.ZipFile
            For Each fileData() As Object In files
                doInstall = True

                If Not Engine.Silent Then
                    lstFiles.Items(currFile).Selected = True
                    lstFiles.Items(currFile).EnsureVisible()
                End If

                If locks.ContainsKey(fileData) Then
                    'Check if locked?
                    currValue = locks(fileData)

                    ' The lock is released just before the file is overwritten. A failed unlock or
                    ' a False entry skips the file, and a Nothing entry installs it. The entry is
                    ' then set to Nothing, so UnlockFiles does not close the stream a second time.
                    If TypeOf currValue Is IO.FileStream Then
                        doInstall = UnlockFile(CType(currValue, IO.FileStream))
                    ElseIf TypeOf currValue Is Boolean Then
                        doInstall = CBool(currValue)
                    End If

                    locks(fileData) = Nothing
                End If

                If doInstall Then
                    'extract the update
                    filename = CType(fileData(0), String)
                    checkFolder = CType(fileData(2), String)
                    fileDate = CType(fileData(3), Date)

                    lblStatus.Text = Language.SetArgs(Language.Current.Status_Installing, filename)
                    Application.DoEvents()
                    ' The old file is deleted and any missing subfolder is created before
                    ' extraction.
                    If IO.File.Exists(GetDestinationFolder(checkFolder & filename) & checkFolder & filename) Then
                        IO.File.Delete(GetDestinationFolder(checkFolder & filename) & checkFolder & filename)
                    End If
                    If Not IO.Directory.Exists(GetDestinationFolder(checkFolder & filename) & checkFolder) Then
                        IO.Directory.CreateDirectory(GetDestinationFolder(checkFolder & filename) & checkFolder)
                    End If

                    ' The archive path uses the same flattened name as DownloadFile, inside the
                    ' folder resolved for the target.
                    zipFile = New ICSharpCode.SharpZipLib.Zip.ZipFile(GetDestinationFolder(checkFolder & filename) & checkFolder.Replace("\", ".") & filename & ".zip")
                    ' Each archive entry is streamed to the target path with FileMode.Create, so
                    ' the target ends up holding the data of the last entry read.
                    For Each fileInZip As ICSharpCode.SharpZipLib.Zip.ZipEntry In zipFile
                        Dim inStream As System.IO.Stream = zipFile.GetInputStream(fileInZip)
                        Dim fs As New System.IO.FileStream(GetDestinationFolder(checkFolder & filename) & checkFolder & filename, IO.FileMode.Create)

                        Dim len As Integer
                        Dim size As Integer = 4096
                        Dim buffer(size - 1) As Byte
                        Dim currProcess As Integer = 0
                        Do
                            len = inStream.Read(buffer, 0, size)
                            If len = 0 Then Exit Do
                            currProcess += len
                            fs.Write(buffer, 0, len)
                            fs.Flush()
                            Application.DoEvents()
                        Loop
                        fs.Close()
                        fs = Nothing
                        inStream.Close()
                        inStream = Nothing
                        ' Stamping the remote date as the write time lets the next ProcessIni date
                        ' check, under five seconds, treat the file as current when versions are
                        ' equal or unknown.
                        IO.Directory.SetLastWriteTime(GetDestinationFolder(checkFolder & filename) & checkFolder & filename, fileDate)
                    Next
                    zipFile.Close()
                    zipFile = Nothing
                End If

                currFile += 1
                Try
                    Me.barStatus.Value = currFile
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Debug, "ERROR installing files! (" & ex.Message & ")")
            ok = False
        End Try

        Return ok
    End Function

    ''' <summary>
    ''' Deletes the "&lt;flattened name&gt;.zip" left in the destination for each listed file,
    ''' skipping any that are already gone.
    ''' </summary>
    Private Sub DeleteTempFiles(ByVal files As ArrayList)
        lblStatus.Text = Language.Current.Status_DeletingTempFiles
        barStatus.Minimum = 0
        barStatus.Value = 0
        barStatus.Maximum = files.Count
        Application.DoEvents()

        Dim currFile As Integer = 0
        For Each fileData() As Object In files
            Dim folder As String, filename As String = CType(fileData(0), String)
            folder = CType(fileData(2), String)
            filename = folder.Replace("\", ".") & filename

            Application.DoEvents()
            If IO.File.Exists(GetDestinationFolder(filename) & filename & ".zip") Then IO.File.Delete(GetDestinationFolder(filename) & filename & ".zip")

            currFile += 1
            Try
                Me.barStatus.Value = currFile
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Sets the cancel flag so running loops stop at their next check. With exit code 0 it offers
    ''' to start the RUN programs; otherwise it warns when programs were configured. It then closes
    ''' the form, which Main_Closing refuses while the button is disabled.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me._cancelDownload = True
        Me.tmrClosing.Enabled = False

        If Engine.ExitCode = 0 Then
            'Run files if there are any
            If Me._run.Count > 0 Then
                If MsgBox(Language.SetArgs(Language.Current.Question_FinishStartExecutable, Me._name), MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    'start executables
                    Run()
                End If
            End If
        Else
            If (Not Engine.Silent) And Me._run.Count > 0 Then
                MsgBox(Language.SetArgs(Language.Current.Question_FinishUpdateError, Me._name), MsgBoxStyle.Critical)
            End If
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts every RUN entry from the destination folder with its arguments, reporting each
    ''' failure separately. Nothing starts in silent mode. The timer is stopped first so a later
    ''' tick cannot call this again.
    ''' </summary>
    Private Sub Run()
        Me.tmrClosing.Enabled = False

        If Not Engine.Silent Then
            Dim p As Process
            For Each filename As String In Me._run.Keys
                Try
                    p = New Process
                    With p.StartInfo
                        .FileName = Engine.DestinationFolder & filename
                        .Arguments = Me._run(filename)
                        ' The working directory is the destination folder without its trailing
                        ' backslash.
                        .WorkingDirectory = Engine.DestinationFolder.TrimEnd("\"c)
                    End With
                    p.Start()
                    p.Dispose()
                Catch ex As Exception
                    MsgBox(Language.SetArgs(Language.Current.Question_ErrorStartingExecutable, filename, ex.Message), MsgBoxStyle.Exclamation)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Counts down once per tick. When the counter reaches 0, the programs are started and the form
    ''' closes.
    ''' </summary>
    Private Sub tmrClosing_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClosing.Tick
        If Me._closing = 0 Then
            Run()
            Me.Close()
        Else
            ' The original status text is stored in Tag on the first tick, so each tick appends
            ' only the current countdown line instead of stacking lines.
            If lblStatus.Tag Is Nothing Then lblStatus.Tag = lblStatus.Text
            lblStatus.Text = lblStatus.Tag & vbCrLf & Language.SetArgs(Language.Current.Status_Closing, Me._closing)
            Me._closing -= 1
        End If
    End Sub

    Private Sub lblStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus.Click, lblSimpleStatus.Click
        ' The log opens in Notepad only after UpdateNow's unexpected-error path; the path is
        ' quoted so spaces survive.
        If Me._showLog Then Process.Start("notepad.exe", """" & Log.GetFilename(Log.TypeEnum.General) & """")
    End Sub

    ''' <summary>
    ''' Paints a 176-pixel side panel whose colour fades from opaque at the top to transparent above
    ''' the logo, plus a centred title at x 88, y 41. The polygon outlines an upward arrow: tip at
    ''' (88,100), head edges at y 150 from x 20 to 156, and a shaft from x 50 to 126 down to y 200.
    ''' It is filled with white fading to transparent, and a grey line marks the panel edge.
    ''' </summary>
    Private Sub Main_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim panelWidth As Integer = 176
        Dim formGraphics As Graphics = e.Graphics
        formGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        Dim panelBrush As LinearGradientBrush = New LinearGradientBrush(New PointF(0, 0), New PointF(0, Me.ClientSize.Height - picLogo.Height), Color.FromArgb(255, 60, 120, 180), Color.FromArgb(0, 60, 120, 180))
        formGraphics.FillRectangle(panelBrush, New Rectangle(0, 0, panelWidth, Me.ClientSize.Height - picLogo.Height))

        'Text and Logo
        Dim sf As New StringFormat
        With sf
            .Alignment = StringAlignment.Center
        End With
        Dim titleFont As New Font("Tahoma", 12, FontStyle.Bold)
        formGraphics.DrawString(Language.Current.Main_PaintTitle, titleFont, Brushes.White, panelWidth / 2, 41, sf)
        titleFont.Dispose()
        sf.Dispose()
        panelBrush.Dispose()

        Dim graph1Poly As New ArrayList
        graph1Poly.Add(New PointF(panelWidth / 2, 100))
        graph1Poly.Add(New PointF(panelWidth - 20, 150))
        graph1Poly.Add(New PointF(panelWidth - 50, 150))
        graph1Poly.Add(New PointF(panelWidth - 50, 200))
        graph1Poly.Add(New PointF(50, 200))
        graph1Poly.Add(New PointF(50, 150))
        graph1Poly.Add(New PointF(20, 150))
        Dim graph1Points() As PointF = graph1Poly.ToArray(GetType(PointF))
        Dim graph1Brush As LinearGradientBrush = New LinearGradientBrush(New PointF(0, 100), New PointF(0, 200), Color.FromArgb(255, 255, 255, 255), Color.FromArgb(0, 255, 255, 255))
        formGraphics.FillPolygon(graph1Brush, graph1Points)
        graph1Brush.Dispose()

        formGraphics.DrawLine(Pens.LightGray, panelWidth, 0, panelWidth, Me.ClientSize.Height)
    End Sub

    Private Sub barStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles barStatus.Click

    End Sub

    ''' <summary>
    ''' Mirrors text, font and colour to the compact label, so the simple view shows the same status
    ''' as the advanced one.
    ''' </summary>
    Private Sub lblStatus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus.TextChanged
        With lblSimpleStatus
            .Text = lblStatus.Text
            .Font = lblStatus.Font
            .ForeColor = lblStatus.ForeColor
        End With
    End Sub

    ''' <summary>
    ''' Widens the form to 592 pixels and shifts it left by half the growth to keep it centred. From
    ''' 400 pixels, diff is 192 and Left moves 96; the detailed list and status label then replace
    ''' the simple view.
    ''' </summary>
    Private Sub lblAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAdvanced.Click
        Dim originalSizeX As Integer = 592
        Dim diff As Integer = originalSizeX - Me.Width
        Me.Left -= diff / 2
        Me.Width = originalSizeX

        lblAdvanced.Visible = False
        lblSimpleStatus.Visible = False
        chkCloseTimer.Visible = True
        lstFiles.Visible = True
        lblStatus.Visible = True
    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The close is refused while the Close button is disabled, which only happens during
        ' InstallFiles.
        If Not Me.btnClose.Enabled Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Chooses the folder by exact, case-insensitive name: "updatecenter.exe" resolves to
    ''' UpdateCenterFolder, but "lib\UpdateCenter.exe" or a flattened name with a folder prefix
    ''' resolves to DestinationFolder.
    ''' </summary>
    Private Function GetDestinationFolder(ByVal filename As String) As String
        If Array.IndexOf(_updateCenterFiles, filename.ToUpper) > -1 Then
            Return Engine.UpdateCenterFolder
        Else
            Return Engine.DestinationFolder
        End If
    End Function

    Private Sub chkCloseTimer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCloseTimer.CheckedChanged
        ' Unticking stops the countdown at once. Ticking restarts it only after UpdateNow has
        ' finished, and the counter keeps its current value.
        If Not Me.chkCloseTimer.Checked Then
            Me.tmrClosing.Enabled = False
        Else
            If Me._closingActive Then Me.tmrClosing.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Prepares the configured repository. Only FTP needs a connection; an unknown repository type
    ''' yields False.
    ''' </summary>
    Private Function InitRemote() As Boolean
        Dim ok As Boolean = False

        Select Case Engine.RepositoryType
            Case Engine.RepositoryTypeEnum.HTTP
                ok = True
            Case Engine.RepositoryTypeEnum.FTP
                ok = InitFTP()
            Case Engine.RepositoryTypeEnum.UNC
                ok = True
        End Select

        Return ok
    End Function

    ''' <summary>
    ''' Creates and opens the FTP connection from Engine's settings. It returns True whenever
    ''' Connect does not throw; binary transfer and the passive or active mode are set only when the
    ''' connection reports itself open.
    ''' </summary>
    Private Function InitFTP() As Boolean
        Dim ok As Boolean = False

        Try
            Me._ftp = New EnterpriseDT.Net.Ftp.FTPConnection
            With Me._ftp
                .ServerAddress = Engine.FTPServer
                .ServerPort = Engine.FTPPort
                .UserName = Engine.Username
                .Password = Engine.Password
                .Connect()
                If .IsConnected Then
                    .TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
                    If Engine.FTPPassive Then
                        .ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.PASV
                    Else
                        .ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
                    End If
                End If
            End With

            ok = True
        Catch ex As Exception
            Log.AddEntry(Log.TypeEnum.Normal, "ERROR connecting to FTP server '" & Engine.FTPServer & "'! (" & ex.Message & ")")
        End Try

        Return ok
    End Function

    ''' <summary>
    ''' Only FTP holds a connection to release; HTTP and UNC need no cleanup.
    ''' </summary>
    Private Sub CloseRemote()
        Select Case Engine.RepositoryType
            Case Engine.RepositoryTypeEnum.HTTP
            Case Engine.RepositoryTypeEnum.FTP : CloseFTP()
            Case Engine.RepositoryTypeEnum.UNC
        End Select
    End Sub

    Private Sub CloseFTP()
        If Me._ftp IsNot Nothing Then
            With Me._ftp
                If .IsConnected Then
                    ' The True argument is passed to the connection's Close before the field is
                    ' cleared.
                    .Close(True)
                End If
            End With
        End If

        Me._ftp = Nothing
    End Sub

    ''' <summary>
    ''' Each FTP download resets the bar and sizes it to the announced file length.
    ''' </summary>
    Private Sub _ftp_Downloading(ByVal sender As Object, ByVal e As EnterpriseDT.Net.Ftp.FTPFileTransferEventArgs) Handles _ftp.Downloading
        Me.barStatus.Maximum = e.FileSize
        Me.barStatus.Value = 0
    End Sub

    Private Sub _ftp_BytesTransferred(ByVal sender As Object, ByVal e As EnterpriseDT.Net.Ftp.BytesTransferredEventArgs) Handles _ftp.BytesTransferred
        Try
            Me.barStatus.Value = e.ByteCount
            ' While bytes arrive, a pending cancel aborts the current transfer. DoEvents keeps the
            ' Close button responsive during long transfers, and errors from the bar or the cancel
            ' are ignored.
            If Me._cancelDownload And Me._ftp.IsTransferring = True Then Me._ftp.CancelTransfer()
        Catch ex As Exception
        End Try
        Application.DoEvents()
    End Sub

    Private Sub _ftp_Downloaded(ByVal sender As Object, ByVal e As EnterpriseDT.Net.Ftp.FTPFileTransferEventArgs) Handles _ftp.Downloaded
        Me.barStatus.Value = 0
    End Sub
End Class
