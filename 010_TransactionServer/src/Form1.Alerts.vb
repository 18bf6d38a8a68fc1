' Sends alarm notifications and answers lookups for the transaction server form, reading SQL
' Server through a fresh connection per call. SendSMS and SendEmail read gateway settings and
' recipients from the first row of Table39 and alert only on transactions dated today. SendSMS
' calls SendSMSQuick once per configured number, and SendSMSQuick drives a serial modem with AT
' commands. CheckEmail and CheckSMS read per-code flags, and the other lookups return names or
' card facts with a readable fallback when nothing is found. The remaining handlers manage tray
' visibility, logout, restart, periodic clock sync and red status rows in ListView1.
Imports System.IO.Ports
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Click and CheckStateChanged handlers below can bind to it through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents cmnuUtility As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Its Tick handler runs the controller clock sync; declared WithEvents for the same Handles
    ''' binding.
    ''' </summary>
    Friend WithEvents TimerDateTime As System.Windows.Forms.Timer

    ''' <summary>
    ''' Returns 0 when the card already has at least one transaction on TrDate and 1 when it has
    ''' none, so the result marks the first transaction of the day rather than giving a count.
    ''' </summary>
    Public Function GetCardCount(ByVal TrDate As String, ByVal cardno As String) As Integer
        Dim tmp As String = ""
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Dim Count As Integer
        Dim SQL As String = ""

        Try
            Conn.Open()
            SQL = "Select Count(*) from tblTransaction Where CardNo=@CardNo and TrDate = @TrDate"
            Dim cmd As New SqlCommand(SQL, Conn)
            cmd.Parameters.AddWithValue("@CardNo", If(cardno, ""))
            cmd.Parameters.AddWithValue("@TrDate", If(TrDate, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                ' A count of 3 gives Val 3, which is at least 1, so the result is 0; a count of 0
                ' gives 1.
                If Val(dr.Item(0).ToString) >= 1 Then
                    Count = 0
                Else
                    Count = 1
                End If
            Else
                Count = 1
            End If
            dr.Close()
            Return Count
        Catch ex As Exception
            ' A database failure also yields 1, so callers treat an error the same as a card with
            ' no transactions that day.
            Return 1
        Finally
            Conn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns True once every command is written and the port closes, which shows the writes
    ''' finished, not that the modem accepted or delivered the message, since no reply is read.
    ''' </summary>
    Public Function SendSMSQuick(ByVal comNo As String, ByVal PinNo As String, ByVal ServiceCenter As String, ByVal MobileNo As String, ByVal content As String) As Boolean
        SendSMSQuick = False
        Try
            ' serialPort1 is replaced on every call, so two overlapping sends would share and
            ' overwrite the same port reference.
            serialPort1 = New SerialPort()
            serialPort1.PortName = "COM" & comNo
            serialPort1.BaudRate = 115200
            serialPort1.Parity = Parity.None
            serialPort1.DataBits = 8
            serialPort1.StopBits = StopBits.One
            serialPort1.Handshake = Handshake.None
            serialPort1.DtrEnable = True
            serialPort1.RtsEnable = True
            ' WriteLine appends this CRLF, and each command string below also ends in vbCrLf, so
            ' every command reaches the modem followed by two line breaks.
            serialPort1.NewLine = vbCrLf
            serialPort1.Open()
            ' The SIM PIN is sent only when one is configured; a blank PIN skips this step.
            If PinNo.ToString.Trim <> "" Then serialPort1.WriteLine("AT+CPIN=""" + PinNo + """" + vbCrLf)
            ' AT+CMGF=1 puts the modem in text mode, which the plain-text body and the Ctrl+Z
            ' terminator below depend on.
            serialPort1.WriteLine("AT+CMGF=1" + vbCrLf)
            serialPort1.WriteLine("AT+CSCA=""" + ServiceCenter + """" + vbCrLf)
            serialPort1.WriteLine("AT+CMGS=""" + MobileNo + """" + vbCrLf)
            ' Chr(26) is Ctrl+Z, which ends the message body in GSM text mode and tells the modem
            ' to send it.
            serialPort1.WriteLine(content + vbCrLf + Chr(26))
            serialPort1.Close()
            ' Clearing the field here lets the Finally block know the port already closed on
            ' success, so it closes the port again only after a failure.
            serialPort1 = Nothing
            SendSMSQuick = True
        Catch ex As Exception
            SendSMSQuick = False
        Finally
            ' A failed write still releases the port, so the next send can open it.
            If serialPort1 IsNot Nothing Then serialPort1.Close()
        End Try
    End Function

    ''' <summary>
    ''' Only the first row of Table39 is read. If there is no row, strSendSMS stays Nothing and no
    ''' message is sent.
    ''' </summary>
    Public Sub SendSMS(ByVal TrCode As String, ByVal TagName As String, ByVal CardNo As String, ByVal EventDesc As String, ByVal TrDate As String, ByVal TrTime As String)
        Dim strSendSMS As String
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Dim comNo, ServiceCenter, PinNo, MobileNo1, MobileNo2, MobileNo3, MobileNo4, MobileNo5, Content As String


        Try
            Conn.Open()
            Dim cmd As New SqlCommand("Select * from Table39", Conn)
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                ' Columns are read by name here, while SendEmail reads most of the same row by
                ' ordinal, so a column reorder in Table39 affects only SendEmail.
                strSendSMS = dr.Item("Table39_24").ToString
                comNo = dr.Item("Table39_23").ToString
                ServiceCenter = dr.Item("Table39_20").ToString
                PinNo = dr.Item("Table39_22").ToString
                MobileNo1 = dr.Item("Table39_25").ToString
                MobileNo2 = dr.Item("Table39_26").ToString
                MobileNo3 = dr.Item("Table39_27").ToString
                MobileNo4 = dr.Item("Table39_28").ToString
                MobileNo5 = dr.Item("Table39_29").ToString
            End If
            dr.Close()

            Content = ""
            ' With TagName Door1 and EventDesc Granted, this builds "DAS SMS Notification:Door1 -
            ' Granted Date:... Time:... CardNo:..." and sends the same text to every number.
            Content = "DAS SMS Notification:" & TagName & " - " & EventDesc
            Content = Content & " Date:" & TrDate
            Content = Content & " Time:" & TrTime
            Content = Content & " CardNo:" & CardNo


            ' TrDate must already be in yyyy/MM/dd form; a transaction dated any other day, or
            ' written in another format, produces no message.
            If TrDate = Format(Now(), "yyyy/MM/dd").ToString Then
                ' The enable flag must be exactly the upper-case text TRUE.
                If strSendSMS = "TRUE" Then
                    ' Each of the five numbers is optional, and a blank or space-only entry is
                    ' skipped.
                    If Trim(MobileNo1) <> "" Then
                        SendSMSQuick(comNo, PinNo, ServiceCenter, MobileNo1, Content)
                        ' The pauses space out the modem sessions and block the calling thread;
                        ' with all five numbers set the waits total 2000 + 4 × 3000 = 14000 ms.
                        Thread.Sleep(2000)
                    End If

                    If Trim(MobileNo2) <> "" Then
                        SendSMSQuick(comNo, PinNo, ServiceCenter, MobileNo2, Content)
                        Thread.Sleep(3000)
                    End If

                    If Trim(MobileNo3) <> "" Then
                        SendSMSQuick(comNo, PinNo, ServiceCenter, MobileNo3, Content)
                        Thread.Sleep(3000)
                    End If

                    If Trim(MobileNo4) <> "" Then
                        SendSMSQuick(comNo, PinNo, ServiceCenter, MobileNo4, Content)
                        Thread.Sleep(3000)
                    End If

                    If Trim(MobileNo5) <> "" Then
                        SendSMSQuick(comNo, PinNo, ServiceCenter, MobileNo5, Content)
                        Thread.Sleep(3000)
                    End If

                    ' One log line is written whether or not any individual send succeeded,
                    ' because SendSMSQuick results are not checked.
                    SystemLog("SMS : Date : " & TrDate & " - " & TrTime)
                End If
            End If

        Catch ex As Exception
            ' Errors are logged and swallowed, so the caller never sees a failure.
            SystemLog("SMS Log : " & ex.Message.ToString)
        Finally
            Conn.Close()
            Conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one high-priority HTML mail to up to five recipients when the transaction is dated
    ''' today and email is enabled in Table39.
    ''' </summary>
    Public Sub SendEmail(ByVal TrCode As String, ByVal TagName As String, ByVal CardNo As String, ByVal EventDesc As String, ByVal TrDate As String, ByVal TrTime As String)
        Dim blnEnableSSL As Boolean = False
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Dim Email1, Email2, Email3, Email4, Email5 As String
        Dim SMTPServer, SMTPPort, SMTPSender, SMTPPassword As String
        Dim strHTML, strSendEmail, strSmtpAuth As String
        Try
            Conn.Open()
            Dim cmd As New SqlCommand("Select * from Table39", Conn)
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                ' Server, port, sender, password, the enable flag and recipients are read by
                ' column ordinal, so this depends on the column order of Table39.
                SMTPServer = dr.Item(9).ToString
                SMTPPort = dr.Item(30).ToString
                strSmtpAuth = dr.Item(10).ToString
                strSendEmail = dr.Item(13).ToString
                SMTPSender = dr.Item(11).ToString
                SMTPPassword = dr.Item(12).ToString
                Try
                    ' The text is converted to Boolean implicitly; a missing column or text that
                    ' does not convert falls back to no SSL.
                    blnEnableSSL = dr.Item("Table39_36").ToString
                Catch ex As Exception
                    blnEnableSSL = False
                End Try

                Email1 = dr.Item(14).ToString
                Email2 = dr.Item(15).ToString
                Email3 = dr.Item(16).ToString
                Email4 = dr.Item(17).ToString
                Email5 = dr.Item(18).ToString
            End If
            dr.Close()

            ' Same today-only rule as SendSMS, with TrDate compared as yyyy/MM/dd text.
            If TrDate = Format(Now(), "yyyy/MM/dd").ToString Then

                If strSendEmail = "TRUE" Then
                    Dim mail As New System.Net.Mail.MailMessage
                    ' The sender column doubles as the SMTP user name below.
                    mail.From = New System.Net.Mail.MailAddress(SMTPSender)
                    If Email1 <> "" Then mail.To.Add(Email1)
                    If Email2 <> "" Then mail.To.Add(Email2)
                    If Email3 <> "" Then mail.To.Add(Email3)
                    If Email4 <> "" Then mail.To.Add(Email4)
                    If Email5 <> "" Then mail.To.Add(Email5)

                    mail.Subject = "Door Access System Email Notification : " & TagName & " - " & EventDesc

                    ' strHTML starts as Nothing, which VB concatenates as an empty string, so the
                    ' body begins with the date line.
                    strHTML = strHTML & "Date : " & TrDate & "<BR>"
                    strHTML = strHTML & "Time : " & TrTime & "<BR><BR>"
                    strHTML = strHTML & "Controller Name : " & TagName & "<BR>"
                    strHTML = strHTML & "Transaction : " & EventDesc & "<BR>"
                    strHTML = strHTML & "Card No : " & CardNo & "<BR>"


                    mail.Priority = System.Net.Mail.MailPriority.High
                    Dim htmlView As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString( _
                     strHTML, Nothing, "text/html")
                    htmlView.TransferEncoding = System.Net.Mime.TransferEncoding.QuotedPrintable
                    mail.AlternateViews.Add(htmlView)
                    ' Val turns the port text into a number, so 587 gives 587.
                    Dim smtp As New System.Net.Mail.SmtpClient(SMTPServer, CInt(Val(SMTPPort)))

                    smtp.Credentials = New System.Net.NetworkCredential(SMTPSender, SMTPPassword)
                    smtp.EnableSsl = blnEnableSSL
                    ' A send failure is caught below and written to the system log instead of
                    ' being raised.
                    smtp.Send(mail)
                    SystemLog("Email : Date : " & TrDate & " - " & TrTime)
                End If
            End If
        Catch ex As Exception
            SystemLog("Email Log : " & ex.Message.ToString)
        Finally
            Conn.Close()
            Conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' True when the card number has any row in tblTempCard; a lookup failure reports False.
    ''' </summary>
    Public Function CheckTempCard(ByVal CardNo As String) As Boolean
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Dim SQL As String = ""
        Try
            Conn.Open()
            SQL = "Select TempCardNo from tblTempCard Where TempCardNo=@CardNo"
            Dim cmd As New SqlCommand(SQL, Conn)
            cmd.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                CheckTempCard = True
            Else
                CheckTempCard = False
            End If
            dr.Close()
        Catch ex As Exception
            CheckTempCard = False
        Finally
            Conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' True only when the TrCode_04 value for the code reads exactly True; a blank value, any other
    ''' text, a missing row or an error all give False.
    ''' </summary>
    Public Function CheckEmail(ByVal code As String) As Boolean
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Dim SQL As String = ""
        Try
            Conn.Open()
            SQL = "Select TrCode_04 from TrCode Where Code=@Code"
            Dim cmd As New SqlCommand(SQL, Conn)
            cmd.Parameters.AddWithValue("@Code", If(code, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                If dr.Item(0).ToString = "" Then
                    CheckEmail = False
                ElseIf dr.Item(0).ToString = "True" Then
                    CheckEmail = True
                Else
                    CheckEmail = False
                End If
            End If
            dr.Close()
        Catch ex As Exception
            CheckEmail = False
        Finally
            Conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Same rule as CheckEmail, applied to the TrCode_05 column.
    ''' </summary>
    Public Function CheckSMS(ByVal code As String) As Boolean
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Dim SQL As String = ""
        Try
            Conn.Open()
            SQL = "Select TrCode_05 from TrCode Where Code=@Code"
            Dim cmd As New SqlCommand(SQL, Conn)
            cmd.Parameters.AddWithValue("@Code", If(code, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                If dr.Item(0).ToString = "" Then
                    CheckSMS = False
                ElseIf dr.Item(0).ToString = "True" Then
                    CheckSMS = True
                Else
                    CheckSMS = False
                End If
            End If
            dr.Close()
        Catch ex As Exception
            CheckSMS = False
        Finally
            Conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the configured output name, or Controller followed by PointNo in parentheses when no
    ''' name exists or the query fails.
    ''' </summary>
    Public Function GetIOOutputName(ByVal Controller As String, ByVal PointNo As String) As String
        Dim OutputName As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            ' PointNo goes through Val before it is placed in the SQL text, so 03 becomes 3 and
            ' non-numeric text becomes 0.
            Dim cmd As New SqlCommand("Select OutputName from tblIOOutput WHere TagName = @TagName AND OutputPoint = " & Val(PointNo) & "", conn)
            cmd.Parameters.AddWithValue("@TagName", If(Controller, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                OutputName = dr.Item("OutputName").ToString
            End If
            dr.Close()
            ' For controller C1 and point 3 with no stored name, the result is "C1 (3)", keeping
            ' the caller's original PointNo text.
            If OutputName.Trim = "" Then OutputName = Controller & " (" & PointNo & ")"
            Return OutputName
        Catch ex As Exception
            Return Controller & " (" & PointNo & ")"
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetIOOutputName for inputs, with the same Val conversion and fallback label.
    ''' </summary>
    Public Function GetIOInputName(ByVal Controller As String, ByVal PointNo As String) As String
        Dim InputName As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            Dim cmd As New SqlCommand("Select InputName from tblIOInput WHere TagName = @TagName AND InputPoint = " & Val(PointNo) & "", conn)
            cmd.Parameters.AddWithValue("@TagName", If(Controller, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                InputName = dr.Item("InputName").ToString
            End If
            dr.Close()
            If InputName.Trim = "" Then InputName = Controller & " (" & PointNo & ")"
            Return InputName
        Catch ex As Exception
            Return Controller & " (" & PointNo & ")"
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the Region column of the card's CardDB row, or an empty string when there is no row
    ''' or the query fails.
    ''' </summary>
    Public Function GetStaffNoByCard(ByVal CardNo As String) As String
        Dim StaffNo As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            Dim cmd As New SqlCommand("Select Region from CardDB WHere CardNo = @CardNo", conn)
            cmd.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            If dr.Read Then
                StaffNo = dr.Item("Region").ToString
            End If
            dr.Close()
            ' A value made only of spaces becomes empty; any other value is returned untrimmed.
            If StaffNo.Trim = "" Then StaffNo = ""
            Return StaffNo
        Catch ex As Exception
            Return ""
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    Private Sub cmnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuExit.Click
        Dim frmEXit As New FrmLogout
        ' SetParent runs before ShowDialog so the logout form is linked to this form before it
        ' opens modally.
        frmEXit.SetParent(Me)
        frmEXit.txtID.Focus()
        frmEXit.ShowDialog()
    End Sub

    ''' <summary>
    ''' The Exit menu item restarts the application rather than closing it; leaving goes through the
    ''' logout dialog above.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        RestartApp()
    End Sub

    ''' <summary>
    ''' Clicking only flips the check state; showing or hiding the form happens in
    ''' CheckStateChanged. An Indeterminate state is left unchanged.
    ''' </summary>
    Private Sub cmnuUtility_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuUtility.Click
        If cmnuUtility.CheckState = CheckState.Checked Then
            cmnuUtility.CheckState = CheckState.Unchecked
        ElseIf cmnuUtility.CheckState = CheckState.Unchecked Then
            cmnuUtility.CheckState = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' Ties the form's visibility to the menu check, so checking shows the window and unchecking
    ''' hides it to the tray.
    ''' </summary>
    Private Sub cmnuUtility_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuUtility.CheckStateChanged
        If cmnuUtility.CheckState = CheckState.Checked Then
            Me.Show()
        ElseIf cmnuUtility.CheckState = CheckState.Unchecked Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Setting the check here keeps the menu in step with the now visible form; the
    ''' CheckStateChanged handler then calls Show again, which has no further effect.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Show()
        cmnuUtility.CheckState = CheckState.Checked
    End Sub

    Private Sub TimerDateTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDateTime.Tick
        ' The timer stops during the sync so ticks cannot pile up while SendDateTime runs;
        ' re-enabling it starts a full interval after the sync finishes.
        TimerDateTime.Enabled = False
        SystemLog("Sync DateTime ")
        SendDateTime()
        TimerDateTime.Enabled = True
    End Sub

    ''' <summary>
    ''' Adds a red-on-white row holding the current time in the first column, the message in the
    ''' sixth and a constant FFFFFFFFFF in the fourth. The function sets no return value, so it
    ''' returns Nothing.
    ''' </summary>
    Public Function Showlist(ByVal str As String) As Object
        Dim item As New ListViewItem(New String() {Format(Now(), "yyyy/MM/dd HH:mm:ss").ToString, "", "", "FFFFFFFFFF", "", str}, _
            -1, Color.Red, Color.White, Nothing)

        ListView1.Items.AddRange(New ListViewItem() {item})
        ListView1.Refresh()
    End Function
End Class
