''' <summary>
''' Holds one public string field for each piece of user-facing text, grouped by the window or
''' message kind that shows it. No values are set here, so each field stays Nothing until a subclass
''' constructor assigns it, as Language_English and Language_Portuguese do. Language.Current holds
''' the instance that the rest of the program reads, so adding text means declaring a field here and
''' assigning it in each subclass. Some texts carry %1 or %2 placeholders that Language.SetArgs
''' fills in order.
''' </summary>
Public Class LanguageBase
    ' MAIN WINDOW

    Public Main_Title As String
    Public Main_PaintTitle As String
    Public Main_List_Filename As String
    Public Main_List_Date As String
    Public Main_List_Version As String
    Public Main_List_Size As String
    Public Main_List_Folder As String
    Public Main_Advanced As String
    Public Main_Close As String

    ' MANUAL UPDATE WINDOW

    Public Manual_Title As String
    Public Manual_PaintTitle As String
    Public Manual_ProductUpdate As String
    Public Manual_DestinationFolder As String
    Public Manual_Advanced As String
    Public Manual_BaseUrl As String
    Public Manual_ProxyServer As String
    Public Manual_ProxyUsername As String
    Public Manual_ProxyPassword As String
    Public Manual_ProxyPort As String
    Public Manual_ProxyUseIE As String
    Public Manual_Update As String
    Public Manual_Close As String
    Public Manual_SaveConfiguration As String
    Public Manual_SaveUPDC As String
    Public Manual_SelectProduct As String
    Public Manual_ViewComments As String
    Public Manual_SelfUpdate As String
    Public Manual_ReviewUpdates As String
    Public Manual_General As String
    Public Manual_Proxy As String
    Public Manual_Username As String
    Public Manual_Password As String
    Public Manual_PassiveMode As String
    Public Manual_FTPPort As String
    Public Manual_AdvancedSwitches As String
    Public Manual_DebugMode As String
    Public Manual_CheckOnlyMode As String
    Public Manual_ShowConfirmation As String
    Public Manual_SilentMode As String
    Public Manual_Generate As String
    Public Manual_Backup As String
    Public Manual_Execute As String
    Public Manual_ExecuteArgs As String
    Public Manual_CommandLine As String
    Public Manual_About As String
    Public Manual_Version As String
    Public Manual_Developed As String
    Public Manual_Released As String
    Public Manual_Validation As String
    Public Manual_ValidationUsername As String
    Public Manual_ValidationPassword As String
    Public Manual_ForceUpdate As String

    ' VALIDATION WINDOW

    Public Validate_Title As String
    Public Validate_Error As String
    Public Validate_Username As String
    Public Validate_Password As String
    Public Validate_OK As String
    Public Validate_Cancel As String

    ' COMMENTS WINDOW

    Public Comments_Title As String
    Public Comments_Close As String

    ' STATUS WINDOW

    Public Status_Initializing As String
    Public Status_WaitingExecutables As String
    Public Status_ErrorUpdating As String
    Public Status_Downloading As String
    Public Status_Locking As String
    Public Status_Unlocking As String
    Public Status_Installing As String
    Public Status_UpdateComplete As String
    Public Status_UpdateCancelled As String
    Public Status_ErrorLockingFiles As String
    Public Status_ErrorInstallingFiles As String
    Public Status_ErrorDownloadingFiles As String
    Public Status_AlreadyUpdated As String
    Public Status_Closing As String
    Public Status_ConfigurationError As String
    Public Status_ErrorConnecting As String
    Public Status_ErrorRenamingVitalFiles As String
    Public Status_DeletingTempFiles As String
    Public Status_UserCancelled As String
    Public Status_CloseAutomatically As String
    Public Status_ConnectingRemote As String
    Public Status_ErrorValidating As String
    Public Status_ValidationInvalidUser As String
    Public Status_ValidationInvalidProduct As String
    Public Status_ValidationNoLicense As String

    ' REVIEW WINDOW

    Public Review_Title As String
    Public Review_CheckFiles As String
    Public Review_List_Filename As String
    Public Review_List_Extension As String
    Public Review_List_NewVersion As String
    Public Review_List_NewDate As String
    Public Review_List_Size As String
    Public Review_List_Folder As String
    Public Review_Update As String
    Public Review_Cancel As String
    Public Review_List_CurrentVersion As String
    Public Review_List_CurrentDate As String

    ' QUESTION MESSAGES

    Public Question_StartUpdate As String
    Public Question_AlreadyUpdated As String
    Public Question_FinishStartExecutable As String
    Public Question_FinishUpdateError As String
    Public Question_ErrorStartingExecutable As String
    Public Question_DefaultDestinationFolder As String
    Public Question_FileLocked As String
    Public Question_ProcessListError As String

    ' ALERT MESSAGES

    Public Alert_ErrorLaunching As String

    ' INFO MESSAGES

    Public Info_NoComments As String

    ' LOG MESSAGES

    Public Log_FileIgnored As String
End Class
