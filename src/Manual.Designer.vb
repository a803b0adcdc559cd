Partial Class Manual
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblProductUpdate As System.Windows.Forms.Label
    Friend WithEvents cmbProductUpdate As System.Windows.Forms.ComboBox
    Friend WithEvents lblDestinationFolder As System.Windows.Forms.Label
    Friend WithEvents txtDestinationFolder As System.Windows.Forms.TextBox
    Friend WithEvents grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents lblBaseUrl As System.Windows.Forms.Label
    Friend WithEvents txtBaseUrl As System.Windows.Forms.TextBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkFTPPassive As System.Windows.Forms.CheckBox
    Friend WithEvents lblFTPPort As System.Windows.Forms.Label
    Friend WithEvents txtFTPPort As System.Windows.Forms.TextBox
    Friend WithEvents grpProxy As System.Windows.Forms.GroupBox
    Friend WithEvents lblProxyServer As System.Windows.Forms.Label
    Friend WithEvents txtProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyPort As System.Windows.Forms.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyUsername As System.Windows.Forms.Label
    Friend WithEvents txtProxyUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyPassword As System.Windows.Forms.Label
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkProxyUseIE As System.Windows.Forms.CheckBox
    Friend WithEvents grpValidation As System.Windows.Forms.GroupBox
    Friend WithEvents lblBoxUsername As System.Windows.Forms.Label
    Friend WithEvents txtBoxUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblBoxPassword As System.Windows.Forms.Label
    Friend WithEvents txtBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkSelfUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkReview As System.Windows.Forms.CheckBox
    Friend WithEvents chkForce As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSaveConfiguration As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblProductUpdate = New System.Windows.Forms.Label
        Me.cmbProductUpdate = New System.Windows.Forms.ComboBox
        Me.lblDestinationFolder = New System.Windows.Forms.Label
        Me.txtDestinationFolder = New System.Windows.Forms.TextBox
        Me.grpGeneral = New System.Windows.Forms.GroupBox
        Me.lblBaseUrl = New System.Windows.Forms.Label
        Me.txtBaseUrl = New System.Windows.Forms.TextBox
        Me.lblUsername = New System.Windows.Forms.Label
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.chkFTPPassive = New System.Windows.Forms.CheckBox
        Me.lblFTPPort = New System.Windows.Forms.Label
        Me.txtFTPPort = New System.Windows.Forms.TextBox
        Me.grpProxy = New System.Windows.Forms.GroupBox
        Me.lblProxyServer = New System.Windows.Forms.Label
        Me.txtProxyServer = New System.Windows.Forms.TextBox
        Me.lblProxyPort = New System.Windows.Forms.Label
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me.lblProxyUsername = New System.Windows.Forms.Label
        Me.txtProxyUsername = New System.Windows.Forms.TextBox
        Me.lblProxyPassword = New System.Windows.Forms.Label
        Me.txtProxyPassword = New System.Windows.Forms.TextBox
        Me.chkProxyUseIE = New System.Windows.Forms.CheckBox
        Me.grpValidation = New System.Windows.Forms.GroupBox
        Me.lblBoxUsername = New System.Windows.Forms.Label
        Me.txtBoxUsername = New System.Windows.Forms.TextBox
        Me.lblBoxPassword = New System.Windows.Forms.Label
        Me.txtBoxPassword = New System.Windows.Forms.TextBox
        Me.chkSelfUpdate = New System.Windows.Forms.CheckBox
        Me.chkReview = New System.Windows.Forms.CheckBox
        Me.chkForce = New System.Windows.Forms.CheckBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSaveConfiguration = New System.Windows.Forms.Button
        Me.grpGeneral.SuspendLayout()
        Me.grpProxy.SuspendLayout()
        Me.grpValidation.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProductUpdate
        '
        Me.lblProductUpdate.Location = New System.Drawing.Point(16, 18)
        Me.lblProductUpdate.Name = "lblProductUpdate"
        Me.lblProductUpdate.Size = New System.Drawing.Size(136, 20)
        '
        'cmbProductUpdate
        '
        Me.cmbProductUpdate.Location = New System.Drawing.Point(160, 16)
        Me.cmbProductUpdate.Name = "cmbProductUpdate"
        Me.cmbProductUpdate.Size = New System.Drawing.Size(240, 23)
        Me.cmbProductUpdate.TabIndex = 0
        '
        'lblDestinationFolder
        '
        Me.lblDestinationFolder.Location = New System.Drawing.Point(16, 48)
        Me.lblDestinationFolder.Name = "lblDestinationFolder"
        Me.lblDestinationFolder.Size = New System.Drawing.Size(136, 20)
        '
        'txtDestinationFolder
        '
        Me.txtDestinationFolder.Location = New System.Drawing.Point(160, 46)
        Me.txtDestinationFolder.Name = "txtDestinationFolder"
        Me.txtDestinationFolder.Size = New System.Drawing.Size(240, 22)
        Me.txtDestinationFolder.TabIndex = 1
        '
        'grpGeneral
        '
        Me.grpGeneral.Controls.Add(Me.lblBaseUrl)
        Me.grpGeneral.Controls.Add(Me.txtBaseUrl)
        Me.grpGeneral.Controls.Add(Me.lblUsername)
        Me.grpGeneral.Controls.Add(Me.txtUsername)
        Me.grpGeneral.Controls.Add(Me.lblPassword)
        Me.grpGeneral.Controls.Add(Me.txtPassword)
        Me.grpGeneral.Controls.Add(Me.chkFTPPassive)
        Me.grpGeneral.Controls.Add(Me.lblFTPPort)
        Me.grpGeneral.Controls.Add(Me.txtFTPPort)
        Me.grpGeneral.Location = New System.Drawing.Point(16, 80)
        Me.grpGeneral.Name = "grpGeneral"
        Me.grpGeneral.Size = New System.Drawing.Size(384, 136)
        Me.grpGeneral.TabIndex = 2
        Me.grpGeneral.TabStop = False
        '
        'lblBaseUrl
        '
        Me.lblBaseUrl.Location = New System.Drawing.Point(12, 26)
        Me.lblBaseUrl.Name = "lblBaseUrl"
        Me.lblBaseUrl.Size = New System.Drawing.Size(116, 20)
        '
        'txtBaseUrl
        '
        Me.txtBaseUrl.Location = New System.Drawing.Point(136, 24)
        Me.txtBaseUrl.Name = "txtBaseUrl"
        Me.txtBaseUrl.Size = New System.Drawing.Size(236, 22)
        Me.txtBaseUrl.TabIndex = 0
        '
        'lblUsername
        '
        Me.lblUsername.Location = New System.Drawing.Point(12, 54)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(116, 20)
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(136, 52)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(236, 22)
        Me.txtUsername.TabIndex = 1
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(12, 82)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(116, 20)
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(136, 80)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(236, 22)
        Me.txtPassword.TabIndex = 2
        '
        'chkFTPPassive
        '
        Me.chkFTPPassive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFTPPassive.Location = New System.Drawing.Point(12, 106)
        Me.chkFTPPassive.Name = "chkFTPPassive"
        Me.chkFTPPassive.Size = New System.Drawing.Size(180, 24)
        Me.chkFTPPassive.TabIndex = 3
        '
        'lblFTPPort
        '
        Me.lblFTPPort.Location = New System.Drawing.Point(200, 110)
        Me.lblFTPPort.Name = "lblFTPPort"
        Me.lblFTPPort.Size = New System.Drawing.Size(88, 20)
        '
        'txtFTPPort
        '
        Me.txtFTPPort.Location = New System.Drawing.Point(296, 108)
        Me.txtFTPPort.Name = "txtFTPPort"
        Me.txtFTPPort.Size = New System.Drawing.Size(76, 22)
        Me.txtFTPPort.TabIndex = 4
        '
        'grpProxy
        '
        Me.grpProxy.Controls.Add(Me.lblProxyServer)
        Me.grpProxy.Controls.Add(Me.txtProxyServer)
        Me.grpProxy.Controls.Add(Me.lblProxyPort)
        Me.grpProxy.Controls.Add(Me.txtProxyPort)
        Me.grpProxy.Controls.Add(Me.lblProxyUsername)
        Me.grpProxy.Controls.Add(Me.txtProxyUsername)
        Me.grpProxy.Controls.Add(Me.lblProxyPassword)
        Me.grpProxy.Controls.Add(Me.txtProxyPassword)
        Me.grpProxy.Controls.Add(Me.chkProxyUseIE)
        Me.grpProxy.Location = New System.Drawing.Point(16, 224)
        Me.grpProxy.Name = "grpProxy"
        Me.grpProxy.Size = New System.Drawing.Size(384, 164)
        Me.grpProxy.TabIndex = 3
        Me.grpProxy.TabStop = False
        '
        'lblProxyServer
        '
        Me.lblProxyServer.Location = New System.Drawing.Point(12, 26)
        Me.lblProxyServer.Name = "lblProxyServer"
        Me.lblProxyServer.Size = New System.Drawing.Size(116, 20)
        '
        'txtProxyServer
        '
        Me.txtProxyServer.Location = New System.Drawing.Point(136, 24)
        Me.txtProxyServer.Name = "txtProxyServer"
        Me.txtProxyServer.Size = New System.Drawing.Size(236, 22)
        Me.txtProxyServer.TabIndex = 0
        '
        'lblProxyPort
        '
        Me.lblProxyPort.Location = New System.Drawing.Point(12, 54)
        Me.lblProxyPort.Name = "lblProxyPort"
        Me.lblProxyPort.Size = New System.Drawing.Size(116, 20)
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(136, 52)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(76, 22)
        Me.txtProxyPort.TabIndex = 1
        '
        'lblProxyUsername
        '
        Me.lblProxyUsername.Location = New System.Drawing.Point(12, 82)
        Me.lblProxyUsername.Name = "lblProxyUsername"
        Me.lblProxyUsername.Size = New System.Drawing.Size(116, 20)
        '
        'txtProxyUsername
        '
        Me.txtProxyUsername.Location = New System.Drawing.Point(136, 80)
        Me.txtProxyUsername.Name = "txtProxyUsername"
        Me.txtProxyUsername.Size = New System.Drawing.Size(236, 22)
        Me.txtProxyUsername.TabIndex = 2
        '
        'lblProxyPassword
        '
        Me.lblProxyPassword.Location = New System.Drawing.Point(12, 110)
        Me.lblProxyPassword.Name = "lblProxyPassword"
        Me.lblProxyPassword.Size = New System.Drawing.Size(116, 20)
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(136, 108)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(236, 22)
        Me.txtProxyPassword.TabIndex = 3
        '
        'chkProxyUseIE
        '
        Me.chkProxyUseIE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkProxyUseIE.Location = New System.Drawing.Point(12, 134)
        Me.chkProxyUseIE.Name = "chkProxyUseIE"
        Me.chkProxyUseIE.Size = New System.Drawing.Size(360, 24)
        Me.chkProxyUseIE.TabIndex = 4
        '
        'grpValidation
        '
        Me.grpValidation.Controls.Add(Me.lblBoxUsername)
        Me.grpValidation.Controls.Add(Me.txtBoxUsername)
        Me.grpValidation.Controls.Add(Me.lblBoxPassword)
        Me.grpValidation.Controls.Add(Me.txtBoxPassword)
        Me.grpValidation.Location = New System.Drawing.Point(16, 396)
        Me.grpValidation.Name = "grpValidation"
        Me.grpValidation.Size = New System.Drawing.Size(384, 84)
        Me.grpValidation.TabIndex = 4
        Me.grpValidation.TabStop = False
        '
        'lblBoxUsername
        '
        Me.lblBoxUsername.Location = New System.Drawing.Point(12, 26)
        Me.lblBoxUsername.Name = "lblBoxUsername"
        Me.lblBoxUsername.Size = New System.Drawing.Size(116, 20)
        '
        'txtBoxUsername
        '
        Me.txtBoxUsername.Location = New System.Drawing.Point(136, 24)
        Me.txtBoxUsername.Name = "txtBoxUsername"
        Me.txtBoxUsername.Size = New System.Drawing.Size(236, 22)
        Me.txtBoxUsername.TabIndex = 0
        '
        'lblBoxPassword
        '
        Me.lblBoxPassword.Location = New System.Drawing.Point(12, 54)
        Me.lblBoxPassword.Name = "lblBoxPassword"
        Me.lblBoxPassword.Size = New System.Drawing.Size(116, 20)
        '
        'txtBoxPassword
        '
        Me.txtBoxPassword.Location = New System.Drawing.Point(136, 52)
        Me.txtBoxPassword.Name = "txtBoxPassword"
        Me.txtBoxPassword.PasswordChar = Microsoft.VisualBasic.ChrW(42)
        Me.txtBoxPassword.Size = New System.Drawing.Size(236, 22)
        Me.txtBoxPassword.TabIndex = 1
        '
        'chkSelfUpdate
        '
        Me.chkSelfUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSelfUpdate.Location = New System.Drawing.Point(16, 488)
        Me.chkSelfUpdate.Name = "chkSelfUpdate"
        Me.chkSelfUpdate.Size = New System.Drawing.Size(152, 24)
        Me.chkSelfUpdate.TabIndex = 5
        '
        'chkReview
        '
        Me.chkReview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReview.Location = New System.Drawing.Point(168, 488)
        Me.chkReview.Name = "chkReview"
        Me.chkReview.Size = New System.Drawing.Size(120, 24)
        Me.chkReview.TabIndex = 6
        '
        'chkForce
        '
        Me.chkForce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkForce.Location = New System.Drawing.Point(288, 488)
        Me.chkForce.Name = "chkForce"
        Me.chkForce.Size = New System.Drawing.Size(112, 24)
        Me.chkForce.TabIndex = 7
        '
        'btnUpdate
        '
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUpdate.Location = New System.Drawing.Point(232, 524)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(80, 24)
        Me.btnUpdate.TabIndex = 8
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(320, 524)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 24)
        Me.btnClose.TabIndex = 9
        '
        'btnSaveConfiguration
        '
        Me.btnSaveConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveConfiguration.Location = New System.Drawing.Point(16, 524)
        Me.btnSaveConfiguration.Name = "btnSaveConfiguration"
        Me.btnSaveConfiguration.Size = New System.Drawing.Size(136, 24)
        Me.btnSaveConfiguration.TabIndex = 10
        '
        'Manual
        '
        Me.AcceptButton = Me.btnUpdate
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(416, 564)
        Me.Controls.Add(Me.lblProductUpdate)
        Me.Controls.Add(Me.cmbProductUpdate)
        Me.Controls.Add(Me.lblDestinationFolder)
        Me.Controls.Add(Me.txtDestinationFolder)
        Me.Controls.Add(Me.grpGeneral)
        Me.Controls.Add(Me.grpProxy)
        Me.Controls.Add(Me.grpValidation)
        Me.Controls.Add(Me.chkSelfUpdate)
        Me.Controls.Add(Me.chkReview)
        Me.Controls.Add(Me.chkForce)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSaveConfiguration)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Manual"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.grpGeneral.ResumeLayout(False)
        Me.grpProxy.ResumeLayout(False)
        Me.grpValidation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
