Imports System
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Text.RegularExpressions

''' <summary>
''' Every member is Shared, so these settings act as process-wide state: Main fills them in the
''' order defaults, INI file, command line, then the manual form, and each later source overrides
''' the earlier ones.
''' </summary>
Public Class Engine
#Region "Enumerations"
  ''' <summary>
  ''' Zero and -1/-2 report outcomes, while values from -100 down report failures; Main hands
  ''' ExitCode to Environment.Exit only when CheckOnly is set.
  ''' </summary>
  Public Enum ExitCodes
    NoUpdates = 0
    UpdatesAvailable = -1
    TempFileDeleted = -2

    InvalidCommandLine = -100
    ErrorUpdating = -101
    ErrorLaunchingUpdateCenter = -102
    IniNotFound = -103
    ErrorDeletingTempFile = -104
  End Enum

  ''' <summary>
  ''' Chosen from the prefix of BaseUrl by RepositoryType.
  ''' </summary>
  Public Enum RepositoryTypeEnum
    HTTP
    FTP
    UNC
  End Enum
#End Region

  ' general stuff
  Private Shared _DestinationFolder As String = ""
  ''' <summary>
  ''' Stored exactly as assigned; the UpdateCenterFolder getter adds the trailing backslash on each
  ''' read.
  ''' </summary>
  Private Shared _UpdateCenterFolder As String = ""
  Private Shared _baseUrl As String

