' Turns one controller event, passed in as separate year, month, day, time, event and code values,
' into a stored transaction row, then passes it on to the on-screen list, an optional attendance
' log, a CCTV link, email and SMS. SaveTrans builds the date and time strings and normalises the
' card number. It resolves the unit, transaction text, controller and name through Form1 lookup
' helpers, choosing the name source by transaction code. It then opens one SqlConnection and
' inserts into tblTransaction, optionally into a size-capped tblTransactionLive, and, for CI/Ci
' events of card type "1" on controllers accepted by CheckGroupDeleteController, into
' tblTransaction4. Form-level state links successive calls: SQLFailConnectCounter counts
' consecutive insert failures and can take the server offline, tblTransactionLiveCounter limits
' the live table, and ListView1 holds recent events.
Imports System.Net.Dns
Imports System.Text
Imports System.Data.SqlClient
Imports System.Net.Mail
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every parameter is untyped (Object), so values are converted with Val, Format or CStr where
    ''' they are used; auid is stored as TrCurrentPtr (or TrCamTag) and repeated in failure and CCTV
    ''' lines.
    ''' </summary>
    Sub SaveTrans(ByVal auid, ByVal ASrcIP, ByVal aid, ByVal ayear, ByVal AMonth, ByVal aday, ByVal ahour, ByVal aminute, ByVal asecond, ByVal aeventid, ByVal acode)


        Dim cmdLive As SqlCommand
        Dim cmdTrans4 As SqlCommand
        Dim str As String
        Dim strInsertQuery As String
        Dim strTrCode, strCheckUnitNo, StrControllerName, strTransaction, strTrName As String
        Dim strCardType As String
        Dim TrDate, TrTime, strDisplayDate As String
        Dim strCardNo As String
        Dim strstaffno As String
        Dim cmd1 As SqlCommand
        '**********************    Lookup Date from Year,Month and Day ********************
        If Val(AMonth) = 0 Then
            TrDate = aYear & "/" & Format(Date.Now, "MM") & "/" & Format(aDay, "00")
            strDisplayDate = aYear & "/" & Format(Date.Now, "MM") & "/" & Format(Val(aDay), "00")
            SystemLog("Date Error Converted : " & aYear & "/" & Format(AMonth, "00") & "/" & Format(aDay, "00"))
        Else
            TrDate = aYear & "/" & Format(AMonth, "00") & "/" & Format(aDay, "00")
            strDisplayDate = aYear & "/" & Format((Val(AMonth)), "00") & "/" & Format((Val(aDay)), "00")
        End If
        '****************** Lookup Time from Hour,Second and Minute ******************************
        TrTime = Format(Val(aHour), "00") & ":" & Format(Val(aMinute), "00") & ":" & Format(Val(aSecond), "00")

        ' Pads the event ID to ten digits. A negative ID formats with a leading "-", e.g. -2 gives
        ' "-0000000002".
        strCardNo = Format(aEventID, "0000000000")
        If strCardNo.Contains("-") Then
            ' Except for -1, which is kept as is, a negative ID is reinterpreted as an unsigned
            ' 32-bit value. GetBytes of the Long gives little-endian bytes, and ToUInt32 at offset
            ' 0 reads the low four, so -2 becomes 4294967294, formatted as "4294967294".
            If strCardNo <> "-0000000001" Then
                strCardNo = Format(System.BitConverter.ToUInt32(System.BitConverter.GetBytes(CLng(strCardNo)), 0), "0000000000")
            End If
        End If


        If My.Settings.Debug Then DebugLog("TrDate : " & TrDate & " , TrTime : " & TrTime & " -> " & auid & ":" & ASrcIP & ":" & aid & ":" & aYear & ":" & AMonth & ":" & aDay & ":" & aHour & ":" & aMinute & ":" & ASecond & ":" & aEventID & ":" & ACode)
        '******************* Check Invalid event for 0016777215******************************
        If strCardNo = "0016777215" Then
            strCardNo = "FFFFFFFFFF"
        End If

        ' These lookups use the card number as it stands at this point, so strCardType reflects
        ' the value before the per-code rewriting below.
        strCheckUnitNo = GetUnitNoByIP(ASrcIP, aid)
        ' The numeric code is turned into hex text before mapping, so the Select blocks below
        ' compare against two-character codes.
        strTrCode = ManageTransactionCode(Hex(aCode))
        strTransaction = GetTrTransaction(strTrCode)
        StrControllerName = GetTagNameByIP(ASrcIP, aid)
        strCardType = GetCardType(strCardNo)

        Select Case strTrCode
            '*********************** Transaction for Door Event ********************************
            Case "C%", "CO"
                strCardNo.Replace("-", "")
                strTrName = GetAlarmZone(StrControllerName, Val(strCardNo))
                SystemLog("TrCode = " & strTrCode & " -- TrName = " & strTrName)
                '********************** Transaction for Output Detail Event ***************************
            Case "D0", "D1", "D2", "D3", "D4", "D5", "D6", "D7", "D8", "D9", "DA", "DB", "DC", "DD"
                strCardNo.Replace("-", "")
                strTrName = GetIOOutputName(StrControllerName, Val(strCardNo))
                strCardNo = Format(Val(strCardNo), "0000000000")
                '********************* Transaction for Input Detail Event ***************************
            Case "FA", "FB"
                strCardNo.Replace("-", "")
                strTrName = GetIOInputName(StrControllerName, Val(strCardNo))
                strCardNo = Format(Val(strCardNo), "0000000000")
                '******************** Transaction for Card Transaction Number *************************
            Case Else
                strTrName = GetCardName(strCardNo)
                '******************** Fix Temporary Access Card No. ***********************************
                If CheckTempCard(strCardNo) Then
                    strCardNo = GetTempCardNo(strCardNo)
                    strTrName = GetCardName(strCardNo)
                End If
        End Select
        '******************** Get Out Button Press for Users want open the door *******************
        If strTrCode = "C2" Then strTrName = ""
        ' Codes listed here have their card number forced to the all-F marker, so these rows are
        ' stored and shown without a card. Only the first matching Case runs.
        Select Case strTrCode
            Case "Cd", "C#", "C@", "C5", "C6", "C7", "C8", "C9", "CA", "CB", "CC", "CE", "CF", "CG", "Ck", "Cl", "Cr", "Cs", "Ct", "C[", "C]", "38", "7B"
                strCardNo = "FFFFFFFFFF"
            Case "C$", "C@", "C^", "C4", "Cd", "CV"
                strCardNo = "FFFFFFFFFF"
                '******************** Fix On-Line Access Reader Transaction *******************************
            Case "CI", "C0"
                Try
                    If My.Settings.TALogEnable Then

                        Dim strInOutFlag As String = ""
                        If strTrCode = "C0" Then
                            strInOutFlag = "I"
                        Else
                            strInOutFlag = "O"
                        End If
                        Dim strCardLine As String = ""
                        strstaffno = GetStaffNoByCard(strCardNo)
                        ' The line is comma-separated: unit, in/out flag, date, time, card, staff
                        ' number. TrDate without slashes is passed to AttLog as its second
                        ' argument.
                        strCardLine = strCheckUnitNo & "," & strInOutFlag & "," & TrDate & "," & TrTime & "," & strCardNo & "," & strstaffno
                        AttLog(strCardLine, TrDate.Replace("/", ""))
                    End If
                Catch exp As Exception
                    SystemLog("AttLog : " & exp.Message.ToString)
                End Try
        End Select
        '**********************Lookup For Controller Name By IP *********************************
        StrControllerName = GetTagNameByIP(ASrcIP, aid)
        ' An empty controller name means the source IP and door ID matched nothing. The event is
        ' still saved, with an empty controller, after the raw values are logged.
        If StrControllerName = "" Then
            SystemLog("Unmatch Transaction Detected : " & auid & ":" & ASrcIP & ":" & aid & ":" & aYear & ":" & AMonth & ":" & aDay & ":" & aHour & ":" & aMinute & ":" & ASecond & ":" & aEventID & ":" & ACode)
            SystemLog("Event Received : Unknown IP & Controller Name Empty : " & ASrcIP & "  --> Door ID = " & aid)
        End If
        '********************* Creating SQL Connection Object ************************************
        Dim mycon As New SqlConnection(My.Settings.ConnStr.ToString)
        '*************************** Saving Transaction Event ************************************
        Try
            Try
                ' One connection serves all inserts below. Any exception outside the inner Try
                ' blocks jumps to the outer Catch and skips the list view, CCTV, email and SMS
                ' steps.
                mycon.Open()

                str = "INSERT INTO tblTransaction(TrDate,TrTime,CardNo,UnitNo,[Transaction],TrCode,TrController,TrName,Type,TrCurrentPtr)"
                str = str & "VALUES (@TrDate,"
                str = str & "@TrTime,"
                str = str & "@CardNo,"
                str = str & "@UnitNo,"
                str = str & "@Transaction,"
                str = str & "@TrCode,"
                str = str & "@TrController,"
                str = str & "@TrName,"
                str = str & "@Type,"
                str = str & "@TrCurrentPtr)"
                Dim cmdTrans As New SqlCommand(str, mycon)
                cmdTrans.Parameters.AddWithValue("@TrDate", TrDate)
                cmdTrans.Parameters.AddWithValue("@TrTime", TrTime)
                cmdTrans.Parameters.AddWithValue("@CardNo", strCardNo)
                cmdTrans.Parameters.AddWithValue("@UnitNo", strCheckUnitNo)
                cmdTrans.Parameters.AddWithValue("@Transaction", strTransaction)
                cmdTrans.Parameters.AddWithValue("@TrCode", strTrCode)
                cmdTrans.Parameters.AddWithValue("@TrController", StrControllerName)
                ' Single quotes are stripped from the name before it is stored; the same is done
                ' for the live and tblTransaction4 rows.
                cmdTrans.Parameters.AddWithValue("@TrName", strTrName.Replace("'", ""))
                ' Val turns the card type text into a number, so non-numeric text is stored as 0.
                cmdTrans.Parameters.AddWithValue("@Type", Val(strCardType))
                cmdTrans.Parameters.AddWithValue("@TrCurrentPtr", CStr(auid))
                cmdTrans.ExecuteNonQuery()
                ' A successful insert resets the failure count, so only consecutive failures reach
                ' the limit below.
                SQLFailConnectCounter = 0

            Catch Exp As Exception
                ' The raw arguments are kept as a comma-separated line in the fail-event log.
                FailEventLog(auid & "," & ASrcIP & "," & aid & "," & aYear & "," & AMonth & "," & aDay & "," & aHour & "," & aMinute & "," & aSecond & "," & aEventID & "," & ACode)
                SQLFailConnectCounter = SQLFailConnectCounter + 1
                SystemLog(Exp.Message.ToString)
                ' After five failures in a row the server is marked inactive, the Enable button is
                ' re-enabled, and TimerCheckDB is started.
                If SQLFailConnectCounter >= 5 Then
                    TransServerObj.Active = False
                    btnEnable.Enabled = True
                    btnDisable.Enabled = False
                    lblStatus.Text = "Status : Offline"
                    TimerCheckDB.Enabled = True
                End If
            End Try
            ' This step is reached whether or not the main insert succeeded. Its errors are logged
            ' with the "SysLive:" prefix and do not stop later steps.
            If boolTransactionLive Then
                Try
                    strInsertQuery = "INSERT INTO tblTransactionLive(ID,TrDate,TrTime,CardNo,UnitNo,[Transaction],TrCode,TrController,TrName,Type,TrCurrentPtr)"
                    strInsertQuery = strInsertQuery & "VALUES (@ID,"
                    strInsertQuery = strInsertQuery & "@TrDate,"
                    strInsertQuery = strInsertQuery & "@TrTime,"
                    strInsertQuery = strInsertQuery & "@CardNo,"
                    strInsertQuery = strInsertQuery & "@UnitNo,"
                    strInsertQuery = strInsertQuery & "@Transaction,"
                    strInsertQuery = strInsertQuery & "@TrCode,"
                    strInsertQuery = strInsertQuery & "@TrController,"
                    strInsertQuery = strInsertQuery & "@TrName,"
                    strInsertQuery = strInsertQuery & "@Type,"
                    strInsertQuery = strInsertQuery & "@TrCurrentPtr)"

                    cmdLive = New SqlCommand(strInsertQuery, mycon)
                    ' The live row's ID comes from GetCurrentTransactionID rather than from the
                    ' insert above.
                    cmdLive.Parameters.AddWithValue("@ID", CStr(GetCurrentTransactionID()))
                    cmdLive.Parameters.AddWithValue("@TrDate", TrDate)
                    cmdLive.Parameters.AddWithValue("@TrTime", TrTime)
                    cmdLive.Parameters.AddWithValue("@CardNo", strCardNo)
                    cmdLive.Parameters.AddWithValue("@UnitNo", strCheckUnitNo)
                    cmdLive.Parameters.AddWithValue("@Transaction", strTransaction)
                    cmdLive.Parameters.AddWithValue("@TrCode", strTrCode)
                    cmdLive.Parameters.AddWithValue("@TrController", StrControllerName)
                    cmdLive.Parameters.AddWithValue("@TrName", strTrName.Replace("'", ""))
                    cmdLive.Parameters.AddWithValue("@Type", Val(strCardType))
                    cmdLive.Parameters.AddWithValue("@TrCurrentPtr", CStr(auid))
                    cmdLive.ExecuteNonQuery()
                    cmdLive.Dispose()

                    ' After the count passes 50, each new insert deletes the row with the smallest
                    ' ID and steps the count back, e.g. 51 goes back to 50, so the live table
                    ' keeps its newest rows.
                    tblTransactionLiveCounter = tblTransactionLiveCounter + 1
                    If tblTransactionLiveCounter > 50 Then
                        strInsertQuery = "Delete from tbltransactionLive where ID = (Select Min(ID) from tbltransactionLive)"
                        cmd1 = New SqlCommand(strInsertQuery, mycon)
                        cmd1.ExecuteNonQuery()
                        cmd1.Dispose()
                        tblTransactionLiveCounter = tblTransactionLiveCounter - 1
                    End If
                Catch exp As Exception
                    SystemLog("SysLive:" & exp.Message.ToString)
                End Try
            End If
            If CheckGroupDeleteController(StrControllerName) Then

                ' The extra tblTransaction4 row requires all of these: an accepted controller,
                ' code CI or Ci, DisableDeleteVisitorCard off, and card type "1". Its insert has
                ' no inner Try, so a failure ends the method at the outer Catch.
                If strTrCode = "CI" Or strTrCode = "Ci" Then

                    If My.Settings.DisableDeleteVisitorCard = False Then
                        If strCardType = "1" Then
                            strInsertQuery = "INSERT INTO tblTransaction4(TrDate,TrTime,CardNo,UnitNo,[Transaction],TrCode,TrController,TrName,Type,TrCamTag)"
                            strInsertQuery = strInsertQuery & "VALUES (@TrDate,"
                            strInsertQuery = strInsertQuery & "@TrTime,"
                            strInsertQuery = strInsertQuery & "@CardNo,"
                            strInsertQuery = strInsertQuery & "@UnitNo,"
                            strInsertQuery = strInsertQuery & "@Transaction,"
                            strInsertQuery = strInsertQuery & "@TrCode,"
                            strInsertQuery = strInsertQuery & "@TrController,"
                            strInsertQuery = strInsertQuery & "@TrName,"
                            strInsertQuery = strInsertQuery & "@Type,"
                            strInsertQuery = strInsertQuery & "@TrCamTag)"
                            cmdTrans4 = New SqlCommand(strInsertQuery, mycon)
                            cmdTrans4.Parameters.AddWithValue("@TrDate", TrDate)
                            cmdTrans4.Parameters.AddWithValue("@TrTime", TrTime)
                            cmdTrans4.Parameters.AddWithValue("@CardNo", strCardNo)
                            cmdTrans4.Parameters.AddWithValue("@UnitNo", strCheckUnitNo)
                            cmdTrans4.Parameters.AddWithValue("@Transaction", strTransaction)
                            cmdTrans4.Parameters.AddWithValue("@TrCode", strTrCode)
                            cmdTrans4.Parameters.AddWithValue("@TrController", StrControllerName)
                            cmdTrans4.Parameters.AddWithValue("@TrName", strTrName.Replace("'", ""))
                            cmdTrans4.Parameters.AddWithValue("@Type", Val(strCardType))
                            cmdTrans4.Parameters.AddWithValue("@TrCamTag", CStr(auid))
                            cmdTrans4.ExecuteNonQuery()
                            cmdTrans4.Dispose()
                        End If
                    End If
                End If


            End If
            mycon.Close()
            mycon.Dispose()
            ' With 100 or more items, the item at the end of the list is removed before the new
            ' row is appended.
            If ListView1.Items.Count >= 100 Then
                ListView1.Items.RemoveAt(ListView1.Items.Count - 1)
            End If
            ListView1.BeginUpdate()
            Dim ListItem As New ListViewItem(New String() {strDisplayDate & " " & TrTime, strCheckUnitNo, StrControllerName, strCardNo, strTrName, strTransaction}, -1, Color.Empty, Color.White, Nothing)
            ListView1.Items.AddRange(New ListViewItem() {ListItem})
            ListView1.EndUpdate()
            ' The CCTV line carries the server's current date and time, not the event's, together
            ' with auid, IP, controller, card, code and transaction text. A matching "CCTV" row is
            ' added to the list.
            If CCTVStatus Then
                Try
                    Dim StrCCTV As String
                    StrCCTV = auid & "," & ASrcIP & "," & StrControllerName & "," & Format(Date.Now, "yyyy").ToString & "," & Format(Date.Now, "MM").ToString & "," & Format(Date.Now, "dd").ToString & "," & Format(Date.Now, "HH").ToString & "," & Format(Date.Now, "mm").ToString & "," & Format(Date.Now, "ss").ToString & "," & strCardNo & "," & strTrCode & "," & strTransaction
                    SystemLog("CCTV : " & StrCCTV)
                    SendData(StrCCTV)
                    Dim CCTVListItem As New ListViewItem(New String() {strDisplayDate & " " & TrTime, "CCTV", StrControllerName, strCardNo, strTrName, strTransaction}, -1, Color.Empty, Color.White, Nothing)
                    ListView1.Items.AddRange(New ListViewItem() {CCTVListItem})
                    ListView1.EndUpdate()


                Catch ex As Exception
                    SystemLog("CCTV Alarm Status : " & ex.Message.ToString)
                End Try
            End If
            ' Email and SMS alerts are sent only for codes accepted by CheckEmail or CheckSMS,
            ' using the event's own date and time.
            If CheckEmail(strTrCode) Then
                SendEmail(strTrCode, StrControllerName, strCardNo, strTransaction, TrDate, TrTime)
            End If
            If CheckSMS(strTrCode) Then
                SendSMS(strTrCode, StrControllerName, strCardNo, strTransaction, TrDate, TrTime)
            End If
        Catch ex As Exception
            SystemLog("SaveTrans : " & ex.Message.ToString)
        Finally
            ' The connection is closed here as well, so it is released even when an earlier step
            ' throws.
            mycon.Close()
        End Try
    End Sub
End Class
