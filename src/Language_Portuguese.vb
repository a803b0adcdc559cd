''' <summary>
''' Fills the LanguageBase fields with Portuguese text and is chosen by Language.Init for both pt-PT
''' and pt-BR. The %1 and %2 placeholders sit in the same fields as in Language_English, so one
''' SetArgs call works with either language. Main_PaintTitle and Manual_PaintTitle break onto two
''' lines with vbNewLine, unlike their one-line English versions. Status_ErrorUpdating and
''' Question_FileLocked are likewise multi-line.
''' </summary>
Public Class Language_Portuguese
    Inherits LanguageBase
    Public Sub New()
        MyBase.Main_Title = "Centro de Actualizações"
        MyBase.Main_PaintTitle = "Centro de" & vbNewLine & "Actualizações"
        MyBase.Main_List_Filename = "Ficheiro"
        MyBase.Main_List_Date = "Data"
        MyBase.Main_List_Version = "Versão"
        MyBase.Main_List_Size = "Tamanho"
        MyBase.Main_List_Folder = "Pasta"
        MyBase.Main_Advanced = "» Avançado"
        MyBase.Main_Close = "&Fechar"

        MyBase.Manual_Title = "Centro de Actualizações"
        MyBase.Manual_PaintTitle = "Centro de" & vbNewLine & "Actualizações"
        MyBase.Manual_ProductUpdate = "Selecione pacote"
        MyBase.Manual_DestinationFolder = "Pasta de destino"
        MyBase.Manual_Advanced = "» Avançado"
        MyBase.Manual_BaseUrl = "Endereço base"
        MyBase.Manual_ProxyServer = "Servidor"
        MyBase.Manual_ProxyUsername = "Utilizador"
        MyBase.Manual_ProxyPassword = "Palavra-passe"
        MyBase.Manual_ProxyPort = "Porta"
        MyBase.Manual_ProxyUseIE = "Definições IE"
        MyBase.Manual_Update = "Actualizar"
        MyBase.Manual_Close = "Fechar"
        MyBase.Manual_SaveConfiguration = "Guardar configuração"
        MyBase.Manual_SaveUPDC = "Guardar UPDC..."
        MyBase.Manual_SelectProduct = "Selecione ou escreva o nome do pacote!"
        MyBase.Manual_ViewComments = "Ver comentários"
        MyBase.Manual_SelfUpdate = "Actualizar UpdateCenter"
        MyBase.Manual_ReviewUpdates = "Seleccionar actualizações"
        MyBase.Manual_General = "Geral"
        MyBase.Manual_Proxy = "Proxy"
        MyBase.Manual_Username = "Utilizador"
        MyBase.Manual_Password = "Palavra-passe"
        MyBase.Manual_PassiveMode = "Modo passivo"
        MyBase.Manual_FTPPort = "Porta FTP"
        MyBase.Manual_AdvancedSwitches = "Parâmetros avançados"
        MyBase.Manual_DebugMode = "Modo de depuração"
        MyBase.Manual_CheckOnlyMode = "Apenas verificação"
        MyBase.Manual_ShowConfirmation = "Mostrar alertas de confirmação"
        MyBase.Manual_SilentMode = "Modo silencioso"
        MyBase.Manual_Generate = "Gerar"
        MyBase.Manual_Backup = "Actualiza para versão anterior"
        MyBase.Manual_Execute = "Executar depois"
        MyBase.Manual_ExecuteArgs = "com os parâmetros"
        MyBase.Manual_CommandLine = "Linha de comandos"
        MyBase.Manual_About = "Sobre"
        MyBase.Manual_Version = "versão %1 (rev. %2)"
        MyBase.Manual_Developed = "desenvolvido por:"
        MyBase.Manual_Released = "lançado em %1"
        MyBase.Manual_Validation = "Validação"
        MyBase.Manual_ValidationUsername = "Utilizador"
        MyBase.Manual_ValidationPassword = "Palavra-passe"
        MyBase.Manual_ForceUpdate = "Forçar actualização"

        MyBase.Validate_Title = "Validação"
        MyBase.Validate_Error = "Erro na validação, verifique os dados introduzidos!"
        MyBase.Validate_Username = "Utilizador"
        MyBase.Validate_Password = "Palavra-passe"
        MyBase.Validate_OK = "OK"
        MyBase.Validate_Cancel = "Cancelar"

        MyBase.Comments_Title = "Centro de Actualizações"
        MyBase.Comments_Close = "Fechar"

        MyBase.Status_Initializing = "A iniciar, por favor aguarde..."
        MyBase.Status_WaitingExecutables = "A aguardar que %1 termine..."
        MyBase.Status_ErrorUpdating = "Erro durante a actualização!" & vbCrLf & "Clique aqui para ver o ficheiro de registo..."
        MyBase.Status_Downloading = "A descarregar %1 ..."
        MyBase.Status_Locking = "A bloquear %1 ..."
        MyBase.Status_Unlocking = "A desbloquear %1 ..."
        MyBase.Status_Installing = "A instalar %1 ..."
        MyBase.Status_UpdateComplete = "Actualização concluída!"
        MyBase.Status_UpdateCancelled = "Actualização cancelada pelo utilizador!"
        MyBase.Status_ErrorLockingFiles = "Não foi possível bloquear alguns ficheiros. Actualização cancelada!"
        MyBase.Status_ErrorDownloadingFiles = "Erro ao receber os ficheiros!"
        MyBase.Status_ErrorInstallingFiles = "Error ao instalar os ficheiros!"
        MyBase.Status_AlreadyUpdated = "O seu produto já se encontra actualizado!"
        MyBase.Status_Closing = "A fechar em %1 segundo(s)..."
        MyBase.Status_ConfigurationError = "Erro no ficheiro de configuração!"
        MyBase.Status_ErrorConnecting = "Erro ao ligar ao servidor!"
        MyBase.Status_ErrorRenamingVitalFiles = "Erro ao renomear ficheiros vitais!"
        MyBase.Status_DeletingTempFiles = "A eliminar ficheiros temporários..."
        MyBase.Status_UserCancelled = "Cancelado pelo utilizador!"
        MyBase.Status_CloseAutomatically = "Fechar automaticamente"
        MyBase.Status_ConnectingRemote = "A ligar ao servidor remoto..."
        MyBase.Status_ErrorValidating = "Erro ao contactar servidor de validação!"
        MyBase.Status_ValidationInvalidUser = "Erro de validação: Utilizador inválido!"
        MyBase.Status_ValidationInvalidProduct = "Erro de validação: Produto inválido!"
        MyBase.Status_ValidationNoLicense = "Erro de validação: Sem licença disponível!"

        MyBase.Review_Title = "Centro de Actualizações"
        MyBase.Review_CheckFiles = "Seleccione os ficheiros a actualizar..."
        MyBase.Review_List_Filename = "Ficheiro"
        MyBase.Review_List_Extension = "Extensão"
        MyBase.Review_List_NewDate = "Data nova"
        MyBase.Review_List_NewVersion = "Versão nova"
        MyBase.Review_List_Size = "Tamanho"
        MyBase.Review_List_Folder = "Pasta"
        MyBase.Review_Update = "Actualizar"
        MyBase.Review_Cancel = "Fechar"
        MyBase.Review_List_CurrentVersion = "Versão actual"
        MyBase.Review_List_CurrentDate = "Data actual"

        MyBase.Question_StartUpdate = "Existem %1 ficheiro(s) que necessitam de actualização! Continuar?"
        MyBase.Question_AlreadyUpdated = "O seu produto já se encontra actualizado."
        MyBase.Question_FinishStartExecutable = "%1 vai iniciar automaticamente..."
        MyBase.Question_FinishUpdateError = "%1 não vai iniciar automaticamente porque ocorreu um erro! Contacte o seu administrador de rede..."
        MyBase.Question_ErrorStartingExecutable = "Erro ao iniciar '%1'! (%2)"
        MyBase.Question_DefaultDestinationFolder = "Não foi especificada nenhuma pasta de destino! Deseja continuar e usar a pasta '%1'?"
        MyBase.Question_FileLocked = "Não foi possível bloquear '%1'." & vbNewLine & vbNewLine & _
            "Clique em Tentar novamente para tentar bloquear o ficheiro" & vbNewLine & _
            "Clique em Ignorar para ignorar este ficheiro e continuar a actualização" & vbNewLine & _
            "Clique em Abortar para sair e não actualizar o produto"
        MyBase.Question_ProcessListError = "Não é possível verificar os processos em execução. Deseja continuar?"

        MyBase.Alert_ErrorLaunching = "Não foi possível iniciar o UpdateCenter! Só é possível actualizar um produto de cada vez."

        MyBase.Info_NoComments = "Não existem comentários para este produto."

        MyBase.Log_FileIgnored = "INFO Ficheiro ignorado -> %1"
    End Sub
End Class
