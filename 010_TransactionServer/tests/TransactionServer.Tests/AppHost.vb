Imports System.Data
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Threading

' The program and the SQL Server stand-in end with the test host (the stand-in when its input
' closes). The tests that end the program run last, in a collection of their own.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("TransactionServer.Tests.ExitLast", "TransactionServer.Tests")>

''' <summary>
''' Starts what the program needs, once for all the tests: the SQL Server stand-in on a fresh data
''' folder, then Form1 on a UI thread of its own, as the program's start does. The tests drive the
''' program through it and answer its message boxes.
''' </summary>
Public Class AppHost

    Public Shared ReadOnly Root As String = FindRoot()
    Public Shared ReadOnly Data As String = Path.Combine(Path.GetTempPath(), "ts-tests-" & Guid.NewGuid().ToString("N"))
    Public Const Password As String = "YOUR_DB_PASSWORD"
    Friend ReadOnly Settings As Global.TransactionServer.My.MySettings = Global.TransactionServer.My.MySettings.Default
    Public Form As Form1
    Private sqlServer As Process
    Private ReadOnly answered As New HashSet(Of Form)

    ''' <summary>The one running program, shared by all the tests.</summary>
    Public Shared Current As AppHost

    Public Sub New()
        Current = Me
        Directory.CreateDirectory(Data)
        ' The clock starts at the next 23:00, so that the duties of the last half hour of the day
        ' run only when a test moves the clock on to them, and no test crosses midnight.
        AdvanceClock(If(Now.Hour < 23, Now.Date, Now.Date.AddDays(1)).AddHours(23))
        ResetSettings()
        StartSqlServer()
        Dim ready As New ManualResetEvent(False)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     Form = New Form1()
                                     AddHandler Form.Shown, Sub() ready.Set()
                                     Application.Run(Form)
                                 Catch ex As Exception
                                     failure = ex
                                     ready.Set()
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        If Not ready.WaitOne(120000) OrElse failure IsNot Nothing Then Throw New InvalidOperationException("Form1 did not start", failure)
    End Sub

    Private clockOffset As TimeSpan = TimeSpan.FromSeconds(CLng(File.ReadAllText(Environment.GetEnvironmentVariable("FAKETIME_TIMESTAMP_FILE")).Trim()))

    ''' <summary>
    ''' Moves the clock of this process and of the processes it starts forward to time
    ''' (libfaketime, preloaded into the test host, reads FAKETIME_TIMESTAMP_FILE). Timers and
    ''' waits follow the clock, so it only ever moves forward.
    ''' </summary>
    Public Sub AdvanceClock(ByVal time As Date)
        If time <= Now Then Return
        clockOffset += time - Now
        File.WriteAllText(Environment.GetEnvironmentVariable("FAKETIME_TIMESTAMP_FILE"), "+" & CLng(clockOffset.TotalSeconds) & vbLf)
        While Now < time
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' Puts the program's settings back to their defaults, whatever an earlier run or test saved,
    ''' with the attendance log in the test folder and the duties whose timers the start turns on.
    ''' </summary>
    Public Sub ResetSettings()
        For Each p As Configuration.SettingsProperty In Settings.Properties
            If p.DefaultValue IsNot Nothing Then Settings(p.Name) = ComponentModel.TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(CStr(p.DefaultValue))
        Next
        Settings.TALogLocation = Path.Combine(Data, "att") & "/"
        Settings.GTMode = "True"
        Settings.RestartEnable = True
        Settings.ScheduleBackup = "True"
        Settings.BackupLocation = Path.Combine(Data, "backup")
        Directory.CreateDirectory(Settings.BackupLocation)
        Settings.EventGeneralClear = "True"
        Settings.EventEntryExitClear = "True"
        Settings.AuditTrialClear = "True"
    End Sub

    Private Shared Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(dir, "AccessControl.sln"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        End While
        Return dir
    End Function

    Public Sub StartSqlServer()
        Dim dll As String = Directory.GetFiles(Path.Combine(Root, "stubs/sqlserver/bin"), "sqlserver.dll", SearchOption.AllDirectories)(0)
        Dim args As String = """" & dll & """ --data """ & Path.Combine(Data, "db") & """ --schema """ & Path.Combine(Root, "010_TransactionServer/src/Database") & """ --user sa --password " & Password & " --stdin"
        sqlServer = Process.Start(New ProcessStartInfo("dotnet", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
        While Not sqlServer.StandardOutput.ReadLine().StartsWith("READY")
        End While
    End Sub

    Public Sub StopSqlServer()
        sqlServer.Kill()
        sqlServer.WaitForExit()
        SqlConnection.ClearAllPools()
    End Sub


    ''' <summary>Runs f on the UI thread and returns its result.</summary>
    Public Function Ui(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub Ui(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    ''' <summary>Starts a on the UI thread without waiting for it (it may open a dialog).</summary>
    Public Function Begin(ByVal a As Action) As IAsyncResult
        Return Form.BeginInvoke(a)
    End Function

    ''' <summary>
    ''' Waits for what Begin started to end, answering each message box it shows with the next of
    ''' answers (the last one repeats; OK when none); returns the message boxes' texts.
    ''' </summary>
    Public Function Finish(ByVal started As IAsyncResult, ByVal ParamArray answers() As String) As List(Of String)
        Dim texts As New List(Of String)
        Dim deadline As Date = Now.AddSeconds(90)
        While Not started.IsCompleted
            Dim text As String = Ui(Function() AnswerBox(If(answers.Length = 0, "OK", answers(Math.Min(texts.Count, answers.Length - 1)))))
            If text IsNot Nothing Then texts.Add(text)
            If Now > deadline Then Throw New TimeoutException("still running; messages: " & String.Join(" | ", texts))
            Thread.Sleep(50)
        End While
        Form.EndInvoke(started)
        Return texts
    End Function

    Public Function Run(ByVal a As Action, ByVal ParamArray answers() As String) As List(Of String)
        Return Finish(Begin(a), answers)
    End Function

    ''' <summary>Clicks target and answers the message boxes that follow; returns their texts.</summary>
    Public Function Press(ByVal target As Control, ByVal ParamArray answers() As String) As List(Of String)
        Return Run(Sub() Click(target), answers)
    End Function

    ''' <summary>Waits for the next message box, answers it with button and returns its text.</summary>
    Public Function Answer(Optional ByVal button As String = "OK") As String
        Dim deadline As Date = Now.AddSeconds(90)
        Do
            Dim text As String = Ui(Function() AnswerBox(button))
            If text IsNot Nothing Then Return text
            If Now > deadline Then Throw New TimeoutException("no message box")
            Thread.Sleep(50)
        Loop
    End Function

    Private Function AnswerBox(ByVal button As String) As String
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso answered.Add(f) Then
                Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                For Each c As Control In f.Controls
                    If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = button Then CType(c, Button).PerformClick()
                Next
                Return text
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks a button or link as a user would, after bringing its tab to the front.</summary>
    Public Shared Sub Click(ByVal target As Control)
        Dim c As Control = target
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
        If TypeOf target Is LinkLabel Then
            Dim link As LinkLabel = CType(target, LinkLabel)
            GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
        Else
            CType(target, IButtonControl).PerformClick()
        End If
    End Sub

    ''' <summary>Waits for a file dialog, types path as the file name and presses button.</summary>
    Public Sub ChooseFile(ByVal path As String, ByVal button As String)
        Dim dialog As Form = Nothing
        WaitUntil(Function()
                      dialog = Ui(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible))
                      Return dialog IsNot Nothing
                  End Function)
        Ui(Sub()
               Dim all As New List(Of Control)
               Dim walk As Action(Of Control) = Sub(c)
                                                    all.Add(c)
                                                    For Each k As Control In c.Controls
                                                        walk(k)
                                                    Next
                                                End Sub
               walk(dialog)
               all.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("(*.")).Text = path
               all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
           End Sub)
    End Sub

    ''' <summary>Waits until a form of type T is shown and returns it.</summary>
    Public Function WaitFor(Of T As Form)() As T
        Dim deadline As Date = Now.AddSeconds(60)
        Do
            Dim found As T = Ui(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible))
            If found IsNot Nothing Then Return found
            If Now > deadline Then Throw New TimeoutException("no " & GetType(T).Name)
            Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>
    ''' Empties the tables a test fills, adds the given controllers (tag name, IP, MAC; door 1) and
    ''' presses Reset so that they are registered; leaves the server online.
    ''' </summary>
    Public Sub Prepare(ByVal ParamArray controllers()() As String)
        ' Forms that a failed test left open are closed.
        Ui(Sub()
               For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot Form AndAlso o.Visible).ToList()
                   f.Close()
               Next
           End Sub)
        For Each table As String In {"Controller", "tblTransaction", "tblTransactionLive", "tblTransaction4", "CardDB", "TrCode", "Table42", "Table43", "VisitorDetails", "VisitorDetailsTmp"}
            Sql("DELETE FROM " & table)
        Next
        ' A fresh start: the program keeps every controller that Reset has loaded.
        Ui(Sub() CType(GetType(Form1).GetField("objDTController", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), DataTable).Rows.Clear())
        For Each c As String() In controllers
            Sql("INSERT INTO Controller(TagName, Controller_01, Controller_02, Controller_09) VALUES (@p0, @p1, '1', @p2)", c(0), c(1), c(2))
        Next
        Run(Sub() Form.btnReset.PerformClick())
        If Not Ui(Function() Form.TransServerObj.Active) Then Run(Sub() Form.btnEnable.PerformClick())
    End Sub

    ''' <summary>Sends a controller event (code in hex) from stubs/controller at ip.</summary>
    Public Shared Function SendEvent(ByVal ip As String, ByVal mac As String, ByVal card As Long, ByVal code As String, ByVal time As Date) As String
        Return Controller("event --ip " & ip & " --mac " & mac & " --door 1 --card " & card & " --code " & code & " --time " & Chr(34) & time.ToString("yyyy-MM-dd HH:mm:ss") & Chr(34))
    End Function

    Public Shared Function Texts(ByVal item As ListViewItem) As String()
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    ''' <summary>The texts of the first row of ListView1 whose card column is card, or Nothing.</summary>
    Public Function ListRow(ByVal card As String) As String()
        Return Ui(Function() Form.ListView1.Items.Cast(Of ListViewItem)().Where(Function(i) i.SubItems(3).Text = card).Select(Function(i) Texts(i)).FirstOrDefault())
    End Function

    ''' <summary>Runs a statement on the program's database, values as @p0, @p1 ...; returns the first value.</summary>
    Public Function Sql(ByVal query As String, ByVal ParamArray values() As Object) As Object
        Return SqlOn(Settings.ConnStr, query, values)
    End Function

    ''' <summary>Runs a statement on the database that connection names, like Sql.</summary>
    Public Shared Function SqlOn(ByVal connection As String, ByVal query As String, ByVal ParamArray values() As Object) As Object
        Using conn As New SqlConnection(connection)
            conn.Open()
            Dim cmd As New SqlCommand(query, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Brings a database that a test took offline back online.</summary>
    Public Sub SetOnline(ByVal db As String)
        SqlOn(Settings.ConnStr.Replace("database=DataDB", "database=master"), "ALTER DATABASE " & db & " SET ONLINE")
    End Sub

    Public Function Rows(ByVal query As String, ByVal ParamArray values() As Object) As DataTable
        Using conn As New SqlConnection(Settings.ConnStr)
            Dim da As New SqlDataAdapter(query, conn)
            For i As Integer = 0 To values.Length - 1
                da.SelectCommand.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dt As New DataTable
            da.Fill(dt)
            Return dt
        End Using
    End Function

    ''' <summary>Runs a program to its end and returns what it printed.</summary>
    Public Shared Function Output(ByVal file As String, ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Output = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
    End Function

    ''' <summary>Runs stubs/controller with args and returns its output.</summary>
    Public Shared Function Controller(ByVal args As String) As String
        Return Output("python3", """" & Path.Combine(Root, "stubs/controller/controller.py") & """ " & args)
    End Function

    ''' <summary>Starts a program; the lines it prints arrive in lines when given.</summary>
    Public Shared Function Start(ByVal file As String, ByVal args As String, Optional ByVal lines As List(Of String) = Nothing) As Process
        Dim p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = lines IsNot Nothing})
        If lines IsNot Nothing Then
            AddHandler p.OutputDataReceived, Sub(s, e)
                                                 If e.Data IsNot Nothing Then SyncLock lines : lines.Add(e.Data) : End SyncLock
                                             End Sub
            p.BeginOutputReadLine()
        End If
        Return p
    End Function

    ''' <summary>Starts stubs/controller listening on ip:2003; its printed lines arrive in lines.</summary>
    Public Shared Function ListenController(ByVal ip As String, ByVal lines As List(Of String), Optional ByVal cards As String = Nothing) As Process
        Dim p As Process = Start("python3", """" & Path.Combine(Root, "stubs/controller/controller.py") & """ listen --ip " & ip & If(cards Is Nothing, "", " --cards """ & cards & """"), lines)
        WaitUntil(Function() lines.Exists(Function(l) l.StartsWith("LISTENING")), 10)
        Return p
    End Function

    ''' <summary>A TCP port on loopback that nothing listens on.</summary>
    Public Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Stops a process that a test started and waits until it has ended.</summary>
    Public Shared Sub [Stop](ByVal p As Process)
        p.Kill()
        p.WaitForExit()
    End Sub

    ''' <summary>Waits until cond holds or the time is up; returns cond.</summary>
    Public Shared Function WaitUntil(ByVal cond As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        While Not cond() AndAlso Now < deadline
            Thread.Sleep(100)
        End While
        Return cond()
    End Function
End Class

<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppHost)
End Class

<CollectionDefinition("Exit")>
Public Class ExitCollection
    Implements ICollectionFixture(Of ExitHost)
End Class

''' <summary>The running program for the Exit collection: the one the App collection started.</summary>
Public Class ExitHost
    Public ReadOnly App As AppHost = If(AppHost.Current, New AppHost())
End Class

Public Class ExitLast
    Implements Xunit.ITestCollectionOrderer

    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of Xunit.Abstractions.ITestCollection)) As IEnumerable(Of Xunit.Abstractions.ITestCollection) Implements Xunit.ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName.EndsWith("Exit"))
    End Function
End Class
