''' <summary>
''' Edits the update settings held in Engine's shared properties before a manual update. The
''' constructor first lets InitializeComponent build the controls, then replaces their captions with
''' Language.Current's strings and loads each field from Engine. Update checks only that a product
''' name was entered, then closes the dialog with OK. Save Configuration copies most fields back
''' into Engine and writes them with Engine.SaveIni. It leaves out the product and the destination
''' folder, and the dialog stays open.
''' </summary>
Public Class Manual

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Translate
        Me.Text = Language.Current.Manual_Title
        Me.lblProductUpdate.Text = Language.Current.Manual_ProductUpdate
        Me.lblDestinationFolder.Text = Language.Current.Manual_DestinationFolder
        Me.grpGeneral.Text = Language.Current.Manual_General
        Me.lblBaseUrl.Text = Language.Current.Manual_BaseUrl
        Me.lblUsername.Text = Language.Current.Manual_Username
        Me.lblPassword.Text = Language.Current.Manual_Password
        Me.chkFTPPassive.Text = Language.Current.Manual_PassiveMode
        Me.lblFTPPort.Text = Language.Current.Manual_FTPPort
        Me.grpProxy.Text = Language.Current.Manual_Proxy
        Me.lblProxyServer.Text = Language.Current.Manual_ProxyServer
        Me.lblProxyPort.Text = Language.Current.Manual_ProxyPort
        Me.lblProxyUsername.Text = Language.Current.Manual_ProxyUsername
        Me.lblProxyPassword.Text = Language.Current.Manual_ProxyPassword
        Me.chkProxyUseIE.Text = Language.Current.Manual_ProxyUseIE
        Me.grpValidation.Text = Language.Current.Manual_Validation
        Me.lblBoxUsername.Text = Language.Current.Manual_ValidationUsername
        Me.lblBoxPassword.Text = Language.Current.Manual_ValidationPassword
        Me.chkSelfUpdate.Text = Language.Current.Manual_SelfUpdate
        Me.chkReview.Text = Language.Current.Manual_ReviewUpdates
        Me.chkForce.Text = Language.Current.Manual_ForceUpdate
        Me.btnUpdate.Text = Language.Current.Manual_Update
        Me.btnClose.Text = Language.Current.Manual_Close
        Me.btnSaveConfiguration.Text = Language.Current.Manual_SaveConfiguration

        'Current settings
        Me.cmbProductUpdate.Text = Engine.Product
        ' The destination folder is loaded like the rest, but btnSaveConfiguration_Click never
        ' copies it back. So edits to it and to the product never reach Engine through Save
        ' Configuration.
        Me.txtDestinationFolder.Text = Engine.DestinationFolder
        Me.txtBaseUrl.Text = Engine.BaseUrl
        Me.txtUsername.Text = Engine.Username
        Me.txtPassword.Text = Engine.Password
        Me.chkFTPPassive.Checked = Engine.FTPPassive
        Me.txtFTPPort.Text = Engine.FTPPort
        Me.txtProxyServer.Text = Engine.ProxyServer
        Me.txtProxyPort.Text = Engine.ProxyPort
        Me.txtProxyUsername.Text = Engine.ProxyUsername
        Me.txtProxyPassword.Text = Engine.ProxyPassword
        Me.chkProxyUseIE.Checked = Engine.ProxyUseIE
        Me.txtBoxUsername.Text = Engine.BoxUsername
        Me.txtBoxPassword.Text = Engine.BoxPassword
        Me.chkSelfUpdate.Checked = Engine.SelfUpdate
        Me.chkReview.Checked = Engine.Review
        Me.chkForce.Checked = Engine.Force
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' A blank product is the only input refused: it warns and leaves the form open. Any other
        ' text, even one naming no known product, sets DialogResult to OK, which closes a form
        ' shown modally.
        If Me.cmbProductUpdate.Text.Length = 0 Then
            MsgBox(Language.Current.Manual_SelectProduct, MsgBoxStyle.Exclamation)
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub btnSaveConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveConfiguration.Click
        ' Each Engine property is set from its control before SaveIni runs, so the file written
        ' holds what is on screen, not the values loaded in the constructor.
        Engine.BaseUrl = Me.txtBaseUrl.Text
        Engine.Username = Me.txtUsername.Text
        Engine.Password = Me.txtPassword.Text
        Engine.FTPPassive = Me.chkFTPPassive.Checked
        Engine.FTPPort = Me.txtFTPPort.Text
        Engine.ProxyServer = Me.txtProxyServer.Text
        Engine.ProxyPort = Me.txtProxyPort.Text
        Engine.ProxyUsername = Me.txtProxyUsername.Text
        Engine.ProxyPassword = Me.txtProxyPassword.Text
        Engine.ProxyUseIE = Me.chkProxyUseIE.Checked
        Engine.BoxUsername = Me.txtBoxUsername.Text
        Engine.BoxPassword = Me.txtBoxPassword.Text
        Engine.SelfUpdate = Me.chkSelfUpdate.Checked
        Engine.Review = Me.chkReview.Checked
        Engine.Force = Me.chkForce.Checked
        ' Saving does not close the form, so the user can still press Update or Close afterwards.
        Engine.SaveIni()
    End Sub
End Class
