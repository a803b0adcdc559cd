Public Class Validate

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Translate
        Me.Text = Language.Current.Validate_Title
        Me.lblResult.Text = Language.Current.Validate_Error
        Me.lblUsername.Text = Language.Current.Validate_Username
        Me.lblPassword.Text = Language.Current.Validate_Password
        Me.btnOK.Text = Language.Current.Validate_OK
        Me.btnCancel.Text = Language.Current.Validate_Cancel
    End Sub
End Class
