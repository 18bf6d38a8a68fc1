Imports FalcoNetworkLib
Imports System
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private GlobalBoolEvent As Boolean
    Public aLastIP As String
    Public aLastDay As String
    Public aLastHour As String
    Public aLastMinute As String
    Public aLastSecond As String
    Public WithEvents PollTImer As System.Windows.Forms.Timer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Public WithEvents transobj As FalcoNetworkLib.FalcoTransactionsClient


    ''' <summary>
    ''' This only starts the timer. Fetching happens on the tick.
    ''' </summary>
    Private Sub transobj_OnTransactionAvailable(ByRef aacknowledged As Boolean) Handles transobj.OnTransactionAvailable
        PollTImer.Enabled = True
        aacknowledged = False
    End Sub


    Private Sub PollTImer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollTImer.Tick

        Dim tstatus As Integer
        Dim tday As Integer
        Dim bcount As Long
        Dim thour As Integer
        Dim nofield As Integer
        Dim tminutes As Integer
        Dim tmonth As Integer
        Dim tseconds As Integer
        Dim TransDevID As String = ""
        Dim transdate As Long
        Dim tyear As Integer
        Dim status As Long
        Dim squote As String
        squote = "'"

        Dim Transtest As Boolean

        ' Disabled first so the timer cannot fire again while this drain runs. Only the next
        ' OnTransactionAvailable turns it back on, so stopping early leaves the rest queued until
        ' then.
        PollTImer.Enabled = False

        Try

            Do

                status = transobj.GetTransaction(transdate, TransDevID, nofield, tyear, tmonth, tday, thour, tminutes, tseconds, bcount, tstatus)
                ' A transaction is a repeat when its device and day, hour, minute and second match
                ' the last one handled. Month and year are not compared.
                Transtest = TransDevID = Me.aLastIP And tday = Me.aLastDay _
                                                      And thour = Me.aLastHour _
                                                      And tminutes = Me.aLastMinute _
                                                      And tseconds = Me.aLastSecond


                If Transtest = True Then
                Else

                    Me.aLastIP = TransDevID
                    Me.aLastDay = tday
                    Me.aLastHour = thour
                    Me.aLastMinute = tminutes
                    Me.aLastSecond = tseconds

                    If status <> -1 Then
                        GlobalBoolEvent = True
                        If tmonth = 0 Then SystemLog("Invalid Transaction Date : " & transdate & ":" & TransDevID & ":" & _
                                                nofield & ":" & tyear & ":" & tmonth & ":" & tday & ":" & thour & ":" & _
                                                tminutes & ":" & tseconds & ":" & bcount & ":" & tstatus)
                        ' A zero year means an invalid date, so the entry is logged and not
                        ' stored.
                        If tyear = 0 Then
                            SystemLog("Invalid Transaction Date : " & transdate & ":" & TransDevID & ":" & _
                                nofield & ":" & tyear & ":" & tmonth & ":" & tday & ":" & thour & ":" & _
                                tminutes & ":" & tseconds & ":" & bcount & ":" & tstatus)
                        Else
                            SaveTrans(transdate, TransDevID, nofield, tyear, tmonth, tday, thour, _
                                      tminutes, tseconds, bcount, tstatus)
                            Me.ListView1.Refresh()
                        End If

                        If status Mod 100 <> 0 Then
                            ' Other queued events, including OnTransactionAvailable, can run
                            ' during this call.
                            Application.DoEvents()
                        End If
                    Else
                        GlobalBoolEvent = False

                    End If
                End If

            Loop While status <> -1
        Catch ex As Exception

            ' Any exception ends the drain here, and the exception is logged.
            SystemLog("TS Receiving : - " & ex.Message.ToString)

        End Try

    End Sub


End Class
