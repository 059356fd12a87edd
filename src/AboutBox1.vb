''' <summary>
''' Help > About: the product's title, version, company and description from My.Application.Info.
''' </summary>
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInfo As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        lblInfo.SetBounds(12, 12, 320, 80)
        btnOK.Text = "OK"
        btnOK.SetBounds(257, 100, 75, 23)
        ' With this result set, a click closes the box when it is shown by ShowDialog, so no Click
        ' handler is needed.
        btnOK.DialogResult = DialogResult.OK
        Controls.AddRange(New Control() {lblInfo, btnOK})
        ' Setting both Accept and Cancel to the one button lets Enter and Escape each close the
        ' box.
        AcceptButton = btnOK
        CancelButton = btnOK
        ClientSize = New Size(344, 135)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = "About " & My.Application.Info.Title
        ' Filled at Load from the assembly info, as four lines joined by line feeds.
        lblInfo.Text = My.Application.Info.ProductName & vbLf &
                       "Version " & My.Application.Info.Version.ToString & vbLf &
                       My.Application.Info.CompanyName & vbLf &
                       My.Application.Info.Description
    End Sub

End Class
