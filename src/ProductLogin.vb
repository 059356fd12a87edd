''' <summary>
''' Asks for the product login. OK saves the user name and password in My.Settings; an empty field
''' gives Retry so that the dialog is shown again; Cancel closes the application.
''' </summary>
Public Class ProductLogin
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtUserName As New TextBox
    Friend WithEvents txtPassword As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Dim lblUserName As New Label With {.Text = "User Name", .Location = New Point(12, 15), .AutoSize = True}
        Dim lblPassword As New Label With {.Text = "Password", .Location = New Point(12, 45), .AutoSize = True}
        txtUserName.SetBounds(90, 12, 200, 20)
        txtPassword.SetBounds(90, 42, 200, 20)
        txtPassword.UseSystemPasswordChar = True
        btnOK.Text = "OK"
        btnOK.SetBounds(134, 75, 75, 23)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(215, 75, 75, 23)
        btnCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {lblUserName, lblPassword, txtUserName, txtPassword, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(304, 110)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Product Login"
    End Sub

    ''' <summary>
    ''' Fills the fields with the saved login.
    ''' </summary>
    Public Sub LoadProductLogin()
        txtUserName.Text = My.Settings.ACSIUserName
        txtPassword.Text = My.Settings.ACSIEncryptedPassword
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If String.IsNullOrEmpty(txtUserName.Text.Trim) Or String.IsNullOrEmpty(txtPassword.Text) Then
            DialogResult = DialogResult.Retry
        Else
            My.Settings.ACSIUserName = txtUserName.Text.Trim
            My.Settings.ACSIEncryptedPassword = txtPassword.Text
            My.Settings.Save()
            DialogResult = DialogResult.OK
        End If
    End Sub

End Class
