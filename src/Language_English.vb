''' <summary>
''' Fills the LanguageBase fields with English text in its constructor; Language.Init chooses it for
''' en-US and for any culture other than pt-PT or pt-BR. Texts with %1 are filled by
''' Language.SetArgs. For example, SetArgs(Question_ErrorStartingExecutable, "app.exe", "denied")
''' gives "Error starting 'app.exe'! (denied)". Manual_Version and Question_ErrorStartingExecutable
''' take two arguments; the other placeholder texts take one. Status_ErrorUpdating and
''' Question_FileLocked span several lines through vbCrLf and vbNewLine.
''' </summary>
Public Class Language_English
    Inherits LanguageBase
    Public Sub New()
        MyBase.Main_Title = "Update Center"
        MyBase.Main_PaintTitle = "Update Center"
        MyBase.Main_List_Filename = "Filename"
        MyBase.Main_List_Date = "Date"
        MyBase.Main_List_Version = "Version"
        MyBase.Main_List_Size = "Size"
        MyBase.Main_List_Folder = "Folder"
        MyBase.Main_Advanced = "» Advanced"
        MyBase.Main_Close = "&Close"

        MyBase.Manual_Title = "Update Center"
        MyBase.Manual_PaintTitle = "Update Center"
        MyBase.Manual_ProductUpdate = "Select package"
        MyBase.Manual_DestinationFolder = "Destination folder"
        MyBase.Manual_Advanced = "» Advanced"
        MyBase.Manual_BaseUrl = "Base URL"
        MyBase.Manual_ProxyServer = "Server"
        MyBase.Manual_ProxyUsername = "Username"
        MyBase.Manual_ProxyPassword = "Password"
        MyBase.Manual_ProxyPort = "Port"
        MyBase.Manual_ProxyUseIE = "Use IE settings"
        MyBase.Manual_Update = "Update"
        MyBase.Manual_Close = "Close"
        MyBase.Manual_SaveConfiguration = "Save configuration"
        MyBase.Manual_SaveUPDC = "Save UPDC..."
        MyBase.Manual_SelectProduct = "Select or type a package name!"
        MyBase.Manual_ViewComments = "View comments"
        MyBase.Manual_SelfUpdate = "Update UpdateCenter"
        MyBase.Manual_ReviewUpdates = "Review updates"
        MyBase.Manual_General = "General"
        MyBase.Manual_Proxy = "Proxy"
        MyBase.Manual_Username = "Username"
        MyBase.Manual_Password = "Password"
        MyBase.Manual_PassiveMode = "Passive mode"
        MyBase.Manual_FTPPort = "FTP Port"
        MyBase.Manual_AdvancedSwitches = "Advanced switches"
        MyBase.Manual_DebugMode = "Debug mode"
        MyBase.Manual_CheckOnlyMode = "Check only mode"
        MyBase.Manual_ShowConfirmation = "Show confirmation alerts"
        MyBase.Manual_SilentMode = "Silent mode"
        MyBase.Manual_Generate = "Generate"
        MyBase.Manual_Backup = "Update to backup version"
        MyBase.Manual_Execute = "Execute after"
        MyBase.Manual_ExecuteArgs = "with parameters"
        MyBase.Manual_CommandLine = "Command line"
        MyBase.Manual_About = "About"
        MyBase.Manual_Version = "version %1 (rev. %2)"
        MyBase.Manual_Developed = "developed by:"
        MyBase.Manual_Released = "released %1"
        MyBase.Manual_Validation = "Validation"
        MyBase.Manual_ValidationUsername = "Username"
        MyBase.Manual_ValidationPassword = "Password"
        MyBase.Manual_ForceUpdate = "Force update"

        MyBase.Validate_Title = "Validation"
        MyBase.Validate_Error = "Error while validating, please check your validation details below!"
        MyBase.Validate_Username = "Username"
        MyBase.Validate_Password = "Password"
        MyBase.Validate_OK = "OK"
        MyBase.Validate_Cancel = "Cancel"

        MyBase.Comments_Title = "Update Center"
        MyBase.Comments_Close = "Close"

        MyBase.Status_Initializing = "Initializing, please wait..."
        MyBase.Status_WaitingExecutables = "Waiting %1 to finish..."
        MyBase.Status_ErrorUpdating = "Error while updating!" & vbCrLf & "Click here to view log file..."
        MyBase.Status_Downloading = "Downloading %1 ..."
        MyBase.Status_Locking = "Locking %1 ..."
        MyBase.Status_Unlocking = "Unlocking %1 ..."
        MyBase.Status_Installing = "Installing %1 ..."
        MyBase.Status_UpdateComplete = "Update complete!"
        MyBase.Status_UpdateCancelled = "Update cancelled by user request!"
        MyBase.Status_ErrorLockingFiles = "Unable to lock files. Update cancelled!"
        MyBase.Status_ErrorDownloadingFiles = "Error downloading files!"
        MyBase.Status_ErrorInstallingFiles = "Error installing files!"
        MyBase.Status_AlreadyUpdated = "Product already updated!"
        MyBase.Status_Closing = "Closing in %1 second(s)..."
        MyBase.Status_ConfigurationError = "Configuration error!"
        MyBase.Status_ErrorConnecting = "Error connecting to server!"
        MyBase.Status_ErrorRenamingVitalFiles = "Error renaming vital files!"
        MyBase.Status_DeletingTempFiles = "Deleting temporary files..."
        MyBase.Status_UserCancelled = "Cancelled by user!"
        MyBase.Status_CloseAutomatically = "Close automatically"
        MyBase.Status_ConnectingRemote = "Connecting to remote server..."
        MyBase.Status_ErrorValidating = "Error trying to contact validation server!"
        MyBase.Status_ValidationInvalidUser = "Validation error: Invalid user details!"
        MyBase.Status_ValidationInvalidProduct = "Validation error: Invalid product details!"
        MyBase.Status_ValidationNoLicense = "Validation error: No license available!"

        MyBase.Review_Title = "Update Center"
        MyBase.Review_CheckFiles = "Check files to update..."
        MyBase.Review_List_Filename = "Filename"
        MyBase.Review_List_Extension = "Extension"
        MyBase.Review_List_NewVersion = "New Version"
        MyBase.Review_List_NewDate = "New Date"
        MyBase.Review_List_Size = "Size"
        MyBase.Review_List_Folder = "Folder"
        MyBase.Review_Update = "Update"
        MyBase.Review_Cancel = "Close"
        MyBase.Review_List_CurrentVersion = "Current Version"
        MyBase.Review_List_CurrentDate = "Current Date"

        MyBase.Question_StartUpdate = "There are %1 file(s) that need to be updated! Proceed?"
        MyBase.Question_AlreadyUpdated = "Your product is already updated."
        MyBase.Question_FinishStartExecutable = "%1 will start automatically..."
        MyBase.Question_FinishUpdateError = "%1 won't start automatically because an error ocurred! Please contact your network administrator..."
        MyBase.Question_ErrorStartingExecutable = "Error starting '%1'! (%2)"
        MyBase.Question_DefaultDestinationFolder = "Destination folder was not specified. Do you want to continue and use the folder '%1'?"
        MyBase.Question_FileLocked = "Unable to lock '%1'." & vbNewLine & vbNewLine & _
            "Click Retry to try again to lock this file" & vbNewLine & _
            "Click Ignore to ignore this file and continue update" & vbNewLine & _
            "Click Abort to abort product update"
        MyBase.Question_ProcessListError = "Unable to check running processes. Do you wish to continue?"

        MyBase.Alert_ErrorLaunching = "Unable to launch UpdateCenter! You can't update more that one product at a time."

        MyBase.Info_NoComments = "No comments available for this product."

        MyBase.Log_FileIgnored = "INFO File ignored -> %1"
    End Sub
End Class
