''' <summary>
''' Asks for a Systemuser login before FrmDB deletes transactions. A valid login sets the parent's
''' aLogin and aLoginUserID; anything else leaves aLogin False.
''' </summary>
Public Class FrmVerifyPass
    Private parentForm As FrmDB

    Public Sub SetParent(ByVal frm As FrmDB)
        parentForm = frm
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If txtID.Text = "" Then
            MsgBox("Please enter the login user name.")
            txtID.Focus()
            Exit Sub
        End If
        If txtPassword.Text = "" Then
            MsgBox("Please enter your login password.")
            txtPassword.Focus()
            Exit Sub
        End If

        Using objLogin As New FrmLogout
            parentForm.aLogin = objLogin.CheckLogin(txtID.Text, txtPassword.Text)
        End Using
        If parentForm.aLogin Then
            parentForm.aLoginUserID = txtID.Text
            Me.Close()
        Else
            MsgBox("Invalid User ,Please Try Again.")
        End If
    End Sub
End Class
