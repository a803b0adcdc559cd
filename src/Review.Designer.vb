Partial Class Review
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
    Friend WithEvents lblCheckFiles As System.Windows.Forms.Label
    Friend WithEvents lstFiles As System.Windows.Forms.ListView
    Friend WithEvents lstFilesFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesExtension As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesNewVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesNewDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesCurrentVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstFilesCurrentDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblCheckFiles = New System.Windows.Forms.Label
        Me.lstFiles = New System.Windows.Forms.ListView
        Me.lstFilesFilename = New System.Windows.Forms.ColumnHeader
        Me.lstFilesExtension = New System.Windows.Forms.ColumnHeader
        Me.lstFilesNewVersion = New System.Windows.Forms.ColumnHeader
        Me.lstFilesNewDate = New System.Windows.Forms.ColumnHeader
        Me.lstFilesSize = New System.Windows.Forms.ColumnHeader
        Me.lstFilesFolder = New System.Windows.Forms.ColumnHeader
        Me.lstFilesCurrentVersion = New System.Windows.Forms.ColumnHeader
        Me.lstFilesCurrentDate = New System.Windows.Forms.ColumnHeader
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblCheckFiles
        '
        Me.lblCheckFiles.Location = New System.Drawing.Point(16, 12)
        Me.lblCheckFiles.Name = "lblCheckFiles"
        Me.lblCheckFiles.Size = New System.Drawing.Size(560, 20)
        Me.lblCheckFiles.TabIndex = 0
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right
        Me.lstFiles.CheckBoxes = True
        Me.lstFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstFilesFilename, Me.lstFilesExtension, Me.lstFilesNewVersion, Me.lstFilesNewDate, Me.lstFilesSize, Me.lstFilesFolder, Me.lstFilesCurrentVersion, Me.lstFilesCurrentDate})
        Me.lstFiles.FullRowSelect = True
        Me.lstFiles.HideSelection = False
        Me.lstFiles.Location = New System.Drawing.Point(16, 36)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(560, 240)
        Me.lstFiles.TabIndex = 1
        Me.lstFiles.View = System.Windows.Forms.View.Details
        '
        'lstFilesFilename
        '
        Me.lstFilesFilename.Width = 120
        '
        'lstFilesExtension
        '
        Me.lstFilesExtension.Width = 60
        '
        'lstFilesNewVersion
        '
        Me.lstFilesNewVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lstFilesNewVersion.Width = 70
        '
        'lstFilesNewDate
        '
        Me.lstFilesNewDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lstFilesNewDate.Width = 130
        '
        'lstFilesSize
        '
        Me.lstFilesSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lstFilesSize.Width = 60
        '
        'lstFilesFolder
        '
        Me.lstFilesFolder.Width = 100
        '
        'lstFilesCurrentVersion
        '
        Me.lstFilesCurrentVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lstFilesCurrentVersion.Width = 70
        '
        'lstFilesCurrentDate
        '
        Me.lstFilesCurrentDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lstFilesCurrentDate.Width = 130
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnUpdate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUpdate.Location = New System.Drawing.Point(408, 288)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(80, 24)
        Me.btnUpdate.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(496, 288)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 3
        '
        'Review
        '
        Me.AcceptButton = Me.btnUpdate
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(592, 326)
        Me.Controls.Add(Me.lblCheckFiles)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "Review"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
