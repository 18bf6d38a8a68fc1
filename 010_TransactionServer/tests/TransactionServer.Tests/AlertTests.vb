Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' E-mail and SMS alerts for the codes whose TrCode flags are set, through an SMTP server on
''' loopback (Python's smtpd) and the modem stand-in (stubs/modem).
''' </summary>
<Collection("App")>
Public Class AlertTests
    Private ReadOnly app As AppHost
    Private Const IP As String = "127.0.0.14"
    Private Const MAC As String = "00-0A-00-00-00-14"

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare({"Alert Door", IP, MAC})
        app.Sql("INSERT INTO TrCode(Code, TRANSACTIONS, TrCode_04, TrCode_05) VALUES ('C0', 'Valid Card Entry', 'True', 'True')")
        app.Sql("INSERT INTO TrCode(Code, TRANSACTIONS, TrCode_04, TrCode_05) VALUES ('CI', 'Valid Card Exit', '', 'False')")
    End Sub

    Private Shared Function Text(ByVal lines As List(Of String)) As String
        SyncLock lines
            Return String.Join(vbLf, lines)
        End SyncLock
    End Function

    ' Today's C0 event sends the e-mail and the SMS that Table39 sets up; a code without flags
    ' sends neither.
    <Fact>
    Public Sub FlaggedCodeSendsEmailAndSms()
        Dim port As Integer = AppHost.FreePort()
        app.Sql("UPDATE Table39 SET Table39_10 = '127.0.0.1', Table39_31 = @p0, Table39_11 = 'FALSE', Table39_12 = 'alerts@example.com', Table39_13 = '', Table39_14 = 'TRUE', Table39_15 = 'guard@example.com', Table39_16 = '', Table39_17 = '', Table39_18 = '', Table39_19 = '', Table39_36 = 'FALSE', " &
                "Table39_24 = 'TRUE', Table39_23 = '7', Table39_20 = '+60120000000', Table39_22 = '1234', Table39_25 = '+60111111111', Table39_26 = '', Table39_27 = '', Table39_28 = '', Table39_29 = ''", CStr(port))
        Dim mail As New List(Of String), modem As New List(Of String)
        Dim smtp As Process = AppHost.Start("/usr/bin/python3", "-u -m smtpd -n -c DebuggingServer 127.0.0.1:" & port, mail)
        Dim gsm As Process = AppHost.Start(Path.Combine(AppHost.Root, "stubs/modem/modem.sh"), """" & Environment.CurrentDirectory & """ 7", modem)
        Try
            Assert.True(AppHost.WaitUntil(Function() File.Exists("COM7")))
            AppHost.SendEvent(IP, MAC, 555, "69", Now.AddSeconds(-10))
            AppHost.SendEvent(IP, MAC, 555, "30", Now.AddSeconds(-5))
            Assert.True(AppHost.WaitUntil(Function() Text(mail).Contains("END MESSAGE") AndAlso Text(modem).Contains(ChrW(26)), 40))
            Dim message As String = Text(mail)
            Assert.Contains("Subject: Door Access System Email Notification : Alert Door - Valid Card Entry", message)
            Assert.Contains("To: guard@example.com", message)
            Assert.Contains("Card No : 0000000555", message)
            Assert.Equal(1, message.Split({"END MESSAGE"}, StringSplitOptions.None).Length - 1)
            Dim sms As String = Text(modem)
            Assert.Contains("AT+CPIN=""1234""", sms)
            Assert.Contains("AT+CMGF=1", sms)
            Assert.Contains("AT+CSCA=""+60120000000""", sms)
            Assert.Contains("AT+CMGS=""+60111111111""", sms)
            Assert.Contains("DAS SMS Notification:Alert Door - Valid Card Entry Date:" & Now.ToString("yyyy/MM/dd"), sms)
            Assert.Contains("CardNo:0000000555", sms)
        Finally
            AppHost.Stop(smtp)
            AppHost.Stop(gsm)
        End Try
    End Sub
End Class
