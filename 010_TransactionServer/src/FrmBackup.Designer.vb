<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBackup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBackup))
    Me.Button2 = New System.Windows.Forms.Button
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.Button5 = New System.Windows.Forms.Button
    Me.txtLoginPass2 = New System.Windows.Forms.TextBox
    Me.Label8 = New System.Windows.Forms.Label
    Me.txtLoginID2 = New System.Windows.Forms.TextBox
    Me.Label9 = New System.Windows.Forms.Label
    Me.txtInstance2 = New System.Windows.Forms.TextBox
    Me.Label10 = New System.Windows.Forms.Label
    Me.Button4 = New System.Windows.Forms.Button
    Me.Label4 = New System.Windows.Forms.Label
    Me.chkScheduleBackup = New System.Windows.Forms.CheckBox
    Me.Button1 = New System.Windows.Forms.Button
    Me.Label2 = New System.Windows.Forms.Label
    Me.Button3 = New System.Windows.Forms.Button
    Me.RadioButton1 = New System.Windows.Forms.RadioButton
    Me.txtFileName = New System.Windows.Forms.TextBox
    Me.Label5 = New System.Windows.Forms.Label
    Me.chkDay7 = New System.Windows.Forms.CheckBox
    Me.txtLocation = New System.Windows.Forms.TextBox
    Me.chkDay6 = New System.Windows.Forms.CheckBox
    Me.chkDay5 = New System.Windows.Forms.CheckBox
    Me.chkDay4 = New System.Windows.Forms.CheckBox
    Me.Label6 = New System.Windows.Forms.Label
    Me.cboDay = New System.Windows.Forms.ComboBox
    Me.Label7 = New System.Windows.Forms.Label
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
    Me.cboMinute = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.chkDay1 = New System.Windows.Forms.CheckBox
    Me.Label3 = New System.Windows.Forms.Label
    Me.chkMonth12 = New System.Windows.Forms.CheckBox
    Me.chkMonth11 = New System.Windows.Forms.CheckBox
    Me.chkMonth10 = New System.Windows.Forms.CheckBox
    Me.PanelMonthly = New System.Windows.Forms.Panel
    Me.chkMonth9 = New System.Windows.Forms.CheckBox
    Me.chkMonth8 = New System.Windows.Forms.CheckBox
    Me.chkMonth7 = New System.Windows.Forms.CheckBox
    Me.chkMonth6 = New System.Windows.Forms.CheckBox
    Me.chkMonth5 = New System.Windows.Forms.CheckBox
    Me.chkMonth4 = New System.Windows.Forms.CheckBox
    Me.chkMonth3 = New System.Windows.Forms.CheckBox
    Me.chkMonth2 = New System.Windows.Forms.CheckBox
    Me.chkMonth1 = New System.Windows.Forms.CheckBox
    Me.RadioButton3 = New System.Windows.Forms.RadioButton
    Me.RadioButton2 = New System.Windows.Forms.RadioButton
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.cboHour = New System.Windows.Forms.ComboBox
    Me.PanelWeekly = New System.Windows.Forms.Panel
    Me.chkDay3 = New System.Windows.Forms.CheckBox
    Me.chkDay2 = New System.Windows.Forms.CheckBox
    Me.PB1 = New System.Windows.Forms.ProgressBar
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
    Me.GroupBox4.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.PanelMonthly.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.PanelWeekly.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(485, 22)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(75, 23)
    Me.Button2.TabIndex = 7
    Me.Button2.Text = "Backup"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.Button5)
    Me.GroupBox4.Controls.Add(Me.txtLoginPass2)
    Me.GroupBox4.Controls.Add(Me.Label8)
    Me.GroupBox4.Controls.Add(Me.txtLoginID2)
    Me.GroupBox4.Controls.Add(Me.Label9)
    Me.GroupBox4.Controls.Add(Me.txtInstance2)
    Me.GroupBox4.Controls.Add(Me.Label10)
    Me.GroupBox4.Location = New System.Drawing.Point(27, 6)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(576, 93)
    Me.GroupBox4.TabIndex = 21
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Database Connection"
    '
    'Button5
    '
    Me.Button5.Location = New System.Drawing.Point(402, 41)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(105, 23)
    Me.Button5.TabIndex = 3
    Me.Button5.Text = "Test Connection"
    Me.Button5.UseVisualStyleBackColor = True
    '
    'txtLoginPass2
    '
    Me.txtLoginPass2.Enabled = False
    Me.txtLoginPass2.Location = New System.Drawing.Point(140, 69)
    Me.txtLoginPass2.Name = "txtLoginPass2"
    Me.txtLoginPass2.Size = New System.Drawing.Size(234, 20)
    Me.txtLoginPass2.TabIndex = 2
    Me.txtLoginPass2.Text = ""
    Me.txtLoginPass2.UseSystemPasswordChar = True
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(15, 72)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(59, 13)
    Me.Label8.TabIndex = 4
    Me.Label8.Text = "Password :"
    '
    'txtLoginID2
    '
    Me.txtLoginID2.Enabled = False
    Me.txtLoginID2.Location = New System.Drawing.Point(140, 44)
    Me.txtLoginID2.Name = "txtLoginID2"
    Me.txtLoginID2.Size = New System.Drawing.Size(234, 20)
    Me.txtLoginID2.TabIndex = 1
    Me.txtLoginID2.Text = "sa"
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Location = New System.Drawing.Point(15, 47)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(53, 13)
    Me.Label9.TabIndex = 2
    Me.Label9.Text = "Login ID :"
    '
    'txtInstance2
    '
    Me.txtInstance2.Enabled = False
    Me.txtInstance2.Location = New System.Drawing.Point(140, 20)
    Me.txtInstance2.Name = "txtInstance2"
    Me.txtInstance2.Size = New System.Drawing.Size(234, 20)
    Me.txtInstance2.TabIndex = 0
    Me.txtInstance2.Text = ".\SQLEXPRESS"
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Location = New System.Drawing.Point(15, 23)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(119, 13)
    Me.Label10.TabIndex = 0
    Me.Label10.Text = "Server Instance Name :"
    '
    'Button4
    '
    Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.Button4.Location = New System.Drawing.Point(303, 463)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(105, 23)
    Me.Button4.TabIndex = 20
    Me.Button4.Text = "Cancel"
    Me.Button4.UseVisualStyleBackColor = True
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.Label4.Location = New System.Drawing.Point(11, 89)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(134, 13)
    Me.Label4.TabIndex = 4
    Me.Label4.Text = "Enable Schedule Backup :"
    '
    'chkScheduleBackup
    '
    Me.chkScheduleBackup.AutoSize = True
    Me.chkScheduleBackup.Enabled = False
    Me.chkScheduleBackup.Location = New System.Drawing.Point(157, 88)
    Me.chkScheduleBackup.Name = "chkScheduleBackup"
    Me.chkScheduleBackup.Size = New System.Drawing.Size(44, 17)
    Me.chkScheduleBackup.TabIndex = 8
    Me.chkScheduleBackup.Text = "Yes"
    Me.chkScheduleBackup.UseVisualStyleBackColor = True
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(449, 22)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(25, 23)
    Me.Button1.TabIndex = 5
    Me.Button1.Text = "..."
    Me.Button1.UseVisualStyleBackColor = True
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(12, 11)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(187, 13)
    Me.Label2.TabIndex = 7
    Me.Label2.Text = "Select the day(s) of the weeks below :"
    '
    'Button3
    '
    Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.Button3.Location = New System.Drawing.Point(192, 463)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(105, 23)
    Me.Button3.TabIndex = 19
    Me.Button3.Text = "Save"
    Me.Button3.UseVisualStyleBackColor = True
    '
    'RadioButton1
    '
    Me.RadioButton1.AutoSize = True
    Me.RadioButton1.Checked = True
    Me.RadioButton1.Location = New System.Drawing.Point(25, 25)
    Me.RadioButton1.Name = "RadioButton1"
    Me.RadioButton1.Size = New System.Drawing.Size(48, 17)
    Me.RadioButton1.TabIndex = 9
    Me.RadioButton1.TabStop = True
    Me.RadioButton1.Text = "Daily"
    Me.RadioButton1.UseVisualStyleBackColor = True
    '
    'txtFileName
    '
    Me.txtFileName.Location = New System.Drawing.Point(75, 55)
    Me.txtFileName.Name = "txtFileName"
    Me.txtFileName.Size = New System.Drawing.Size(234, 20)
    Me.txtFileName.TabIndex = 6
    Me.txtFileName.Text = "DataDB.bak"
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(10, 58)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(60, 13)
    Me.Label5.TabIndex = 6
    Me.Label5.Text = "File Name :"
    '
    'chkDay7
    '
    Me.chkDay7.AutoSize = True
    Me.chkDay7.Location = New System.Drawing.Point(129, 80)
    Me.chkDay7.Name = "chkDay7"
    Me.chkDay7.Size = New System.Drawing.Size(62, 17)
    Me.chkDay7.TabIndex = 6
    Me.chkDay7.Text = "Sunday"
    Me.chkDay7.UseVisualStyleBackColor = True
    '
    'txtLocation
    '
    Me.txtLocation.Location = New System.Drawing.Point(75, 24)
    Me.txtLocation.Name = "txtLocation"
    Me.txtLocation.Size = New System.Drawing.Size(372, 20)
    Me.txtLocation.TabIndex = 4
    Me.txtLocation.Text = "C:\"
    '
    'chkDay6
    '
    Me.chkDay6.AutoSize = True
    Me.chkDay6.Location = New System.Drawing.Point(129, 57)
    Me.chkDay6.Name = "chkDay6"
    Me.chkDay6.Size = New System.Drawing.Size(68, 17)
    Me.chkDay6.TabIndex = 5
    Me.chkDay6.Text = "Saturday"
    Me.chkDay6.UseVisualStyleBackColor = True
    '
    'chkDay5
    '
    Me.chkDay5.AutoSize = True
    Me.chkDay5.Location = New System.Drawing.Point(129, 34)
    Me.chkDay5.Name = "chkDay5"
    Me.chkDay5.Size = New System.Drawing.Size(54, 17)
    Me.chkDay5.TabIndex = 4
    Me.chkDay5.Text = "Friday"
    Me.chkDay5.UseVisualStyleBackColor = True
    '
    'chkDay4
    '
    Me.chkDay4.AutoSize = True
    Me.chkDay4.Location = New System.Drawing.Point(14, 103)
    Me.chkDay4.Name = "chkDay4"
    Me.chkDay4.Size = New System.Drawing.Size(70, 17)
    Me.chkDay4.TabIndex = 3
    Me.chkDay4.Text = "Thursday"
    Me.chkDay4.UseVisualStyleBackColor = True
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(10, 27)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(54, 13)
    Me.Label6.TabIndex = 0
    Me.Label6.Text = "Location :"
    '
    'cboDay
    '
    Me.cboDay.FormattingEnabled = True
    Me.cboDay.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31"})
    Me.cboDay.Location = New System.Drawing.Point(62, 7)
    Me.cboDay.Name = "cboDay"
    Me.cboDay.Size = New System.Drawing.Size(70, 21)
    Me.cboDay.TabIndex = 15
    Me.cboDay.Text = "1"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(13, 11)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(43, 13)
    Me.Label7.TabIndex = 14
    Me.Label7.Text = "Day(s) :"
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.txtFileName)
    Me.GroupBox3.Controls.Add(Me.Label5)
    Me.GroupBox3.Controls.Add(Me.Button2)
    Me.GroupBox3.Controls.Add(Me.Label4)
    Me.GroupBox3.Controls.Add(Me.chkScheduleBackup)
    Me.GroupBox3.Controls.Add(Me.Button1)
    Me.GroupBox3.Controls.Add(Me.txtLocation)
    Me.GroupBox3.Controls.Add(Me.Label6)
    Me.GroupBox3.Location = New System.Drawing.Point(28, 105)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(576, 114)
    Me.GroupBox3.TabIndex = 18
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Backup Setting"
    '
    'cboMinute
    '
    Me.cboMinute.FormattingEnabled = True
    Me.cboMinute.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15"})
    Me.cboMinute.Location = New System.Drawing.Point(152, 16)
    Me.cboMinute.Name = "cboMinute"
    Me.cboMinute.Size = New System.Drawing.Size(61, 21)
    Me.cboMinute.TabIndex = 16
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(23, 21)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(61, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Start Time :"
    '
    'chkDay1
    '
    Me.chkDay1.AutoSize = True
    Me.chkDay1.Location = New System.Drawing.Point(14, 34)
    Me.chkDay1.Name = "chkDay1"
    Me.chkDay1.Size = New System.Drawing.Size(64, 17)
    Me.chkDay1.TabIndex = 0
    Me.chkDay1.Text = "Monday"
    Me.chkDay1.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(11, 32)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(124, 13)
    Me.Label3.TabIndex = 13
    Me.Label3.Text = "Select the month below :"
    '
    'chkMonth12
    '
    Me.chkMonth12.AutoSize = True
    Me.chkMonth12.Location = New System.Drawing.Point(251, 101)
    Me.chkMonth12.Name = "chkMonth12"
    Me.chkMonth12.Size = New System.Drawing.Size(46, 17)
    Me.chkMonth12.TabIndex = 12
    Me.chkMonth12.Text = "Dec"
    Me.chkMonth12.UseVisualStyleBackColor = True
    '
    'chkMonth11
    '
    Me.chkMonth11.AutoSize = True
    Me.chkMonth11.Location = New System.Drawing.Point(251, 78)
    Me.chkMonth11.Name = "chkMonth11"
    Me.chkMonth11.Size = New System.Drawing.Size(46, 17)
    Me.chkMonth11.TabIndex = 11
    Me.chkMonth11.Text = "Nov"
    Me.chkMonth11.UseVisualStyleBackColor = True
    '
    'chkMonth10
    '
    Me.chkMonth10.AutoSize = True
    Me.chkMonth10.Location = New System.Drawing.Point(251, 55)
    Me.chkMonth10.Name = "chkMonth10"
    Me.chkMonth10.Size = New System.Drawing.Size(43, 17)
    Me.chkMonth10.TabIndex = 10
    Me.chkMonth10.Text = "Oct"
    Me.chkMonth10.UseVisualStyleBackColor = True
    '
    'PanelMonthly
    '
    Me.PanelMonthly.Controls.Add(Me.cboDay)
    Me.PanelMonthly.Controls.Add(Me.Label7)
    Me.PanelMonthly.Controls.Add(Me.Label3)
    Me.PanelMonthly.Controls.Add(Me.chkMonth12)
    Me.PanelMonthly.Controls.Add(Me.chkMonth11)
    Me.PanelMonthly.Controls.Add(Me.chkMonth10)
    Me.PanelMonthly.Controls.Add(Me.chkMonth9)
    Me.PanelMonthly.Controls.Add(Me.chkMonth8)
    Me.PanelMonthly.Controls.Add(Me.chkMonth7)
    Me.PanelMonthly.Controls.Add(Me.chkMonth6)
    Me.PanelMonthly.Controls.Add(Me.chkMonth5)
    Me.PanelMonthly.Controls.Add(Me.chkMonth4)
    Me.PanelMonthly.Controls.Add(Me.chkMonth3)
    Me.PanelMonthly.Controls.Add(Me.chkMonth2)
    Me.PanelMonthly.Controls.Add(Me.chkMonth1)
    Me.PanelMonthly.Location = New System.Drawing.Point(25, 42)
    Me.PanelMonthly.Name = "PanelMonthly"
    Me.PanelMonthly.Size = New System.Drawing.Size(536, 124)
    Me.PanelMonthly.TabIndex = 5
    '
    'chkMonth9
    '
    Me.chkMonth9.AutoSize = True
    Me.chkMonth9.Location = New System.Drawing.Point(173, 101)
    Me.chkMonth9.Name = "chkMonth9"
    Me.chkMonth9.Size = New System.Drawing.Size(45, 17)
    Me.chkMonth9.TabIndex = 9
    Me.chkMonth9.Text = "Sep"
    Me.chkMonth9.UseVisualStyleBackColor = True
    '
    'chkMonth8
    '
    Me.chkMonth8.AutoSize = True
    Me.chkMonth8.Location = New System.Drawing.Point(173, 78)
    Me.chkMonth8.Name = "chkMonth8"
    Me.chkMonth8.Size = New System.Drawing.Size(45, 17)
    Me.chkMonth8.TabIndex = 8
    Me.chkMonth8.Text = "Aug"
    Me.chkMonth8.UseVisualStyleBackColor = True
    '
    'chkMonth7
    '
    Me.chkMonth7.AutoSize = True
    Me.chkMonth7.Location = New System.Drawing.Point(173, 55)
    Me.chkMonth7.Name = "chkMonth7"
    Me.chkMonth7.Size = New System.Drawing.Size(39, 17)
    Me.chkMonth7.TabIndex = 7
    Me.chkMonth7.Text = "Jul"
    Me.chkMonth7.UseVisualStyleBackColor = True
    '
    'chkMonth6
    '
    Me.chkMonth6.AutoSize = True
    Me.chkMonth6.Location = New System.Drawing.Point(93, 101)
    Me.chkMonth6.Name = "chkMonth6"
    Me.chkMonth6.Size = New System.Drawing.Size(43, 17)
    Me.chkMonth6.TabIndex = 6
    Me.chkMonth6.Text = "Jun"
    Me.chkMonth6.UseVisualStyleBackColor = True
    '
    'chkMonth5
    '
    Me.chkMonth5.AutoSize = True
    Me.chkMonth5.Location = New System.Drawing.Point(93, 78)
    Me.chkMonth5.Name = "chkMonth5"
    Me.chkMonth5.Size = New System.Drawing.Size(46, 17)
    Me.chkMonth5.TabIndex = 5
    Me.chkMonth5.Text = "May"
    Me.chkMonth5.UseVisualStyleBackColor = True
    '
    'chkMonth4
    '
    Me.chkMonth4.AutoSize = True
    Me.chkMonth4.Location = New System.Drawing.Point(93, 55)
    Me.chkMonth4.Name = "chkMonth4"
    Me.chkMonth4.Size = New System.Drawing.Size(42, 17)
    Me.chkMonth4.TabIndex = 4
    Me.chkMonth4.Text = "Apr"
    Me.chkMonth4.UseVisualStyleBackColor = True
    '
    'chkMonth3
    '
    Me.chkMonth3.AutoSize = True
    Me.chkMonth3.Location = New System.Drawing.Point(14, 101)
    Me.chkMonth3.Name = "chkMonth3"
    Me.chkMonth3.Size = New System.Drawing.Size(44, 17)
    Me.chkMonth3.TabIndex = 2
    Me.chkMonth3.Text = "Mar"
    Me.chkMonth3.UseVisualStyleBackColor = True
    '
    'chkMonth2
    '
    Me.chkMonth2.AutoSize = True
    Me.chkMonth2.Location = New System.Drawing.Point(14, 78)
    Me.chkMonth2.Name = "chkMonth2"
    Me.chkMonth2.Size = New System.Drawing.Size(44, 17)
    Me.chkMonth2.TabIndex = 1
    Me.chkMonth2.Text = "Feb"
    Me.chkMonth2.UseVisualStyleBackColor = True
    '
    'chkMonth1
    '
    Me.chkMonth1.AutoSize = True
    Me.chkMonth1.Location = New System.Drawing.Point(14, 55)
    Me.chkMonth1.Name = "chkMonth1"
    Me.chkMonth1.Size = New System.Drawing.Size(43, 17)
    Me.chkMonth1.TabIndex = 0
    Me.chkMonth1.Text = "Jan"
    Me.chkMonth1.UseVisualStyleBackColor = True
    '
    'RadioButton3
    '
    Me.RadioButton3.AutoSize = True
    Me.RadioButton3.Location = New System.Drawing.Point(176, 25)
    Me.RadioButton3.Name = "RadioButton3"
    Me.RadioButton3.Size = New System.Drawing.Size(62, 17)
    Me.RadioButton3.TabIndex = 2
    Me.RadioButton3.Text = "Monthly"
    Me.RadioButton3.UseVisualStyleBackColor = True
    '
    'RadioButton2
    '
    Me.RadioButton2.AutoSize = True
    Me.RadioButton2.Location = New System.Drawing.Point(94, 25)
    Me.RadioButton2.Name = "RadioButton2"
    Me.RadioButton2.Size = New System.Drawing.Size(61, 17)
    Me.RadioButton2.TabIndex = 1
    Me.RadioButton2.Text = "Weekly"
    Me.RadioButton2.UseVisualStyleBackColor = True
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.cboMinute)
    Me.GroupBox2.Controls.Add(Me.cboHour)
    Me.GroupBox2.Controls.Add(Me.PanelMonthly)
    Me.GroupBox2.Controls.Add(Me.PanelWeekly)
    Me.GroupBox2.Controls.Add(Me.Label1)
    Me.GroupBox2.Enabled = False
    Me.GroupBox2.Location = New System.Drawing.Point(27, 277)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(579, 180)
    Me.GroupBox2.TabIndex = 16
    Me.GroupBox2.TabStop = False
    '
    'cboHour
    '
    Me.cboHour.FormattingEnabled = True
    Me.cboHour.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
    Me.cboHour.Location = New System.Drawing.Point(85, 16)
    Me.cboHour.Name = "cboHour"
    Me.cboHour.Size = New System.Drawing.Size(61, 21)
    Me.cboHour.TabIndex = 15
    Me.cboHour.Text = "00"
    '
    'PanelWeekly
    '
    Me.PanelWeekly.Controls.Add(Me.Label2)
    Me.PanelWeekly.Controls.Add(Me.chkDay7)
    Me.PanelWeekly.Controls.Add(Me.chkDay6)
    Me.PanelWeekly.Controls.Add(Me.chkDay5)
    Me.PanelWeekly.Controls.Add(Me.chkDay4)
    Me.PanelWeekly.Controls.Add(Me.chkDay3)
    Me.PanelWeekly.Controls.Add(Me.chkDay2)
    Me.PanelWeekly.Controls.Add(Me.chkDay1)
    Me.PanelWeekly.Location = New System.Drawing.Point(25, 43)
    Me.PanelWeekly.Name = "PanelWeekly"
    Me.PanelWeekly.Size = New System.Drawing.Size(536, 126)
    Me.PanelWeekly.TabIndex = 2
    '
    'chkDay3
    '
    Me.chkDay3.AutoSize = True
    Me.chkDay3.Location = New System.Drawing.Point(14, 80)
    Me.chkDay3.Name = "chkDay3"
    Me.chkDay3.Size = New System.Drawing.Size(83, 17)
    Me.chkDay3.TabIndex = 2
    Me.chkDay3.Text = "Wednesday"
    Me.chkDay3.UseVisualStyleBackColor = True
    '
    'chkDay2
    '
    Me.chkDay2.AutoSize = True
    Me.chkDay2.Location = New System.Drawing.Point(14, 57)
    Me.chkDay2.Name = "chkDay2"
    Me.chkDay2.Size = New System.Drawing.Size(67, 17)
    Me.chkDay2.TabIndex = 1
    Me.chkDay2.Text = "Tuesday"
    Me.chkDay2.UseVisualStyleBackColor = True
    '
    'PB1
    '
    Me.PB1.Location = New System.Drawing.Point(49, 19)
    Me.PB1.Name = "PB1"
    Me.PB1.Size = New System.Drawing.Size(493, 23)
    Me.PB1.TabIndex = 14
    Me.PB1.Visible = False
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.PB1)
    Me.GroupBox1.Controls.Add(Me.RadioButton3)
    Me.GroupBox1.Controls.Add(Me.RadioButton1)
    Me.GroupBox1.Controls.Add(Me.RadioButton2)
    Me.GroupBox1.Enabled = False
    Me.GroupBox1.Location = New System.Drawing.Point(27, 224)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(580, 54)
    Me.GroupBox1.TabIndex = 17
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Perform this backup :"
    '
    'FrmBackup
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(635, 499)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.Button4)
    Me.Controls.Add(Me.Button3)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "FrmBackup"
    Me.Text = "System Backup"
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox4.PerformLayout()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.PanelMonthly.ResumeLayout(False)
    Me.PanelMonthly.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.PanelWeekly.ResumeLayout(False)
    Me.PanelWeekly.PerformLayout()
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ResumeLayout(False)

End Sub
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents txtLoginPass2 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLoginID2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtInstance2 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkScheduleBackup As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkDay7 As System.Windows.Forms.CheckBox
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents chkDay6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDay5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDay4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboDay As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cboMinute As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkDay1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkMonth12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth10 As System.Windows.Forms.CheckBox
    Friend WithEvents PanelMonthly As System.Windows.Forms.Panel
    Friend WithEvents chkMonth9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth1 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cboHour As System.Windows.Forms.ComboBox
    Friend WithEvents PanelWeekly As System.Windows.Forms.Panel
    Friend WithEvents chkDay3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDay2 As System.Windows.Forms.CheckBox
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
