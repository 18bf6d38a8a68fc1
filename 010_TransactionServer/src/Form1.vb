' Main window of the transaction server. On first show it builds the controller table, opens two
' UDP sockets, creates the SDK server and client objects, puts the server online and starts the
' timers that the settings turn on. Transactions come in two steps: the client's
' OnTransactionAvailable event only switches PollTImer on, and the timer tick then pulls records
' until GetTransaction returns -1, handing each new one to SaveTrans. The aLast fields keep the
' previous record's device and time between ticks, so a repeat is skipped even when it arrives in
' a later burst. CloseApp and RestartApp both take the server offline and hide the tray icon
' before the process ends.
Imports FalcoNetworkLib
Imports System
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set True while the drain loop is receiving records and False once GetTransaction reports -1.
    ''' </summary>
    Private GlobalBoolEvent As Boolean
    ''' <summary>
    ''' Device and time of the last record pulled. They are strings compared against the Integer
    ''' parts, so VB converts the values when it compares them.
    ''' </summary>
    Public aLastIP As String
    Public aLastDay As String
    Public aLastHour As String
    Public aLastMinute As String
    Public aLastSecond As String
    Public WithEvents PollTImer As System.Windows.Forms.Timer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Public WithEvents transobj As FalcoNetworkLib.FalcoTransactionsClient


    ''' <summary>
    ''' Once the main window is up: creates the SDK objects, puts the server online, loads and
    ''' registers the controllers as Reset does, and starts the background timers that the settings
    ''' turn on. With the database down the server stays offline, as the Enable button leaves it.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' DB_Name is the InitialCatalog (database name) taken from the configured connection
        ' string.
        DB_Name = New SqlConnectionStringBuilder(My.Settings.ConnStr).InitialCatalog
        objDTController = New DataTable("Controller")
        objDTController.Columns.Add("Controller")
        objDTController.Columns.Add("IP")
        objDTController.Columns.Add("Mac")
        ' Keying on Controller makes the DataTable reject a second row with the same controller
        ' value.
        objDTController.PrimaryKey = New DataColumn() {objDTController.Columns("Controller")}
        udpClient = New System.Net.Sockets.UdpClient(CInt(My.Settings.UDPPortDateTime))
        udpClientVD = New System.Net.Sockets.UdpClient(CInt(My.Settings.UDPPortDeleteVCard))
        TransServerObj = New FalcoTransactionsServer
        transobj = New FalcoTransactionsClient

        ' Calls the Enable handler directly. Reset runs only if that handler left the server
        ' active.
        btnEnable_Click(btnEnable, EventArgs.Empty)
        If TransServerObj.Active Then btnReset_Click(btnReset, EventArgs.Empty)

        If Val(My.Settings.ChkSendDateTime) > 0 Then
            ' The setting is in minutes. For example, "5" gives 5 × 60000 = 300000 ms. A value
            ' that Val reads as 0 or less leaves the timer off.
            TimerDateTime.Interval = CInt(Val(My.Settings.ChkSendDateTime) * 60000)
            TimerDateTime.Enabled = True
        End If
        ' Either "Yes" or "True" turns GT mode on. Any other text leaves TimerGT off.
        TimerGT.Enabled = My.Settings.GTMode = "Yes" Or My.Settings.GTMode = "True"
        TimerScheduleBackup.Enabled = CBool(My.Settings.ScheduleBackup)
        TimerDataClear.Enabled = CBool(My.Settings.EventGeneralClear) Or CBool(My.Settings.EventEntryExitClear) Or CBool(My.Settings.AuditTrialClear)
        TimerDeleteGroupCard.Enabled = Not My.Settings.DisableDeleteVisitorCard
        TimerCheckRestart.Enabled = My.Settings.RestartEnable
        If My.Settings.CCTVAutoStart = "True" Then CCTVStatus = StartCCTVNuuo()
    End Sub

    ''' <summary>
    ''' Ends the program: the server stops taking events, the tray icon is removed and the other
    ''' forms close. The logout dialog calls this from its own message loop, which Mono's
    ''' Application.Exit would end alone; the main window closes once its own loop runs again,
    ''' and that ends the program.
    ''' </summary>
    Public Sub CloseApp()
        TransServerObj.Active = False
        NotifyIcon1.Visible = False
        ' Counts down because closing a form removes it from OpenForms, which would shift the
        ' indices of the forms not yet visited.
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(i) IsNot Me Then Application.OpenForms(i).Close()
        Next
        BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

    ''' <summary>
    ''' Starts a new instance of the program and ends this one.
    ''' </summary>
    Public Sub RestartApp()
        SystemLog("Restart TS Server")
        TransServerObj.Active = False
        NotifyIcon1.Visible = False
        Application.Restart()
    End Sub

    ''' <summary>
    ''' Only re-arms the poll timer. The records are read later in PollTImer_Tick, and the event is
    ''' reported back as not acknowledged.
    ''' </summary>
    Private Sub transobj_OnTransactionAvailable(ByRef aacknowledged As Boolean) Handles transobj.OnTransactionAvailable
        PollTImer.Enabled = True
        aacknowledged = False
    End Sub


    Private Sub PollTImer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollTImer.Tick

        Dim transCode As Integer
        Dim tday As Integer
        Dim transCard As Long
        Dim thour As Integer
        Dim transDoor As Integer
        Dim tminutes As Integer
        Dim tmonth As Integer
        Dim tseconds As Integer
        Dim TransDevID As String = ""
        Dim transPointer As Long
        Dim tyear As Integer
        Dim status As Long
        Dim squote As String
        squote = "'"

        Dim isRepeat As Boolean

        ' Switched off for the whole drain. If an exception stops the loop, the timer stays off
        ' until the next OnTransactionAvailable.
        PollTImer.Enabled = False

        Try

            Do

                status = transobj.GetTransaction(transPointer, TransDevID, transDoor, tyear, tmonth, tday, thour, tminutes, tseconds, transCard, transCode)
                ' Compares device, day, hour, minute and second only. Month and year are not part
                ' of the check.
                isRepeat = TransDevID = Me.aLastIP And tday = Me.aLastDay _
                                                      And thour = Me.aLastHour _
                                                      And tminutes = Me.aLastMinute _
                                                      And tseconds = Me.aLastSecond


                ' A repeat is dropped, but the loop goes on to fetch the next record.
                If isRepeat = True Then
                Else

                    ' These fields are updated before status is checked, so the values returned
                    ' with the final -1 also become the last record.
                    Me.aLastIP = TransDevID
                    Me.aLastDay = tday
                    Me.aLastHour = thour
                    Me.aLastMinute = tminutes
                    Me.aLastSecond = tseconds

                    If status <> -1 Then
                        GlobalBoolEvent = True
                        ' A zero month is only logged. If the year is nonzero, the record is still
                        ' saved below.
                        If tmonth = 0 Then SystemLog("Invalid Transaction Date : " & transPointer & ":" & TransDevID & ":" & _
                                                transDoor & ":" & tyear & ":" & tmonth & ":" & tday & ":" & thour & ":" & _
                                                tminutes & ":" & tseconds & ":" & transCard & ":" & transCode)
                        ' A zero year is logged instead of saved.
                        If tyear = 0 Then
                            SystemLog("Invalid Transaction Date : " & transPointer & ":" & TransDevID & ":" & _
                                transDoor & ":" & tyear & ":" & tmonth & ":" & tday & ":" & thour & ":" & _
                                tminutes & ":" & tseconds & ":" & transCard & ":" & transCode)
                        Else
                            SaveTrans(transPointer, TransDevID, transDoor, tyear, tmonth, tday, thour, _
                                      tminutes, tseconds, transCard, transCode)
                            Me.ListView1.Refresh()
                        End If

                        ' Lets the UI process messages after each record, except when status is a
                        ' multiple of 100. For example, status 200 skips DoEvents and status 201
                        ' runs it.
                        If status Mod 100 <> 0 Then
                            Application.DoEvents()
                        End If
                    Else
                        GlobalBoolEvent = False

                    End If
                End If

            Loop While status <> -1
        Catch ex As Exception

            ' Only the message is logged, and the records left in this drain are not read until
            ' the event fires again.
            SystemLog("TS Receiving : - " & ex.Message.ToString)

        End Try

    End Sub


End Class
