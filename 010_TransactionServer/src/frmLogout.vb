''' <summary>
''' Asks for a user ID and password before the owning Form1 shuts the application down. SetParent
''' must be called before a login succeeds, because both the OK button and Enter in the password box
''' call parentForm.CloseApp after a match. Both paths first require non-empty fields and then call
''' CheckLogin. CheckLogin returns True when Systemuser has a row matching both values.
''' </summary>
Public Class FrmLogout
    ''' <summary>
    ''' Nothing until SetParent assigns it.
    ''' </summary>
    Private parentForm As Form1
    Public Sub SetParent(ByVal frm As Form1)
        parentForm = frm

    End Sub

    ''' <summary>
    ''' Clears both fields each time the form loads, so earlier entries are never shown again.
    ''' </summary>
    Private Sub FrmLogout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtID.Text = ""
        txtPassword.Text = ""

        txtID.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try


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

            ' Any exception here, including one from CloseApp, is caught by the empty Catch, so
            ' the dialog simply stays open.
            If CheckLogin(txtID.Text, txtPassword.Text) Then
                parentForm.CloseApp()
            Else
                MsgBox("Invalid User ,Please Try Again.")
            End If
          
        Catch ex As Exception

                End Try
    End Sub

    Public Function CheckLogin(ByVal ID As String, ByVal pass As String) As Boolean
        Dim MyConnect As System.Data.SqlClient.SqlConnection = Nothing
        Dim MyReader1 As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            CheckLogin = False
            Dim MySqlCmd As System.Data.SqlClient.SqlCommand
            MyConnect = New System.Data.SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
            MyConnect.Open()

            MySqlCmd = New System.Data.SqlClient.SqlCommand("Select * from Systemuser WHere userid=@userid AND passwd=@passwd", MyConnect)
            ' If(ID, "") turns Nothing into an empty string, so the parameter always has a value.
            MySqlCmd.Parameters.AddWithValue("@userid", If(ID, ""))
            MySqlCmd.Parameters.AddWithValue("@passwd", If(pass, ""))
            MyReader1 = MySqlCmd.ExecuteReader

            ' Only the first row is read. Any matching row is enough, even if there are
            ' duplicates.
            If MyReader1.Read Then
                CheckLogin = True
            Else
                CheckLogin = False
            End If
            MyReader1.Close()
            Myconnect.Close()
            Return CheckLogin
        Catch ex As Exception
            ' Every error, such as an unreachable server, is reported as a failed login and not
            ' raised.
            Return False
        Finally
            ' These closes run on both paths. Closing a reader or connection that is already
            ' closed does nothing in ADO.NET, so the earlier closes do no harm.
            If MyReader1 IsNot Nothing Then MyReader1.Close()
            If MyConnect IsNot Nothing Then MyConnect.Close()
        End Try
    End Function

    ''' <summary>
    ''' Pressing Enter in the password box repeats the OK button's checks, so keyboard users can
    ''' confirm without clicking.
    ''' </summary>
    Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try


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

                If CheckLogin(txtID.Text, txtPassword.Text) Then
                    parentForm.CloseApp()
                Else
                    MsgBox("Invalid User ,Please Try Again.")
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
