' Shared helpers for the transaction server: fixed product identity strings, a decimal-to-hex
' converter, a transaction code lookup, an email format check, an audit-trail insert into SQL
' Server, and several append-only text loggers. The loggers share one pattern. Each makes sure a
' folder exists, opens a per-day file in append mode, writes one line and closes it, so calls are
' independent and no stream is held between them. Apart from FailEventLog, they swallow write
' errors so logging never interrupts the caller. The audit insert opens and closes its own
' connection on every call, using the ConnStr setting.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Module Module1


    Private buffer As Char()
    Private returnValue As Integer

    ''' <summary>
    ''' WithEvents lets the DataReceived handler attach through its Handles clause; SerialPort
    ''' raises that event on a secondary thread, so code run from it must not assume the UI thread.
    ''' </summary>
    Public WithEvents serialPort1 As New System.IO.Ports.SerialPort


    Public CCTVStatus As Boolean 'To display CCTV Stream


    'Transaction Live
    Public boolTransactionLive As Boolean = True
    Public tblTransactionLiveCounter As Integer = 0


    Public Function GetProductName() As String
        Return "FALCO WEB"
    End Function

    Public Function GetProductVersion() As String
        Return "5.0.45"
    End Function

 
    Private Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles serialPort1.DataReceived

    End Sub

    Public Sub updateTextBox()

    End Sub

    ''' <summary>
    ''' Builds the hex string by repeated division by 16, storing quotients in column 1 and digit
    ''' characters in column 2 of HexArray, then reversing them. The digit count estimate
    ''' Log16(DecNum)+1 is rounded to an Integer and may overshoot; the extra iterations produce
    ''' zeros that TrimStart removes. Example: 255 gives 2.9986, so 3 rows; digits F, F, 0 build
    ''' "FF0", which reverses to "0FF" and trims to "FF".
    ''' </summary>
    Public Function Dec2Hex(ByVal DecNum As Integer) As String
        Dim Ratio As Double = Math.Log(DecNum) / Math.Log(16) + 1
        Dim Hex_C As Integer = Ratio

        Dim MyHexCode As String

        Dim HexCode As String

        Dim i As Integer
        Dim j As Integer


        Dim HexArray(Hex_C, 2) As String
        HexArray(0, 1) = DecNum

        For i = 1 To UBound(HexArray)
            ' Row i's quotient comes from row i-1, and j is the remainder of that same previous
            ' value, which is the next least-significant digit.
            HexArray(i, 1) = (CInt(HexArray(i - 1, 1)) \ 16)
            j = CInt(HexArray(i - 1, 1)) Mod 16

            Select Case j
                Case 10 : HexArray(i, 2) = "A"
                Case 11 : HexArray(i, 2) = "B"
                Case 12 : HexArray(i, 2) = "C"
                Case 13 : HexArray(i, 2) = "D"
                Case 14 : HexArray(i, 2) = "E"
                Case 15 : HexArray(i, 2) = "F"
                ' Digits 0 to 9 are stored through implicit Integer-to-String conversion.
                Case Else : HexArray(i, 2) = j
            End Select

            MyHexCode = MyHexCode & HexArray(i, 2)
        Next

        ' Digits were appended least-significant first, so reversing puts the most significant
        ' digit on the left; 16 gives "01" before reversal and "10" after.
        HexCode = StrReverse(MyHexCode)
        HexCode = HexCode.TrimStart("0")
        Return HexCode

    End Function

    ''' <summary>
    ''' Fixed lookup from a transaction code string to its replacement, matched on the whole string.
    ''' Any code not listed, such as "22", is returned unchanged, so A4 and A5 behave the same as
    ''' unlisted codes.
    ''' </summary>
    Public Function ManageTransactionCode(ByVal TrCode As String) As String
        Select Case TrCode
            Case "21" : Return "C!"
            Case "23" : Return "C#"
            Case "24" : Return "C$"
            Case "25" : Return "C%"
            Case "2B" : Return "C+"
            Case "2D" : Return "C-"
            Case "29" : Return "C)"
            Case "30" : Return "C0"
            Case "31" : Return "C1"
            Case "32" : Return "C2"
            Case "33" : Return "C3"
            Case "35" : Return "C5"
            Case "36" : Return "C6"
            Case "37" : Return "C7"
            Case "38" : Return "C8"
            Case "39" : Return "C9"
            Case "3D" : Return "C="
            Case "40" : Return "C@"
            Case "41" : Return "CA"
            Case "42" : Return "CB"
            Case "43" : Return "CC"
            Case "45" : Return "CE"
            Case "46" : Return "CF"
            Case "47" : Return "CG"
            Case "48" : Return "CH"
            Case "49" : Return "C&"
            Case "4A" : Return "CJ"
            Case "4F" : Return "CO"
            Case "5B" : Return "C["
            Case "5D" : Return "C]"
            Case "5E" : Return "C^"
            Case "5F" : Return "C("
            Case "56" : Return "CV"
            Case "64" : Return "Cd"
            Case "65" : Return "C4"
            Case "69" : Return "CI"
            Case "6B" : Return "Ck"
            Case "6C" : Return "Cl"
            Case "6D" : Return "Cm"
            Case "6E" : Return "Cn"
            Case "7A" : Return "Cz"
            Case "70" : Return "Cp"
            Case "71" : Return "Cq"
            Case "72" : Return "Cr"
            Case "73" : Return "Cs"
            Case "74" : Return "Ct"
            Case "78" : Return "Cx"
            Case "79" : Return "Cy"
            Case "208" : Return "D0"
            Case "209" : Return "D1"
            Case "210" : Return "D2"
            Case "211" : Return "D3"
            Case "212" : Return "D4"
            Case "213" : Return "D5"
            Case "214" : Return "D6"
            Case "215" : Return "D7"
            Case "216" : Return "D8"
            Case "217" : Return "D9"
            Case "218" : Return "DA"
            Case "219" : Return "DB"
            Case "220" : Return "DC"
            Case "221" : Return "DD"
            Case "A4" : Return "A4"
            Case "A5" : Return "A5"
            Case Else : Return TrCode
        End Select
    End Function


    ''' <summary>
    ''' Appends one timestamped line to SystemLog\yyyyMMdd.Log under the application folder, so a
    ''' new file starts each day and earlier lines are kept.
    ''' </summary>
    Public Sub SystemLog(ByVal textToAdd As String)
        'Writing to log file
        Dim aFile As System.IO.FileStream = Nothing
        Try

            If (System.IO.Directory.Exists(App_Path() + "SystemLog")) Then
            Else
                System.IO.Directory.CreateDirectory(App_Path() + "SystemLog")
            End If


            ' The folder name is appended to App_Path without a separator, so this relies on the
            ' base directory ending in one.
            aFile = New System.IO.FileStream(App_Path() + "SystemLog\" + Now().ToString("yyyyMMdd") + ".Log", IO.FileMode.Append, IO.FileAccess.Write)
            Dim aWriter As New System.IO.StreamWriter(aFile)

            aWriter.WriteLine(DateTime.Now.ToString("dd-MMM-yyyy HH:mm:ss") + " " + textToAdd)

            aWriter.Flush()
            ' Closing the writer also closes aFile, so the Catch only needs to close the stream
            ' when a failure happened before this point.
            aWriter.Close()
        Catch ex As Exception
            ' Any failure is swallowed: the stream is closed if it was opened, and the log line is
            ' lost without notice to the caller.
            Try
                If aFile IsNot Nothing Then aFile.Close()
            Catch
            End Try
        End Try

        
    End Sub

    ''' <summary>
    ''' Same steps as SystemLog, but the output goes to the DebugLog folder in its own daily file.
    ''' </summary>
    Public Sub DebugLog(ByVal textToAdd As String)
        'Writing to log file
        Dim aFile As System.IO.FileStream = Nothing
        Try
            If (System.IO.Directory.Exists(App_Path() + "DebugLog")) Then
            Else
                System.IO.Directory.CreateDirectory(App_Path() + "DebugLog")
            End If

            aFile = New System.IO.FileStream(App_Path() + "DebugLog\" + Now().ToString("yyyyMMdd") + ".Log", System.IO.FileMode.Append, System.IO.FileAccess.Write)
            Dim aWriter As New System.IO.StreamWriter(aFile)

            aWriter.WriteLine(DateTime.Now.ToString("dd-MMM-yyyy HH:mm:ss") + " " + textToAdd)

            aWriter.Flush()
            aWriter.Close()
        Catch ex As Exception
            Try
                If aFile IsNot Nothing Then aFile.Close()
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Writes the text exactly as given, with no timestamp, to the daily EventLog file; callers
    ''' must include any time they need.
    ''' </summary>
    Public Sub InOutLog(ByVal textToAdd As String)
        Dim aFile As System.IO.FileStream = Nothing
        Try

            If (System.IO.Directory.Exists(App_Path() + "EventLog")) Then
            Else
                System.IO.Directory.CreateDirectory(App_Path() + "EventLog")
            End If

            aFile = New System.IO.FileStream(App_Path() + "EventLog\" + Now().ToString("yyyyMMdd") + ".Log", IO.FileMode.Append, IO.FileAccess.Write)
            Dim aWriter As New System.IO.StreamWriter(aFile)

            aWriter.WriteLine(textToAdd)
            aWriter.Flush()
            aWriter.Close()
        Catch ex As Exception
            Try
                If aFile IsNot Nothing Then aFile.Close()
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Appends a line to a file named after aDate plus .txt, so callers choose how entries are
    ''' grouped; the TALogLocation setting replaces the C:\ default when it is not empty.
    ''' </summary>
    Public Sub AttLog(ByVal textToAdd As String, ByVal aDate As String)
        'Writing to log file
        Dim aFile As System.IO.FileStream = Nothing
        Try

            'Get the log location from Technical Settings
            Dim aLogLocation As String = "C:\"

            If My.Settings.TALogLocation <> "" Then
                aLogLocation = My.Settings.TALogLocation
            End If


            If (System.IO.Directory.Exists(aLogLocation)) Then
            Else
                System.IO.Directory.CreateDirectory(aLogLocation)
            End If

            ' No separator is inserted between location and file name, so a configured location
            ' needs a trailing backslash for the file to land inside that folder.
            aFile = New System.IO.FileStream(aLogLocation + aDate + ".txt", System.IO.FileMode.Append, System.IO.FileAccess.Write)
            Dim aWriter As New System.IO.StreamWriter(aFile)

            aWriter.WriteLine(textToAdd)
            aWriter.Flush()
            aWriter.Close()
        Catch ex As Exception
            Try
                If aFile IsNot Nothing Then aFile.Close()
            Catch
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' Base directory of the current application domain, used as the root for every log folder in
    ''' this module except AttLog's.
    ''' </summary>
    Public Function App_Path() As String

        Return AppDomain.CurrentDomain.BaseDirectory


    End Function


    ''' <summary>
    ''' Directory creation and file opening sit outside the Try here, so failures there propagate to
    ''' the caller instead of being swallowed.
    ''' </summary>
    Public Sub FailEventLog(ByVal textToAdd As String)
        If (System.IO.Directory.Exists(App_Path() + "Recovery")) Then
        Else
            System.IO.Directory.CreateDirectory(App_Path() + "Recovery")
        End If

        Dim aFile As New System.IO.FileStream(App_Path() + "Recovery\" + Now().ToString("yyyyMMdd") + ".Log", IO.FileMode.Append, IO.FileAccess.Write)
        Dim aWriter As New System.IO.StreamWriter(aFile)

        Try
            aWriter.WriteLine(textToAdd)

            aWriter.Flush()
            aWriter.Close()
        Catch ex As Exception
            Try
                aFile.Close()
            Catch
            End Try
        End Try

    End Sub


    Public Sub EventLog(ByVal textToAdd As String)
       
    End Sub

    Public Function EmailAddressCheck(ByVal emailAddress As String) As Boolean

        Dim pattern As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        Dim emailAddressMatch As Match = System.Text.RegularExpressions.Regex.Match(emailAddress, pattern)
        If emailAddressMatch.Success Then
            EmailAddressCheck = True
        Else
            EmailAddressCheck = False
        End If

    End Function

    ''' <summary>
    ''' Inserts one audit row and reports whether it was stored. It returns True only when
    ''' ExecuteNonQuery reports at least one affected row, and False on zero rows or on any
    ''' exception, including a failed Open.
    ''' </summary>
    Public Function AuditTrial(ByVal aWorkStation As String, ByVal aUserID As String, ByVal aModule As String, ByVal aFormName As String, ByVal aAction As String) As Boolean

        'Connect to the database
        Dim Conn As New SqlConnection(My.Settings.ConnStr.ToString) '[connection string]
        Try

            'Open the connection
            Conn.Open() '

            'Declare a string that will hold your SQL statement
            Dim sSQL As String = "INSERT INTO tblAuditTrial(aDate,aWorkStation,aUserID,aModule,aFormName,aAction)"

            ' aDate is filled by the server clock through GetDate(), not by the caller.
            sSQL = sSQL & "VALUES (GetDate(),"
            sSQL = sSQL & "@aWorkStation,"
            sSQL = sSQL & "@aUserID,"
            sSQL = sSQL & "@aModule,"
            sSQL = sSQL & "@aFormName,"
            sSQL = sSQL & "@aAction)"

            'Now execute this statement via a command object
            Dim cmd As New SqlCommand(sSQL, Conn)
            ' Nothing arguments are stored as empty strings rather than left without a value.
            cmd.Parameters.AddWithValue("@aWorkStation", If(aWorkStation, String.Empty))
            cmd.Parameters.AddWithValue("@aUserID", If(aUserID, String.Empty))
            cmd.Parameters.AddWithValue("@aModule", If(aModule, String.Empty))
            cmd.Parameters.AddWithValue("@aFormName", If(aFormName, String.Empty))
            cmd.Parameters.AddWithValue("@aAction", If(aAction, String.Empty))
            If cmd.ExecuteNonQuery() > 0 Then
                Return True ' Inserted
            End If
            Return False

        Catch

            Return False
        Finally

            ' Finally closes the connection on every path, including after the Return statements.
            Conn.Close()
        End Try

    End Function

    Public Delegate Sub myDelegate()

End Module
