<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDB
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDB))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnBackupNow = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkScheduleBackup = New System.Windows.Forms.CheckBox()
        Me.btnBrowseDir = New System.Windows.Forms.Button()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboMinute = New System.Windows.Forms.ComboBox()
        Me.cboHour = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkMonthly = New System.Windows.Forms.RadioButton()
        Me.chkDaily = New System.Windows.Forms.RadioButton()
        Me.chkWeekly = New System.Windows.Forms.RadioButton()
        Me.PanelWeekly = New System.Windows.Forms.Panel()
        Me.chkAllDay = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkThrusday = New System.Windows.Forms.CheckBox()
        Me.chkSunday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkTueday = New System.Windows.Forms.CheckBox()
        Me.chkFriday = New System.Windows.Forms.CheckBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.PanelMonthly = New System.Windows.Forms.Panel()
        Me.chkALLMonth = New System.Windows.Forms.CheckBox()
        Me.cboDay = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkMonth12 = New System.Windows.Forms.CheckBox()
        Me.chkMonth11 = New System.Windows.Forms.CheckBox()
        Me.chkMonth10 = New System.Windows.Forms.CheckBox()
        Me.chkMonth9 = New System.Windows.Forms.CheckBox()
        Me.chkMonth8 = New System.Windows.Forms.CheckBox()
        Me.chkMonth7 = New System.Windows.Forms.CheckBox()
        Me.chkMonth6 = New System.Windows.Forms.CheckBox()
        Me.chkMonth5 = New System.Windows.Forms.CheckBox()
        Me.chkMonth4 = New System.Windows.Forms.CheckBox()
        Me.chkMonth3 = New System.Windows.Forms.CheckBox()
        Me.chkMonth2 = New System.Windows.Forms.CheckBox()
        Me.chkMonth1 = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.btnTestRemoteServer = New System.Windows.Forms.Button()
        Me.txtFTPLoginPass = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtFTPLoginID = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.chkEnableFTP = New System.Windows.Forms.CheckBox()
        Me.txtFtpServer = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboDateTo = New System.Windows.Forms.DateTimePicker()
        Me.cboDateFrom = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEventEntryExitClear = New System.Windows.Forms.NumericUpDown()
        Me.chkEventEntryExitClear = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnReduceLog = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtReduceLog = New System.Windows.Forms.NumericUpDown()
        Me.chkReduceLog = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtAuditTrialClear = New System.Windows.Forms.NumericUpDown()
        Me.chkAuditTrialClear = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtEventGeneralClear = New System.Windows.Forms.NumericUpDown()
        Me.chkEventGeneralClear = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnRestoreNow = New System.Windows.Forms.Button()
        Me.btnBrowseFile = New System.Windows.Forms.Button()
        Me.txtLocationRestore = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblDBSize = New System.Windows.Forms.Label()
        Me.lblDBLogZie = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.dlgFolder = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lblSqlServer = New System.Windows.Forms.Label()
        Me.lblSqlserverver = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelWeekly.SuspendLayout()
        Me.PanelMonthly.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.txtEventEntryExitClear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.txtReduceLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.txtAuditTrialClear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtEventGeneralClear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 61)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(784, 336)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(776, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Database Backup"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnBackupNow)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.chkScheduleBackup)
        Me.GroupBox3.Controls.Add(Me.btnBrowseDir)
        Me.GroupBox3.Controls.Add(Me.txtLocation)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 11)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(614, 96)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Directory to backup"
        '
        'btnBackupNow
        '
        Me.btnBackupNow.Location = New System.Drawing.Point(479, 22)
        Me.btnBackupNow.Name = "btnBackupNow"
        Me.btnBackupNow.Size = New System.Drawing.Size(97, 23)
        Me.btnBackupNow.TabIndex = 7
        Me.btnBackupNow.Text = "Backup Now"
        Me.btnBackupNow.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(11, 57)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(134, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Enable Schedule Backup :"
        '
        'chkScheduleBackup
        '
        Me.chkScheduleBackup.AutoSize = True
        Me.chkScheduleBackup.Location = New System.Drawing.Point(157, 56)
        Me.chkScheduleBackup.Name = "chkScheduleBackup"
        Me.chkScheduleBackup.Size = New System.Drawing.Size(44, 17)
        Me.chkScheduleBackup.TabIndex = 8
        Me.chkScheduleBackup.Text = "Yes"
        Me.chkScheduleBackup.UseVisualStyleBackColor = True
        '
        'btnBrowseDir
        '
        Me.btnBrowseDir.Location = New System.Drawing.Point(449, 22)
        Me.btnBrowseDir.Name = "btnBrowseDir"
        Me.btnBrowseDir.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowseDir.TabIndex = 5
        Me.btnBrowseDir.Text = "..."
        Me.btnBrowseDir.UseVisualStyleBackColor = True
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(75, 24)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(372, 20)
        Me.txtLocation.TabIndex = 4
        Me.txtLocation.Text = "C:\Backup"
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cboMinute)
        Me.GroupBox1.Controls.Add(Me.cboHour)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.chkMonthly)
        Me.GroupBox1.Controls.Add(Me.chkDaily)
        Me.GroupBox1.Controls.Add(Me.chkWeekly)
        Me.GroupBox1.Controls.Add(Me.PanelWeekly)
        Me.GroupBox1.Controls.Add(Me.PanelMonthly)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 113)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(614, 182)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Perform this backup :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(387, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(13, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = " :"
        '
        'cboMinute
        '
        Me.cboMinute.FormattingEnabled = True
        Me.cboMinute.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15"})
        Me.cboMinute.Location = New System.Drawing.Point(404, 21)
        Me.cboMinute.Name = "cboMinute"
        Me.cboMinute.Size = New System.Drawing.Size(43, 21)
        Me.cboMinute.TabIndex = 24
        Me.cboMinute.Text = "00"
        '
        'cboHour
        '
        Me.cboHour.FormattingEnabled = True
        Me.cboHour.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cboHour.Location = New System.Drawing.Point(341, 21)
        Me.cboHour.Name = "cboHour"
        Me.cboHour.Size = New System.Drawing.Size(40, 21)
        Me.cboHour.TabIndex = 23
        Me.cboHour.Text = "23"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(279, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Start Time :"
        '
        'chkMonthly
        '
        Me.chkMonthly.AutoSize = True
        Me.chkMonthly.Location = New System.Drawing.Point(176, 25)
        Me.chkMonthly.Name = "chkMonthly"
        Me.chkMonthly.Size = New System.Drawing.Size(62, 17)
        Me.chkMonthly.TabIndex = 2
        Me.chkMonthly.Text = "Monthly"
        Me.chkMonthly.UseVisualStyleBackColor = True
        '
        'chkDaily
        '
        Me.chkDaily.AutoSize = True
        Me.chkDaily.Checked = True
        Me.chkDaily.Location = New System.Drawing.Point(25, 25)
        Me.chkDaily.Name = "chkDaily"
        Me.chkDaily.Size = New System.Drawing.Size(48, 17)
        Me.chkDaily.TabIndex = 9
        Me.chkDaily.TabStop = True
        Me.chkDaily.Text = "Daily"
        Me.chkDaily.UseVisualStyleBackColor = True
        '
        'chkWeekly
        '
        Me.chkWeekly.AutoSize = True
        Me.chkWeekly.Location = New System.Drawing.Point(94, 25)
        Me.chkWeekly.Name = "chkWeekly"
        Me.chkWeekly.Size = New System.Drawing.Size(61, 17)
        Me.chkWeekly.TabIndex = 1
        Me.chkWeekly.Text = "Weekly"
        Me.chkWeekly.UseVisualStyleBackColor = True
        '
        'PanelWeekly
        '
        Me.PanelWeekly.Controls.Add(Me.chkAllDay)
        Me.PanelWeekly.Controls.Add(Me.Label3)
        Me.PanelWeekly.Controls.Add(Me.chkThrusday)
        Me.PanelWeekly.Controls.Add(Me.chkSunday)
        Me.PanelWeekly.Controls.Add(Me.chkWednesday)
        Me.PanelWeekly.Controls.Add(Me.chkSaturday)
        Me.PanelWeekly.Controls.Add(Me.chkTueday)
        Me.PanelWeekly.Controls.Add(Me.chkFriday)
        Me.PanelWeekly.Controls.Add(Me.chkMonday)
        Me.PanelWeekly.Location = New System.Drawing.Point(25, 48)
        Me.PanelWeekly.Name = "PanelWeekly"
        Me.PanelWeekly.Size = New System.Drawing.Size(536, 124)
        Me.PanelWeekly.TabIndex = 21
        '
        'chkAllDay
        '
        Me.chkAllDay.AutoSize = True
        Me.chkAllDay.Location = New System.Drawing.Point(141, 10)
        Me.chkAllDay.Name = "chkAllDay"
        Me.chkAllDay.Size = New System.Drawing.Size(45, 17)
        Me.chkAllDay.TabIndex = 17
        Me.chkAllDay.Text = "ALL"
        Me.chkAllDay.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Select the option below :"
        '
        'chkThrusday
        '
        Me.chkThrusday.AutoSize = True
        Me.chkThrusday.Location = New System.Drawing.Point(262, 34)
        Me.chkThrusday.Name = "chkThrusday"
        Me.chkThrusday.Size = New System.Drawing.Size(70, 17)
        Me.chkThrusday.TabIndex = 10
        Me.chkThrusday.Text = "Thursday"
        Me.chkThrusday.UseVisualStyleBackColor = True
        '
        'chkSunday
        '
        Me.chkSunday.AutoSize = True
        Me.chkSunday.Location = New System.Drawing.Point(173, 57)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(62, 17)
        Me.chkSunday.TabIndex = 8
        Me.chkSunday.Text = "Sunday"
        Me.chkSunday.UseVisualStyleBackColor = True
        '
        'chkWednesday
        '
        Me.chkWednesday.AutoSize = True
        Me.chkWednesday.Location = New System.Drawing.Point(173, 34)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(83, 17)
        Me.chkWednesday.TabIndex = 7
        Me.chkWednesday.Text = "Wednesday"
        Me.chkWednesday.UseVisualStyleBackColor = True
        '
        'chkSaturday
        '
        Me.chkSaturday.AutoSize = True
        Me.chkSaturday.Location = New System.Drawing.Point(93, 57)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(68, 17)
        Me.chkSaturday.TabIndex = 5
        Me.chkSaturday.Text = "Saturday"
        Me.chkSaturday.UseVisualStyleBackColor = True
        '
        'chkTueday
        '
        Me.chkTueday.AutoSize = True
        Me.chkTueday.Location = New System.Drawing.Point(93, 34)
        Me.chkTueday.Name = "chkTueday"
        Me.chkTueday.Size = New System.Drawing.Size(67, 17)
        Me.chkTueday.TabIndex = 4
        Me.chkTueday.Text = "Tuesday"
        Me.chkTueday.UseVisualStyleBackColor = True
        '
        'chkFriday
        '
        Me.chkFriday.AutoSize = True
        Me.chkFriday.Location = New System.Drawing.Point(14, 57)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(54, 17)
        Me.chkFriday.TabIndex = 1
        Me.chkFriday.Text = "Friday"
        Me.chkFriday.UseVisualStyleBackColor = True
        '
        'chkMonday
        '
        Me.chkMonday.AutoSize = True
        Me.chkMonday.Location = New System.Drawing.Point(14, 34)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(64, 17)
        Me.chkMonday.TabIndex = 0
        Me.chkMonday.Text = "Monday"
        Me.chkMonday.UseVisualStyleBackColor = True
        '
        'PanelMonthly
        '
        Me.PanelMonthly.Controls.Add(Me.chkALLMonth)
        Me.PanelMonthly.Controls.Add(Me.cboDay)
        Me.PanelMonthly.Controls.Add(Me.Label7)
        Me.PanelMonthly.Controls.Add(Me.Label8)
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
        Me.PanelMonthly.Location = New System.Drawing.Point(26, 48)
        Me.PanelMonthly.Name = "PanelMonthly"
        Me.PanelMonthly.Size = New System.Drawing.Size(536, 124)
        Me.PanelMonthly.TabIndex = 26
        '
        'chkALLMonth
        '
        Me.chkALLMonth.AutoSize = True
        Me.chkALLMonth.Location = New System.Drawing.Point(149, 11)
        Me.chkALLMonth.Name = "chkALLMonth"
        Me.chkALLMonth.Size = New System.Drawing.Size(45, 17)
        Me.chkALLMonth.TabIndex = 16
        Me.chkALLMonth.Text = "ALL"
        Me.chkALLMonth.UseVisualStyleBackColor = True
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
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Select the month below :"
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
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox14)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(776, 310)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "FTP"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label19)
        Me.GroupBox14.Controls.Add(Me.btnTestRemoteServer)
        Me.GroupBox14.Controls.Add(Me.txtFTPLoginPass)
        Me.GroupBox14.Controls.Add(Me.Label40)
        Me.GroupBox14.Controls.Add(Me.txtFTPLoginID)
        Me.GroupBox14.Controls.Add(Me.Label41)
        Me.GroupBox14.Controls.Add(Me.chkEnableFTP)
        Me.GroupBox14.Controls.Add(Me.txtFtpServer)
        Me.GroupBox14.Controls.Add(Me.Label42)
        Me.GroupBox14.Location = New System.Drawing.Point(15, 15)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(609, 205)
        Me.GroupBox14.TabIndex = 11
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "FTP SERVER"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(138, 61)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(161, 13)
        Me.Label19.TabIndex = 10
        Me.Label19.Text = "Sample :  ftp://abc.com/backup"
        '
        'btnTestRemoteServer
        '
        Me.btnTestRemoteServer.Location = New System.Drawing.Point(141, 162)
        Me.btnTestRemoteServer.Name = "btnTestRemoteServer"
        Me.btnTestRemoteServer.Size = New System.Drawing.Size(105, 23)
        Me.btnTestRemoteServer.TabIndex = 9
        Me.btnTestRemoteServer.Text = "Test Connection"
        Me.btnTestRemoteServer.UseVisualStyleBackColor = True
        '
        'txtFTPLoginPass
        '
        Me.txtFTPLoginPass.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPLoginPass.ForeColor = System.Drawing.Color.Firebrick
        Me.txtFTPLoginPass.Location = New System.Drawing.Point(140, 103)
        Me.txtFTPLoginPass.MaxLength = 50
        Me.txtFTPLoginPass.Name = "txtFTPLoginPass"
        Me.txtFTPLoginPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTPLoginPass.Size = New System.Drawing.Size(244, 20)
        Me.txtFTPLoginPass.TabIndex = 6
        Me.txtFTPLoginPass.UseSystemPasswordChar = True
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.Blue
        Me.Label40.Location = New System.Drawing.Point(20, 107)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(69, 14)
        Me.Label40.TabIndex = 5
        Me.Label40.Text = "Password :"
        '
        'txtFTPLoginID
        '
        Me.txtFTPLoginID.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFTPLoginID.ForeColor = System.Drawing.Color.Firebrick
        Me.txtFTPLoginID.Location = New System.Drawing.Point(140, 77)
        Me.txtFTPLoginID.MaxLength = 50
        Me.txtFTPLoginID.Name = "txtFTPLoginID"
        Me.txtFTPLoginID.Size = New System.Drawing.Size(244, 20)
        Me.txtFTPLoginID.TabIndex = 4
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Blue
        Me.Label41.Location = New System.Drawing.Point(20, 81)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(70, 14)
        Me.Label41.TabIndex = 3
        Me.Label41.Text = "Username :"
        '
        'chkEnableFTP
        '
        Me.chkEnableFTP.AutoSize = True
        Me.chkEnableFTP.Location = New System.Drawing.Point(21, 19)
        Me.chkEnableFTP.Name = "chkEnableFTP"
        Me.chkEnableFTP.Size = New System.Drawing.Size(241, 17)
        Me.chkEnableFTP.TabIndex = 2
        Me.chkEnableFTP.Text = "Enable FTP Transfer during schedule backup"
        Me.chkEnableFTP.UseVisualStyleBackColor = True
        '
        'txtFtpServer
        '
        Me.txtFtpServer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFtpServer.ForeColor = System.Drawing.Color.Firebrick
        Me.txtFtpServer.Location = New System.Drawing.Point(141, 40)
        Me.txtFtpServer.MaxLength = 50
        Me.txtFtpServer.Name = "txtFtpServer"
        Me.txtFtpServer.Size = New System.Drawing.Size(244, 20)
        Me.txtFtpServer.TabIndex = 1
        Me.txtFtpServer.Text = "ftp://ftp.example.com/folder_here/"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.Firebrick
        Me.Label42.Location = New System.Drawing.Point(18, 44)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(80, 14)
        Me.Label42.TabIndex = 0
        Me.Label42.Text = "Server / URL :"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(776, 310)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Other"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Button6)
        Me.GroupBox7.Controls.Add(Me.Label15)
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.cboDateTo)
        Me.GroupBox7.Controls.Add(Me.cboDateFrom)
        Me.GroupBox7.Location = New System.Drawing.Point(10, 214)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(614, 69)
        Me.GroupBox7.TabIndex = 24
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Delete Transaction"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(344, 21)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(133, 23)
        Me.Button6.TabIndex = 9
        Me.Button6.Text = "Delete Now"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 27)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(62, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Date From :"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(186, 27)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(16, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "to"
        '
        'cboDateTo
        '
        Me.cboDateTo.CustomFormat = "dd-MM-yyyy"
        Me.cboDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.cboDateTo.Location = New System.Drawing.Point(207, 24)
        Me.cboDateTo.Name = "cboDateTo"
        Me.cboDateTo.Size = New System.Drawing.Size(94, 20)
        Me.cboDateTo.TabIndex = 1
        '
        'cboDateFrom
        '
        Me.cboDateFrom.CustomFormat = "dd-MM-yyyy"
        Me.cboDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.cboDateFrom.Location = New System.Drawing.Point(83, 24)
        Me.cboDateFrom.Name = "cboDateFrom"
        Me.cboDateFrom.Size = New System.Drawing.Size(94, 20)
        Me.cboDateFrom.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Controls.Add(Me.txtEventEntryExitClear)
        Me.GroupBox6.Controls.Add(Me.chkEventEntryExitClear)
        Me.GroupBox6.Location = New System.Drawing.Point(10, 63)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(614, 44)
        Me.GroupBox6.TabIndex = 23
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Entry && Exit Data"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(241, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "days"
        '
        'txtEventEntryExitClear
        '
        Me.txtEventEntryExitClear.Location = New System.Drawing.Point(174, 18)
        Me.txtEventEntryExitClear.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtEventEntryExitClear.Minimum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.txtEventEntryExitClear.Name = "txtEventEntryExitClear"
        Me.txtEventEntryExitClear.Size = New System.Drawing.Size(61, 20)
        Me.txtEventEntryExitClear.TabIndex = 2
        Me.txtEventEntryExitClear.Value = New Decimal(New Integer() {360, 0, 0, 0})
        '
        'chkEventEntryExitClear
        '
        Me.chkEventEntryExitClear.AutoSize = True
        Me.chkEventEntryExitClear.Location = New System.Drawing.Point(6, 19)
        Me.chkEventEntryExitClear.Name = "chkEventEntryExitClear"
        Me.chkEventEntryExitClear.Size = New System.Drawing.Size(124, 17)
        Me.chkEventEntryExitClear.TabIndex = 1
        Me.chkEventEntryExitClear.Text = "Keep transaction for "
        Me.chkEventEntryExitClear.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnReduceLog)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.txtReduceLog)
        Me.GroupBox5.Controls.Add(Me.chkReduceLog)
        Me.GroupBox5.Location = New System.Drawing.Point(10, 165)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(614, 44)
        Me.GroupBox5.TabIndex = 22
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "SQL DB Log"
        '
        'btnReduceLog
        '
        Me.btnReduceLog.Location = New System.Drawing.Point(344, 15)
        Me.btnReduceLog.Name = "btnReduceLog"
        Me.btnReduceLog.Size = New System.Drawing.Size(133, 23)
        Me.btnReduceLog.TabIndex = 8
        Me.btnReduceLog.Text = "Reduce Log Now"
        Me.btnReduceLog.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(241, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "days"
        '
        'txtReduceLog
        '
        Me.txtReduceLog.Location = New System.Drawing.Point(174, 18)
        Me.txtReduceLog.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtReduceLog.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.txtReduceLog.Name = "txtReduceLog"
        Me.txtReduceLog.Size = New System.Drawing.Size(61, 20)
        Me.txtReduceLog.TabIndex = 2
        Me.txtReduceLog.Value = New Decimal(New Integer() {360, 0, 0, 0})
        '
        'chkReduceLog
        '
        Me.chkReduceLog.AutoSize = True
        Me.chkReduceLog.Location = New System.Drawing.Point(6, 19)
        Me.chkReduceLog.Name = "chkReduceLog"
        Me.chkReduceLog.Size = New System.Drawing.Size(132, 17)
        Me.chkReduceLog.TabIndex = 1
        Me.chkReduceLog.Text = "Auto reduce sql log for"
        Me.chkReduceLog.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.txtAuditTrialClear)
        Me.GroupBox4.Controls.Add(Me.chkAuditTrialClear)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 115)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(614, 44)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Audit Trial"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(241, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "days"
        '
        'txtAuditTrialClear
        '
        Me.txtAuditTrialClear.Location = New System.Drawing.Point(174, 18)
        Me.txtAuditTrialClear.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtAuditTrialClear.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.txtAuditTrialClear.Name = "txtAuditTrialClear"
        Me.txtAuditTrialClear.Size = New System.Drawing.Size(61, 20)
        Me.txtAuditTrialClear.TabIndex = 2
        Me.txtAuditTrialClear.Value = New Decimal(New Integer() {360, 0, 0, 0})
        '
        'chkAuditTrialClear
        '
        Me.chkAuditTrialClear.AutoSize = True
        Me.chkAuditTrialClear.Location = New System.Drawing.Point(6, 19)
        Me.chkAuditTrialClear.Name = "chkAuditTrialClear"
        Me.chkAuditTrialClear.Size = New System.Drawing.Size(144, 17)
        Me.chkAuditTrialClear.TabIndex = 1
        Me.chkAuditTrialClear.Text = "Keep audit trial record for"
        Me.chkAuditTrialClear.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtEventGeneralClear)
        Me.GroupBox2.Controls.Add(Me.chkEventGeneralClear)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(614, 44)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Event Data (General Event)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(241, 25)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "days"
        '
        'txtEventGeneralClear
        '
        Me.txtEventGeneralClear.Location = New System.Drawing.Point(174, 18)
        Me.txtEventGeneralClear.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtEventGeneralClear.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.txtEventGeneralClear.Name = "txtEventGeneralClear"
        Me.txtEventGeneralClear.Size = New System.Drawing.Size(61, 20)
        Me.txtEventGeneralClear.TabIndex = 2
        Me.txtEventGeneralClear.Value = New Decimal(New Integer() {360, 0, 0, 0})
        '
        'chkEventGeneralClear
        '
        Me.chkEventGeneralClear.AutoSize = True
        Me.chkEventGeneralClear.Location = New System.Drawing.Point(6, 19)
        Me.chkEventGeneralClear.Name = "chkEventGeneralClear"
        Me.chkEventGeneralClear.Size = New System.Drawing.Size(124, 17)
        Me.chkEventGeneralClear.TabIndex = 1
        Me.chkEventGeneralClear.Text = "Keep transaction for "
        Me.chkEventGeneralClear.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox8)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(776, 310)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Database Restore "
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label17)
        Me.GroupBox8.Controls.Add(Me.btnRestoreNow)
        Me.GroupBox8.Controls.Add(Me.btnBrowseFile)
        Me.GroupBox8.Controls.Add(Me.txtLocationRestore)
        Me.GroupBox8.Controls.Add(Me.Label18)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 15)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(614, 112)
        Me.GroupBox8.TabIndex = 20
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Browse and select the file to restore"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label17.Location = New System.Drawing.Point(10, 26)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(476, 13)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "* Make sure you stop Transaction Server Service and IIS Web Server before perform" & _
            " Data Restore."
        '
        'btnRestoreNow
        '
        Me.btnRestoreNow.Location = New System.Drawing.Point(479, 55)
        Me.btnRestoreNow.Name = "btnRestoreNow"
        Me.btnRestoreNow.Size = New System.Drawing.Size(97, 23)
        Me.btnRestoreNow.TabIndex = 7
        Me.btnRestoreNow.Text = "Restore Now"
        Me.btnRestoreNow.UseVisualStyleBackColor = True
        '
        'btnBrowseFile
        '
        Me.btnBrowseFile.Location = New System.Drawing.Point(449, 55)
        Me.btnBrowseFile.Name = "btnBrowseFile"
        Me.btnBrowseFile.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowseFile.TabIndex = 5
        Me.btnBrowseFile.Text = "..."
        Me.btnBrowseFile.UseVisualStyleBackColor = True
        '
        'txtLocationRestore
        '
        Me.txtLocationRestore.Location = New System.Drawing.Point(90, 57)
        Me.txtLocationRestore.Name = "txtLocationRestore"
        Me.txtLocationRestore.Size = New System.Drawing.Size(357, 20)
        Me.txtLocationRestore.TabIndex = 4
        Me.txtLocationRestore.Text = "C:\"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(10, 60)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(74, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "File Directory :"
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = CType(resources.GetObject("PictureBox1.ErrorImage"), System.Drawing.Image)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(9, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(61, 53)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(75, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Options"
        '
        'Button4
        '
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(312, 403)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(105, 23)
        Me.Button4.TabIndex = 22
        Me.Button4.Text = "Cancel"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.Location = New System.Drawing.Point(201, 403)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(105, 23)
        Me.Button5.TabIndex = 21
        Me.Button5.Text = "Save"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(370, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 16)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Database Size :"
        '
        'lblDBSize
        '
        Me.lblDBSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblDBSize.ForeColor = System.Drawing.Color.White
        Me.lblDBSize.Location = New System.Drawing.Point(471, 22)
        Me.lblDBSize.Name = "lblDBSize"
        Me.lblDBSize.Size = New System.Drawing.Size(100, 18)
        Me.lblDBSize.TabIndex = 24
        Me.lblDBSize.Text = "0 MB"
        '
        'lblDBLogZie
        '
        Me.lblDBLogZie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblDBLogZie.ForeColor = System.Drawing.Color.White
        Me.lblDBLogZie.Location = New System.Drawing.Point(471, 40)
        Me.lblDBLogZie.Name = "lblDBLogZie"
        Me.lblDBLogZie.Size = New System.Drawing.Size(49, 19)
        Me.lblDBLogZie.TabIndex = 26
        Me.lblDBLogZie.Text = "0 MB"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(371, 39)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 17)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Log Size     :"
        '
        'dlgFolder
        '
        Me.dlgFolder.Filter = "Backup file (*.bak)|*.bak|All files (*.*)|*.*"
        Me.dlgFolder.InitialDirectory = "C:\"
        Me.dlgFolder.Multiselect = True
        Me.dlgFolder.Title = "Database Restore"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.DimGray
        Me.Label20.Location = New System.Drawing.Point(79, 39)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(98, 16)
        Me.Label20.TabIndex = 27
        Me.Label20.Text = "Database Info "
        '
        'lblSqlServer
        '
        Me.lblSqlServer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSqlServer.ForeColor = System.Drawing.Color.Black
        Me.lblSqlServer.Location = New System.Drawing.Point(189, 22)
        Me.lblSqlServer.Name = "lblSqlServer"
        Me.lblSqlServer.Size = New System.Drawing.Size(184, 19)
        Me.lblSqlServer.TabIndex = 29
        Me.lblSqlServer.Text = "SQL Server"
        '
        'lblSqlserverver
        '
        Me.lblSqlserverver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSqlserverver.ForeColor = System.Drawing.Color.White
        Me.lblSqlserverver.Location = New System.Drawing.Point(189, 41)
        Me.lblSqlserverver.Name = "lblSqlserverver"
        Me.lblSqlserverver.Size = New System.Drawing.Size(184, 18)
        Me.lblSqlserverver.TabIndex = 31
        Me.lblSqlserverver.Text = "(Microsoft SQL Server 2005)"
        '
        'FrmDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ClientSize = New System.Drawing.Size(808, 435)
        Me.Controls.Add(Me.lblSqlserverver)
        Me.Controls.Add(Me.lblSqlServer)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.lblDBLogZie)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.lblDBSize)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Maintenance"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelWeekly.ResumeLayout(False)
        Me.PanelWeekly.PerformLayout()
        Me.PanelMonthly.ResumeLayout(False)
        Me.PanelMonthly.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.txtEventEntryExitClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.txtReduceLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.txtAuditTrialClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.txtEventGeneralClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnBackupNow As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkScheduleBackup As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowseDir As System.Windows.Forms.Button
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents chkDaily As System.Windows.Forms.RadioButton
    Friend WithEvents chkWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents PanelWeekly As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkThrusday As System.Windows.Forms.CheckBox
    Friend WithEvents chkSunday As System.Windows.Forms.CheckBox
    Friend WithEvents chkWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents chkTueday As System.Windows.Forms.CheckBox
    Friend WithEvents chkFriday As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonday As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboMinute As System.Windows.Forms.ComboBox
    Friend WithEvents cboHour As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelMonthly As System.Windows.Forms.Panel
    Friend WithEvents cboDay As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkMonth12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonth1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTestRemoteServer As System.Windows.Forms.Button
    Friend WithEvents txtFTPLoginPass As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txtFTPLoginID As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents chkEnableFTP As System.Windows.Forms.CheckBox
    Friend WithEvents txtFtpServer As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtEventGeneralClear As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkEventGeneralClear As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtAuditTrialClear As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAuditTrialClear As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtReduceLog As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkReduceLog As System.Windows.Forms.CheckBox
    Friend WithEvents btnReduceLog As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtEventEntryExitClear As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkEventEntryExitClear As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblDBSize As System.Windows.Forms.Label
    Friend WithEvents lblDBLogZie As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents dlgFolder As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cboDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnRestoreNow As System.Windows.Forms.Button
    Friend WithEvents btnBrowseFile As System.Windows.Forms.Button
    Friend WithEvents txtLocationRestore As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents chkALLMonth As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllDay As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblSqlServer As System.Windows.Forms.Label
    Friend WithEvents lblSqlserverver As System.Windows.Forms.Label
End Class
