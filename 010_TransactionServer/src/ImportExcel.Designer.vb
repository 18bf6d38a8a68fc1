<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportExcel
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportExcel))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnSelectFileAndLoadData = New System.Windows.Forms.Button
        Me.txtSheetName = New System.Windows.Forms.TextBox
        Me.pbImport = New System.Windows.Forms.ProgressBar
        Me.chkbxEnableSheetName = New System.Windows.Forms.CheckBox
        Me.btnImportData = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DataGridView_ImportData = New System.Windows.Forms.DataGridView
        Me.dgDB = New System.Windows.Forms.DataGridView
        Me.No = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Field = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dbField = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FieldType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FieldLen = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridView_ImportDataDepartment = New System.Windows.Forms.DataGridView
        Me.dgDBDepartment = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenlstFile = New System.Windows.Forms.OpenFileDialog
        Me.OpenDBFile = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog_Import = New System.Windows.Forms.OpenFileDialog
        Me.lblProgress = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lnklbl_sample = New System.Windows.Forms.LinkLabel
        Me.SaveFileDialog_Sample = New System.Windows.Forms.SaveFileDialog
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridView_ImportData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView_ImportDataDepartment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDBDepartment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.lblProgress)
        Me.GroupBox2.Controls.Add(Me.btnSelectFileAndLoadData)
        Me.GroupBox2.Controls.Add(Me.txtSheetName)
        Me.GroupBox2.Controls.Add(Me.pbImport)
        Me.GroupBox2.Controls.Add(Me.chkbxEnableSheetName)
        Me.GroupBox2.Controls.Add(Me.btnImportData)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(850, 95)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Step"
        '
        'btnSelectFileAndLoadData
        '
        Me.btnSelectFileAndLoadData.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnSelectFileAndLoadData.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSelectFileAndLoadData.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectFileAndLoadData.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectFileAndLoadData.Location = New System.Drawing.Point(76, 13)
        Me.btnSelectFileAndLoadData.Name = "btnSelectFileAndLoadData"
        Me.btnSelectFileAndLoadData.Size = New System.Drawing.Size(209, 32)
        Me.btnSelectFileAndLoadData.TabIndex = 0
        Me.btnSelectFileAndLoadData.Text = "Browse Excel File && Load Data"
        Me.btnSelectFileAndLoadData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectFileAndLoadData.UseVisualStyleBackColor = False
        '
        'txtSheetName
        '
        Me.txtSheetName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSheetName.Enabled = False
        Me.txtSheetName.Location = New System.Drawing.Point(311, 38)
        Me.txtSheetName.Name = "txtSheetName"
        Me.txtSheetName.Size = New System.Drawing.Size(180, 20)
        Me.txtSheetName.TabIndex = 5
        Me.txtSheetName.Text = "Sheet1"
        Me.txtSheetName.Visible = False
        '
        'pbImport
        '
        Me.pbImport.ForeColor = System.Drawing.Color.IndianRed
        Me.pbImport.Location = New System.Drawing.Point(551, 57)
        Me.pbImport.Name = "pbImport"
        Me.pbImport.Size = New System.Drawing.Size(279, 22)
        Me.pbImport.TabIndex = 0
        Me.pbImport.Visible = False
        '
        'chkbxEnableSheetName
        '
        Me.chkbxEnableSheetName.AutoSize = True
        Me.chkbxEnableSheetName.Location = New System.Drawing.Point(312, 18)
        Me.chkbxEnableSheetName.Name = "chkbxEnableSheetName"
        Me.chkbxEnableSheetName.Size = New System.Drawing.Size(111, 18)
        Me.chkbxEnableSheetName.TabIndex = 7
        Me.chkbxEnableSheetName.Text = "Excel sheet name"
        Me.chkbxEnableSheetName.UseVisualStyleBackColor = True
        Me.chkbxEnableSheetName.Visible = False
        '
        'btnImportData
        '
        Me.btnImportData.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnImportData.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnImportData.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportData.Location = New System.Drawing.Point(76, 57)
        Me.btnImportData.Name = "btnImportData"
        Me.btnImportData.Size = New System.Drawing.Size(209, 32)
        Me.btnImportData.TabIndex = 2
        Me.btnImportData.Text = "Import Data"
        Me.btnImportData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportData.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 108)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(850, 446)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lnklbl_sample)
        Me.TabPage1.Controls.Add(Me.DataGridView_ImportData)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.dgDB)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(842, 419)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Card Data"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.LinkLabel1)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.DataGridView_ImportDataDepartment)
        Me.TabPage2.Controls.Add(Me.dgDBDepartment)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(842, 419)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Department"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DataGridView_ImportData
        '
        Me.DataGridView_ImportData.AllowUserToAddRows = False
        Me.DataGridView_ImportData.AllowUserToDeleteRows = False
        Me.DataGridView_ImportData.AllowUserToOrderColumns = True
        Me.DataGridView_ImportData.AllowUserToResizeRows = False
        Me.DataGridView_ImportData.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView_ImportData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_ImportData.Location = New System.Drawing.Point(-4, 7)
        Me.DataGridView_ImportData.Name = "DataGridView_ImportData"
        Me.DataGridView_ImportData.Size = New System.Drawing.Size(584, 405)
        Me.DataGridView_ImportData.TabIndex = 13
        '
        'dgDB
        '
        Me.dgDB.BackgroundColor = System.Drawing.Color.White
        Me.dgDB.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDB.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.No, Me.Field, Me.ColNo, Me.dbField, Me.FieldType, Me.FieldLen})
        Me.dgDB.Location = New System.Drawing.Point(582, 24)
        Me.dgDB.Name = "dgDB"
        Me.dgDB.Size = New System.Drawing.Size(264, 388)
        Me.dgDB.TabIndex = 12
        '
        'No
        '
        Me.No.HeaderText = "No"
        Me.No.Name = "No"
        Me.No.ReadOnly = True
        Me.No.Width = 40
        '
        'Field
        '
        Me.Field.HeaderText = "Field"
        Me.Field.Name = "Field"
        '
        'ColNo
        '
        DataGridViewCellStyle2.Format = "N0"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.ColNo.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColNo.HeaderText = "Col No"
        Me.ColNo.Name = "ColNo"
        Me.ColNo.Width = 80
        '
        'dbField
        '
        Me.dbField.HeaderText = "dbField"
        Me.dbField.Name = "dbField"
        Me.dbField.ReadOnly = True
        Me.dbField.Visible = False
        '
        'FieldType
        '
        Me.FieldType.HeaderText = "FieldType"
        Me.FieldType.Name = "FieldType"
        Me.FieldType.ReadOnly = True
        Me.FieldType.Visible = False
        Me.FieldType.Width = 5
        '
        'FieldLen
        '
        Me.FieldLen.HeaderText = "FieldLen"
        Me.FieldLen.Name = "FieldLen"
        Me.FieldLen.ReadOnly = True
        Me.FieldLen.Visible = False
        '
        'DataGridView_ImportDataDepartment
        '
        Me.DataGridView_ImportDataDepartment.AllowUserToAddRows = False
        Me.DataGridView_ImportDataDepartment.AllowUserToDeleteRows = False
        Me.DataGridView_ImportDataDepartment.AllowUserToOrderColumns = True
        Me.DataGridView_ImportDataDepartment.AllowUserToResizeRows = False
        Me.DataGridView_ImportDataDepartment.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView_ImportDataDepartment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_ImportDataDepartment.Location = New System.Drawing.Point(-4, 7)
        Me.DataGridView_ImportDataDepartment.Name = "DataGridView_ImportDataDepartment"
        Me.DataGridView_ImportDataDepartment.Size = New System.Drawing.Size(584, 405)
        Me.DataGridView_ImportDataDepartment.TabIndex = 13
        '
        'dgDBDepartment
        '
        Me.dgDBDepartment.BackgroundColor = System.Drawing.Color.White
        Me.dgDBDepartment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDBDepartment.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.dgDBDepartment.Location = New System.Drawing.Point(582, 25)
        Me.dgDBDepartment.Name = "dgDBDepartment"
        Me.dgDBDepartment.Size = New System.Drawing.Size(264, 387)
        Me.dgDBDepartment.TabIndex = 12
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "No"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 40
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Field"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle1.Format = "N0"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn3.HeaderText = "Col No"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 80
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "dbField"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "FieldType"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Visible = False
        Me.DataGridViewTextBoxColumn5.Width = 5
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "FieldLen"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(583, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 14)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Data Format"
        '
        'OpenlstFile
        '
        Me.OpenlstFile.DefaultExt = "*.xls"
        Me.OpenlstFile.Filter = "Excel File (*.xls)|*.xls|All Files (*.*)|*.*"
        Me.OpenlstFile.Title = "Choose an Excel File"
        '
        'OpenDBFile
        '
        Me.OpenDBFile.DefaultExt = "*.xls"
        Me.OpenDBFile.Filter = "Excel File (*.xls)|*.xls|All Files (*.*)|*.*"
        Me.OpenDBFile.Title = "Choose an Excel File"
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(553, 35)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(0, 14)
        Me.lblProgress.TabIndex = 16
        Me.lblProgress.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(15, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(55, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(15, 57)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(55, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 18
        Me.PictureBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(584, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 14)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Data Format"
        '
        'lnklbl_sample
        '
        Me.lnklbl_sample.AutoSize = True
        Me.lnklbl_sample.LinkColor = System.Drawing.Color.Blue
        Me.lnklbl_sample.Location = New System.Drawing.Point(679, 7)
        Me.lnklbl_sample.Name = "lnklbl_sample"
        Me.lnklbl_sample.Size = New System.Drawing.Size(157, 14)
        Me.lnklbl_sample.TabIndex = 15
        Me.lnklbl_sample.TabStop = True
        Me.lnklbl_sample.Text = "Download Card Excel Template"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Blue
        Me.LinkLabel1.Location = New System.Drawing.Point(654, 8)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(189, 14)
        Me.LinkLabel1.TabIndex = 16
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Download Department Excel Template"
        '
        'ImportExcel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(871, 566)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ImportExcel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Tool"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.DataGridView_ImportData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView_ImportDataDepartment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDBDepartment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectFileAndLoadData As System.Windows.Forms.Button
    Friend WithEvents txtSheetName As System.Windows.Forms.TextBox
    Friend WithEvents pbImport As System.Windows.Forms.ProgressBar
    Friend WithEvents chkbxEnableSheetName As System.Windows.Forms.CheckBox
    Friend WithEvents btnImportData As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView_ImportData As System.Windows.Forms.DataGridView
    Friend WithEvents dgDB As System.Windows.Forms.DataGridView
    Friend WithEvents No As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Field As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dbField As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldLen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridView_ImportDataDepartment As System.Windows.Forms.DataGridView
    Friend WithEvents dgDBDepartment As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents OpenlstFile As System.Windows.Forms.OpenFileDialog
    Private WithEvents OpenDBFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog_Import As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lnklbl_sample As System.Windows.Forms.LinkLabel
    Friend WithEvents SaveFileDialog_Sample As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
