''' <summary>
''' Inserts a block of test rows into the VisitorDetails table, one INSERT for each card number from
''' the From box to the To box inclusive. All inserts share a single connection that is opened
''' before the loop and closed in the Finally block. A "Done" message appears only after every row
''' has gone in.
''' </summary>
Public Class frmInsertVisitor

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MyConnect As SqlClient.SqlConnection
        MyConnect = New System.Data.SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
        MyConnect.Open()
        Try
            Dim sqlstr As String
            Dim MyCmd As SqlClient.SqlCommand
            Dim Start As Integer
            Dim Finish As Integer
            ' Val reads only the leading numeric part of the text, so blank or non-numeric input
            ' gives 0. If Finish is less than Start, the loop runs zero times.
            Start = CInt(Val(txtFrom.Text))
            Finish = CInt(Val(txtTo.Text))

            For x As Integer = Start To Finish
                sqlstr = "INSERT INTO VisitorDetails(CardNo,PinCardNo,AccessLevel,VisitorDetails_01,Name,IDNO,ExpiryDate,Company,Title,ContactNo,HostCardNo,HostName,VisitorDetails_11,VisitorDetails_12,VisitorDetails_13,VisitorDetails_14,VisitorDetails_15)"
                ' The card number is padded with zeros to ten digits, so x = 42 becomes
                ' '0000000042'.
                sqlstr = sqlstr & "VALUES ('" & Format(x, "0000000000") & "',"
                sqlstr = sqlstr & "'0000',"
                sqlstr = sqlstr & "'01',"
                sqlstr = sqlstr & "'00',"
                sqlstr = sqlstr & "'Name test " & x & "',"
                sqlstr = sqlstr & "'00',"
                ' Expiry is ten days after now. The date is turned into text using the current
                ' culture's default date format.
                sqlstr = sqlstr & "'" & Now.AddDays(10) & "',"
                sqlstr = sqlstr & "'',"
                sqlstr = sqlstr & "'',"
                sqlstr = sqlstr & "'',"
                sqlstr = sqlstr & "'',"
                sqlstr = sqlstr & "'',"
                ' The insert date and time go into VisitorDetails_11 and VisitorDetails_12 as
                ' fixed-format text (yyyy/MM/dd and HH:mm:ss).
                sqlstr = sqlstr & "'" & Format(DateTime.Now, "yyyy/MM/dd").ToString() & "',"
                sqlstr = sqlstr & "'" & Format(DateTime.Now, "HH:mm:ss").ToString() & "',"
                sqlstr = sqlstr & "'',"
                sqlstr = sqlstr & "'',"
                sqlstr = sqlstr & "'')"
                MyCmd = New System.Data.SqlClient.SqlCommand(sqlstr, MyConnect)
                MyCmd.ExecuteNonQuery()
            Next

        Finally
            ' This close also runs when an insert throws. Rows inserted before the error stay in
            ' the table, and the exception skips the "Done" message.
            MyConnect.Close()
        End Try
        MsgBox("Done")

    End Sub
End Class
