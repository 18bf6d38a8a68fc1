Imports System.Net.Dns
Imports System.Text
Imports System.Data.SqlClient
Imports System.Net.Mail
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This turns one controller event into a record. It saves it to tblTransaction, and optionally
    ''' to tblTransactionLive and tblTransaction4. It then shows it in ListView1, can forward it to
    ''' CCTV, and sends alerts. Database errors are logged here and never thrown to the caller.
    ''' </summary>
    Sub SaveTrans(ByVal auid, ByVal ASrcIP, ByVal aid, ByVal ayear, ByVal AMonth, ByVal aday, ByVal ahour, ByVal aminute, ByVal asecond, ByVal aeventid, ByVal acode)


        Dim mycmd10 As SqlCommand
        Dim mycmd11 As SqlCommand
        Dim str As String
        Dim strInsertQuery As String
        Dim strTransaction, strCheckUnitNo, StrControllerName, strTrCode, strTrName As String
        Dim strCardType As String
        Dim TrDate, TrTime, strCurrentPTR As String
        Dim StrXStr As String
        Dim strstaffno As String
        Dim cmd1 As SqlCommand
        '**********************    Lookup Date from Year,Month and Day ********************
        If Val(AMonth) = 0 Then
            ' A zero month is replaced by the current month and the raw date is logged. Year and
            ' day are kept as received.
            TrDate = aYear & "/" & Format(Date.Now, "MM") & "/" & Format(aDay, "00")
            strCurrentPtr = aYear & "/" & Format(Date.Now, "MM") & "/" & Format(Val(aDay), "00")
            SystemLog("Date Error Converted : " & aYear & "/" & Format(AMonth, "00") & "/" & Format(aDay, "00"))
        Else
            TrDate = aYear & "/" & Format(AMonth, "00") & "/" & Format(aDay, "00")
            strCurrentPtr = aYear & "/" & Format((Val(AMonth)), "00") & "/" & Format((Val(aDay)), "00")
        End If
        '****************** Lookup Time from Hour,Second and Minute ******************************
        TrTime = Format(Val(aHour), "00") & ":" & Format(Val(aMinute), "00") & ":" & Format(Val(aSecond), "00")

        StrXStr = Format(aEventID, "0000000000")
        If StrXStr.Contains("-") Then
            If StrXStr <> "-0000000001" Then
                ' A negative event ID is reinterpreted as an unsigned 32-bit value. For example,
                ' -2 becomes 4294967294 and is stored as "4294967294". Only -1 keeps its signed
                ' form.
                StrXStr = Format(System.BitConverter.ToUInt32(System.BitConverter.GetBytes(CLng(StrXStr)), 0), "0000000000")
            End If
        End If


        If My.Settings.Debug Then DebugLog("TrDate : " & TrDate & " , TrTime : " & TrTime & " -> " & auid & ":" & ASrcIP & ":" & aid & ":" & aYear & ":" & AMonth & ":" & aDay & ":" & aHour & ":" & aMinute & ":" & ASecond & ":" & aEventID & ":" & ACode)
        '******************* Check Invalid event for 0016777215******************************
        If StrXStr = "0016777215" Then
            StrXStr = "FFFFFFFFFF"
        End If

        strCheckUnitNo = GetUnitNoByIP(ASrcIP, aid)
        ' The code built from Hex(aCode) drives every Select Case below and is stored as TrCode.
        strTransaction = ManageTransactionCode(Hex(aCode))
        strTrCode = GetTrTransaction(strTransaction)
        StrControllerName = GetTagNameByIP(ASrcIP, aid)
        ' The card type comes from the number as received, before any temporary-card replacement
        ' below. The record therefore keeps the type of the original number.
        strCardType = GetCardType(StrXStr)

        Select Case strTransaction
            '*********************** Transaction for Door Event ********************************
            Case "C%", "CO"
                StrXStr.Replace("-", "")
                ' For door events the event ID is a zone number on this controller, looked up by
                ' controller name.
                strTrName = GetAlarmZone(StrControllerName, Val(StrXStr))
                SystemLog("TrCode = " & strTransaction & " -- TrName = " & strTrName)
                '********************** Transaction for Output Detail Event ***************************
            Case "D0", "D1", "D2", "D3", "D4", "D5", "D6", "D7", "D8", "D9", "DA", "DB", "DC", "DD"
                StrXStr.Replace("-", "")
                strTrName = GetIOOutputName(StrControllerName, Val(StrXStr))
                ' The point number is padded back to ten digits, for example 3 becomes
                ' "0000000003".
                StrXStr = Format(Val(StrXStr), "0000000000")
                '********************* Transaction for Input Detail Event ***************************
            Case "FA", "FB"
                StrXStr.Replace("-", "")
                strTrName = GetIOInputName(StrControllerName, Val(StrXStr))
                StrXStr = Format(Val(StrXStr), "0000000000")
                '******************** Transaction for Card Transaction Number *************************
            Case Else
                strTrName = GetCardName(StrXStr)
                '******************** Fix Temporary Access Card No. ***********************************
                If CheckTempCard(StrXStr) Then
                    ' A temporary card is recorded under the number GetTempCardNo returns, and its
                    ' name is read again for that number.
                    StrXStr = GetTempCardNo(StrXStr)
                    strTrName = GetCardName(StrXStr)
                End If
        End Select
        '******************** Get Out Button Press for Users want open the door *******************
        If strTransaction = "C2" Then strTrName = ""
        Select Case strTransaction
            Case "Cd", "C#", "C@", "C5", "C6", "C7", "C8", "C9", "CA", "CB", "CC", "CE", "CF", "CG", "Ck", "Cl", "Cr", "Cs", "Ct", "C[", "C]", "38", "7B"
                ' These events carry no card, so the card number is stored as "FFFFFFFFFF".
                StrXStr = "FFFFFFFFFF"
            Case "C$", "C@", "C^", "C4", "Cd", "CV"
                StrXStr = "FFFFFFFFFF"
                '******************** Fix On-Line Access Reader Transaction *******************************
            Case "CI", "C0"
                Try
                    If My.Settings.TALogEnable Then

                        Dim strInOutFlag As String = ""
                        ' Only C0 and CI reach the attendance log: C0 is logged as "I" and CI as
                        ' "O".
                        If strTransaction = "C0" Then
                            strInOutFlag = "I"
                        Else
                            strInOutFlag = "O"
                        End If
                        Dim strCardLine As String = ""
                        strstaffno = GetStaffNoByCard(StrXStr)
                        ' The line is unit, in/out flag, date, time, card and staff number. The
                        ' log key is TrDate with the slashes removed.
                        strCardLine = strCheckUnitNo & "," & strInOutFlag & "," & TrDate & "," & TrTime & "," & StrXStr & "," & strstaffno
                        AttLog(strCardLine, TrDate.Replace("/", ""))
                    End If
                Catch exp As Exception
                    ' Attendance log errors are only logged, so the database save still runs.
                    SystemLog("AttLog : " & exp.Message.ToString)
                End Try
        End Select
        '**********************Lookup For Controller Name By IP *********************************
        StrControllerName = GetTagNameByIP(ASrcIP, aid)
        ' An unknown controller is logged, but the event is still saved with an empty controller
        ' name.
        If StrControllerName = "" Then
            SystemLog("Unmatch Transaction Detected : " & auid & ":" & ASrcIP & ":" & aid & ":" & aYear & ":" & AMonth & ":" & aDay & ":" & aHour & ":" & aMinute & ":" & ASecond & ":" & aEventID & ":" & ACode)
            SystemLog("Event Received : Unknown IP & Controller Name Empty : " & ASrcIP & "  --> Door ID = " & aid)
        End If
        '********************* Creating SQL Connection Object ************************************
        Dim mycon As New SqlConnection(My.Settings.ConnStr.ToString)
        '*************************** Saving Transaction Event ************************************
        Try
            Try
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
                cmdTrans.Parameters.AddWithValue("@CardNo", StrXStr)
                cmdTrans.Parameters.AddWithValue("@UnitNo", strCheckUnitNo)
                cmdTrans.Parameters.AddWithValue("@Transaction", strTrCode)
                cmdTrans.Parameters.AddWithValue("@TrCode", strTransaction)
                cmdTrans.Parameters.AddWithValue("@TrController", StrControllerName)
                ' Single quotes are removed from the name in every table this method writes to.
                cmdTrans.Parameters.AddWithValue("@TrName", strTrName.Replace("'", ""))
                cmdTrans.Parameters.AddWithValue("@Type", Val(strCardType))
                ' auid is stored as TrCurrentPtr here and as TrCamTag in tblTransaction4.
                cmdTrans.Parameters.AddWithValue("@TrCurrentPtr", CStr(auid))
                cmdTrans.ExecuteNonQuery()
                SQLFailConnectCounter = 0

            Catch Exp As Exception
                ' The raw event goes to the fail log in the same order as the parameters, so it
                ' can be replayed.
                FailEventLog(auid & "," & ASrcIP & "," & aid & "," & aYear & "," & AMonth & "," & aDay & "," & aHour & "," & aMinute & "," & aSecond & "," & aEventID & "," & ACode)
                SQLFailConnectCounter = SQLFailConnectCounter + 1
                SystemLog(Exp.Message.ToString)
                ' After 5 failed saves in a row the server is set offline and TimerCheckDB is
                ' enabled. Any successful save resets the count to zero.
                If SQLFailConnectCounter >= 5 Then
                    TransServerObj.Active = False
                    btnEnable.Enabled = True
                    btnDisable.Enabled = False
                    lblStatus.Text = "Status : Offline"
                    TimerCheckDB.Enabled = True
                End If
            End Try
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

                    mycmd10 = New SqlCommand(strInsertQuery, mycon)
                    mycmd10.Parameters.AddWithValue("@ID", CStr(GetCurrentTransactionID()))
                    mycmd10.Parameters.AddWithValue("@TrDate", TrDate)
                    mycmd10.Parameters.AddWithValue("@TrTime", TrTime)
                    mycmd10.Parameters.AddWithValue("@CardNo", StrXStr)
                    mycmd10.Parameters.AddWithValue("@UnitNo", strCheckUnitNo)
                    mycmd10.Parameters.AddWithValue("@Transaction", strTrCode)
                    mycmd10.Parameters.AddWithValue("@TrCode", strTransaction)
                    mycmd10.Parameters.AddWithValue("@TrController", StrControllerName)
                    mycmd10.Parameters.AddWithValue("@TrName", strTrName.Replace("'", ""))
                    mycmd10.Parameters.AddWithValue("@Type", Val(strCardType))
                    mycmd10.Parameters.AddWithValue("@TrCurrentPtr", CStr(auid))
                    mycmd10.ExecuteNonQuery()
                    mycmd10.Dispose()

                    tblTransactionLiveCounter = tblTransactionLiveCounter + 1
                    ' This keeps tblTransactionLive near 50 rows. Once the counter passes 50, each
                    ' insert deletes the row with the lowest ID and the counter stays at 50.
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
            ' tblTransaction4 only gets CI or Ci events with card type "1" from controllers where
            ' CheckGroupDeleteController is true, and only while DisableDeleteVisitorCard is off.
            If CheckGroupDeleteController(StrControllerName) Then

                If strTransaction = "CI" Or strTransaction = "Ci" Then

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
                            mycmd11 = New SqlCommand(strInsertQuery, mycon)
                            mycmd11.Parameters.AddWithValue("@TrDate", TrDate)
                            mycmd11.Parameters.AddWithValue("@TrTime", TrTime)
                            mycmd11.Parameters.AddWithValue("@CardNo", StrXStr)
                            mycmd11.Parameters.AddWithValue("@UnitNo", strCheckUnitNo)
                            mycmd11.Parameters.AddWithValue("@Transaction", strTrCode)
                            mycmd11.Parameters.AddWithValue("@TrCode", strTransaction)
                            mycmd11.Parameters.AddWithValue("@TrController", StrControllerName)
                            mycmd11.Parameters.AddWithValue("@TrName", strTrName.Replace("'", ""))
                            mycmd11.Parameters.AddWithValue("@Type", Val(strCardType))
                            mycmd11.Parameters.AddWithValue("@TrCamTag", CStr(auid))
                            mycmd11.ExecuteNonQuery()
                            mycmd11.Dispose()
                        End If
                    End If
                End If


            End If
            mycon.Close()
            mycon.Dispose()
            ' The list holds at most 100 rows. When it is full, the last item is removed before
            ' the new row is appended.
            If ListView1.Items.Count >= 100 Then
                ListView1.Items.RemoveAt(ListView1.Items.Count - 1)
            End If
            ListView1.BeginUpdate()
            Dim ListItem As New ListViewItem(New String() {strCurrentPTR & " " & TrTime, strCheckUnitNo, StrControllerName, StrXStr, strTrName, strTrCode}, -1, Color.Empty, Color.White, Nothing)
            ListView1.Items.AddRange(New ListViewItem() {ListItem})
            ListView1.EndUpdate()
            If CCTVStatus Then
                Try
                    Dim StrCCTV As String
                    ' The CCTV line uses the server's current clock, not the event's date and
                    ' time. Its fields are auid, IP, controller, year, month, day, hour, minute,
                    ' second, card, code and transaction name.
                    StrCCTV = auid & "," & ASrcIP & "," & StrControllerName & "," & Format(Date.Now, "yyyy").ToString & "," & Format(Date.Now, "MM").ToString & "," & Format(Date.Now, "dd").ToString & "," & Format(Date.Now, "HH").ToString & "," & Format(Date.Now, "mm").ToString & "," & Format(Date.Now, "ss").ToString & "," & StrXStr & "," & strTransaction & "," & strTrCode
                    SystemLog("CCTV : " & StrCCTV)
                    SendData(StrCCTV)
                    Dim CCTVListItem As New ListViewItem(New String() {strCurrentPTR & " " & TrTime, "CCTV", StrControllerName, StrXStr, strTrName, strTrCode}, -1, Color.Empty, Color.White, Nothing)
                    ListView1.Items.AddRange(New ListViewItem() {CCTVListItem})
                    ListView1.EndUpdate()


                Catch ex As Exception
                    SystemLog("CCTV Alarm Status : " & ex.Message.ToString)
                End Try
            End If
            ' Alerts are sent only after the saves and the list update finish without an uncaught
            ' error.
            If CheckEmail(strTransaction) Then
                SendEmail(strTransaction, StrControllerName, StrXStr, strTrCode, TrDate, TrTime)
            End If
            If CheckSMS(strTransaction) Then
                SendSMS(strTransaction, StrControllerName, StrXStr, strTrCode, TrDate, TrTime)
            End If
        Catch ex As Exception
            SystemLog("SaveTrans : " & ex.Message.ToString)
        Finally
            ' The connection is also closed when an error skips the Close above.
            mycon.Close()
        End Try
    End Sub
End Class
