<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControllerDateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnEnable = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDisable = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearEventListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CardAuditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutUsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HotFixToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NegativeCardNoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TesterMenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowRecordCountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearTableTransactionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InternalTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoInsertEventToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SMOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoInsertAlarmEventToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertVisitorDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.c_menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuUtility = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblDateimeT = New System.Windows.Forms.ToolStripStatusLabel()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PollTImer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDateTime = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCheckNewController = New System.Windows.Forms.Timer(Me.components)
        Me.timersys = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCheckDB = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSaveImage = New System.Windows.Forms.Timer(Me.components)
        Me.TimerGoTo = New System.Windows.Forms.Timer(Me.components)
        Me.TimerGT = New System.Windows.Forms.Timer(Me.components)
        Me.tbrMainMenu = New System.Windows.Forms.ToolStrip()
        Me.btnReset = New System.Windows.Forms.ToolStripButton()
        Me.btnLiveTrans = New System.Windows.Forms.ToolStripButton()
        Me.btnDoorStatus = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.btnSync = New System.Windows.Forms.ToolStripButton()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.lblSystemdate = New System.Windows.Forms.ToolStripLabel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ListViewDoor = New System.Windows.Forms.ListView()
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ListViewFP = New System.Windows.Forms.ListView()
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader18 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TimerDeleteGroupCard = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCheckDoorStatus = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCheckRestart = New System.Windows.Forms.Timer(Me.components)
        Me.TimerScheduleBackup = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDataClear = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.c_menu.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.tbrMainMenu.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.HelpToolStripMenuItem, Me.HotFixToolStripMenuItem, Me.TesterMenuToolStripMenuItem, Me.InternalTestToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(910, 24)
        Me.MenuStrip.TabIndex = 8
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ControllerDateToolStripMenuItem, Me.btnEnable, Me.btnDisable, Me.ClearEventListToolStripMenuItem, Me.ToolStripMenuItem1, Me.PreferencesToolStripMenuItem, Me.ImportToolToolStripMenuItem, Me.CardAuditToolStripMenuItem, Me.BackupToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(53, 20)
        Me.FileMenu.Text = "&Setting"
        '
        'ControllerDateToolStripMenuItem
        '
        Me.ControllerDateToolStripMenuItem.Name = "ControllerDateToolStripMenuItem"
        Me.ControllerDateToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ControllerDateToolStripMenuItem.Text = "Update Controller Date"
        '
        'btnEnable
        '
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(185, 22)
        Me.btnEnable.Text = "E&nable Live Event"
        '
        'btnDisable
        '
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(185, 22)
        Me.btnDisable.Text = "&Disable Live Event"
        '
        'ClearEventListToolStripMenuItem
        '
        Me.ClearEventListToolStripMenuItem.Name = "ClearEventListToolStripMenuItem"
        Me.ClearEventListToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ClearEventListToolStripMenuItem.Text = "&Clear Event List"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.ToolStripMenuItem1.Text = "&Database Maintenance"
        '
        'PreferencesToolStripMenuItem
        '
        Me.PreferencesToolStripMenuItem.Name = "PreferencesToolStripMenuItem"
        Me.PreferencesToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.PreferencesToolStripMenuItem.Text = "&Preferences"
        '
        'ImportToolToolStripMenuItem
        '
        Me.ImportToolToolStripMenuItem.Name = "ImportToolToolStripMenuItem"
        Me.ImportToolToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ImportToolToolStripMenuItem.Text = "&Import Tool"
        '
        'CardAuditToolStripMenuItem
        '
        Me.CardAuditToolStripMenuItem.Name = "CardAuditToolStripMenuItem"
        Me.CardAuditToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CardAuditToolStripMenuItem.Text = "Card &Audit"
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.BackupToolStripMenuItem.Text = "&Backup"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutUsToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutUsToolStripMenuItem
        '
        Me.AboutUsToolStripMenuItem.Name = "AboutUsToolStripMenuItem"
        Me.AboutUsToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.AboutUsToolStripMenuItem.Text = "About Transaction Server"
        '
        'HotFixToolStripMenuItem
        '
        Me.HotFixToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NegativeCardNoToolStripMenuItem})
        Me.HotFixToolStripMenuItem.Name = "HotFixToolStripMenuItem"
        Me.HotFixToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.HotFixToolStripMenuItem.Text = "HotFix"
        Me.HotFixToolStripMenuItem.Visible = False
        '
        'NegativeCardNoToolStripMenuItem
        '
        Me.NegativeCardNoToolStripMenuItem.Name = "NegativeCardNoToolStripMenuItem"
        Me.NegativeCardNoToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.NegativeCardNoToolStripMenuItem.Text = "Negative Card No"
        '
        'TesterMenuToolStripMenuItem
        '
        Me.TesterMenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowRecordCountToolStripMenuItem, Me.ClearTableTransactionToolStripMenuItem})
        Me.TesterMenuToolStripMenuItem.Name = "TesterMenuToolStripMenuItem"
        Me.TesterMenuToolStripMenuItem.Size = New System.Drawing.Size(79, 20)
        Me.TesterMenuToolStripMenuItem.Text = "Tester Menu"
        Me.TesterMenuToolStripMenuItem.Visible = False
        '
        'ShowRecordCountToolStripMenuItem
        '
        Me.ShowRecordCountToolStripMenuItem.Name = "ShowRecordCountToolStripMenuItem"
        Me.ShowRecordCountToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ShowRecordCountToolStripMenuItem.Text = "Show Transaction Record Count"
        '
        'ClearTableTransactionToolStripMenuItem
        '
        Me.ClearTableTransactionToolStripMenuItem.Name = "ClearTableTransactionToolStripMenuItem"
        Me.ClearTableTransactionToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ClearTableTransactionToolStripMenuItem.Text = "Clear Table Transaction"
        '
        'InternalTestToolStripMenuItem
        '
        Me.InternalTestToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoInsertEventToolStripMenuItem, Me.SMOToolStripMenuItem, Me.AutoInsertAlarmEventToolStripMenuItem, Me.InsertVisitorDBToolStripMenuItem})
        Me.InternalTestToolStripMenuItem.Name = "InternalTestToolStripMenuItem"
        Me.InternalTestToolStripMenuItem.Size = New System.Drawing.Size(81, 20)
        Me.InternalTestToolStripMenuItem.Text = "Internal Test"
        Me.InternalTestToolStripMenuItem.Visible = False
        '
        'AutoInsertEventToolStripMenuItem
        '
        Me.AutoInsertEventToolStripMenuItem.Name = "AutoInsertEventToolStripMenuItem"
        Me.AutoInsertEventToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AutoInsertEventToolStripMenuItem.Text = "Auto Insert Event"
        Me.AutoInsertEventToolStripMenuItem.Visible = False
        '
        'SMOToolStripMenuItem
        '
        Me.SMOToolStripMenuItem.Name = "SMOToolStripMenuItem"
        Me.SMOToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.SMOToolStripMenuItem.Text = "RUN SQL SCRIPT"
        '
        'AutoInsertAlarmEventToolStripMenuItem
        '
        Me.AutoInsertAlarmEventToolStripMenuItem.Name = "AutoInsertAlarmEventToolStripMenuItem"
        Me.AutoInsertAlarmEventToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AutoInsertAlarmEventToolStripMenuItem.Text = "Auto Insert Alarm Event"
        Me.AutoInsertAlarmEventToolStripMenuItem.Visible = False
        '
        'InsertVisitorDBToolStripMenuItem
        '
        Me.InsertVisitorDBToolStripMenuItem.Name = "InsertVisitorDBToolStripMenuItem"
        Me.InsertVisitorDBToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.InsertVisitorDBToolStripMenuItem.Text = "Insert Visitor DB"
        '
        'c_menu
        '
        Me.c_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuUtility, Me.cmnuExit})
        Me.c_menu.Name = "c_menu"
        Me.c_menu.Size = New System.Drawing.Size(166, 48)
        '
        'cmnuUtility
        '
        Me.cmnuUtility.Name = "cmnuUtility"
        Me.cmnuUtility.Size = New System.Drawing.Size(165, 22)
        Me.cmnuUtility.Text = "Transaction Server"
        '
        'cmnuExit
        '
        Me.cmnuExit.Name = "cmnuExit"
        Me.cmnuExit.Size = New System.Drawing.Size(165, 22)
        Me.cmnuExit.Text = "&Exit"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.ToolStripStatusLabel1, Me.lblDateimeT})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 403)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(910, 22)
        Me.StatusStrip.TabIndex = 9
        Me.StatusStrip.Text = "StatusStrip"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = False
        Me.lblStatus.AutoToolTip = True
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(600, 17)
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.ToolTipText = "Transaction Server Status"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'lblDateimeT
        '
        Me.lblDateimeT.AutoToolTip = True
        Me.lblDateimeT.Name = "lblDateimeT"
        Me.lblDateimeT.Size = New System.Drawing.Size(0, 17)
        Me.lblDateimeT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDateimeT.ToolTipText = "System Date Time"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.c_menu
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Transaction Server"
        Me.NotifyIcon1.Visible = True
        '
        'PollTImer
        '
        Me.PollTImer.Interval = 1
        '
        'TimerDateTime
        '
        Me.TimerDateTime.Interval = 900000
        Me.TimerDateTime.Tag = ""
        '
        'TimerCheckNewController
        '
        Me.TimerCheckNewController.Interval = 100000
        '
        'timersys
        '
        Me.timersys.Enabled = True
        Me.timersys.Interval = 1000
        '
        'TimerCheckDB
        '
        Me.TimerCheckDB.Interval = 60000
        '
        'TimerSaveImage
        '
        Me.TimerSaveImage.Interval = 150
        '
        'TimerGoTo
        '
        Me.TimerGoTo.Interval = 50
        '
        'TimerGT
        '
        Me.TimerGT.Interval = 1000
        '
        'tbrMainMenu
        '
        Me.tbrMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnReset, Me.btnLiveTrans, Me.btnDoorStatus, Me.ToolStripButton2, Me.btnSync, Me.btnClose, Me.lblSystemdate})
        Me.tbrMainMenu.Location = New System.Drawing.Point(0, 24)
        Me.tbrMainMenu.Name = "tbrMainMenu"
        Me.tbrMainMenu.Size = New System.Drawing.Size(910, 36)
        Me.tbrMainMenu.TabIndex = 13
        Me.tbrMainMenu.Text = "ToolStrip1"
        '
        'btnReset
        '
        Me.btnReset.Image = My.Resources.Resources.refresh
        Me.btnReset.ImageTransparentColor = System.Drawing.Color.White
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(42, 33)
        Me.btnReset.Text = "Reset "
        Me.btnReset.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnReset.ToolTipText = "Clear the transaction list."
        '
        'btnLiveTrans
        '
        Me.btnLiveTrans.Image = My.Resources.Resources.ClientSideEvent
        Me.btnLiveTrans.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLiveTrans.Name = "btnLiveTrans"
        Me.btnLiveTrans.Size = New System.Drawing.Size(89, 33)
        Me.btnLiveTrans.Text = "Live Transaction"
        Me.btnLiveTrans.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'btnDoorStatus
        '
        Me.btnDoorStatus.Image = My.Resources.Resources.door
        Me.btnDoorStatus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDoorStatus.Name = "btnDoorStatus"
        Me.btnDoorStatus.Size = New System.Drawing.Size(68, 33)
        Me.btnDoorStatus.Text = "Door Status"
        Me.btnDoorStatus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnDoorStatus.ToolTipText = "Refresh Door Status"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(92, 33)
        Me.ToolStripButton2.Text = "FP Device Status"
        Me.ToolStripButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButton2.ToolTipText = "Syncronize the date time to controller"
        '
        'btnSync
        '
        Me.btnSync.Image = My.Resources.Resources.agentrepair
        Me.btnSync.ImageTransparentColor = System.Drawing.Color.White
        Me.btnSync.Name = "btnSync"
        Me.btnSync.Size = New System.Drawing.Size(60, 33)
        Me.btnSync.Text = "Sync Date"
        Me.btnSync.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSync.ToolTipText = "Syncronize the date time to controller"
        '
        'btnClose
        '
        Me.btnClose.Image = My.Resources.Resources.Delete
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.White
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(29, 33)
        Me.btnClose.Text = "Exit"
        Me.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnClose.ToolTipText = "Exit"
        '
        'lblSystemdate
        '
        Me.lblSystemdate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblSystemdate.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblSystemdate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSystemdate.Name = "lblSystemdate"
        Me.lblSystemdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSystemdate.Size = New System.Drawing.Size(0, 33)
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 60)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(910, 343)
        Me.TabControl1.TabIndex = 14
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(902, 317)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Live Transaction"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(3, 3)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(896, 311)
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListView1.TabIndex = 15
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.VirtualListSize = 100
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Date & Time"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Unit No"
        Me.ColumnHeader3.Width = 80
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Door"
        Me.ColumnHeader4.Width = 150
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Card No"
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Name"
        Me.ColumnHeader6.Width = 160
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Transaction"
        Me.ColumnHeader7.Width = 180
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListViewDoor)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(902, 317)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Door Status"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ListViewDoor
        '
        Me.ListViewDoor.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader2, Me.ColumnHeader8, Me.ColumnHeader11, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.ListViewDoor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewDoor.FullRowSelect = True
        Me.ListViewDoor.LargeImageList = Me.ImageList1
        Me.ListViewDoor.Location = New System.Drawing.Point(3, 3)
        Me.ListViewDoor.MultiSelect = False
        Me.ListViewDoor.Name = "ListViewDoor"
        Me.ListViewDoor.Size = New System.Drawing.Size(896, 311)
        Me.ListViewDoor.SmallImageList = Me.ImageList1
        Me.ListViewDoor.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListViewDoor.StateImageList = Me.ImageList1
        Me.ListViewDoor.TabIndex = 16
        Me.ListViewDoor.UseCompatibleStateImageBehavior = False
        Me.ListViewDoor.View = System.Windows.Forms.View.Details
        Me.ListViewDoor.VirtualListSize = 100
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = ""
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Door Name"
        Me.ColumnHeader2.Width = 150
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "IP Address"
        Me.ColumnHeader8.Width = 150
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Door ID"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Mac Address"
        Me.ColumnHeader9.Width = 150
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Status"
        Me.ColumnHeader10.Width = 150
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "gOn.jpg")
        Me.ImageList1.Images.SetKeyName(1, "alert.jpg")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ListViewFP)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(902, 317)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Finngerprint Device Status"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'ListViewFP
        '
        Me.ListViewFP.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader18})
        Me.ListViewFP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewFP.FullRowSelect = True
        Me.ListViewFP.LargeImageList = Me.ImageList1
        Me.ListViewFP.Location = New System.Drawing.Point(3, 3)
        Me.ListViewFP.MultiSelect = False
        Me.ListViewFP.Name = "ListViewFP"
        Me.ListViewFP.Size = New System.Drawing.Size(896, 311)
        Me.ListViewFP.SmallImageList = Me.ImageList1
        Me.ListViewFP.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListViewFP.StateImageList = Me.ImageList1
        Me.ListViewFP.TabIndex = 17
        Me.ListViewFP.UseCompatibleStateImageBehavior = False
        Me.ListViewFP.View = System.Windows.Forms.View.Details
        Me.ListViewFP.VirtualListSize = 100
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = ""
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Device Name"
        Me.ColumnHeader14.Width = 150
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "IP Address"
        Me.ColumnHeader15.Width = 150
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "Status"
        Me.ColumnHeader18.Width = 150
        '
        'TimerDeleteGroupCard
        '
        Me.TimerDeleteGroupCard.Interval = 3000
        '
        'TimerCheckDoorStatus
        '
        Me.TimerCheckDoorStatus.Interval = PORT_NUM
        '
        'TimerCheckRestart
        '
        Me.TimerCheckRestart.Interval = 60000
        Me.TimerCheckRestart.Tag = ""
        '
        'TimerScheduleBackup
        '
        Me.TimerScheduleBackup.Interval = 60000
        '
        'TimerDataClear
        '
        Me.TimerDataClear.Interval = 120000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(910, 425)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.tbrMainMenu)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Form1"
        Me.Text = "Transaction Server 3.12.20"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.c_menu.ResumeLayout(False)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.tbrMainMenu.ResumeLayout(False)
        Me.tbrMainMenu.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearEventListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CardAuditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutUsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotFixToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NegativeCardNoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TesterMenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowRecordCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearTableTransactionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InternalTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoInsertEventToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SMOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoInsertAlarmEventToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertVisitorDBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents c_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblDateimeT As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents TimerCheckNewController As System.Windows.Forms.Timer
    Friend WithEvents timersys As System.Windows.Forms.Timer
    Friend WithEvents TimerSaveImage As System.Windows.Forms.Timer
    Friend WithEvents TimerGoTo As System.Windows.Forms.Timer
    Friend WithEvents tbrMainMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents btnLiveTrans As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDoorStatus As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimerCheckDoorStatus As System.Windows.Forms.Timer
    Friend WithEvents TimerCheckRestart As System.Windows.Forms.Timer

End Class