#Region "Properties"
  ''' <summary>
  ''' Main resets this to a zero-length array rather than Nothing, so the Length checks in the
  ''' argument loop and in GetArgs are valid before any groups are given.
  ''' </summary>
  Public Shared NotGroups() As String

  ' command line arguments
  Public Shared Product As String = ""
  Public Shared Backup As Boolean = False
  Public Shared CheckOnly As Boolean = False
  Public Shared Confirmation As Boolean = False
  Public Shared Silent As Boolean = False
  ''' <summary>
  ''' Main's default block does not reset this, so it stays True unless NODEBUG is passed.
  ''' </summary>
  Public Shared Debug As Boolean = True
  Public Shared SelfUpdate As Boolean = True
  ''' <summary>
  ''' Filled only when CHECKONLY comes earlier in the argument list than the file name, because the
  ''' loop tests CheckOnly as each argument arrives.
  ''' </summary>
  Public Shared CheckFilename As String = ""
  Public Shared Review As Boolean = False
  Public Shared Force As Boolean = False
  Public Shared ExecuteFile As String = ""
  Public Shared ExecuteArgs As String = ""

  ' interop stuff
  Public Shared ExitCode As Integer = 0

  ' proxy settings
  Public Shared ProxyServer As String = ""
  Public Shared ProxyPort As String = ""
  Public Shared ProxyUsername As String = ""
  Public Shared ProxyPassword As String = ""
  Public Shared ProxyUseIE As Boolean = True

  ' box authentication
  Public Shared BoxUsername As String = ""
  Public Shared BoxPassword As String = ""

  ' http/ftp authentication
  Public Shared Username As String = ""
  Public Shared Password As String = ""

  ' ftp-specific
  Public Shared FTPPassive As Boolean = True
  ''' <summary>
  ''' Assignments from text (command line, INI, form) go through VB's implicit String-to-Integer
  ''' conversion, so non-numeric text throws an InvalidCastException there.
  ''' </summary>
  Public Shared FTPPort As Integer = 21

  ' extra
  Private Shared IniFilename As String
  ''' <summary>
  ''' True when this run was started with DELETETEMP, or after ReRun launched the non-temporary
  ''' executable; either way it stops the end of Main from launching another DELETETEMP cleanup.
  ''' </summary>
  Private Shared _deleteTemp As Boolean = False
  ''' <summary>
  ''' Key for Encode and Decode; its characters are used in turn and wrap around to the first.
  ''' </summary>
  Private Shared _EncryptKey As String = "ENCRYPTION-KEY"

  ''' <summary>
  ''' Reads always end in a backslash, so callers can append file names directly; for example
  ''' "C:\App" reads back as "C:\App\".
  ''' </summary>
  Public Shared Property UpdateCenterFolder() As String
    Get
      Dim returnValue As String = _UpdateCenterFolder

      If Not returnValue.EndsWith("\") Then
        returnValue &= "\"
      End If

      Return returnValue
    End Get
    Set(ByVal value As String)
      _UpdateCenterFolder = value
    End Set
  End Property

  ''' <summary>
  ''' Same trailing-backslash rule as UpdateCenterFolder; an empty value reads back as a single "\".
  ''' </summary>
  Public Shared Property DestinationFolder() As String
    Get
      Dim returnValue As String = _DestinationFolder

      If Not returnValue.EndsWith("\") Then
        returnValue &= "\"
      End If

      Return returnValue
    End Get
    Set(ByVal value As String)
      _DestinationFolder = value
    End Set
  End Property

  ''' <summary>
  ''' The slash is added once on assignment, so the stored value itself is normalized; assigning
  ''' Nothing throws on EndsWith.
  ''' </summary>
  Public Shared Property BaseUrl() As String
    Get
      Return _baseUrl
    End Get
    Set(ByVal value As String)
      _baseUrl = value

      If Not _baseUrl.EndsWith("/") Then
        _baseUrl &= "/"
      End If
    End Set
  End Property

  Public Shared ReadOnly Property UNCPath() As String
    Get
      Dim returnValue As String = BaseUrl

      If Not returnValue.EndsWith("\") Then
        returnValue &= "\"
      End If

      Return returnValue
    End Get
  End Property

  Public Shared ReadOnly Property FTPPath() As String
    Get
      Dim returnValue As String = BaseUrl
      Dim server As String = FTPServer

      If server.Length > 0 Then
        returnValue = returnValue.Remove(0, 6)
        returnValue = returnValue.Remove(0, server.Length)
      End If

      If Not returnValue.EndsWith("/") Then
        returnValue &= "/"
      End If

      Return returnValue
    End Get
  End Property

  Public Shared ReadOnly Property FTPServer() As String
    Get
      Dim returnValue As String = BaseUrl
      Dim endIndex As Integer

      If returnValue.ToUpper.StartsWith("FTP://") Then
        returnValue = returnValue.Remove(0, 6)
        endIndex = returnValue.IndexOf("/")

        If endIndex > 0 Then
          returnValue = returnValue.Substring(0, endIndex)
        End If
      End If

      Return returnValue
    End Get
  End Property

  ''' <summary>
  ''' The test ignores case; anything without an http, https or ftp scheme, such as a drive path or
  ''' share, counts as UNC.
  ''' </summary>
  Public Shared ReadOnly Property RepositoryType() As RepositoryTypeEnum
    Get
      If BaseUrl.ToUpper.StartsWith("HTTP://") Or BaseUrl.ToUpper.StartsWith("HTTPS://") Then
        Return RepositoryTypeEnum.HTTP
      ElseIf BaseUrl.ToUpper.StartsWith("FTP://") Then
        Return RepositoryTypeEnum.FTP
      Else
        Return RepositoryTypeEnum.UNC
      End If
    End Get
  End Property
#End Region

#Region "Startup method"
  ''' <summary>
  ''' Runs in a fixed order: logging, language, defaults, INI, arguments, self-copy relaunch, manual
  ''' form, update form, and last the cleanup launch, with GoTo theEnd jumping straight to the
  ''' cleanup.
  ''' </summary>
  <STAThread()> _
  Public Shared Sub Main(ByVal launchArgs() As String)
    Dim m As Main
    Dim manualForm As Manual
    Dim x As Integer
    Dim arg As String
    Dim i As Integer
    Dim launchProcess As Process
    Dim errorMessage As String
    Dim ex As Exception

    ' enable XP styles if applicable
    Application.EnableVisualStyles()
    Application.DoEvents()

    ' add error handlers
    AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_UnhandledException
    AddHandler Application.ThreadException, AddressOf Application_ThreadException

    ' start logging
    UpdateCenterFolder = Application.StartupPath
    Log.AddEntry(Log.TypeEnum.Debug, "Starting from '" & UpdateCenterFolder & "'")

    ' HideSecrets masks the -K, -PK and -BOXK values before the command line reaches the log.
    Log.AddEntry(Log.TypeEnum.Debug, "Starting with '" & HideSecrets(System.Environment.CommandLine) & "'")

    ' load language
    Log.AddEntry(Log.TypeEnum.Debug, "Initializing language...")
    Language.Init()

    ' set default settings
    _baseUrl = "http://updatecenter.example/"
    Product = ""
    DestinationFolder = UpdateCenterFolder
    ReDim NotGroups(-1)
    Backup = False
    CheckOnly = False
    Confirmation = False
    CheckFilename = ""
    Force = False
    ProxyServer = ""
    ProxyPort = ""
    ProxyUsername = ""
    ProxyPassword = ""
    ProxyUseIE = True
    BoxUsername = ""
    BoxPassword = ""
    Username = ""
    Password = ""
    FTPPassive = True
    FTPPort = 21
    ' Built from UpdateCenterFolder, so that property must be set before this line.
    IniFilename = UpdateCenterFolder & "UpdateCenter.ini"

    ' load INI settings
    Log.AddEntry(Log.TypeEnum.Debug, "Loading INI file...")
    ' Loaded after the defaults and before the arguments, so arguments win over the INI file; an
    ' -I argument is parsed after this call and in this run changes only where SaveIni writes and
    ' what GetArgs passes on.
    LoadIni()

    ' process command line arguments
    For Each arg In launchArgs
      ' Exact keywords are matched first; anything else falls to the prefix tests in Case Else and
      ' then to the positional slots.
      Select Case arg.ToUpper
        ' Cleanup mode: up to three delete attempts 2 seconds apart; x reaches 3 only when every
        ' attempt failed, and the jump to theEnd skips the update entirely.
        Case "DELETETEMP"
          _deleteTemp = True
          x = 0
          errorMessage = ""

          While x < 3
            Try
              File.Delete(UpdateCenterFolder & "UPDATECENTER.TEMP.EXE")
              ExitCode = ExitCodes.TempFileDeleted
              Exit While
            Catch ex
              errorMessage = ex.Message
              Thread.Sleep(2000)
            End Try
            x += 1
          End While

          If x = 3 Then
            Log.AddEntry(Log.TypeEnum.Debug, "ERROR deleting temporary file (" & errorMessage & ")")
            ExitCode = ExitCodes.ErrorDeletingTempFile
          End If
          GoTo theEnd

        Case "BACKUP"
          Backup = True
        Case "CHECKONLY"
          CheckOnly = True
        Case "CONFIRMATION"
          Confirmation = True
        Case "SILENT"
          Silent = True
        Case "FORCE"
          [Force] = True
        Case "NODEBUG"
          Debug = False
        Case "NOSELFUPDATE"
          SelfUpdate = False
        Case "REVIEW"
          Review = True
        Case "-PIE"
          ProxyUseIE = True

        Case Else
          ' Each option is the prefix glued to its value, as in -D"C:\App\"; prefixes are tested
          ' in this order, so a new option must not start with an earlier prefix.
          If arg.ToUpper.StartsWith("-D") Then
            ' destination folder
            arg = arg.Remove(0, 2)
            ' The runtime strips matching quotes, but a value ending in a backslash arrives with a
            ' literal trailing quote, because backslash-quote is read as an escaped quote; this
            ' removes it.
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            DestinationFolder = arg
          ElseIf arg.ToUpper.StartsWith("-BU") Then
            ' baseurl
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            BaseUrl = arg
          ElseIf arg.ToUpper.StartsWith("-EF") Then
            ' execute file
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ExecuteFile = arg
          ElseIf arg.ToUpper.StartsWith("-EA") Then
            ' execute args
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ExecuteArgs = arg
          ElseIf arg.ToUpper.StartsWith("-I") Then
            ' inifile
            arg = arg.Remove(0, 2)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            IniFilename = arg
          ElseIf arg.ToUpper.StartsWith("-U") Then
            ' username
            arg = arg.Remove(0, 2)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            Username = arg
          ElseIf arg.ToUpper.StartsWith("-K") Then
            ' password
            arg = arg.Remove(0, 2)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            Password = arg
          ElseIf arg.ToUpper.StartsWith("-FPORT") Then
            ' ftp port
            arg = arg.Remove(0, 6)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ' Implicit conversion: a non-numeric value throws here, outside any Try, and ends up
            ' in the unhandled-exception handler.
            FTPPort = arg
          ElseIf arg.ToUpper.StartsWith("-FPASSIVE") Then
            ' ftp passive
            arg = arg.Remove(0, 9)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ' Only the exact text "1" selects passive mode; any other value selects active.
            FTPPassive = arg = "1"
          ElseIf arg.ToUpper.StartsWith("-PS") Then
            ' proxy server
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ProxyServer = arg
          ElseIf arg.ToUpper.StartsWith("-PP") Then
            ' proxy port
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ProxyPort = arg
          ElseIf arg.ToUpper.StartsWith("-PU") Then
            ' proxy username
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ProxyUsername = arg
          ElseIf arg.ToUpper.StartsWith("-PK") Then
            ' proxy password
            arg = arg.Remove(0, 3)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ProxyPassword = arg
          ElseIf arg.ToUpper.StartsWith("-BOXU") Then
            ' box username
            arg = arg.Remove(0, 5)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            BoxUsername = arg
          ElseIf arg.ToUpper.StartsWith("-BOXK") Then
            ' box password
            arg = arg.Remove(0, 5)
            If arg.EndsWith("""") Then
              arg = arg.Remove(arg.Length - 1, 1)
            End If

            ' Positional arguments: with CheckOnly set, each one replaces CheckFilename; otherwise
            ' the first becomes Product and the second is split on ";" into NotGroups, and any
            ' more are ignored.
            BoxPassword = arg
          ElseIf CheckOnly Then
            ' check filename
            CheckFilename = arg
          ElseIf Product.Length = 0 Then
            ' product to update
            Product = arg
          ElseIf NotGroups.Length = 0 Then
            ' groups not to be updated
            NotGroups = arg.Split(";"c)
          End If
      End Select
    Next

    ' temporary launch if temp file is used
    If Not CheckOnly AndAlso Application.ExecutablePath.ToUpper.EndsWith("UPDATECENTER.EXE") Then
      ' Running as UPDATECENTER.EXE, the program copies itself to UPDATECENTER.TEMP.EXE and
      ' relaunches the copy with the same settings, so the update runs from the copy; this is
      ' retried three times, 3 seconds apart.
      For i = 1 To 3
        Try
          If File.Exists(UpdateCenterFolder & "UPDATECENTER.TEMP.EXE") Then
            File.Delete(UpdateCenterFolder & "UPDATECENTER.TEMP.EXE")
          End If
          File.Copy(Application.ExecutablePath, UpdateCenterFolder & "UPDATECENTER.TEMP.EXE")

          ' End stops the process at once, so this run never reaches theEnd and launches no
          ' cleanup; the copy's own run does that.
          ReRun(True, True)
          End
        Catch tmpEx As Exception
          Log.AddEntry(Log.TypeEnum.Debug, "ERROR launching temporary update center on retry " & i & " (" & tmpEx.Message & ")")
          ExitCode = ExitCodes.ErrorLaunchingUpdateCenter

          ' After the third failure the alert is shown and the process ends without updating.
          If i = 3 Then
            MsgBox(Language.Current.Alert_ErrorLaunching, MsgBoxStyle.Exclamation)
            End
          End If

          Thread.Sleep(3000)
        End Try
      Next
    End If

    ' manual update, show form
    If Product.Length = 0 Then
      ' With no product given, the settings come from the manual form; Cancel jumps to theEnd,
      ' which still launches the cleanup unless _deleteTemp is set.
      manualForm = New Manual
      With manualForm
        If .ShowDialog = DialogResult.OK Then
          Product = .cmbProductUpdate.Text
          DestinationFolder = .txtDestinationFolder.Text
          BaseUrl = .txtBaseUrl.Text
          Username = .txtUsername.Text
          Password = .txtPassword.Text
          FTPPassive = .chkFTPPassive.Checked
          ' Text-to-Integer conversion: non-numeric text in the port box throws here.
          FTPPort = .txtFTPPort.Text
          ProxyServer = .txtProxyServer.Text
          ProxyPort = .txtProxyPort.Text
          ProxyUsername = .txtProxyUsername.Text
          ProxyPassword = .txtProxyPassword.Text
          ProxyUseIE = .chkProxyUseIE.Checked
          BoxUsername = .txtBoxUsername.Text
          BoxPassword = .txtBoxPassword.Text
          SelfUpdate = .chkSelfUpdate.Checked
          Review = .chkReview.Checked
          [Force] = .chkForce.Checked

          .Dispose()
        Else
          GoTo theEnd
        End If
      End With
      manualForm = Nothing
    End If

    ' launch main form
    m = New Main
    ' CheckOnly and Silent runs call UpdateNow directly on this thread instead of running the
    ' message loop, so the form is never shown.
    If CheckOnly Or Silent Then
      m.UpdateNow()
    Else
      Application.Run(m)
    End If

    m.Dispose()
    m = Nothing

' A CheckOnly run exits with ExitCode and launches no cleanup; other runs, unless _deleteTemp is
' set, start UPDATECENTER.EXE DELETETEMP to remove the temporary copy, which ends the main
' executable, temporary copy, cleanup chain.
theEnd:
    ' bye
    If CheckOnly Then
      Environment.Exit(ExitCode)
    ElseIf Not _deleteTemp Then
      launchProcess = New Process
      With launchProcess.StartInfo
        ' The trailing backslash is trimmed because UpdateCenterFolder always ends in one.
        .FileName = Path.Combine(UpdateCenterFolder.TrimEnd("\"c), "UPDATECENTER.EXE")
        .Arguments = "DELETETEMP"
        .WorkingDirectory = UpdateCenterFolder.TrimEnd("\"c)
      End With
      launchProcess.Start()
    End If
  End Sub

  ''' <summary>
  ''' Only logs; the CLR still ends the process after an unhandled exception on any thread.
  ''' </summary>
  Private Shared Sub AppDomain_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
    Dim ex As Exception = CType(e.ExceptionObject, Exception)
    Log.AddEntry(Log.TypeEnum.Debug, "UNHANDLED APPLICATION EXCEPTION: " & ex.Message)
    Log.AddEntry(Log.TypeEnum.Debug, ex.StackTrace)
    Log.AddEntry(Log.TypeEnum.Debug, "-------------------------------")
  End Sub

  ''' <summary>
  ''' Handling this event lets Windows Forms keep running after an exception on the UI thread, so
  ''' the exception is only logged.
  ''' </summary>
  Private Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
    Log.AddEntry(Log.TypeEnum.Debug, "UNHANDLED THREAD EXCEPTION: " & e.Exception.Message)
    Log.AddEntry(Log.TypeEnum.Debug, e.Exception.StackTrace)
    Log.AddEntry(Log.TypeEnum.Debug, "--------------------------")
  End Sub
#End Region

#Region "Methods"
  ''' <summary>
  ''' Reads KEY=VALUE lines, splitting on the first "=" only, so values may contain "="; keys ignore
  ''' case, and unknown keys or lines without "=" are skipped.
  ''' </summary>
  Private Shared Sub LoadIni()
    Dim tmpSR As StreamReader = Nothing
    Dim tmpEx As Exception
    Dim tmpTxt As String
    Dim tmpParts() As String

    If File.Exists(IniFilename) Then
      Try
        tmpSR = New StreamReader(IniFilename, System.Text.Encoding.Default)
        While tmpSR.Peek <> -1
          ' Only the whole line is trimmed, so in "BASEURL = x" the key is "BASEURL " and is not
          ' recognized.
          tmpTxt = tmpSR.ReadLine.Trim
          tmpParts = tmpTxt.Split(New [Char]() {"="c}, 2)
          If tmpParts.Length = 2 Then
            Select Case tmpParts(0).ToUpper
              Case "BASEURL"
                BaseUrl = tmpParts(1)
              Case "USERNAME"
                Username = tmpParts(1)
              Case "PASSWORD"
                ' Passwords are stored in Encode's digit form; malformed text decodes to an empty
                ' password.
                Password = Decode(tmpParts(1))
              Case "FTPPASSIVE"
                FTPPassive = (tmpParts(1) = "1")
              Case "FTPPORT"
                FTPPort = tmpParts(1)
              Case "PROXYSERVER"
                ProxyServer = tmpParts(1)
              Case "PROXYPORT"
                ProxyPort = tmpParts(1)
              Case "PROXYUSERNAME"
                ProxyUsername = tmpParts(1)
              Case "PROXYPASSWORD"
                ProxyPassword = Decode(tmpParts(1))
              Case "PROXYUSEIE"
                ProxyUseIE = (tmpParts(1) = "1")
              Case "BOXUSERNAME"
                BoxUsername = tmpParts(1)
              Case "BOXPASSWORD"
                BoxPassword = Decode(tmpParts(1))
              Case "SELFUPDATE"
                SelfUpdate = (tmpParts(1) = "1")
              Case "REVIEW"
                Review = (tmpParts(1) = "1")
              Case "FORCE"
                [Force] = (tmpParts(1) = "1")
            End Select
          End If
        End While
        tmpSR.Close()
        tmpSR = Nothing
      Catch tmpEx
        If tmpSR IsNot Nothing Then tmpSR.Close()
        Log.AddEntry(Log.TypeEnum.Debug, "ERROR while reading ini file (" & tmpEx.Message & ")")
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Overwrites the whole file with the keys LoadIni reads, booleans as 1/0 and passwords through
  ''' Encode; a failure is only logged.
  ''' </summary>
  Public Shared Sub SaveIni()
    Dim tmpSW As StreamWriter
    Dim tmpEx As Exception

    Try
      tmpSW = New StreamWriter(IniFilename, False, System.Text.Encoding.Default)
      tmpSW.WriteLine("BASEURL=" & BaseUrl)
      tmpSW.WriteLine("USERNAME=" & Username)
      tmpSW.WriteLine("PASSWORD=" & Encode(Password))
      tmpSW.WriteLine("FTPPASSIVE=" & IIf(FTPPassive, "1", "0"))
      tmpSW.WriteLine("FTPPORT=" & FTPPort)
      tmpSW.WriteLine("PROXYSERVER=" & ProxyServer)
      tmpSW.WriteLine("PROXYPORT=" & ProxyPort)
      tmpSW.WriteLine("PROXYUSERNAME=" & ProxyUsername)
      tmpSW.WriteLine("PROXYPASSWORD=" & Encode(ProxyPassword))
      tmpSW.WriteLine("PROXYUSEIE=" & IIf(ProxyUseIE, "1", "0"))
      tmpSW.WriteLine("BOXUSERNAME=" & BoxUsername)
      tmpSW.WriteLine("BOXPASSWORD=" & Encode(BoxPassword))
      tmpSW.WriteLine("REVIEW=" & IIf(Review, "1", "0"))
      tmpSW.WriteLine("SELFUPDATE=" & IIf(SelfUpdate, "1", "0"))
      tmpSW.WriteLine("FORCE=" & IIf([Force], "1", "0"))
      tmpSW.Flush()
      tmpSW.Close()
      tmpSW = Nothing
    Catch tmpEx
      Log.AddEntry(Log.TypeEnum.Debug, "ERROR while saving ini file (" & tmpEx.Message & ")")
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds a command line in the form Main's parser accepts, so a relaunched process gets the
  ''' same settings; DELETETEMP is never emitted, and passwords appear in clear text.
  ''' </summary>
  Public Shared Function GetArgs() As String
    Dim tmpParameters As String

    ' Product comes first so the child's parser assigns it to the Product slot before CHECKONLY
    ' makes later positional arguments fill CheckFilename.
    tmpParameters = Product & " "
    If Backup Then
      tmpParameters &= "BACKUP "
    End If

    If CheckOnly Then
      tmpParameters &= "CHECKONLY """ & CheckFilename & """ "
    End If

    If Confirmation Then
      tmpParameters &= "CONFIRMATION "
    End If

    If Silent Then
      tmpParameters &= "SILENT "
    End If

    If [Force] Then
      tmpParameters &= "FORCE "
    End If

    If Not Debug Then
      tmpParameters &= "NODEBUG "
    End If

    If Not SelfUpdate Then
      tmpParameters &= "NOSELFUPDATE "
    End If

    If Review Then
      tmpParameters &= "REVIEW "
    End If

    If DestinationFolder.Length > 0 Then
      tmpParameters &= "-D""" & DestinationFolder & """ "
    End If

    If BaseUrl.Length > 0 Then
      tmpParameters &= "-BU""" & BaseUrl & """ "
    End If

    If Username.Length > 0 Then
      tmpParameters &= "-U""" & Username & """ "
    End If

    If Password.Length > 0 Then
      tmpParameters &= "-K""" & Password & """ "
    End If

    ' Port and passive mode are written every time, even at their defaults.
    tmpParameters &= "-FPORT""" & FTPPort & """ "
    ' IIf returns an Object, which concatenation turns into "1" or "0", the only forms the
    ' parser's "1" test needs.
    tmpParameters &= "-FPASSIVE""" & IIf(FTPPassive, 1, 0) & """ "

    If ProxyServer.Length > 0 Then
      tmpParameters &= "-PS""" & ProxyServer & """ "
    End If

    If ProxyPort.Length > 0 Then
      tmpParameters &= "-PP""" & ProxyPort & """ "
    End If

    If ProxyUsername.Length > 0 Then
      tmpParameters &= "-PU""" & ProxyUsername & """ "
    End If

    If ProxyPassword.Length > 0 Then
      tmpParameters &= "-PK""" & ProxyPassword & """ "
    End If

    If ProxyUseIE Then
      tmpParameters &= "-PIE "
    End If

    If BoxUsername.Length > 0 Then
      tmpParameters &= "-BOXU""" & BoxUsername & """ "
    End If

    If BoxPassword.Length > 0 Then
      tmpParameters &= "-BOXK""" & BoxPassword & """ "
    End If

    If ExecuteFile.Length > 0 Then
      tmpParameters &= "-EF""" & ExecuteFile & """ "
    End If

    If ExecuteArgs.Length > 0 Then
      tmpParameters &= "-EA""" & ExecuteArgs & """ "
    End If

    If IniFilename.Length > 0 Then
      tmpParameters &= "-I""" & IniFilename & """ "
    End If

    If NotGroups.Length > 0 Then
      ' Written last, quoted and joined with ";", matching the split in Main.
      tmpParameters &= """" & Join(NotGroups, ";") & """"
    End If

    Return tmpParameters
  End Function

  ''' <summary>
  ''' Starts UPDATECENTER.TEMP.EXE or UPDATECENTER.EXE from UpdateCenterFolder with GetArgs' command
  ''' line and returns the started process.
  ''' </summary>
  Public Shared Function ReRun(ByVal temporary As Boolean, ByVal setArgs As Boolean) As Process
    Dim args As String = GetArgs()
    Dim tmpProc As Process

    ' DestinationFolder ends in a backslash, giving -D"C:\App\" in which backslash-quote would
    ' escape the quote; doubling the backslash makes the runtime read one literal backslash
    ' followed by a closing quote.
    args = args.Replace("\""", "\\""")

    tmpProc = New Process
    With tmpProc.StartInfo
      .FileName = Path.Combine(UpdateCenterFolder.TrimEnd("\"c), IIf(temporary, "UPDATECENTER.TEMP.EXE", "UPDATECENTER.EXE"))
      .Arguments = args
      .WorkingDirectory = UpdateCenterFolder.TrimEnd("\"c)
    End With

    Log.AddEntry(Log.TypeEnum.Debug, "Executing UpdateCenter" & IIf(temporary, " Temporary", "") & " (" & tmpProc.StartInfo.FileName & ") with the following arguments: " & HideSecrets(tmpProc.StartInfo.Arguments))
    tmpProc.Start()
    ' the new run's own chain deletes the temporary copy it makes; a DELETETEMP from here could delete it before it starts
    If Not temporary Then _deleteTemp = True

    Return tmpProc
  End Function

  ' masks password arguments before they are written to the log
  Private Shared Function HideSecrets(ByVal text As String) As String
    If text Is Nothing Then Return text
    ' The lookbehind requires the dash to follow the start, whitespace or a quote, so option
    ' letters inside other words are untouched; a quoted or bare value is replaced, so -K"abc"
    ' -PK"x" becomes -K*** -PK***.
    Return Regex.Replace(text, "(?<=^|[\s""])(-(?:BOXK|PK|K))(""[^""]*""|[^\s""]*)", "$1***", RegexOptions.IgnoreCase)
  End Function
#End Region

#Region "Statics"
  ''' <summary>
  ''' Each character's code minus the code of the current key character, plus 255 if negative,
  ''' written as three digits, so the output is three times the input length; for example, with
  ''' codes 65 and 80 the result is -15, which becomes 240 and is written as "240".
  ''' </summary>
  Public Shared Function Encode(ByVal text As String) As String
    Dim encodedValue As String = ""
    Dim keyIndex As Integer = 0

    For i As Integer = 0 To text.Length - 1
      Dim keyChar As Char = _EncryptKey.Chars(keyIndex)
      Dim plainChar As Char = text.Chars(i)

      Dim intKeyChar As Integer = Asc(keyChar)
      Dim intPlainChar As Integer = Asc(plainChar)
      Dim encodedChar As Integer = intPlainChar - intKeyChar

      If encodedChar < 0 Then encodedChar += 255
      encodedValue &= encodedChar.ToString.PadLeft(3, "0"c)

      keyIndex += 1
      If keyIndex = _EncryptKey.Length Then
        keyIndex = 0
      End If
    Next

    Return encodedValue
  End Function

  ''' <summary>
  ''' Reverses Encode three digits at a time, restarting at the first key character: 240 plus 80 is
  ''' 320, above 255, so it becomes 65.
  ''' </summary>
  Public Shared Function Decode(ByVal text As String) As String
    Dim decodedValue As String = ""

    Try
      Dim keyIndex As Integer = 0

      For i As Integer = 0 To text.Length - 1 Step 3
        Dim keyChar As Char = _EncryptKey.Chars(keyIndex)

        ' A length that is not a multiple of three makes Substring throw, and non-digit text makes
        ' CInt throw; both end in the Catch.
        Dim intEncodedChar As Integer = CInt(text.Substring(i, 3))
        Dim intKeyChar As Integer = Asc(keyChar)
        Dim decodedChar As Integer = intEncodedChar + intKeyChar
        If decodedChar > 255 Then decodedChar -= 255

        decodedValue &= Chr(decodedChar)

        keyIndex += 1
        If keyIndex = _EncryptKey.Length Then
          keyIndex = 0
        End If
      Next
    Catch exp As Exception
      ' Any malformed input yields an empty string rather than a partial result.
      decodedValue = ""
    End Try

    Return decodedValue
  End Function
#End Region
End Class
