''' <summary>
''' Only localizes the dialog. After InitializeComponent builds the controls, the constructor sets
''' the title, the label, each of the file list's lstFiles captions and both buttons from
''' Language.Current's strings.
''' </summary>
Public Class Review

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Translate
        Me.Text = Language.Current.Review_Title
        Me.lblCheckFiles.Text = Language.Current.Review_CheckFiles
        Me.lstFilesFilename.Text = Language.Current.Review_List_Filename
        Me.lstFilesExtension.Text = Language.Current.Review_List_Extension
        Me.lstFilesNewVersion.Text = Language.Current.Review_List_NewVersion
        Me.lstFilesNewDate.Text = Language.Current.Review_List_NewDate
        Me.lstFilesSize.Text = Language.Current.Review_List_Size
        Me.lstFilesFolder.Text = Language.Current.Review_List_Folder
        Me.lstFilesCurrentVersion.Text = Language.Current.Review_List_CurrentVersion
        Me.lstFilesCurrentDate.Text = Language.Current.Review_List_CurrentDate
        Me.btnUpdate.Text = Language.Current.Review_Update
        Me.btnCancel.Text = Language.Current.Review_Cancel
    End Sub
End Class
