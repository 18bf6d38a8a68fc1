' Runs guard tour monitoring for the main form. A timer loads each route whose Status is 'True',
' makes sure today's checkpoint rows exist in GTRouteProcess, and then checks each pending
' checkpoint against card taps in tblTransaction once its window has closed. CheckRouteProcess
' looks for today's rows and calls CreateRouteProcess to build them from the route's weekday
' schedule, with each checkpoint's window starting where the previous one ended. Outcomes are
' written back to GTRouteProcess and recorded as Tour Start, Valid Entry, Absent and Tour End rows
' through InsertGTAlarmTransaction. Each helper opens its own connection from My.Settings.ConnStr,
' and the form also handles the sync and close toolbar buttons.
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ControllerDateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Drives TimerGT_Tick, which evaluates guard tour checkpoints on each interval.
    ''' </summary>
    Friend WithEvents TimerGT As System.Windows.Forms.Timer
    Friend WithEvents btnSync As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

    ''' <summary>
    ''' Set to 5 by the sync button just before SendDateTime is called.
    ''' </summary>
    Dim ShowDownCoounter As Integer
    ''' <summary>
    ''' One tick handles every active route. It ensures today's process rows exist, then resolves
    ''' each pending checkpoint whose EndTime has passed. A checkpoint becomes Valid Entry if an
    ''' assigned card tapped at its controller between StartTime and RealEndTime. It becomes Absent
    ''' if no tap is found after RealEndTime has passed. If no tap is found yet but the grace period
    ''' is still running, the row stays pending for a later tick.
    ''' </summary>
    Sub TimerGT_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGT.Tick
        ' The timer is stopped for the whole pass and re-enabled only after the Finally block, so
        ' the next interval starts after this pass ends, even when an error occurs.
        TimerGT.Enabled = False
        Dim cnGTRoute As SqlConnection = Nothing
        Try
            ' Any GTMode value other than "Yes" or "True" skips the pass, but the timer is still
            ' re-armed at the end.
            If My.Settings.GTMode = "Yes" Or My.Settings.GTMode = "True" Then
                cnGTRoute = New SqlConnection(My.Settings.ConnStr.ToString)
                cnGTRoute.Open() 'open connection
                'get gt route
                Dim da_GTRoute As New SqlDataAdapter("Select * from GTRoute Inner Join GTTimeSchedule ON GTRoute.SchID = GTTimeSchedule.SchID Where GTRoute.Status='True'", cnGTRoute)
                Dim ds_GTRoute As New DataSet
                da_GTRoute.Fill(ds_GTRoute, "TBRoute") 'fill dataset with dataadapater
                da_GTRoute.Dispose()

                ' With no active routes nothing is read or written, and the connection is just
                ' closed.
                If ds_GTRoute.Tables(0).Rows.Count > 0 Then
                    For i = 0 To ds_GTRoute.Tables(0).Rows.Count - 1
                        'add this route to process if not exist
                        CheckRouteProcess(ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString)
                        'get gt route process
                        Dim da_GTProcess As New SqlDataAdapter("Select * from GTRouteProcess Where RouteID=@RouteID And TrDate=@TrDate", cnGTRoute)
                        da_GTProcess.SelectCommand.Parameters.AddWithValue("@RouteID", ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString)
                        ' The date string uses the same yyyy/MM/dd form that CreateRouteProcess
                        ' writes into TrDate, so both sides must keep that format for rows to
                        ' match.
                        da_GTProcess.SelectCommand.Parameters.AddWithValue("@TrDate", Format(Date.Now, "yyyy/MM/dd"))
                        Dim ds_GTProcess As New DataSet
                        da_GTProcess.Fill(ds_GTProcess, "TBRouteProcess") 'fill dataset with dataadapater
                        da_GTProcess.Dispose()

                        ' Row position matters below: index 0 is treated as the tour's first
                        ' checkpoint and the last index as its final one, in the order this query
                        ' returns the rows.
                        For j = 0 To ds_GTProcess.Tables(0).Rows.Count - 1

                            If ds_GTProcess.Tables(0).Rows(j).Item("Location").ToString <> "" Then
                                ' CreateRouteProcess inserts rows with an empty Status, so empty
                                ' or Waiting means still pending. Once a row is set to Valid Entry
                                ' or Absent, it is never evaluated again.
                                If ds_GTProcess.Tables(0).Rows(j).Item("Status").ToString = "" Or ds_GTProcess.Tables(0).Rows(j).Item("Status").ToString = "Waiting" Then
                                    'check process time if expire
                                    If ds_GTProcess.Tables(0).Rows(j).Item("EndTime") < Date.Now Then
                                        'resync realtime card tag   
                                        'select transaction for this controller 
                                        Dim StrSql As String = ""
                                        StrSql = "SELECT ID ,TrDate, TrTime,TrDate+' '+TrTime as TrDateTime, CardNo, UnitNo, [Transaction], TrCode, TrController, TrName, IsAlarm, IsAcknowledged, Type, TrCamTag, TransacReason,TrCurrentPtr, TrFilename, TrPlateNo FROM tblTransaction "
                                        ' Dates and times are compared as concatenated text, so
                                        ' this relies on TrDate and TrTime being stored as
                                        ' yyyy/MM/dd and HH:mm:ss to match the parameters. For
                                        ' example, a window from 08:00 to 08:15 matches a tap
                                        ' stored at 08:09:30.
                                        StrSql = StrSql & " Where TrDate >= @FromDate AND TrDate <= @ToDate AND TrDate+' '+TrTime >= @FromDate+' '+@FromTime AND TrDate+' '+TrTime <= @ToDate+' '+@ToTime"
                                        ' CheckPoint holds the controller value copied from the
                                        ' route's CPn column, which is matched against
                                        ' TrController here.
                                        StrSql = StrSql & " AND TrController =@Controller"
                                        'get all assign card
                                        Dim mycardParams As String = ""
                                        ' The first card is always part of the IN list. The second
                                        ' and third cards are added only when the route defines
                                        ' them, although all three parameters are supplied below.
                                        mycardParams = mycardParams & "@CardNo1"
                                        If ds_GTRoute.Tables(0).Rows(i).Item("CardNo2").ToString <> "" Then
                                            mycardParams = mycardParams & ",@CardNo2"
                                        End If
                                        If ds_GTRoute.Tables(0).Rows(i).Item("CardNo3").ToString <> "" Then
                                            mycardParams = mycardParams & ",@CardNo3"
                                        End If
                                        StrSql = StrSql & " AND CardNo In (" & mycardParams & ")"

                                        Dim mycardName As String
                                        Dim mycardNo As String
                                        Dim CardFound As Boolean = False
                                        Dim mytime As String = ""

                                        Dim cmdRS = New SqlCommand(StrSql, cnGTRoute)
                                        cmdRS.Parameters.AddWithValue("@FromDate", Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"))
                                        cmdRS.Parameters.AddWithValue("@ToDate", Format(ds_GTProcess.Tables(0).Rows(j).Item("RealEndTime"), "yyyy/MM/dd"))
                                        cmdRS.Parameters.AddWithValue("@FromTime", Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"))
                                        cmdRS.Parameters.AddWithValue("@ToTime", Format(ds_GTProcess.Tables(0).Rows(j).Item("RealEndTime"), "HH:mm:ss"))
                                        cmdRS.Parameters.AddWithValue("@Controller", ds_GTProcess.Tables(0).Rows(j).Item("CheckPoint").ToString)
                                        cmdRS.Parameters.AddWithValue("@CardNo1", ds_GTRoute.Tables(0).Rows(i).Item("CardNo1").ToString)
                                        cmdRS.Parameters.AddWithValue("@CardNo2", ds_GTRoute.Tables(0).Rows(i).Item("CardNo2").ToString)
                                        cmdRS.Parameters.AddWithValue("@CardNo3", ds_GTRoute.Tables(0).Rows(i).Item("CardNo3").ToString)
                                        ' Only the first matching row is read. The query has no
                                        ' ORDER BY, so when several taps qualify, the one used is
                                        ' whichever the server returns first.
                                        Dim drd As SqlClient.SqlDataReader = cmdRS.ExecuteReader
                                        ' Reading stops at the first row, so a single tap by any
                                        ' assigned card is enough to mark the checkpoint as
                                        ' visited.
                                        If drd.Read = True Then
                                            CardFound = True
                                            mytime = drd.Item("TrDateTime").ToString
                                            mycardName = drd.Item("TrName").ToString
                                            mycardNo = drd.Item("CardNo").ToString
                                        Else
                                            CardFound = False
                                        End If
                                        ' The reader is closed here because the same connection is
                                        ' reused for the update command below.
                                        drd.Close()
                                        If CardFound = True Then 'valid entry
                                            ' The Tour Start record is written when the first
                                            ' checkpoint is resolved and is stamped with that
                                            ' checkpoint's scheduled start, not the current time.
                                            If j = 0 Then
                                                'insert GT start transaction
                                                InsertGTAlarmTransaction(Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"), Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, "", "", "", "", "Tour Start", "False")
                                            End If

                                            If CardFound = True Then
                                                ' The arrival time, card number and name from the
                                                ' tap are stored on the process row alongside the
                                                ' Valid Entry status.
                                                StrSql = "Update GTRouteProcess Set Status='Valid Entry', ArrivalTime=@ArrivalTime, CardNo=@CardNo, Name=@Name Where ID=@ID"
                                                InsertGTAlarmTransaction(Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"), Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, mycardNo, mycardName, ds_GTProcess.Tables(0).Rows(j).Item("Location").ToString, ds_GTProcess.Tables(0).Rows(j).Item("CheckPoint").ToString, "Valid Entry", "True")
                                            Else
                                                StrSql = "Update GTRouteProcess Set Status='Absent' Where ID=@ID"
                                                ' Absent records are attributed to the route's first
                                                ' card, with the name looked up through GetCardName.
                                                InsertGTAlarmTransaction(Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"), Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, ds_GTRoute.Tables(0).Rows(i).Item("CardNo1").ToString, GetCardName(ds_GTRoute.Tables(0).Rows(i).Item("CardNo1").ToString), ds_GTProcess.Tables(0).Rows(j).Item("Location").ToString, ds_GTProcess.Tables(0).Rows(j).Item("CheckPoint").ToString, "Absent", "False")
                                            End If
                                            Dim cmdRun = New SqlCommand(StrSql, cnGTRoute)
                                            ' The row ID comes from the process query, so only
                                            ' this single checkpoint row is updated.
                                            cmdRun.Parameters.AddWithValue("@ID", ds_GTProcess.Tables(0).Rows(j).Item("ID").ToString)
                                            If CardFound = True Then
                                                cmdRun.Parameters.AddWithValue("@ArrivalTime", mytime)
                                                cmdRun.Parameters.AddWithValue("@CardNo", mycardNo)
                                                cmdRun.Parameters.AddWithValue("@Name", mycardName)
                                            End If
                                            cmdRun.ExecuteNonQuery()

                                            ' Resolving the last checkpoint closes the tour, and
                                            ' the Tour End record is stamped with the current time
                                            ' instead of a scheduled one.
                                            If j = ds_GTProcess.Tables(0).Rows.Count - 1 Then
                                                'insert GT end transaction
                                                InsertGTAlarmTransaction(Format(Date.Now, "yyyy/MM/dd"), Format(Date.Now, "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, "", "", "", "", "Tour End", "False")
                                            End If
                                        Else

                                            ' This branch runs when no tap was found. The
                                            ' checkpoint is marked Absent only after RealEndTime
                                            ' (EndTime plus grace) has passed. Until then the row
                                            ' stays pending so a late tap can still count on a
                                            ' later tick.
                                            If ds_GTProcess.Tables(0).Rows(j).Item("RealEndTime") < Date.Now Then
                                                'check if first gt process
                                                If j = 0 Then
                                                    'insert GT start transaction
                                                    InsertGTAlarmTransaction(Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"), Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, "", "", "", "", "Tour Start", "False")
                                                End If

                                                'check if alarm mark for absent because card tap during this process
                                                If CardFound = True Then
                                                    StrSql = "Update GTRouteProcess Set Status='Valid Entry', ArrivalTime=@ArrivalTime, CardNo=@CardNo, Name=@Name Where ID=@ID"
                                                    InsertGTAlarmTransaction(Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"), Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, mycardNo, mycardName, ds_GTProcess.Tables(0).Rows(j).Item("Location").ToString, ds_GTProcess.Tables(0).Rows(j).Item("CheckPoint").ToString, "Valid Entry", "True")
                                                Else
                                                    'not exist absent because card tap
                                                    StrSql = "Update GTRouteProcess Set Status='Absent' Where ID=@ID"
                                                    ' As in the branch above, the absence is recorded
                                                    ' against the route's first card.
                                                    InsertGTAlarmTransaction(Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "yyyy/MM/dd"), Format(ds_GTProcess.Tables(0).Rows(j).Item("StartTime"), "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, ds_GTRoute.Tables(0).Rows(i).Item("CardNo1").ToString, GetCardName(ds_GTRoute.Tables(0).Rows(i).Item("CardNo1").ToString), ds_GTProcess.Tables(0).Rows(j).Item("Location").ToString, ds_GTProcess.Tables(0).Rows(j).Item("CheckPoint").ToString, "Absent", "False")
                                                End If
                                                Dim cmdRunGT = New SqlCommand(StrSql, cnGTRoute)
                                                cmdRunGT.Parameters.AddWithValue("@ID", ds_GTProcess.Tables(0).Rows(j).Item("ID").ToString)
                                                If CardFound = True Then
                                                    cmdRunGT.Parameters.AddWithValue("@ArrivalTime", mytime)
                                                    cmdRunGT.Parameters.AddWithValue("@CardNo", mycardNo)
                                                    cmdRunGT.Parameters.AddWithValue("@Name", mycardName)
                                                End If
                                                cmdRunGT.ExecuteNonQuery()

                                                ' The tour is closed only once the last checkpoint
                                                ' row has itself been resolved.
                                                If j = ds_GTProcess.Tables(0).Rows.Count - 1 Then
                                                    'insert GT end transaction
                                                    InsertGTAlarmTransaction(Format(Date.Now, "yyyy/MM/dd"), Format(Date.Now, "HH:mm:ss"), ds_GTRoute.Tables(0).Rows(i).Item("RouteID").ToString, "", "", "", "", "Tour End", "False")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next

                    Next
                End If

                ' The connection is closed here after normal completion; the Finally block covers
                ' the paths where an exception occurred.
                cnGTRoute.Close()

            End If

        Catch ex As Exception
            ' An exception ends the whole pass, so routes after the failing one are not processed
            ' until the next tick.
            SystemLog("TIMER GT : " & ex.Message.ToString)
        Finally
            If cnGTRoute IsNot Nothing Then cnGTRoute.Close()
        End Try
        TimerGT.Enabled = True
    End Sub
    ''' <summary>
    ''' Writes one GTTransaction row and returns True when the insert affects at least one row. The
    ''' function opens and closes its own connection, independent of any caller's connection.
    ''' </summary>
    Public Function InsertGTTransaction(ByVal TrDate As String, ByVal TrTime As String, ByVal CardNo As String, ByVal CardName As String, ByVal RouteID As String, ByVal TagName As String, ByVal aTransaction As String, ByVal TrCode As String, ByVal aStatus As String) As Boolean
        Dim cnGTRoute As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            cnGTRoute.Open()
            'gt transaction
            Dim StrInsert As String
            StrInsert = "INSERT INTO GTTransaction(TrDate,TrTime,CardNo,CardName,RouteID,TagName,[Transaction],TrCode,[Status])"
            StrInsert = StrInsert & "VALUES (@TrDate,"
            StrInsert = StrInsert & "@TrTime,"
            StrInsert = StrInsert & "@CardNo,"
            StrInsert = StrInsert & "@CardName,"
            StrInsert = StrInsert & "@RouteID,"
            StrInsert = StrInsert & "@TagName,"
            StrInsert = StrInsert & "@Transaction,"
            StrInsert = StrInsert & "@TrCode,"
            StrInsert = StrInsert & "@Status)"

            Dim cmdRunGT = New SqlCommand(StrInsert, cnGTRoute)
            ' A Nothing argument is stored as an empty string rather than as DBNull.
            cmdRunGT.Parameters.AddWithValue("@TrDate", If(TrDate, ""))
            cmdRunGT.Parameters.AddWithValue("@TrTime", If(TrTime, ""))
            cmdRunGT.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            cmdRunGT.Parameters.AddWithValue("@CardName", If(CardName, ""))
            cmdRunGT.Parameters.AddWithValue("@RouteID", If(RouteID, ""))
            cmdRunGT.Parameters.AddWithValue("@TagName", If(TagName, ""))
            cmdRunGT.Parameters.AddWithValue("@Transaction", If(aTransaction, ""))
            cmdRunGT.Parameters.AddWithValue("@TrCode", If(TrCode, ""))
            cmdRunGT.Parameters.AddWithValue("@Status", If(aStatus, ""))
            If cmdRunGT.ExecuteNonQuery > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' A failed insert returns False without writing to SystemLog.
            Return False
        Finally
            cnGTRoute.Close()
        End Try
    End Function
    ''' <summary>
    ''' Writes one GTAlarmTransaction row for a tour event such as Tour Start, Valid Entry, Absent
    ''' or Tour End, using its own connection. The tick handler does not check the returned Boolean,
    ''' so a failed insert does not stop checkpoint processing.
    ''' </summary>
    Public Function InsertGTAlarmTransaction(ByVal TrDate As String, ByVal TrTime As String, ByVal RouteID As String, ByVal CardNo As String, ByVal CardName As String, ByVal aLocation As String, ByVal aCheckPoint As String, ByVal aStatus As String, ByVal IsAknowledge As String) As Boolean
        Dim cnGTRoute As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            cnGTRoute.Open()
            'gt transaction
            Dim StrInsert As String
            StrInsert = "INSERT INTO GTAlarmTransaction(TrDate,TrTime,RouteID,CardNo,CardName,Location,[CheckPoint],[Status],IsAknowledge)"
            StrInsert = StrInsert & "VALUES (@TrDate,"
            StrInsert = StrInsert & "@TrTime,"
            StrInsert = StrInsert & "@RouteID,"
            StrInsert = StrInsert & "@CardNo,"
            StrInsert = StrInsert & "@CardName,"
            StrInsert = StrInsert & "@Location,"
            StrInsert = StrInsert & "@CheckPoint,"
            StrInsert = StrInsert & "@Status,"
            StrInsert = StrInsert & "@IsAknowledge)"
            'run insert present
            Dim cmdRunGT = New SqlCommand(StrInsert, cnGTRoute)
            ' As in InsertGTTransaction, each Nothing argument is turned into an empty string
            ' before it is bound.
            cmdRunGT.Parameters.AddWithValue("@TrDate", If(TrDate, ""))
            cmdRunGT.Parameters.AddWithValue("@TrTime", If(TrTime, ""))
            cmdRunGT.Parameters.AddWithValue("@RouteID", If(RouteID, ""))
            cmdRunGT.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            cmdRunGT.Parameters.AddWithValue("@CardName", If(CardName, ""))
            cmdRunGT.Parameters.AddWithValue("@Location", If(aLocation, ""))
            cmdRunGT.Parameters.AddWithValue("@CheckPoint", If(aCheckPoint, ""))
            cmdRunGT.Parameters.AddWithValue("@Status", If(aStatus, ""))
            cmdRunGT.Parameters.AddWithValue("@IsAknowledge", If(IsAknowledge, ""))
            If cmdRunGT.ExecuteNonQuery > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            cnGTRoute.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns True when today's process rows exist for the route, creating them first if none were
    ''' found. It returns False only when the existence check itself throws, which also prevents
    ''' creation from being attempted on a database error.
    ''' </summary>
    Public Function CheckRouteProcess(ByVal RouteID) As Boolean
        Dim myResult As Boolean = False
        Dim cnRouteProcess As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            cnRouteProcess.Open()
            Dim cmdRs = New SqlCommand("Select * from GTRouteProcess Where RouteID=@RouteID And TrDate=@TrDate", cnRouteProcess)
            cmdRs.Parameters.AddWithValue("@RouteID", RouteID)
            ' Uses the same yyyy/MM/dd date text that CreateRouteProcess writes, so the check
            ' finds rows created earlier today.
            cmdRs.Parameters.AddWithValue("@TrDate", Format(Date.Now, "yyyy/MM/dd"))
            Dim drd As SqlClient.SqlDataReader = cmdRs.ExecuteReader
            Dim CardFound As Boolean = False
            ' One row is enough to count the route as already set up for today.
            If drd.Read = True Then
                myResult = True
            End If
            drd.Close()

        Catch ex As Exception
            SystemLog("Check Route Process : " & ex.Message.ToString)
            ' The Finally block still closes the connection before this early False is returned.
            Return False
        Finally
            cnRouteProcess.Close()
        End Try

        ' Creation runs after this connection is closed, because CreateRouteProcess opens its own.
        If Not myResult Then
            CreateRouteProcess(RouteID)
            ' True is returned once creation has been attempted, whether or not any rows were
            ' actually inserted.
            myResult = True
        End If
        Return myResult
    End Function
    ''' <summary>
    ''' Builds today's GTRouteProcess rows for one route from row 0 of its route and schedule join.
    ''' Checkpoints are laid out back to back starting at the schedule's start time for today's
    ''' weekday. All inserts are sent as one batch command, and failures are only logged.
    ''' </summary>
    Public Sub CreateRouteProcess(ByVal routeid As String)
        Dim cnRouteProcess As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            cnRouteProcess.Open()

            Dim StrInsert As String = ""
            ' Collects the per-checkpoint parameters so that every INSERT in the batch can be run
            ' in a single command.
            Dim sParams As New List(Of SqlParameter)
            Dim GracePeriod As Integer = 0
            'get gt route
            Dim da_GTRoute As New SqlDataAdapter("Select * from GTRoute Inner Join GTTimeSchedule ON GTRoute.SchID = GTTimeSchedule.SchID Where GTRoute.RouteID=@RouteID", cnRouteProcess)
            da_GTRoute.SelectCommand.Parameters.AddWithValue("@RouteID", routeid)
            Dim ds_GTRoute As New DataSet
            da_GTRoute.Fill(ds_GTRoute, "TBRoute") 'fill dataset with dataadapater

            If ds_GTRoute.Tables(0).Rows.Count > 0 Then
                Dim StartTime As DateTime
                Dim EndTime As DateTime
                'get start and end time
                Try
                    ' Weekdays map to schedule columns 1 to 7, from Monday to Sunday, for example
                    ' StartTime3 and EndTime3 on Wednesday.
                    Select Case Date.Today.DayOfWeek
                        Case DayOfWeek.Monday
                            ' The schedule value is expected to be hours and minutes, since ":00"
                            ' is appended. For example, "08:30" becomes today's date followed by
                            ' 08:30:00, which is then converted to a DateTime.
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime1") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime1") & ":00"
                        Case DayOfWeek.Tuesday
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime2") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime2") & ":00"
                        Case DayOfWeek.Wednesday
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime3") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime3") & ":00"
                        Case DayOfWeek.Thursday
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime4") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime4") & ":00"
                        Case DayOfWeek.Friday
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime5") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime5") & ":00"
                        Case DayOfWeek.Saturday
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime6") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime6") & ":00"
                        Case DayOfWeek.Sunday
                            StartTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("StartTime7") & ":00"
                            EndTime = Format(Date.Now, "yyyy/MM/dd") & " " & ds_GTRoute.Tables(0).Rows(0).Item("EndTime7") & ":00"
                    End Select
                Catch ex As Exception
                    ' A conversion failure is only logged. The checkpoint loop still runs, using
                    ' whatever value StartTime holds.
                    SystemLog("Create Route Process : Convert DT" & ex.Message.ToString)
                End Try
                ' The grace period is in minutes and is added on top of each checkpoint's window
                ' to give RealEndTime.
                GracePeriod = ds_GTRoute.Tables(0).Rows(0).Item("GracePeriod")

                Dim CP As String = ""
                Dim CPMin As String = ""
                Dim k As Integer
                ' Up to 32 checkpoint slots are read from columns CP1 to CP32, each paired with
                ' its minutes column CPMin1 to CPMin32.
                For k = 1 To 32
                    'generate route process
                    CP = "CP" & k
                    CPMin = "CPMin" & k
                    ' Empty slots are skipped and do not move the start time forward.
                    If ds_GTRoute.Tables(0).Rows(0).Item(CP) <> "" Then
                        StrInsert = StrInsert & " INSERT INTO GTRouteProcess(RouteID,TrDate,[Location],[CheckPoint],StartTime,EndTime,RealEndTime,AllowedTravelTime,Status) Values ("
                        StrInsert = StrInsert & "" & "@RouteID" & ","
                        StrInsert = StrInsert & "'" & Format(Date.Now, "yyyy/MM/dd") & "',"
                        ' Location holds the slot number with two digits, so the rows for CP1 and
                        ' CP3 with CP2 empty get "01" and "03".
                        StrInsert = StrInsert & "'" & Format(k, "00") & "',"
                        ' The checkpoint value is bound as a parameter, while the date, times and
                        ' Location are written into the SQL text as literals.
                        StrInsert = StrInsert & "@CP" & k & ","
                        sParams.Add(New SqlParameter("@CP" & k, ds_GTRoute.Tables(0).Rows(0).Item(CP).ToString))
                        ' Times are written in 12-hour form with AM/PM, for example 08:10:00 AM
                        ' for an 08:10 start.
                        StrInsert = StrInsert & "'" & Format(StartTime, "MM/dd/yyyy hh:mm:ss tt") & "',"
                        ' EndTime is the start time plus the slot's minutes. After each row, the
                        ' start time moves forward by the same amount. For example, with an 08:00
                        ' start, CP1 at 10 minutes, CP2 at 15 minutes and a 5-minute grace period:
                        ' CP1 runs 08:00 to 08:10 with a real end of 08:15, and CP2 runs 08:10 to
                        ' 08:25 with a real end of 08:30.
                        StrInsert = StrInsert & "'" & Format(StartTime.AddMinutes(Val(ds_GTRoute.Tables(0).Rows(0).Item(CPMin))), "MM/dd/yyyy hh:mm:ss tt") & "',"
                        ' RealEndTime adds the grace period. Val turns a non-numeric minutes value
                        ' into 0, which gives that checkpoint a window only as long as the grace
                        ' period.
                        StrInsert = StrInsert & "'" & Format(StartTime.AddMinutes(Val(ds_GTRoute.Tables(0).Rows(0).Item(CPMin)) + GracePeriod), "MM/dd/yyyy hh:mm:ss tt") & "',"
                        StrInsert = StrInsert & "@CPMin" & k & ","
                        sParams.Add(New SqlParameter("@CPMin" & k, ds_GTRoute.Tables(0).Rows(0).Item(CPMin).ToString))
                        ' An empty Status marks the row as pending, which is what the tick handler
                        ' looks for.
                        StrInsert = StrInsert & "'')"
                        'incerase start time 
                        StartTime = StartTime.AddMinutes(Val(ds_GTRoute.Tables(0).Rows(0).Item(CPMin)))
                    End If

                Next
                Try
                    ' When no slot has a checkpoint, nothing is inserted, so CheckRouteProcess
                    ' finds no rows and tries again on every tick.
                    If StrInsert <> "" Then
                        Dim cmdRunGTRoute = New SqlCommand(StrInsert, cnRouteProcess)
                        cmdRunGTRoute.Parameters.AddWithValue("@RouteID", routeid)
                        cmdRunGTRoute.Parameters.AddRange(sParams.ToArray)
                        ' All checkpoint rows go in one batch, so an error raised by the batch is
                        ' logged below along with the full SQL text.
                        cmdRunGTRoute.ExecuteNonQuery()
                    End If
                Catch ex As Exception
                    SystemLog("Create Route Process : Exe Sql" & ex.Message.ToString)
                    ' The generated SQL is logged to help trace which statement failed.
                    SystemLog(StrInsert)
                End Try
            End If
        Catch ex As Exception
            SystemLog("Create Route Process : " & ex.Message.ToString)
        Finally
            cnRouteProcess.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the first tab and blocks the sync controls and TimerDateTime while SendDateTime
    ''' runs. This prevents a second sync or a timed date send from starting during this one. The
    ''' controls are re-enabled once SendDateTime returns.
    ''' </summary>
    Private Sub btnSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSync.Click
        TabControl1.SelectedIndex = 0
        ControllerDateToolStripMenuItem.Enabled = False
        btnSync.Enabled = False
        TimerDateTime.Enabled = False
        ShowDownCoounter = 5
        SendDateTime()
        TimerDateTime.Enabled = True
        ControllerDateToolStripMenuItem.Enabled = True
        btnSync.Enabled = True
    End Sub

    ''' <summary>
    ''' The close button opens the logout dialog modally with this form set as its parent, and
    ''' ShowDialog blocks here until the dialog is dismissed.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim FrmLogout As New FrmLogout
        FrmLogout.SetParent(Me)
        FrmLogout.txtID.Focus()
        FrmLogout.ShowDialog()
        FrmLogout.txtID.Focus()
    End Sub
End Class
