<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preferences))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.txtEmail5 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtEmail4 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtEmail3 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtEmail2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtEmail1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkSendEmail = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkSMTPSSL = New System.Windows.Forms.CheckBox
        Me.txtSMTPPort = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtSmtpPass = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSmtpUserName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkSMTPAuthentication = New System.Windows.Forms.CheckBox
        Me.txtSMTPServer = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.txtPhone5 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtPhone4 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtPhone3 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtPhone2 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtPhone1 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.chkSendSMS = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cboComPort = New System.Windows.Forms.NumericUpDown
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtSIMPinNo = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtSIMPhoneNo = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtSMSServiceCenter = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.cboInstances = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtLoginPass2 = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtLoginID2 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.cboCCTVServer = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.chkAutoDeleteCard = New System.Windows.Forms.CheckBox
        Me.chkGuardTour = New System.Windows.Forms.CheckBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkFVMS = New System.Windows.Forms.CheckBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cboInstances2 = New System.Windows.Forms.ComboBox
        Me.btnTestFVMS = New System.Windows.Forms.Button
        Me.txtFVMSLoginPass = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtFVMSLoginID = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.btnsync = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.chkAutoStart = New System.Windows.Forms.CheckBox
        Me.txtCCTVIP = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.txtCCTVPort = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.txtRestartDelay = New System.Windows.Forms.NumericUpDown
        Me.cboRestartMinute = New System.Windows.Forms.ComboBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.cboRestartHour = New System.Windows.Forms.ComboBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.chkRestartTS = New System.Windows.Forms.CheckBox
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.btnExport = New System.Windows.Forms.Button
        Me.EndDate = New System.Windows.Forms.DateTimePicker
        Me.Label30 = New System.Windows.Forms.Label
        Me.StartDate = New System.Windows.Forms.DateTimePicker
        Me.Label31 = New System.Windows.Forms.Label
        Me.chkLogTA = New System.Windows.Forms.CheckBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.txtPathTALog = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.Label39 = New System.Windows.Forms.Label
        Me.txtDateTimeSync = New System.Windows.Forms.NumericUpDown
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.cboComPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        CType(Me.txtRestartDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.txtDateTimeSync, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(7, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(737, 421)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(729, 395)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Email Notification"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.txtEmail5)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtEmail4)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtEmail3)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtEmail2)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtEmail1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.chkSendEmail)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 157)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(609, 207)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Email Account"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(359, 15)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(120, 23)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Test Sending Email"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtEmail5
        '
        Me.txtEmail5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail5.ForeColor = System.Drawing.Color.Firebrick
        Me.txtEmail5.Location = New System.Drawing.Point(100, 146)
        Me.txtEmail5.Name = "txtEmail5"
        Me.txtEmail5.Size = New System.Drawing.Size(244, 20)
        Me.txtEmail5.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(18, 150)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 14)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Email 5 :"
        '
        'txtEmail4
        '
        Me.txtEmail4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail4.ForeColor = System.Drawing.Color.Firebrick
        Me.txtEmail4.Location = New System.Drawing.Point(100, 120)
        Me.txtEmail4.Name = "txtEmail4"
        Me.txtEmail4.Size = New System.Drawing.Size(244, 20)
        Me.txtEmail4.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Blue
        Me.Label7.Location = New System.Drawing.Point(18, 124)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 14)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Email 4 :"
        '
        'txtEmail3
        '
        Me.txtEmail3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail3.ForeColor = System.Drawing.Color.Firebrick
        Me.txtEmail3.Location = New System.Drawing.Point(100, 94)
        Me.txtEmail3.Name = "txtEmail3"
        Me.txtEmail3.Size = New System.Drawing.Size(244, 20)
        Me.txtEmail3.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(18, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 14)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Email 3 :"
        '
        'txtEmail2
        '
        Me.txtEmail2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail2.ForeColor = System.Drawing.Color.Firebrick
        Me.txtEmail2.Location = New System.Drawing.Point(100, 68)
        Me.txtEmail2.Name = "txtEmail2"
        Me.txtEmail2.Size = New System.Drawing.Size(244, 20)
        Me.txtEmail2.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(18, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 14)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Email 2 :"
        '
        'txtEmail1
        '
        Me.txtEmail1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail1.ForeColor = System.Drawing.Color.Firebrick
        Me.txtEmail1.Location = New System.Drawing.Point(100, 42)
        Me.txtEmail1.Name = "txtEmail1"
        Me.txtEmail1.Size = New System.Drawing.Size(244, 20)
        Me.txtEmail1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(18, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 14)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Email 1 :"
        '
        'chkSendEmail
        '
        Me.chkSendEmail.AutoSize = True
        Me.chkSendEmail.Checked = True
        Me.chkSendEmail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSendEmail.Location = New System.Drawing.Point(21, 19)
        Me.chkSendEmail.Name = "chkSendEmail"
        Me.chkSendEmail.Size = New System.Drawing.Size(316, 17)
        Me.chkSendEmail.TabIndex = 3
        Me.chkSendEmail.Text = "Send email to below receipient(s) when alarm event detected."
        Me.chkSendEmail.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkSMTPSSL)
        Me.GroupBox1.Controls.Add(Me.txtSMTPPort)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.txtSmtpPass)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtSmtpUserName)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.chkSMTPAuthentication)
        Me.GroupBox1.Controls.Add(Me.txtSMTPServer)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(609, 145)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Setting"
        '
        'chkSMTPSSL
        '
        Me.chkSMTPSSL.AutoSize = True
        Me.chkSMTPSSL.Checked = True
        Me.chkSMTPSSL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSMTPSSL.Location = New System.Drawing.Point(188, 70)
        Me.chkSMTPSSL.Name = "chkSMTPSSL"
        Me.chkSMTPSSL.Size = New System.Drawing.Size(82, 17)
        Me.chkSMTPSSL.TabIndex = 9
        Me.chkSMTPSSL.Text = "Enable SSL"
        Me.chkSMTPSSL.UseVisualStyleBackColor = True
        '
        'txtSMTPPort
        '
        Me.txtSMTPPort.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSMTPPort.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSMTPPort.Location = New System.Drawing.Point(105, 44)
        Me.txtSMTPPort.Name = "txtSMTPPort"
        Me.txtSMTPPort.Size = New System.Drawing.Size(244, 20)
        Me.txtSMTPPort.TabIndex = 8
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Firebrick
        Me.Label22.Location = New System.Drawing.Point(18, 48)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(89, 14)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "Outgoing Port :"
        '
        'txtSmtpPass
        '
        Me.txtSmtpPass.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSmtpPass.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSmtpPass.Location = New System.Drawing.Point(100, 119)
        Me.txtSmtpPass.Name = "txtSmtpPass"
        Me.txtSmtpPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSmtpPass.Size = New System.Drawing.Size(244, 20)
        Me.txtSmtpPass.TabIndex = 6
        Me.txtSmtpPass.UseSystemPasswordChar = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(18, 123)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 14)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Password :"
        '
        'txtSmtpUserName
        '
        Me.txtSmtpUserName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSmtpUserName.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSmtpUserName.Location = New System.Drawing.Point(100, 93)
        Me.txtSmtpUserName.Name = "txtSmtpUserName"
        Me.txtSmtpUserName.Size = New System.Drawing.Size(244, 20)
        Me.txtSmtpUserName.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(18, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 14)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Username :"
        '
        'chkSMTPAuthentication
        '
        Me.chkSMTPAuthentication.AutoSize = True
        Me.chkSMTPAuthentication.Checked = True
        Me.chkSMTPAuthentication.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSMTPAuthentication.Location = New System.Drawing.Point(21, 70)
        Me.chkSMTPAuthentication.Name = "chkSMTPAuthentication"
        Me.chkSMTPAuthentication.Size = New System.Drawing.Size(143, 17)
        Me.chkSMTPAuthentication.TabIndex = 2
        Me.chkSMTPAuthentication.Text = "Authentication  Required"
        Me.chkSMTPAuthentication.UseVisualStyleBackColor = True
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSMTPServer.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSMTPServer.Location = New System.Drawing.Point(105, 20)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.Size = New System.Drawing.Size(244, 20)
        Me.txtSMTPServer.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Firebrick
        Me.Label4.Location = New System.Drawing.Point(18, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 14)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "SMTP Server :"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(729, 395)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "SMS Notification"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.txtPhone5)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtPhone4)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtPhone3)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtPhone2)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtPhone1)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.chkSendSMS)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 157)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(609, 207)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "SMS Account"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(389, 16)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(120, 23)
        Me.Button5.TabIndex = 16
        Me.Button5.Text = "Test Sending SMS"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'txtPhone5
        '
        Me.txtPhone5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhone5.ForeColor = System.Drawing.Color.Firebrick
        Me.txtPhone5.Location = New System.Drawing.Point(100, 146)
        Me.txtPhone5.Name = "txtPhone5"
        Me.txtPhone5.Size = New System.Drawing.Size(244, 20)
        Me.txtPhone5.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(18, 150)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 14)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Phone No 5 :"
        '
        'txtPhone4
        '
        Me.txtPhone4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhone4.ForeColor = System.Drawing.Color.Firebrick
        Me.txtPhone4.Location = New System.Drawing.Point(100, 120)
        Me.txtPhone4.Name = "txtPhone4"
        Me.txtPhone4.Size = New System.Drawing.Size(244, 20)
        Me.txtPhone4.TabIndex = 12
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(18, 124)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 14)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Phone No 4 :"
        '
        'txtPhone3
        '
        Me.txtPhone3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhone3.ForeColor = System.Drawing.Color.Firebrick
        Me.txtPhone3.Location = New System.Drawing.Point(100, 94)
        Me.txtPhone3.Name = "txtPhone3"
        Me.txtPhone3.Size = New System.Drawing.Size(244, 20)
        Me.txtPhone3.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(18, 98)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 14)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Phone No 3 :"
        '
        'txtPhone2
        '
        Me.txtPhone2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhone2.ForeColor = System.Drawing.Color.Firebrick
        Me.txtPhone2.Location = New System.Drawing.Point(100, 68)
        Me.txtPhone2.Name = "txtPhone2"
        Me.txtPhone2.Size = New System.Drawing.Size(244, 20)
        Me.txtPhone2.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(18, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 14)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Phone No 2 :"
        '
        'txtPhone1
        '
        Me.txtPhone1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhone1.ForeColor = System.Drawing.Color.Firebrick
        Me.txtPhone1.Location = New System.Drawing.Point(100, 42)
        Me.txtPhone1.Name = "txtPhone1"
        Me.txtPhone1.Size = New System.Drawing.Size(244, 20)
        Me.txtPhone1.TabIndex = 6
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(18, 46)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(74, 14)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "Phone No 1 :"
        '
        'chkSendSMS
        '
        Me.chkSendSMS.AutoSize = True
        Me.chkSendSMS.Checked = True
        Me.chkSendSMS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSendSMS.Location = New System.Drawing.Point(21, 19)
        Me.chkSendSMS.Name = "chkSendSMS"
        Me.chkSendSMS.Size = New System.Drawing.Size(315, 17)
        Me.chkSendSMS.TabIndex = 3
        Me.chkSendSMS.Text = "Send SMS to below receipient(s) when alarm event detected."
        Me.chkSendSMS.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboComPort)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.txtSIMPinNo)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.txtSIMPhoneNo)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.txtSMSServiceCenter)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(609, 145)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Setting"
        '
        'cboComPort
        '
        Me.cboComPort.Location = New System.Drawing.Point(123, 100)
        Me.cboComPort.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.cboComPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cboComPort.Name = "cboComPort"
        Me.cboComPort.Size = New System.Drawing.Size(64, 20)
        Me.cboComPort.TabIndex = 7
        Me.cboComPort.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Firebrick
        Me.Label17.Location = New System.Drawing.Point(18, 102)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(76, 14)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "Comm Port :"
        '
        'txtSIMPinNo
        '
        Me.txtSIMPinNo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIMPinNo.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSIMPinNo.Location = New System.Drawing.Point(123, 72)
        Me.txtSIMPinNo.Name = "txtSIMPinNo"
        Me.txtSIMPinNo.Size = New System.Drawing.Size(244, 20)
        Me.txtSIMPinNo.TabIndex = 5
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Firebrick
        Me.Label15.Location = New System.Drawing.Point(18, 76)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(47, 14)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "PIN No :"
        '
        'txtSIMPhoneNo
        '
        Me.txtSIMPhoneNo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIMPhoneNo.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSIMPhoneNo.Location = New System.Drawing.Point(123, 46)
        Me.txtSIMPhoneNo.Name = "txtSIMPhoneNo"
        Me.txtSIMPhoneNo.Size = New System.Drawing.Size(244, 20)
        Me.txtSIMPhoneNo.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Firebrick
        Me.Label14.Location = New System.Drawing.Point(18, 50)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 14)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Phone No :"
        '
        'txtSMSServiceCenter
        '
        Me.txtSMSServiceCenter.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSMSServiceCenter.ForeColor = System.Drawing.Color.Firebrick
        Me.txtSMSServiceCenter.Location = New System.Drawing.Point(123, 20)
        Me.txtSMSServiceCenter.Name = "txtSMSServiceCenter"
        Me.txtSMSServiceCenter.Size = New System.Drawing.Size(244, 20)
        Me.txtSMSServiceCenter.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Firebrick
        Me.Label16.Location = New System.Drawing.Point(18, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(95, 14)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Service Center :"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox7)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(729, 395)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "System Setting"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cboInstances)
        Me.GroupBox7.Controls.Add(Me.Button1)
        Me.GroupBox7.Controls.Add(Me.txtLoginPass2)
        Me.GroupBox7.Controls.Add(Me.Label19)
        Me.GroupBox7.Controls.Add(Me.txtLoginID2)
        Me.GroupBox7.Controls.Add(Me.Label20)
        Me.GroupBox7.Controls.Add(Me.Label21)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 162)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(609, 131)
        Me.GroupBox7.TabIndex = 15
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Door Access Database Connection"
        '
        'cboInstances
        '
        Me.cboInstances.FormattingEnabled = True
        Me.cboInstances.Items.AddRange(New Object() {"Milestone", "NUUO", "Digifort", "eDexter", ""})
        Me.cboInstances.Location = New System.Drawing.Point(140, 17)
        Me.cboInstances.Name = "cboInstances"
        Me.cboInstances.Size = New System.Drawing.Size(234, 21)
        Me.cboInstances.TabIndex = 6
        Me.cboInstances.Text = ".\SQLEXPRESS"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(140, 101)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(105, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Test Connection"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtLoginPass2
        '
        Me.txtLoginPass2.Location = New System.Drawing.Point(140, 71)
        Me.txtLoginPass2.Name = "txtLoginPass2"
        Me.txtLoginPass2.Size = New System.Drawing.Size(234, 20)
        Me.txtLoginPass2.TabIndex = 5
        Me.txtLoginPass2.UseSystemPasswordChar = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(15, 74)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(59, 13)
        Me.Label19.TabIndex = 4
        Me.Label19.Text = "Password :"
        '
        'txtLoginID2
        '
        Me.txtLoginID2.Location = New System.Drawing.Point(140, 46)
        Me.txtLoginID2.Name = "txtLoginID2"
        Me.txtLoginID2.Size = New System.Drawing.Size(234, 20)
        Me.txtLoginID2.TabIndex = 3
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(15, 49)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(53, 13)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Login ID :"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(15, 25)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(119, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Server Instance Name :"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cboCCTVServer)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 87)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(609, 68)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "CCTV && Video Integration"
        Me.GroupBox6.Visible = False
        '
        'cboCCTVServer
        '
        Me.cboCCTVServer.FormattingEnabled = True
        Me.cboCCTVServer.Items.AddRange(New Object() {"Milestone", "NUUO", "Digifort", "eDexter"})
        Me.cboCCTVServer.Location = New System.Drawing.Point(149, 25)
        Me.cboCCTVServer.Name = "cboCCTVServer"
        Me.cboCCTVServer.Size = New System.Drawing.Size(131, 21)
        Me.cboCCTVServer.TabIndex = 2
        Me.cboCCTVServer.Text = "Milestone"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Firebrick
        Me.Label18.Location = New System.Drawing.Point(18, 28)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(115, 14)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Video Server Type :"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtDateTimeSync)
        Me.GroupBox5.Controls.Add(Me.Label39)
        Me.GroupBox5.Controls.Add(Me.chkAutoDeleteCard)
        Me.GroupBox5.Controls.Add(Me.chkGuardTour)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(609, 75)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Setting"
        '
        'chkAutoDeleteCard
        '
        Me.chkAutoDeleteCard.AutoSize = True
        Me.chkAutoDeleteCard.Checked = True
        Me.chkAutoDeleteCard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoDeleteCard.Location = New System.Drawing.Point(206, 21)
        Me.chkAutoDeleteCard.Name = "chkAutoDeleteCard"
        Me.chkAutoDeleteCard.Size = New System.Drawing.Size(174, 17)
        Me.chkAutoDeleteCard.TabIndex = 3
        Me.chkAutoDeleteCard.Text = "Enable Auto Delete Visitor Card"
        Me.chkAutoDeleteCard.UseVisualStyleBackColor = True
        '
        'chkGuardTour
        '
        Me.chkGuardTour.AutoSize = True
        Me.chkGuardTour.Checked = True
        Me.chkGuardTour.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGuardTour.Location = New System.Drawing.Point(21, 22)
        Me.chkGuardTour.Name = "chkGuardTour"
        Me.chkGuardTour.Size = New System.Drawing.Size(146, 17)
        Me.chkGuardTour.TabIndex = 2
        Me.chkGuardTour.Text = "Enable Guard Tour Mode"
        Me.chkGuardTour.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkFVMS)
        Me.TabPage3.Controls.Add(Me.GroupBox8)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(729, 395)
        Me.TabPage3.TabIndex = 4
        Me.TabPage3.Text = "FVMS Integration Mode"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkFVMS
        '
        Me.chkFVMS.AutoSize = True
        Me.chkFVMS.Location = New System.Drawing.Point(6, 8)
        Me.chkFVMS.Name = "chkFVMS"
        Me.chkFVMS.Size = New System.Drawing.Size(166, 17)
        Me.chkFVMS.TabIndex = 17
        Me.chkFVMS.Text = "Enable Integration with FVMS"
        Me.chkFVMS.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cboInstances2)
        Me.GroupBox8.Controls.Add(Me.btnTestFVMS)
        Me.GroupBox8.Controls.Add(Me.txtFVMSLoginPass)
        Me.GroupBox8.Controls.Add(Me.Label23)
        Me.GroupBox8.Controls.Add(Me.txtFVMSLoginID)
        Me.GroupBox8.Controls.Add(Me.Label24)
        Me.GroupBox8.Controls.Add(Me.Label25)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 31)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(609, 131)
        Me.GroupBox8.TabIndex = 16
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "FVMS Database Connection"
        '
        'cboInstances2
        '
        Me.cboInstances2.FormattingEnabled = True
        Me.cboInstances2.Items.AddRange(New Object() {"Milestone", "NUUO", "Digifort", "eDexter", ""})
        Me.cboInstances2.Location = New System.Drawing.Point(140, 17)
        Me.cboInstances2.Name = "cboInstances2"
        Me.cboInstances2.Size = New System.Drawing.Size(234, 21)
        Me.cboInstances2.TabIndex = 6
        Me.cboInstances2.Text = ".\SQLEXPRESS"
        '
        'btnTestFVMS
        '
        Me.btnTestFVMS.Location = New System.Drawing.Point(140, 101)
        Me.btnTestFVMS.Name = "btnTestFVMS"
        Me.btnTestFVMS.Size = New System.Drawing.Size(105, 23)
        Me.btnTestFVMS.TabIndex = 3
        Me.btnTestFVMS.Text = "Test Connection"
        Me.btnTestFVMS.UseVisualStyleBackColor = True
        '
        'txtFVMSLoginPass
        '
        Me.txtFVMSLoginPass.Location = New System.Drawing.Point(140, 71)
        Me.txtFVMSLoginPass.Name = "txtFVMSLoginPass"
        Me.txtFVMSLoginPass.Size = New System.Drawing.Size(234, 20)
        Me.txtFVMSLoginPass.TabIndex = 5
        Me.txtFVMSLoginPass.UseSystemPasswordChar = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(15, 74)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(59, 13)
        Me.Label23.TabIndex = 4
        Me.Label23.Text = "Password :"
        '
        'txtFVMSLoginID
        '
        Me.txtFVMSLoginID.Location = New System.Drawing.Point(140, 46)
        Me.txtFVMSLoginID.Name = "txtFVMSLoginID"
        Me.txtFVMSLoginID.Size = New System.Drawing.Size(234, 20)
        Me.txtFVMSLoginID.TabIndex = 3
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(15, 49)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(53, 13)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "Login ID :"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(15, 25)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(119, 13)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Server Instance Name :"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox9)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(729, 395)
        Me.TabPage5.TabIndex = 5
        Me.TabPage5.Text = "CCTV Alarm Integration"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.GroupBox10)
        Me.GroupBox9.Controls.Add(Me.chkAutoStart)
        Me.GroupBox9.Controls.Add(Me.txtCCTVIP)
        Me.GroupBox9.Controls.Add(Me.Label26)
        Me.GroupBox9.Controls.Add(Me.btnStart)
        Me.GroupBox9.Controls.Add(Me.txtCCTVPort)
        Me.GroupBox9.Controls.Add(Me.Label27)
        Me.GroupBox9.Location = New System.Drawing.Point(20, 18)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(562, 258)
        Me.GroupBox9.TabIndex = 12
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "NUUO Main Console"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btnsync)
        Me.GroupBox10.Controls.Add(Me.TextBox1)
        Me.GroupBox10.Controls.Add(Me.Label28)
        Me.GroupBox10.Controls.Add(Me.TextBox2)
        Me.GroupBox10.Controls.Add(Me.Label29)
        Me.GroupBox10.Location = New System.Drawing.Point(19, 115)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(469, 118)
        Me.GroupBox10.TabIndex = 13
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Alarm Test"
        '
        'btnsync
        '
        Me.btnsync.Location = New System.Drawing.Point(38, 81)
        Me.btnsync.Name = "btnsync"
        Me.btnsync.Size = New System.Drawing.Size(152, 23)
        Me.btnsync.TabIndex = 14
        Me.btnsync.Text = "Send Alarm Trigger Test"
        Me.btnsync.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(108, 48)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 9
        Me.TextBox1.Text = "CF OFFICE"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(16, 51)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 13)
        Me.Label28.TabIndex = 8
        Me.Label28.Text = "Controller Name :"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(108, 22)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 3
        Me.TextBox2.Text = "127.0.0.1"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(16, 25)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(73, 13)
        Me.Label29.TabIndex = 2
        Me.Label29.Text = "Controller IP : "
        '
        'chkAutoStart
        '
        Me.chkAutoStart.AutoSize = True
        Me.chkAutoStart.Checked = True
        Me.chkAutoStart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoStart.Location = New System.Drawing.Point(19, 74)
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.chkAutoStart.Size = New System.Drawing.Size(220, 17)
        Me.chkAutoStart.TabIndex = 10
        Me.chkAutoStart.Text = "Start this services when  Program Startup"
        Me.chkAutoStart.UseVisualStyleBackColor = True
        '
        'txtCCTVIP
        '
        Me.txtCCTVIP.Location = New System.Drawing.Point(83, 48)
        Me.txtCCTVIP.Name = "txtCCTVIP"
        Me.txtCCTVIP.Size = New System.Drawing.Size(100, 20)
        Me.txtCCTVIP.TabIndex = 9
        Me.txtCCTVIP.Text = "127.0.0.1"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(16, 51)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(44, 13)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "Server :"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(222, 22)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(150, 23)
        Me.btnStart.TabIndex = 7
        Me.btnStart.Text = "Start Services"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'txtCCTVPort
        '
        Me.txtCCTVPort.Location = New System.Drawing.Point(83, 22)
        Me.txtCCTVPort.Name = "txtCCTVPort"
        Me.txtCCTVPort.Size = New System.Drawing.Size(100, 20)
        Me.txtCCTVPort.TabIndex = 3
        Me.txtCCTVPort.Text = "500"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(16, 25)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(49, 13)
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "Port No :"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox13)
        Me.TabPage6.Controls.Add(Me.GroupBox12)
        Me.TabPage6.Controls.Add(Me.chkLogTA)
        Me.TabPage6.Controls.Add(Me.GroupBox11)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(729, 395)
        Me.TabPage6.TabIndex = 6
        Me.TabPage6.Text = "Attendance Log"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label38)
        Me.GroupBox13.Controls.Add(Me.txtRestartDelay)
        Me.GroupBox13.Controls.Add(Me.cboRestartMinute)
        Me.GroupBox13.Controls.Add(Me.Label37)
        Me.GroupBox13.Controls.Add(Me.Label36)
        Me.GroupBox13.Controls.Add(Me.cboRestartHour)
        Me.GroupBox13.Controls.Add(Me.Label35)
        Me.GroupBox13.Controls.Add(Me.chkRestartTS)
        Me.GroupBox13.Location = New System.Drawing.Point(6, 216)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(579, 112)
        Me.GroupBox13.TabIndex = 22
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Transaction Server Restart (Daily)"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 76)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(137, 13)
        Me.Label38.TabIndex = 30
        Me.Label38.Text = "Restart Interval (seconds) : "
        '
        'txtRestartDelay
        '
        Me.txtRestartDelay.Location = New System.Drawing.Point(143, 74)
        Me.txtRestartDelay.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.txtRestartDelay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtRestartDelay.Name = "txtRestartDelay"
        Me.txtRestartDelay.Size = New System.Drawing.Size(64, 20)
        Me.txtRestartDelay.TabIndex = 29
        Me.txtRestartDelay.Value = New Decimal(New Integer() {5000, 0, 0, 0})
        '
        'cboRestartMinute
        '
        Me.cboRestartMinute.FormattingEnabled = True
        Me.cboRestartMinute.Location = New System.Drawing.Point(178, 46)
        Me.cboRestartMinute.Name = "cboRestartMinute"
        Me.cboRestartMinute.Size = New System.Drawing.Size(58, 21)
        Me.cboRestartMinute.TabIndex = 28
        Me.cboRestartMinute.Text = "03"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(128, 49)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(44, 13)
        Me.Label37.TabIndex = 27
        Me.Label37.Text = "Minutes"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(111, 49)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(13, 13)
        Me.Label36.TabIndex = 26
        Me.Label36.Text = ": "
        '
        'cboRestartHour
        '
        Me.cboRestartHour.FormattingEnabled = True
        Me.cboRestartHour.Location = New System.Drawing.Point(47, 46)
        Me.cboRestartHour.Name = "cboRestartHour"
        Me.cboRestartHour.Size = New System.Drawing.Size(58, 21)
        Me.cboRestartHour.TabIndex = 25
        Me.cboRestartHour.Text = "03"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 49)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(35, 13)
        Me.Label35.TabIndex = 24
        Me.Label35.Text = "Hours"
        '
        'chkRestartTS
        '
        Me.chkRestartTS.AutoSize = True
        Me.chkRestartTS.Location = New System.Drawing.Point(6, 19)
        Me.chkRestartTS.Name = "chkRestartTS"
        Me.chkRestartTS.Size = New System.Drawing.Size(121, 17)
        Me.chkRestartTS.TabIndex = 23
        Me.chkRestartTS.Text = "Enable Auto Restart"
        Me.chkRestartTS.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.btnExport)
        Me.GroupBox12.Controls.Add(Me.EndDate)
        Me.GroupBox12.Controls.Add(Me.Label30)
        Me.GroupBox12.Controls.Add(Me.StartDate)
        Me.GroupBox12.Controls.Add(Me.Label31)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 130)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(579, 70)
        Me.GroupBox12.TabIndex = 21
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Data Export Manually"
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(402, 19)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(105, 23)
        Me.btnExport.TabIndex = 8
        Me.btnExport.Text = "&Export Now"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'EndDate
        '
        Me.EndDate.CustomFormat = "dd/MM/yyyy"
        Me.EndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.EndDate.Location = New System.Drawing.Point(250, 19)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(122, 20)
        Me.EndDate.TabIndex = 7
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(213, 23)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(23, 13)
        Me.Label30.TabIndex = 6
        Me.Label30.Text = "To "
        '
        'StartDate
        '
        Me.StartDate.CustomFormat = "dd/MM/yyyy"
        Me.StartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.StartDate.Location = New System.Drawing.Point(79, 19)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(122, 20)
        Me.StartDate.TabIndex = 5
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(14, 23)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(59, 13)
        Me.Label31.TabIndex = 4
        Me.Label31.Text = "Date From "
        '
        'chkLogTA
        '
        Me.chkLogTA.AutoSize = True
        Me.chkLogTA.Location = New System.Drawing.Point(6, 6)
        Me.chkLogTA.Name = "chkLogTA"
        Me.chkLogTA.Size = New System.Drawing.Size(164, 17)
        Me.chkLogTA.TabIndex = 20
        Me.chkLogTA.Text = "Enable Time Attendance Log"
        Me.chkLogTA.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label34)
        Me.GroupBox11.Controls.Add(Me.Label32)
        Me.GroupBox11.Controls.Add(Me.Button3)
        Me.GroupBox11.Controls.Add(Me.txtPathTALog)
        Me.GroupBox11.Controls.Add(Me.Label33)
        Me.GroupBox11.Location = New System.Drawing.Point(6, 29)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(579, 86)
        Me.GroupBox11.TabIndex = 19
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Time Attendance Log"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(15, 64)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(46, 14)
        Me.Label34.TabIndex = 23
        Me.Label34.Text = "Format :"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label32.Location = New System.Drawing.Point(63, 64)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(399, 14)
        Me.Label32.TabIndex = 22
        Me.Label32.Text = "Door ID,TrCode,TrDate(yyyy/MM/dd),TrTime(HH:mm:ss),CardNo,Staff No               "
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(392, 39)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(25, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'txtPathTALog
        '
        Me.txtPathTALog.Location = New System.Drawing.Point(18, 41)
        Me.txtPathTALog.Name = "txtPathTALog"
        Me.txtPathTALog.Size = New System.Drawing.Size(372, 20)
        Me.txtPathTALog.TabIndex = 1
        Me.txtPathTALog.Text = "C:\"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(15, 25)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(54, 13)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "Location :"
        '
        'btnCancel
        '
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(364, 433)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(105, 23)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(253, 433)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 23)
        Me.btnSave.TabIndex = 16
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(18, 50)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(140, 13)
        Me.Label39.TabIndex = 4
        Me.Label39.Text = "Date && Time Sync (minutes):"
        '
        'txtDateTimeSync
        '
        Me.txtDateTimeSync.Location = New System.Drawing.Point(157, 48)
        Me.txtDateTimeSync.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtDateTimeSync.Name = "txtDateTimeSync"
        Me.txtDateTimeSync.Size = New System.Drawing.Size(65, 20)
        Me.txtDateTimeSync.TabIndex = 5
        Me.txtDateTimeSync.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDateTimeSync.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Preferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(756, 467)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Preferences"
        Me.Text = "Preferences"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.cboComPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        CType(Me.txtRestartDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.txtDateTimeSync, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtEmail5 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtEmail4 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtEmail3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtEmail2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEmail1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSendEmail As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSMTPSSL As System.Windows.Forms.CheckBox
    Friend WithEvents txtSMTPPort As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpPass As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkSMTPAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents txtSMTPServer As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents txtPhone5 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPhone4 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtPhone3 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtPhone2 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtPhone1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkSendSMS As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cboComPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtSIMPinNo As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtSIMPhoneNo As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtSMSServiceCenter As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cboInstances As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtLoginPass2 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtLoginID2 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cboCCTVServer As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoDeleteCard As System.Windows.Forms.CheckBox
    Friend WithEvents chkGuardTour As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkFVMS As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cboInstances2 As System.Windows.Forms.ComboBox
    Friend WithEvents btnTestFVMS As System.Windows.Forms.Button
    Friend WithEvents txtFVMSLoginPass As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtFVMSLoginID As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents btnsync As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents txtCCTVIP As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents txtCCTVPort As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txtRestartDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboRestartMinute As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents cboRestartHour As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents chkRestartTS As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkLogTA As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents txtPathTALog As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtDateTimeSync As System.Windows.Forms.NumericUpDown
End Class
