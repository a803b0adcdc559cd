Partial Class Main
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents barStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lstFiles As System.Windows.Forms.ListView
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tmrClosing As System.Windows.Forms.Timer
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lstFilesFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblAdvanced As System.Windows.Forms.Label
    Friend WithEvents lblSimpleStatus As System.Windows.Forms.Label
    Friend WithEvents chkCloseTimer As System.Windows.Forms.CheckBox
    Friend WithEvents lstFilesFolder As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.barStatus = New System.Windows.Forms.ProgressBar
        Me.lstFiles = New System.Windows.Forms.ListView
        Me.lstFilesFilename = New System.Windows.Forms.ColumnHeader
        Me.lstFilesDate = New System.Windows.Forms.ColumnHeader
        Me.lstFilesVersion = New System.Windows.Forms.ColumnHeader
        Me.lstFilesSize = New System.Windows.Forms.ColumnHeader
        Me.lstFilesFolder = New System.Windows.Forms.ColumnHeader
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.tmrClosing = New System.Windows.Forms.Timer(Me.components)
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.lblAdvanced = New System.Windows.Forms.Label
        Me.lblSimpleStatus = New System.Windows.Forms.Label
        Me.chkCloseTimer = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'barStatus
        '
        Me.barStatus.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.barStatus.Location = New System.Drawing.Point(192, 242)
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Size = New System.Drawing.Size(184, 24)
        Me.barStatus.TabIndex = 4
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right
        Me.lstFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstFilesFilename, Me.lstFilesDate, Me.lstFilesVersion, Me.lstFilesSize, Me.lstFilesFolder})
        Me.lstFiles.FullRowSelect = True
        Me.lstFiles.HideSelection = False
        Me.lstFiles.Location = New System.Drawing.Point(192, 16)
        Me.lstFiles.MultiSelect = False
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(184, 192)
        Me.lstFiles.TabIndex = 2
        Me.lstFiles.View = System.Windows.Forms.View.Details
        Me.lstFiles.Visible = False
        '
        'lstFilesFilename
        '
        Me.lstFilesFilename.Text = "Filename"
        Me.lstFilesFilename.Width = 143
        '
        'lstFilesDate
        '
        Me.lstFilesDate.Text = "Date"
        Me.lstFilesDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lstFilesDate.Width = 76
        '
        'lstFilesVersion
        '
        Me.lstFilesVersion.Text = "Version"
        Me.lstFilesVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lstFilesSize
        '
        Me.lstFilesSize.Text = "Size"
        Me.lstFilesSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lstFilesSize.Width = 72
        '
        'lstFilesFolder
        '
        Me.lstFilesFolder.Text = "Folder"
        Me.lstFilesFolder.Width = 150
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblStatus.Location = New System.Drawing.Point(192, 274)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(104, 40)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.Text = "Initializing, please wait..."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblStatus.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(296, 282)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'tmrClosing
        '
        Me.tmrClosing.Interval = 1000
        '
        'picLogo
        '
        Me.picLogo.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(0, 250)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(176, 72)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picLogo.TabIndex = 43
        Me.picLogo.TabStop = False
        '
        'lblAdvanced
        '
        Me.lblAdvanced.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAdvanced.ForeColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(64, Byte), CType(0, Byte))
        Me.lblAdvanced.Location = New System.Drawing.Point(272, 208)
        Me.lblAdvanced.Name = "lblAdvanced"
        Me.lblAdvanced.Size = New System.Drawing.Size(104, 23)
        Me.lblAdvanced.TabIndex = 1
        Me.lblAdvanced.Text = "» Avançado"
        Me.lblAdvanced.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSimpleStatus
        '
        Me.lblSimpleStatus.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblSimpleStatus.Location = New System.Drawing.Point(200, 80)
        Me.lblSimpleStatus.Name = "lblSimpleStatus"
        Me.lblSimpleStatus.Size = New System.Drawing.Size(176, 56)
        Me.lblSimpleStatus.TabIndex = 3
        Me.lblSimpleStatus.Text = "Initializing, please wait..."
        Me.lblSimpleStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkCloseTimer
        '
        Me.chkCloseTimer.Checked = True
        Me.chkCloseTimer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCloseTimer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCloseTimer.Location = New System.Drawing.Point(192, 208)
        Me.chkCloseTimer.Name = "chkCloseTimer"
        Me.chkCloseTimer.Size = New System.Drawing.Size(176, 32)
        Me.chkCloseTimer.TabIndex = 44
        Me.chkCloseTimer.Text = "Fechar automaticamente"
        Me.chkCloseTimer.Visible = False
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(394, 320)
        Me.Controls.Add(Me.lblAdvanced)
        Me.Controls.Add(Me.chkCloseTimer)
        Me.Controls.Add(Me.lblSimpleStatus)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.barStatus)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Update Center"
        Me.ResumeLayout(False)

    End Sub

End Class
