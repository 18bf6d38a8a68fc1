Public Class FrmAboutUs

    Private Sub FrmAboutUs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblProduct.Text = GetProductName() & vbNewLine & "Version " & GetProductVersion()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub
End Class
