''' <summary>
''' Loads card or department rows from an Excel sheet into a grid through OLE DB, then writes them
''' to SQL Server; it can also build a sample template workbook through Excel interop. The
''' form-level DataSet ds is the shared state: the load button replaces it with the chosen sheet,
''' and the import button reads its first table, so a file must be loaded before importing.
''' TabControl1's selected index picks the path, with 0 for cards and any other index for
''' departments. Card import reads sheet columns by position, creates missing departments, then
''' inserts one CardDB row per sheet row.
''' </summary>
Public Class ImportExcel
    ''' <summary>
    ''' Holds the sheet from the most recent load, whichever tab was active at the time. Both import
    ''' methods read ds.Tables(0), so switching tabs after a load makes the other import read the
    ''' same table.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Set by the link-label handlers from the registry ProgID and kept between clicks. If the
    ''' ProgID matches none of the three checked values, the value from an earlier click (or 0)
    ''' decides the save filter.
    ''' </summary>
    Dim lvVersion As Integer = 0
    ''' <summary>
    ''' Fills both mapping grids when the form opens; any exception is shown in a message box and
    ''' the form still opens.
    ''' </summary>
    Private Sub ImportExcel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadColumnAssignField()
            LoadColumnAssignFieldDepartment()

        Catch ex As Exception
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.frmImportExcelData_Load'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try

    End Sub
    ''' <summary>
    ''' Fills dgDB with twelve rows, each holding sequence number, display label, "-", target field,
    ''' type and length. The order matches the fixed positions ImportCardInfo reads: row 01 is sheet
    ''' column 0 (card number) and row 12 is column 11 (PIN). The grid is only displayed;
    ''' ImportCardInfo uses the fixed positions and never reads it back.
    ''' </summary>
    Private Sub LoadColumnAssignField()
        Try
            ' Cleared first so that calling this again rebuilds the list instead of appending a
            ' second copy.
            dgDB.Rows.Clear()
            ' "0#" pads to two digits, so 1 becomes "01" and 12 stays "12". The ": No += 1" on
            ' each line increments the number after that row is added.
            Dim No As Integer = 1
            Dim sFieldNo As String = Nothing
            AddItemToListCard(No.ToString("0#"), "Card No", "-", "[CardNo]", "Text", "100") : No += 1
            AddItemToListCard(No.ToString("0#"), "Card Name", "-", "[Name]", "Text", "100") : No += 1
            ' Staff No is mapped to the Region field, matching ImportCardInfo, which sends sheet
            ' column 2 to @Region.
            AddItemToListCard(No.ToString("0#"), "Staff No", "-", "[Region]", "Text", "50") : No += 1
            AddItemToListCard(No.ToString("0#"), "Department", "-", "[Department]", "Text", "50") : No += 1
            AddItemToListCard(No.ToString("0#"), "Access Level", "-", "[AccessLevel]", "Text", "100") : No += 1
            AddItemToListCard(No.ToString("0#"), "Company", "-", "[CardDB_09]", "Text", "50") : No += 1
            AddItemToListCard(No.ToString("0#"), "NRIC/PASS No", "-", "CardDB_10", "Text", "50") : No += 1
            AddItemToListCard(No.ToString("0#"), "Remark", "-", "CardDB_11", "Text", "100") : No += 1
            AddItemToListCard(No.ToString("0#"), "Email", "-", "CardDB_07", "Text", "50") : No += 1

            AddItemToListCard(No.ToString("0#"), "Status", "-", "[Status]", "Text", "50") : No += 1
            AddItemToListCard(No.ToString("0#"), "Lift Access Level", "-", "[LiftAccessLevel]", "Text", "100") : No += 1
            ' A length of 4 matches the "0000" format ImportCardInfo applies to the PIN column.
            AddItemToListCard(No.ToString("0#"), "Pin No", "-", "[PinCardNo]", "Text", "4") : No += 1
            ' Locks sequence, label, field name and type, leaving column 2 ("-") and column 5
            ' (length) editable. This assumes the grid already has at least five columns;
            ' otherwise the indexer throws and the catch shows the message.
            dgDB.Columns(0).ReadOnly = True
            dgDB.Columns(1).ReadOnly = True
            dgDB.Columns(3).ReadOnly = True
            dgDB.Columns(4).ReadOnly = True

        Catch ex As Exception
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.LoadColumnAssignField'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Same as LoadColumnAssignField for dgDBDepartment. Its three rows match the sheet columns 0
    ''' to 2 that ImportDepartmentInfo reads.
    ''' </summary>
    Private Sub LoadColumnAssignFieldDepartment()
        Try
            dgDBDepartment.Rows.Clear()
            Dim No As Integer = 1
            Dim sFieldNo As String = Nothing
            AddItemToListDepartment(No.ToString("0#"), "Department ID", "-", "[DepartmenID]", "Text", "20") : No += 1
            AddItemToListDepartment(No.ToString("0#"), "Department Code", "-", "[DepartmentCode]", "Text", "50") : No += 1
            AddItemToListDepartment(No.ToString("0#"), "Department Description", "-", "[DepartmentDescription]", "Text", "50") : No += 1
            dgDBDepartment.Columns(0).ReadOnly = True
            dgDBDepartment.Columns(1).ReadOnly = True
            dgDBDepartment.Columns(3).ReadOnly = True
            dgDBDepartment.Columns(4).ReadOnly = True

        Catch ex As Exception
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.LoadColumnAssignField'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an unbound row of six text cells in parameter order and appends it to dgDB. The cell
    ''' order must follow the grid's column order, because cells are placed by position, not by
    ''' column name.
    ''' </summary>
    Private Sub AddItemToListCard(ByVal strNo As String, _
                              ByVal strDisField As String, _
                              ByVal strFieldNo As String, _
                              ByVal strDBField As String, _
                              ByVal strDBFieldType As String, _
                              ByVal strDBFieldLen As String)
        Try
            Dim DataGridViewCell As DataGridViewCell
            Dim dgvr As New DataGridViewRow

            'Add Item
            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strNo
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDisField
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strFieldNo
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDBField
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDBFieldType
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDBFieldLen
            dgvr.Cells.Add(DataGridViewCell)

            dgDB.Rows.Add(dgvr)

        Catch ex As Exception
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.AddItemToDBLV'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Same as AddItemToListCard, but the row goes to dgDBDepartment.
    ''' </summary>
    Private Sub AddItemToListDepartment(ByVal strNo As String, _
                             ByVal strDisField As String, _
                             ByVal strFieldNo As String, _
                             ByVal strDBField As String, _
                             ByVal strDBFieldType As String, _
                             ByVal strDBFieldLen As String)
        Try
            Dim DataGridViewCell As DataGridViewCell
            Dim dgvr As New DataGridViewRow

            'Add Item
            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strNo
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDisField
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strFieldNo
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDBField
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDBFieldType
            dgvr.Cells.Add(DataGridViewCell)

            DataGridViewCell = New DataGridViewTextBoxCell
            DataGridViewCell.Value = strDBFieldLen
            dgvr.Cells.Add(DataGridViewCell)

            dgDBDepartment.Rows.Add(dgvr)

        Catch ex As Exception
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.AddItemToDBLV'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Clears, disposes and recreates ds before every load, so the following Fill creates a fresh
    ''' Tables(0) that holds only this file's sheet instead of merging rows into the previous one.
    ''' </summary>
    Private Sub btnSelectFileAndLoadData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFileAndLoadData.Click
        ' Tab index 0 loads card data; any other index loads department data, and both write into
        ' the same ds.
        If TabControl1.SelectedIndex = 0 Then
            ds.Clear()
            ds.Dispose()
            ds = New DataSet
            LoadCardData()
        Else
            ds.Clear()
            ds.Dispose()
            ds = New DataSet
            LoadDepartmentData()
        End If
    End Sub
    ''' <summary>
    ''' Asks for a workbook, opens it through OLE DB, fills ds from one worksheet and binds the
    ''' result to DataGridView_ImportData. The progress bar has Maximum 6 and advances five times on
    ''' the OK path; after the dialog closes, by OK or Cancel, it is reset and hidden.
    ''' </summary>
    Sub LoadCardData()
        Try
            OpenFileDialog_Import.Title = "Open"
            OpenFileDialog_Import.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If OpenFileDialog_Import.ShowDialog() = Windows.Forms.DialogResult.OK Then
                pbImport.Visible = True
                pbImport.Maximum = 6
                pbImport.Value = 0
                pbImport.Value += 1
                ' DoEvents lets the form repaint the progress bar while this runs on the UI
                ' thread.
                Application.DoEvents()
                Dim strFileLo As String = OpenFileDialog_Import.FileName
                Dim strExt As String = System.IO.Path.GetExtension(strFileLo)
                Dim connectionString As String
                ' The extension check ignores case through ToUpper. ".XLSX" gets the ACE provider;
                ' any other extension gets Jet with HDR=YES, so the first row is read as headers,
                ' and IMEX=1, so mixed-type columns are read as text.
                If strExt.ToUpper = ".XLSX" Then
                    connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileLo & ";Extended Properties=Excel 12.0;"
                Else
                    connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFileLo & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1"""
                End If
                Dim excelConnection As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection _
                (connectionString)
                ' Trial open: if the first provider cannot open the file, the string is switched
                ' to the other provider. The second open below has no guard of its own, so a
                ' second failure goes to the outer catch.
                Try
                    excelConnection.Open()
                    excelConnection.Close()
                Catch ex As Exception
                    If strExt.ToUpper = ".XLSX" Then
                        connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFileLo & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1"""
                    Else
                        connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileLo & ";Extended Properties=Excel 12.0;"
                    End If
                End Try

                ' A new connection is needed because the connection string may have changed in the
                ' catch above.
                excelConnection = New System.Data.OleDb.OleDbConnection _
                (connectionString)
                excelConnection.Open()

                pbImport.Value += 1
                Application.DoEvents()

                Dim strSheetName As String = txtSheetName.Text
                ' A blank sheet name falls back to "Sheet1". OLE DB names a worksheet as its name
                ' plus "$", so "Data" becomes SELECT * FROM [Data$].
                If strSheetName = "" Then strSheetName = "Sheet1"
                pbImport.Value += 1
                Application.DoEvents()
                Dim cmdAccess As New OleDb.OleDbCommand("SELECT * FROM [" & strSheetName & "$]", excelConnection)
                Dim odAccess As New OleDb.OleDbDataAdapter(cmdAccess)

                ' The Finally closes the workbook connection even when Fill throws; the exception
                ' then reaches the outer catch, which resets the progress bar.
                Try
                    odAccess.Fill(ds)
                Finally
                    excelConnection.Close()
                End Try
                pbImport.Value += 1
                Application.DoEvents()
                ' Fill into an empty DataSet creates one table, which is why Tables(0) is the
                ' sheet just read.
                DataGridView_ImportData.DataSource = ds.Tables(0)

                ' Headers are renamed Col1..ColN, so a twelve-column sheet shows Col1 to Col12.
                ' These match the 01..12 numbering of the mapping grid, not the header text in the
                ' sheet.
                For i = 0 To DataGridView_ImportData.Columns.Count - 1
                    DataGridView_ImportData.Columns(i).HeaderText = "Col" & (i + 1)
                Next
                pbImport.Value += 1
                Application.DoEvents()
            End If
            ' Runs whether the dialog returned OK or was cancelled, so the bar never stays
            ' visible.
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()

        Catch ex As Exception
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.btnSelectFileAndLoadData_Click'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as LoadCardData, including the provider fallback and the "Sheet1" default, but
    ''' the result is bound to DataGridView_ImportDataDepartment.
    ''' </summary>
    Sub LoadDepartmentData()
        Try
            OpenFileDialog_Import.Title = "Open"
            OpenFileDialog_Import.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            If OpenFileDialog_Import.ShowDialog() = Windows.Forms.DialogResult.OK Then
                pbImport.Visible = True
                pbImport.Maximum = 6
                pbImport.Value = 0
                pbImport.Value += 1
                Application.DoEvents()
                Dim strFileLo As String = OpenFileDialog_Import.FileName
                Dim strExt As String = System.IO.Path.GetExtension(strFileLo)
                Dim connectionString As String
                If strExt.ToUpper = ".XLSX" Then
                    connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileLo & ";Extended Properties=Excel 12.0;"
                Else
                    connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFileLo & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1"""
                End If
                Dim excelConnection As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection _
                (connectionString)
                Try
                    excelConnection.Open()
                    excelConnection.Close()
                Catch ex As Exception
                    If strExt.ToUpper = ".XLSX" Then
                        connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFileLo & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1"""
                    Else
                        connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileLo & ";Extended Properties=Excel 12.0;"
                    End If
                End Try

                excelConnection = New System.Data.OleDb.OleDbConnection _
                (connectionString)
                excelConnection.Open()

                pbImport.Value += 1
                Application.DoEvents()

                Dim strSheetName As String = txtSheetName.Text
                If strSheetName = "" Then strSheetName = "Sheet1"
                pbImport.Value += 1
                Application.DoEvents()
                Dim cmdAccess As New OleDb.OleDbCommand("SELECT * FROM [" & strSheetName & "$]", excelConnection)
                Dim odAccess As New OleDb.OleDbDataAdapter(cmdAccess)

                Try
                    odAccess.Fill(ds)
                Finally
                    excelConnection.Close()
                End Try
                pbImport.Value += 1
                Application.DoEvents()
                DataGridView_ImportDataDepartment.DataSource = ds.Tables(0)

                For i = 0 To DataGridView_ImportDataDepartment.Columns.Count - 1
                    DataGridView_ImportDataDepartment.Columns(i).HeaderText = "Col" & (i + 1)
                Next
                pbImport.Value += 1
                Application.DoEvents()
            End If
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()

        Catch ex As Exception
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.btnSelectFileAndLoadData_Click'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the import for the selected tab using whatever ds currently holds. The grid row count
    ''' is only a guard against starting with nothing loaded.
    ''' </summary>
    Private Sub btnImportData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportData.Click
        If TabControl1.SelectedIndex = 0 Then
            If DataGridView_ImportData.Rows.Count <= 0 Then
                MsgBox("No records found to be imported !", MsgBoxStyle.Information, "System")
                Exit Sub
            End If
            ' Both buttons are disabled because the import loops call DoEvents, which would
            ' otherwise let a second click start another import or replace ds in the middle of the
            ' loop. Both import methods catch their own exceptions, so the buttons are always
            ' re-enabled.
            btnImportData.Enabled = False
            btnSelectFileAndLoadData.Enabled = False
            ImportCardInfo()
            btnImportData.Enabled = True
            btnSelectFileAndLoadData.Enabled = True
        Else
            If DataGridView_ImportDataDepartment.Rows.Count <= 0 Then
                MsgBox("No records found to be imported !", MsgBoxStyle.Information, "System")
                Exit Sub
            End If
            btnImportData.Enabled = False
            btnSelectFileAndLoadData.Enabled = False
            ImportDepartmentInfo()
            btnImportData.Enabled = True
            btnSelectFileAndLoadData.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Inserts one CardDB row per sheet row over a single SQL connection, reading the columns by
    ''' position (0 to 11). Each row has its own Try, so a row that throws is skipped silently and
    ''' not counted. Only inserts that report affected rows are counted in the final message.
    ''' </summary>
    Sub ImportCardInfo()
        Dim conn As SqlClient.SqlConnection
        Dim intRecordCount As Integer = 0
        Dim dsImport As DataSet
        dsImport = New DataSet
        Dim strMac As String = Nothing
        conn = New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            pbImport.Visible = True
            ' The first Maximum of 5 covers only the setup steps; it is replaced with the row
            ' count below, so the bar then moves once per row.
            pbImport.Maximum = 5
            pbImport.Value = 0
            lblProgress.Visible = True
            lblProgress.Text = "Importing Card .."
            pbImport.Value += 1
            Application.DoEvents()
            Dim dt As Data.DataTable = New DataTable
            dt = ds.Tables(0)
            ' Stops with a warning when the sheet produced no columns or no rows; the Finally
            ' still closes conn.
            If dt.Columns.Count <= 0 Or dt.Rows.Count <= 0 Then
                pbImport.Visible = False
                lblProgress.Visible = False
                pbImport.Value = 0
                Application.DoEvents()
                MsgBox("Warning.!!" & vbNewLine & "Invalid file format, please check the import file format [or] select a correct file.!", MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If
            pbImport.Value += 1
            ' Value is reset after the new Maximum is set, so the loop's increments run from 0 up
            ' to exactly Rows.Count.
            pbImport.Maximum = dt.Rows.Count
            pbImport.Value = 0
            Dim strFromDate As String = "0"
            Dim strToDate As String = "0"
            Dim intI As Integer
            If dt.Rows.Count > 0 Then
                For intI = 0 To dt.Rows.Count - 1
                    Dim sSQL As String = ""
                    Try

                        ' Val reads the leading number and Format pads it to ten digits: "12345"
                        ' becomes "0000012345", and text with no leading digits, such as "A12",
                        ' becomes "0000000000". Apostrophes are removed from every column before
                        ' use.
                        Dim sCardno As String = Format(Val(dt.Rows(intI).Item(0).ToString.Replace("'", "")), "0000000000")
                        Dim sName As String = dt.Rows(intI).Item(1).ToString.Replace("'", "")
                        Dim sRegion As String = dt.Rows(intI).Item(2).ToString.Replace("'", "")
                        Dim sDepartment As String = dt.Rows(intI).Item(3).ToString.Replace("'", "")
                        ' Must run before GetDepartmentID further down, because it inserts the
                        ' department when its description is not yet in Departmenttbl, which gives
                        ' the lookup a row to find. It opens its own connection, and its return
                        ' value is ignored.
                        CheckDepartment(sDepartment)
                        ' "00" pads but never truncates: "1" becomes "01" and "123" stays "123".
                        Dim sAccessLv As String = Format(Val(dt.Rows(intI).Item(4).ToString.Replace("'", "")), "00")
                        Dim sCompany As String = dt.Rows(intI).Item(5).ToString.Replace("'", "")
                        Dim sNRIC As String = dt.Rows(intI).Item(6).ToString.Replace("'", "")
                        Dim sRemark As String = dt.Rows(intI).Item(7).ToString.Replace("'", "")
                        Dim sEmail As String = dt.Rows(intI).Item(8).ToString.Replace("'", "")
                        Dim sStatus As Integer
                        ' CBool accepts "True"/"False" text and numbers, where any non-zero value
                        ' is True. Empty or other text makes CBool throw, and the catch then
                        ' defaults the card to status 1.
                        Try
                            Dim blnStatus As Boolean = CBool(dt.Rows(intI).Item(9).ToString.Replace("'", ""))
                            If blnStatus = True Then
                                sStatus = 1
                            Else
                                sStatus = 0
                            End If
                        Catch ex As Exception
                            sStatus = 1
                        End Try
                        ' A sheet with fewer than eleven columns makes Item(10) throw here, and
                        ' the whole row is skipped by the row-level catch.
                        Dim sLiftAccessLevel As String = Format(Val(dt.Rows(intI).Item(10).ToString.Replace("'", "")), "00")
                        Dim sPinCardNo As String
                        ' Val never throws on text, so this catch only handles a missing twelfth
                        ' column; that case falls back to "0000".
                        Try
                            sPinCardNo = Format(Val(dt.Rows(intI).Item(11).ToString.Replace("'", "")), "0000")
                        Catch ex As Exception
                            sPinCardNo = "0000"
                        End Try

                        ' The label shows the current card; it repaints when DoEvents runs at the
                        ' end of the iteration.
                        lblProgress.Text = "Importing card no : " & sCardno

                        ' Inserts into 25 columns. Values from the sheet go in as parameters; the
                        ' fixed values are written inline: empty strings, 'False' for AlarmCard
                        ' and GTCard, 1 for EmployeeSystemID and 'SYSTEM' for CardDB_13.
                        sSQL = "INSERT INTO CardDB(CardNo,PinCardNo,AccessLevel,Name,Region,Title,AlarmCard,GTCard,CardDB_01,CardDB_02,CardDB_03,CardDB_04,CardDB_05,CardDB_09,CardDB_10,CardDB_11,CardDB_12,DepartmentID_,CardDB_14,CardDB_15,CardDB_07,CardDB_08,Status,EmployeeSystemID,CardDB_13)"
                        sSQL = sSQL & "VALUES (@CardNo,"
                        sSQL = sSQL & "@PinCardNo,"
                        sSQL = sSQL & "@AccessLevel,"
                        sSQL = sSQL & "@Name,"
                        sSQL = sSQL & "@Region,"
                        sSQL = sSQL & "''," 'title
                        sSQL = sSQL & "'" & "False" & "'," 'AlarmCard
                        sSQL = sSQL & "'" & "False" & "'," 'GTCard
                        sSQL = sSQL & "@CardDB_01,"
                        sSQL = sSQL & "''," 'sCardDB_02
                        sSQL = sSQL & "''," 'sCardDB_03
                        sSQL = sSQL & "''," 'sCardDB_04
                        sSQL = sSQL & "''," 'sCardDB_05
                        sSQL = sSQL & "@CardDB_09," 'sCardDB_09
                        sSQL = sSQL & "@CardDB_10," 'sCardDB_10
                        sSQL = sSQL & "@CardDB_11," 'sCardDB_11
                        sSQL = sSQL & "''," 'sCardDB_12
                        sSQL = sSQL & "@DepartmentID,"
                        sSQL = sSQL & "''," 'sCardDB_14
                        sSQL = sSQL & "''," 'sCardDB_15
                        sSQL = sSQL & "@CardDB_07," 'sCardDB_07
                        sSQL = sSQL & "''," 'sCardDB_08
                        sSQL = sSQL & "@Status," ' status
                        ' Concatenating the integer 1 produces the literal "1," in the SQL text.
                        sSQL = sSQL & "" & 1 & "," ' Employee System ID
                        sSQL = sSQL & "'" & "SYSTEM" & "')" ' sCardDB_13

                        Dim cmd = New SqlClient.SqlCommand(sSQL, conn)
                        ' Formatting the padded number again gives the same text:
                        ' Val("0000012345") is 12345, which pads back to "0000012345".
                        cmd.Parameters.AddWithValue("@CardNo", Format(Val(sCardno), "0000000000"))
                        cmd.Parameters.AddWithValue("@PinCardNo", sPinCardNo)
                        cmd.Parameters.AddWithValue("@AccessLevel", Format(Val(sAccessLv), "00"))
                        cmd.Parameters.AddWithValue("@Name", sName)
                        cmd.Parameters.AddWithValue("@Region", sRegion)
                        ' The lift access level is stored in CardDB_01, matching the mapping
                        ' grid's Lift Access Level row.
                        cmd.Parameters.AddWithValue("@CardDB_01", Format(Val(sLiftAccessLevel), "00"))
                        cmd.Parameters.AddWithValue("@CardDB_09", sCompany)
                        cmd.Parameters.AddWithValue("@CardDB_10", sNRIC)
                        cmd.Parameters.AddWithValue("@CardDB_11", sRemark)
                        ' GetDepartmentID opens one more connection for each row and returns "1"
                        ' when the description is not found or the lookup fails.
                        cmd.Parameters.AddWithValue("@DepartmentID", GetDepartmentID(sDepartment))
                        cmd.Parameters.AddWithValue("@CardDB_07", sEmail)
                        ' Status is sent as the text "1" or "0".
                        cmd.Parameters.AddWithValue("@Status", sStatus.ToString)
                        If cmd.ExecuteNonQuery() > 0 Then
                            intRecordCount = intRecordCount + 1
                        End If
                    Catch ex As Exception

                    End Try
                    ' Increments after every row, including skipped ones, so the bar always
                    ' reaches Maximum.
                    pbImport.Value += 1
                    Application.DoEvents()
                Next
            End If

            pbImport.Visible = False
            pbImport.Value = 0
            Application.DoEvents()
            lblProgress.Visible = False
            lblProgress.Text = ""
            ' The Finally closes conn again; closing a SqlConnection that is already closed does
            ' not throw.
            conn.Close()
            MsgBox("Total " & intRecordCount & " records has been imported successfully.!", MsgBoxStyle.Information, "System")

        Catch ex As Exception
            pbImport.Visible = False
            pbImport.Value = 0
            Application.DoEvents()
            lblProgress.Visible = False
            lblProgress.Text = ""
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.ImportCardInfo'.", MsgBoxStyle.Critical, Application.ProductName)
        Finally
            conn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Calls UpdateDepartment for each row, using sheet columns 1 (code) and 2 (description). The
    ''' count includes every row that did not throw here. That covers rows whose department already
    ''' existed and rows whose insert failed, because UpdateDepartment returns instead of throwing.
    ''' </summary>
    Sub ImportDepartmentInfo()
        Dim intRecordCount As Integer = 0
        Dim dsImport As DataSet
        dsImport = New DataSet
        Dim strMac As String = Nothing
        Try
            pbImport.Visible = True
            pbImport.Maximum = 5
            pbImport.Value = 0
            lblProgress.Visible = True
            lblProgress.Text = "Importing Department .."
            pbImport.Value += 1
            Application.DoEvents()
            Dim dt As Data.DataTable = New DataTable
            dt = ds.Tables(0)
            ' Same empty-sheet guard as ImportCardInfo; this method opens no connection of its
            ' own, so there is nothing to close.
            If dt.Columns.Count <= 0 Or dt.Rows.Count <= 0 Then
                pbImport.Visible = False
                lblProgress.Visible = False
                pbImport.Value = 0
                Application.DoEvents()
                MsgBox("Warning.!!" & vbNewLine & "Invalid file format, please check the import file format [or] select a correct file.!", MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If
            pbImport.Value += 1
            pbImport.Maximum = dt.Rows.Count
            pbImport.Value = 0
            Dim strFromDate As String = "0"
            Dim strToDate As String = "0"
            Dim intI As Integer
            If dt.Rows.Count > 0 Then
                For intI = 0 To dt.Rows.Count - 1
                    Dim sSQL As String = ""
                    Try

                        Dim sDepartmentID As String = Format(Val(dt.Rows(intI).Item(0).ToString.Replace("'", "")), "0000000000")
                        Dim sDepartmentCode As String = dt.Rows(intI).Item(1).ToString.Replace("'", "")
                        Dim sDepartmentDesc As String = dt.Rows(intI).Item(2).ToString.Replace("'", "")
                        ' Departments are matched on description only; a row whose description
                        ' already exists leaves the stored code unchanged.
                        UpdateDepartment(sDepartmentCode, sDepartmentDesc)
                        lblProgress.Text = "Importing Department  : " & sDepartmentDesc
                        intRecordCount = intRecordCount + 1
                    Catch ex As Exception

                    End Try
                    pbImport.Value += 1
                    Application.DoEvents()
                Next
            End If

            pbImport.Visible = False
            pbImport.Value = 0
            Application.DoEvents()
            lblProgress.Visible = False
            lblProgress.Text = ""
            MsgBox("Total " & intRecordCount & " records has been imported successfully.!", MsgBoxStyle.Information, "System")

        Catch ex As Exception
            pbImport.Visible = False
            pbImport.Value = 0
            Application.DoEvents()
            lblProgress.Visible = False
            lblProgress.Text = ""
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'frmImportExcelData.ImportDepartmentInfo'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when CardDB already has a row with the ten-digit padded form of CardNo, so
    ''' "123" and "0000000123" match the same card. It also returns False on any error, so False
    ''' does not prove the card is absent.
    ''' </summary>
    Function CheckCardNo(ByVal CardNo As String) As Boolean

        Dim Found As Boolean = False
        Dim conn As SqlClient.SqlConnection = Nothing
        Try
            conn = New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
            conn.Open()

            Dim sSQL As String = "Select CardNo from CardDB Where CardNo=@CardNo"
            Dim cmd As New SqlClient.SqlCommand(sSQL, conn)
            cmd.Parameters.AddWithValue("@CardNo", Format(Val(CardNo), "0000000000"))
            Dim dtreader As SqlClient.SqlDataReader
            dtreader = cmd.ExecuteReader
            If dtreader.Read Then
                Found = True
            End If
            dtreader.Close()
            conn.Close()
            Return Found
        Catch ex As Exception
            Return False
        Finally
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Looks the department up by description and inserts it when missing, using the description as
    ''' both code and description. It returns True only if the department existed beforehand; False
    ''' means it was inserted or something failed. An empty description is looked up and inserted
    ''' like any other value.
    ''' </summary>
    Function CheckDepartment(ByVal Department As String) As Boolean

        Dim Found As Boolean = False
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim dtreader As SqlClient.SqlDataReader = Nothing
        Try
            conn = New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
            conn.Open()

            Dim sSQL As String = "Select DepartmentDescription from Departmenttbl Where DepartmentDescription=@Department"
            Dim cmd As New SqlClient.SqlCommand(sSQL, conn)
            cmd.Parameters.AddWithValue("@Department", Department)
            dtreader = cmd.ExecuteReader
            If dtreader.Read Then
                Found = True
            End If
            ' The reader must be closed before the insert runs on the same connection, because a
            ' SqlConnection allows only one open reader unless multiple active result sets are
            ' enabled.
            dtreader.Close()

            If Found = False Then
                sSQL = "INSERT INTO Departmenttbl(DepartmentCode,DepartmentDescription)"
                sSQL = sSQL & "VALUES (@DepartmentCode,"
                sSQL = sSQL & "@DepartmentDescription)"
                Dim cmd1 = New SqlClient.SqlCommand(sSQL, conn)
                cmd1.Parameters.AddWithValue("@DepartmentCode", Department.Replace("'", ""))
                cmd1.Parameters.AddWithValue("@DepartmentDescription", Department.Replace("'", ""))
                cmd1.ExecuteNonQuery()
            End If

            conn.Close()
            Return Found
        Catch ex As Exception
            Return False
        Finally
            ' Covers an exception thrown while the reader was still open; closing an already
            ' closed reader or connection does not throw.
            If dtreader IsNot Nothing Then dtreader.Close()
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Same check-then-insert as CheckDepartment, but the inserted row takes its code from
    ''' DepartmentCode. An existing description is left as it is, code included, and the return
    ''' value means "existed before" exactly as in CheckDepartment.
    ''' </summary>
    Function UpdateDepartment(ByVal DepartmentCode As String, ByVal Department As String) As Boolean

        Dim Found As Boolean = False
        Dim conn As SqlClient.SqlConnection = Nothing
        Try
            conn = New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
            conn.Open()

            Dim sSQL As String = "Select DepartmentDescription from Departmenttbl Where DepartmentDescription=@Department"
            Dim cmd As New SqlClient.SqlCommand(sSQL, conn)
            cmd.Parameters.AddWithValue("@Department", Department)
            Dim dtreader As SqlClient.SqlDataReader
            dtreader = cmd.ExecuteReader
            If dtreader.Read Then
                Found = True
            End If
            dtreader.Close()

            If Found = False Then
                sSQL = "INSERT INTO Departmenttbl(DepartmentCode,DepartmentDescription)"
                sSQL = sSQL & "VALUES (@DepartmentCode,"
                sSQL = sSQL & "@DepartmentDescription)"
                Dim cmd1 = New SqlClient.SqlCommand(sSQL, conn)
                cmd1.Parameters.AddWithValue("@DepartmentCode", DepartmentCode.Replace("'", ""))
                cmd1.Parameters.AddWithValue("@DepartmentDescription", Department.Replace("'", ""))
                cmd1.ExecuteNonQuery()
            End If

            conn.Close()
            Return Found
        Catch ex As Exception
            Return False
        Finally
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the ID of the first row whose description matches, as text. When nothing matches or
    ''' the query fails it returns "1", so those cards are filed under that ID.
    ''' </summary>
    Function GetDepartmentID(ByVal Department As String) As String

        ' Assigning the integer 1 to a String stores "1".
        Dim DepartmentID As String = 1
        Dim conn As SqlClient.SqlConnection = Nothing
        Try
            conn = New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
            conn.Open()

            Dim sSQL As String = "Select DepartmenID from Departmenttbl Where DepartmentDescription=@Department"
            Dim cmd As New SqlClient.SqlCommand(sSQL, conn)
            cmd.Parameters.AddWithValue("@Department", Department)
            Dim dtreader As SqlClient.SqlDataReader
            dtreader = cmd.ExecuteReader
            If dtreader.Read Then
                DepartmentID = dtreader(0).ToString
            End If
            dtreader.Close()

            conn.Close()
            Return DepartmentID
        Catch ex As Exception
            ' Returns 1, which is converted to the string "1", the same value as the not-found
            ' default.
            Return 1
        Finally
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the CurVer ProgID of Excel to pick a save filter, then writes the card template to the
    ''' chosen path. ".11" maps to the .xls-only filter, while ".12" and ".14" map to the filter
    ''' that offers both extensions.
    ''' </summary>
    Private Sub lnklbl_sample_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklbl_sample.LinkClicked
        SaveFileDialog_Sample.Title = "Save"
        Dim excelVersion As String = Nothing
        excelVersion = iCheck_Excel_Version_Installed()
        ' A missing key becomes "" so that ToUpper below cannot fail on Nothing.
        If excelVersion Is Nothing Then excelVersion = ""
        If excelVersion.ToUpper = "Excel.Application.11".ToUpper Then '2003
            lvVersion = 2003
        ElseIf excelVersion.ToUpper = "Excel.Application.12".ToUpper Then '2007
            lvVersion = 2007
        ElseIf excelVersion.ToUpper = "Excel.Application.14".ToUpper Then '2010
            lvVersion = 2007
        End If
        ' In VB, comparing a String with Nothing treats Nothing as "", so this catches the missing
        ' key converted above as well as an empty registry value.
        If excelVersion = Nothing Then
            MsgBox("Warning.!!" & vbNewLine & "Microsoft excel is not installed in this system. Install Office and try again.", MsgBoxStyle.Exclamation, Application.ProductName)
            Exit Sub
        End If

        SaveFileDialog_Sample.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        ' When lvVersion is still 0, neither branch runs and the dialog keeps whatever Filter it
        ' had before.
        If lvVersion = 2003 Then
            SaveFileDialog_Sample.Filter = "Excel Documents (*.xls) | *.xls"
        ElseIf lvVersion = 2007 Then
            SaveFileDialog_Sample.Filter = "Microsoft Excel Workbooks (*.xls)|*.xls;*.xlsx"
        End If
        SaveFileDialog_Sample.FileName = "CardDatafileformat"
        If SaveFileDialog_Sample.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveSampleCardData()
        End If
    End Sub
    ''' <summary>
    ''' Builds a one-row template in a DataTable whose twelve columns follow the order
    ''' ImportCardInfo reads. It copies the headers and the row into a new Excel workbook through
    ''' interop, colours the header, saves to the chosen path and quits Excel. It then offers to
    ''' reopen the file in a visible Excel.
    ''' </summary>
    Sub SaveSampleCardData()
        Dim excelApp As Microsoft.Office.Interop.Excel.ApplicationClass = Nothing

        Try
            Dim filename As String = SaveFileDialog_Sample.FileName
            pbImport.Visible = True
            Application.DoEvents()
            ' Maximum 5 allows two fixed steps plus one per sample row; adding more than three
            ' sample rows would push Value past Maximum, and the progress bar would throw.
            pbImport.Maximum = 5
            pbImport.Value = 0
            pbImport.Value += 1
            'Build the template table with its column headers
            Dim DataSet As System.Data.DataSet = New System.Data.DataSet()
            DataSet.Tables.Add()
            ' The header text is guidance for the user only; the import reads the columns by
            ' position and ignores these names.
            DataSet.Tables(0).Columns.Add("Card No #[Max 10]")
            DataSet.Tables(0).Columns.Add("Card Name [Max 50]")
            DataSet.Tables(0).Columns.Add("Staff No [Max 15]")
            DataSet.Tables(0).Columns.Add("Department [Max 50]")
            DataSet.Tables(0).Columns.Add("Access Level [Max 3]")
            DataSet.Tables(0).Columns.Add("Company [Max 50]")
            DataSet.Tables(0).Columns.Add("NRIC/Pass [Max 50]")
            DataSet.Tables(0).Columns.Add("Remark  [Max 100]")
            DataSet.Tables(0).Columns.Add("Email [Max 50]")

            DataSet.Tables(0).Columns.Add("Status [True/False]")
            DataSet.Tables(0).Columns.Add("Lift Access Level [Max 3]")
            DataSet.Tables(0).Columns.Add("Pin Card No [Max 4]")

            'Sample row
            Dim lpDataRow As System.Data.DataRow
            lpDataRow = DataSet.Tables(0).NewRow
            ' Sample values are stored as text. On import, Val turns "0000000000" into 0, which is
            ' formatted back to ten zeros.
            lpDataRow(0) = "0000000000"
            lpDataRow(1) = "Card User Name"
            lpDataRow(2) = "EMP10000"
            lpDataRow(3) = "New Department"
            lpDataRow(4) = "01"
            lpDataRow(5) = "Your Company Name"
            lpDataRow(6) = "888888-88-8888"
            lpDataRow(7) = "Remark Here"
            lpDataRow(8) = "test@email.com"
            lpDataRow(9) = "True"
            lpDataRow(10) = "01"
            lpDataRow(11) = "0000"
            DataSet.Tables(0).Rows.Add(lpDataRow)

            excelApp = New Microsoft.Office.Interop.Excel.ApplicationClass()

            Dim lpExcelBook As Microsoft.Office.Interop.Excel.Workbook = excelApp.Workbooks.Add()
            Dim lpSheet As Microsoft.Office.Interop.Excel.Worksheet = lpExcelBook.ActiveSheet()

            Dim lpDatatable As System.Data.DataTable = DataSet.Tables(0)
            Dim lpColIndex As Integer = 0
            Dim lpRowIndex As Integer = 0
            pbImport.Value += 1
            For Each lpDataColumn As System.Data.DataColumn In lpDatatable.Columns
                'Column names go into the first row
                lpColIndex += 1
                ' Application.Cells addresses the active sheet, which is the first sheet of the
                ' workbook just added, so headers land in row 1 of lpSheet.
                excelApp.Cells(1, lpColIndex) = lpDataColumn.ColumnName
            Next
            For Each lpDataRow2 As System.Data.DataRow In lpDatatable.Rows
                'Cells is mapped as Cells(row,column)
                lpRowIndex += 1
                lpColIndex = 0 'reset Column index so when we add a cell, we wont end up adding it after the last column
                For Each lpDataColumn As System.Data.DataColumn In lpDatatable.Columns
                    lpColIndex += 1
                    ' The +1 skips the header row, so the first data row is written to Excel row
                    ' 2.
                    excelApp.Cells(lpRowIndex + 1, lpColIndex) = lpDataRow2(lpDataColumn.ColumnName)
                Next
                pbImport.Value += 1
            Next
            ' A1:L1 covers exactly the twelve header columns; the range must grow if columns are
            ' added. VB's RGB returns the colour number that Excel's Interior.Color expects.
            lpSheet.Range("A1:L1").Font.Color = System.Drawing.ColorTranslator.ToOle(Color.White)
            lpSheet.Range("A1:L1").Interior.Color = RGB(128, 128, 255)
            lpSheet.Columns.AutoFit()
            Dim isFileAllowed As Boolean = False

            'Check if the target file can be written
            Try
                ' OpenWrite creates the file when it does not exist, and a failure here is
                ' swallowed. A locked file then makes the Delete or SaveAs below throw into the
                ' outer catch.
                Dim sr As System.IO.FileStream = System.IO.File.OpenWrite(filename)
                sr.Close()
            Catch ex As Exception
                isFileAllowed = False
            End Try

            ' The file is removed first so that SaveAs never meets an existing file at that path.
            If System.IO.File.Exists(filename) Then System.IO.File.Delete(filename)

            ' Only the file name and the access mode are given; the skipped optional arguments
            ' take Excel's defaults.
            lpExcelBook.SaveAs(filename,
                               , , , , , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)

            lpSheet = Nothing
            lpExcelBook = Nothing

            'Close the Excel process used to build the file
            Try
                ' Quit failures are ignored so the success message below still appears.
                excelApp.Quit()
            Catch ex As Exception

            End Try
            excelApp = Nothing

            If MsgBox("Sample Card Data file format has been saved successfully in " & vbNewLine & "'" & filename & "'. Do you wish to open it now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Application.ProductName) = MsgBoxResult.Yes Then
                Try
                    ' A second, visible Excel instance is started for the user and is left
                    ' running; any failure to open is ignored.
                    Dim lpShellApp As New Microsoft.Office.Interop.Excel.ApplicationClass
                    Dim lpShellWorkBook As Microsoft.Office.Interop.Excel.Workbook = lpShellApp.Workbooks.Open(filename)
                    'Makes application visible now
                    lpShellApp.Visible = True
                    lpShellWorkBook.Activate()

                Catch ex As Exception

                End Try

            End If
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()
        Catch ex As Exception
            ' Excel is quit here too, so a failure after it started does not leave the hidden
            ' instance open.
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()
            If excelApp IsNot Nothing Then
                Try
                    excelApp.Quit()
                Catch
                End Try
            End If
            ' Only an error whose message contains this exact text gets the friendlier "file
            ' already open" warning; every other error shows its own message.
            If ex.Message.ToString.IndexOf("Another process is running ! ") <> -1 Then
                MsgBox("Warning.!!" & vbNewLine & "Excel file already open, please close it and try again.!", MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'AddCard.SaveFileDialog_Sample_FileOk'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as SaveSampleCardData for the three department columns that ImportDepartmentInfo
    ''' reads by position. The header colouring is limited to A1:C1.
    ''' </summary>
    Sub SaveSampleDepartmentData()
        Dim excelApp As Microsoft.Office.Interop.Excel.ApplicationClass = Nothing

        Try
            Dim filename As String = SaveFileDialog_Sample.FileName
            pbImport.Visible = True
            Application.DoEvents()
            ' With one sample row the bar reaches 3 of 5 before it is reset.
            pbImport.Maximum = 5
            pbImport.Value = 0
            pbImport.Value += 1
            'Build the template table with its column headers
            Dim DataSet As System.Data.DataSet = New System.Data.DataSet()
            DataSet.Tables.Add()
            DataSet.Tables(0).Columns.Add("Department ID #[Max 999]")
            DataSet.Tables(0).Columns.Add("Department Code [Max 50]")
            DataSet.Tables(0).Columns.Add("Department Description [Max 50]")
            'Sample row
            Dim lpDataRow As System.Data.DataRow
            lpDataRow = DataSet.Tables(0).NewRow
            lpDataRow(0) = "1"
            lpDataRow(1) = "NEW DPT"
            lpDataRow(2) = "New Department"
            DataSet.Tables(0).Rows.Add(lpDataRow)

            excelApp = New Microsoft.Office.Interop.Excel.ApplicationClass()

            Dim lpExcelBook As Microsoft.Office.Interop.Excel.Workbook = excelApp.Workbooks.Add()
            Dim lpSheet As Microsoft.Office.Interop.Excel.Worksheet = lpExcelBook.ActiveSheet()

            Dim lpDatatable As System.Data.DataTable = DataSet.Tables(0)
            Dim lpColIndex As Integer = 0
            Dim lpRowIndex As Integer = 0
            pbImport.Value += 1
            For Each lpDataColumn As System.Data.DataColumn In lpDatatable.Columns
                'Column names go into the first row
                lpColIndex += 1
                excelApp.Cells(1, lpColIndex) = lpDataColumn.ColumnName
            Next
            For Each lpDataRow2 As System.Data.DataRow In lpDatatable.Rows
                'Cells is mapped as Cells(row,column)
                lpRowIndex += 1
                lpColIndex = 0 'reset Column index so when we add a cell, we wont end up adding it after the last column
                For Each lpDataColumn As System.Data.DataColumn In lpDatatable.Columns
                    lpColIndex += 1
                    excelApp.Cells(lpRowIndex + 1, lpColIndex) = lpDataRow2(lpDataColumn.ColumnName)
                Next
                pbImport.Value += 1
            Next
            ' The range covers the three header cells only.
            lpSheet.Range("A1:C1").Font.Color = System.Drawing.ColorTranslator.ToOle(Color.White)
            lpSheet.Range("A1:C1").Interior.Color = RGB(128, 128, 255)
            lpSheet.Columns.AutoFit()
            Dim isFileAllowed As Boolean = False

            'Check if the target file can be written
            Try
                Dim sr As System.IO.FileStream = System.IO.File.OpenWrite(filename)
                sr.Close()
            Catch ex As Exception
                isFileAllowed = False
            End Try

            If System.IO.File.Exists(filename) Then System.IO.File.Delete(filename)

            lpExcelBook.SaveAs(filename,
                               , , , , , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)

            lpSheet = Nothing
            lpExcelBook = Nothing

            'Close the Excel process used to build the file
            Try
                excelApp.Quit()
            Catch ex As Exception

            End Try
            excelApp = Nothing

            If MsgBox("Sample Department Data file format has been saved successfully in " & vbNewLine & "'" & filename & "'. Do you wish to open it now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Application.ProductName) = MsgBoxResult.Yes Then
                Try
                    Dim lpShellApp As New Microsoft.Office.Interop.Excel.ApplicationClass
                    Dim lpShellWorkBook As Microsoft.Office.Interop.Excel.Workbook = lpShellApp.Workbooks.Open(filename)
                    'Makes application visible now
                    lpShellApp.Visible = True
                    lpShellWorkBook.Activate()

                Catch ex As Exception

                End Try

            End If
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()
        Catch ex As Exception
            pbImport.Value = 0
            pbImport.Visible = False
            Application.DoEvents()
            If excelApp IsNot Nothing Then
                Try
                    excelApp.Quit()
                Catch
                End Try
            End If
            If ex.Message.ToString.IndexOf("Another process is running ! ") <> -1 Then
                MsgBox("Warning.!!" & vbNewLine & "Excel file already open, please close it and try again.!", MsgBoxStyle.Exclamation, Application.ProductName)
                Exit Sub
            End If
            MsgBox("Error.!!" & vbNewLine & ex.Message.ToString & vbNewLine & vbNewLine & "Error on: 'AddDept.SaveFileDialog_Sample_FileOk'.", MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the default value of HKEY_CLASSES_ROOT\Excel.Application\CurVer, read through an
    ''' empty value name, such as "Excel.Application.14". It returns Nothing when the key is missing
    ''' or reading fails.
    ''' </summary>
    Private Function iCheck_Excel_Version_Installed() As String
        'Reference: Microsoft.Win32

        Dim lpKey As Microsoft.Win32.RegistryKey = Nothing
        'Default subkey
        Dim SubKey As String = String.Empty

        Dim lpRegCheck As String = "[8-9]$"

        'Clean memory
        lpKey = Nothing

        Try
            lpKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Excel.Application\CurVer", False)

            'Nothing? then nothing
            If lpKey Is Nothing Then
                Return Nothing
            Else
                ' GetValue returns an Object, which is converted implicitly to the String return
                ' type.
                Return lpKey.GetValue(SubKey)
            End If

        Catch ex As Exception
            Return Nothing
        Finally
            'Clean memory objects
            If lpKey IsNot Nothing Then lpKey.Close()
        End Try
    End Function
    ''' <summary>
    ''' Same version check and filter choice as lnklbl_sample_LinkClicked, but it suggests a
    ''' department file name and writes the department template.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        SaveFileDialog_Sample.Title = "Save"
        Dim excelVersion As String = Nothing
        excelVersion = iCheck_Excel_Version_Installed()
        If excelVersion Is Nothing Then excelVersion = ""
        If excelVersion.ToUpper = "Excel.Application.11".ToUpper Then '2003
            lvVersion = 2003
        ElseIf excelVersion.ToUpper = "Excel.Application.12".ToUpper Then '2007
            lvVersion = 2007
        ElseIf excelVersion.ToUpper = "Excel.Application.14".ToUpper Then '2010
            lvVersion = 2007
        End If
        If excelVersion = Nothing Then
            MsgBox("Warning.!!" & vbNewLine & "Microsoft excel is not installed in this system. Install Office and try again.", MsgBoxStyle.Exclamation, Application.ProductName)
            Exit Sub
        End If

        SaveFileDialog_Sample.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        If lvVersion = 2003 Then
            SaveFileDialog_Sample.Filter = "Excel Documents (*.xls) | *.xls"
        ElseIf lvVersion = 2007 Then
            SaveFileDialog_Sample.Filter = "Microsoft Excel Workbooks (*.xls)|*.xls;*.xlsx"
        End If
        SaveFileDialog_Sample.FileName = "DepartmentDatafileformat"
        If SaveFileDialog_Sample.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveSampleDepartmentData()
        End If
    End Sub

End Class
