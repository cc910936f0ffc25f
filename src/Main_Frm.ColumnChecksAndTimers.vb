Imports BCE.Data
Imports BCE.AutoCount.Invoicing
Imports BCE.AutoCount.Invoicing.Sales
Imports BCE.AutoCount.XtraUtils
Imports BCE.Utils
Imports BCE.AutoCount.DocumentNumbering
Imports System.Threading
Imports Newtonsoft.Json
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The signature matches AddToList so that BeginInvoke can queue AddToList itself, with the
    ''' same text, onto the form's thread.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal [text] As String)

    ''' <summary>
    ''' Appends a line to the log list; a call from another thread is marshalled to the form's thread.
    ''' </summary>
    Private Sub AddToList(ByVal [text] As String)
        ' A worker thread takes this branch. BeginInvoke posts the call and returns without
        ' waiting. The queued call then re-enters AddToList on the UI thread, where InvokeRequired
        ' is False, so the Else branch adds the line.
        If Log_LBox.InvokeRequired Then
            Log_LBox.BeginInvoke(New SetTextCallback(AddressOf AddToList), [text])
        Else
            ' Each entry is prefixed with the local time as yyyy-MM-dd HH:mm:ss and two spaces.
            ' Entries are only ever appended, so the list grows for as long as the form runs.
            Log_LBox.Items.Add(Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & [text])
            ' Setting TopIndex to the last index keeps the newest entry scrolled into view after
            ' every append.
            Log_LBox.TopIndex = Log_LBox.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Adds Z_License.AllowCSNegativeQty when it is missing. Returns False when the column is still
    ''' absent after the ALTER, or when an exception was logged.
    ''' </summary>
    Private Function CheckGatewayTablesAllowCSNegativeQtyColumn() As Boolean
        Try
            Dim str_SQL As String = ""
            Dim int_Result As Integer = 0
            Dim dt_This As DataTable
            Dim int_Count As Integer = 0

            ' The column is looked up in the catalogue by table and column name. A result of 0
            ' means the column is absent.
            str_SQL = "SELECT Count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_License' AND COLUMN_NAME = 'AllowCSNegativeQty'"
            dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
            ' If GetDataTable returns Nothing, int_Count stays 0 and the ALTER is attempted
            ' anyway.
            If Not dt_This Is Nothing Then
                int_Count = dt_This.Rows(0)(0)
            End If
            ' The ALTER and the reset run only when the column is missing, so later startups leave
            ' existing AllowCSNegativeQty values alone.
            If int_Count = 0 Then
                str_SQL = "Alter Table Z_License Add AllowCSNegativeQty bit "
                int_Result = Lobj_DBSetting.ExecuteNonQuery(str_SQL)
                ' The ExecuteNonQuery result is not inspected. Success is judged only by whether
                ' this second catalogue query now finds the column.
                str_SQL = "SELECT count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_License' AND COLUMN_NAME = 'AllowCSNegativeQty'"
                dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
                If Not dt_This Is Nothing Then
                    int_Count = dt_This.Rows(0)(0)
                End If
                If int_Count > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTablesAllowCSNegativeQtyColumn()", "Add AllowCSNegativeQty Column in Z_LicenseNumber table ... Done", TraceEventType.Information)
                    ' Existing rows get NULL in a newly added bit column. They are set to 0 here
                    ' so that every license starts with the flag off rather than NULL.
                    Lobj_DBSetting.ExecuteNonQuery("Update Z_License set AllowCSNegativeQty=0")
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTablesAllowCSNegativeQtyColumn()", " Add AllowCSNegativeQty Column in Z_LicenseNumber table ... Error", TraceEventType.Error)
                    AddToList("Add AllowCSNegativeQty Column in Z_LicenseNumber table ... Error")
                    Return (False)
                End If
            End If
        Catch ex As Exception
            Lobj_Logger.LogException("", "CheckGatewayTablesAllowCSNegativeQtyColumn()", ex)
            Return (False)
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' Adds Z_License.ResetPassword when it is missing, using the same check, ALTER, recheck and
    ''' reset-to-0 sequence. It returns False when the column is still absent after the ALTER or
    ''' when an exception is logged, and True otherwise, including when the column already existed.
    ''' </summary>
    Private Function CheckGatewayTablesResetPasswordColumn() As Boolean
        Try
            Dim str_SQL As String = ""
            Dim int_Result As Integer = 0
            Dim dt_This As DataTable
            Dim int_Count As Integer = 0

            str_SQL = "SELECT Count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_License' AND COLUMN_NAME = 'ResetPassword'"
            dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
            If Not dt_This Is Nothing Then
                int_Count = dt_This.Rows(0)(0)
            End If
            If int_Count = 0 Then
                str_SQL = "Alter Table Z_License Add ResetPassword bit "
                int_Result = Lobj_DBSetting.ExecuteNonQuery(str_SQL)
                str_SQL = "SELECT count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_License' AND COLUMN_NAME = 'ResetPassword'"
                dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
                If Not dt_This Is Nothing Then
                    int_Count = dt_This.Rows(0)(0)
                End If
                If int_Count > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTablesResetPasswordColumn()", "Add ResetPassword Column in Z_LicenseNumber table ... Done", TraceEventType.Information)
                    Lobj_DBSetting.ExecuteNonQuery("Update Z_License set ResetPassword=0")
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTablesResetPasswordColumn()", " Add ResetPassword Column in Z_LicenseNumber table ... Error", TraceEventType.Error)
                    AddToList("Add ResetPassword Column in Z_LicenseNumber table ... Error")
                    Return (False)
                End If
            End If
        Catch ex As Exception
            Lobj_Logger.LogException("", "CheckGatewayTablesResetPasswordColumn()", ex)
            Return (False)
        End Try
        Return (True)
    End Function


    ''' <summary>
    ''' Adds Z_GatewaySetting.DefaultUnitPrice as nvarchar(100) when it is missing and fills
    ''' existing rows with 'Latest History Price'. InitDBSetting compares against that exact string
    ''' to choose the price radio button. It returns False only when the recheck fails. An exception
    ''' is logged and the function still returns True.
    ''' </summary>
    Private Function CheckGatewaySettingTablesDefaultUnitPriceColumn() As Boolean
        Try
            Dim str_SQL As String = ""
            Dim int_Result As Integer = 0
            Dim dt_This As DataTable
            Dim int_Count As Integer = 0

            str_SQL = "SELECT Count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_GatewaySetting' AND COLUMN_NAME = 'DefaultUnitPrice'"
            dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
            If Not dt_This Is Nothing Then
                int_Count = dt_This.Rows(0)(0)
            End If
            If int_Count = 0 Then
                str_SQL = "Alter Table Z_GatewaySetting Add DefaultUnitPrice nvarchar(100) "
                int_Result = Lobj_DBSetting.ExecuteNonQuery(str_SQL)
                str_SQL = "SELECT count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_GatewaySetting' AND COLUMN_NAME = 'DefaultUnitPrice'"
                dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
                If Not dt_This Is Nothing Then
                    int_Count = dt_This.Rows(0)(0)
                End If
                If int_Count > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewaySettingTablesDefaultUnitPriceColumn()", "Add DefaultUnitPrice Column in Z_GatewaySetting table ... Done", TraceEventType.Information)
                    ' This literal must stay identical to the one compared in InitDBSetting; any
                    ' other stored value selects the selling-price option there.
                    Lobj_DBSetting.ExecuteNonQuery("Update Z_GatewaySetting set DefaultUnitPrice='Latest History Price'")
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewaySettingTablesDefaultUnitPriceColumn()", " Add DefaultUnitPrice Column in Z_GatewaySetting table ... Error", TraceEventType.Error)
                    AddToList("Add DefaultUnitPrice Column in Z_GatewaySetting table ... Error")
                    Return (False)
                End If
            End If
        Catch ex As Exception
            Lobj_Logger.LogException("", "CheckGatewaySettingTablesDefaultUnitPriceColumn()", ex)
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' Adds Z_GatewaySetting.CheckDuplicate as a bit column and sets existing rows to 0, which
    ''' InitDBSetting shows as an unchecked Duplicate box. Like the DefaultUnitPrice check, a logged
    ''' exception still ends in True.
    ''' </summary>
    Private Function CheckGatewaySettingTablesColumn() As Boolean
        Try
            Dim str_SQL As String = ""
            Dim int_Result As Integer = 0
            Dim dt_This As DataTable
            Dim int_Count As Integer = 0

            str_SQL = "SELECT Count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_GatewaySetting' AND COLUMN_NAME = 'CheckDuplicate'"
            dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
            If Not dt_This Is Nothing Then
                int_Count = dt_This.Rows(0)(0)
            End If
            If int_Count = 0 Then
                str_SQL = "Alter Table Z_GatewaySetting Add CheckDuplicate bit "
                int_Result = Lobj_DBSetting.ExecuteNonQuery(str_SQL)
                str_SQL = "SELECT count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_GatewaySetting' AND COLUMN_NAME = 'CheckDuplicate'"
                dt_This = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
                If Not dt_This Is Nothing Then
                    int_Count = dt_This.Rows(0)(0)
                End If
                If int_Count > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewaySettingTablesColumn()", "Add CheckDuplicate Column in Z_GatewaySetting table ... Done", TraceEventType.Information)
                    Lobj_DBSetting.ExecuteNonQuery("Update Z_GatewaySetting set CheckDuplicate=0")
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewaySettingTablesColumn()", " Add CheckDuplicate Column in Z_GatewaySetting table ... Error", TraceEventType.Error)
                    AddToList("Add CheckDuplicate Column in Z_GatewaySetting table ... Error")
                    Return (False)
                End If
            End If

        Catch ex As Exception
            Lobj_Logger.LogException("", "CheckGatewaySettingTablesColumn()", ex)
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' Raises the local next license number when the given hexadecimal license number is ahead of
    ''' it. For example, "00FF" parses to 255; if the stored NextNumber is 200, NextNumber becomes
    ''' 256 and Hexadecimal becomes "00ff".
    ''' </summary>
    Private Sub UpdateNextLicenseNumber(ByVal str_LicenseNum As String)

        ' Rows(0) assumes Z_LicenseNumber holds at least one row. Only the first row's NextNumber
        ' is compared, although the UPDATE below has no WHERE clause and so writes to every row.
        Dim dt_Sequence As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_LicenseNUmber")
        Dim int_Depeloper_NextNumber As Integer = dt_Sequence.Rows(0)("NextNumber")
        ' A blank or whitespace-only value becomes "0000", which parses to 0. Zero can never
        ' exceed a non-negative stored NextNumber, so nothing is written in that case.
        If String.IsNullOrWhiteSpace(str_LicenseNum) OrElse str_LicenseNum = "" Then
            str_LicenseNum = "0000"
        End If
        ' Prefixing "&H" makes Val read the text as hexadecimal. The resulting Double is converted
        ' to Integer on assignment.
        Dim int_Sever_NextNumber As Integer = Val("&H" & str_LicenseNum)
        If int_Sever_NextNumber > int_Depeloper_NextNumber Then
            ' The "x4" format gives lowercase hex padded to at least four digits, for example 10
            ' becomes "000a". The stored hex is the server's number, while NextNumber is that
            ' number plus one.
            Lobj_DBSetting.ExecuteNonQuery("Update Z_LicenseNumber set NextNumber='" & int_Sever_NextNumber + 1 & "', Hexadecimal = '" & int_Sever_NextNumber.ToString("x4") & "'")
        End If
    End Sub

    ''' <summary>
    ''' On a right-click over a data row (not the header, whose RowIndex is -1), the row is selected
    ''' and made current before the menu opens. The Delete and Download Setting handlers therefore
    ''' act on the row that was clicked. Cells(1) requires the grid to have at least two columns.
    ''' </summary>
    Private Sub DataGridView_License_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView_License.CellMouseUp
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso e.RowIndex >= 0 Then
            Me.DataGridView_License.Rows(e.RowIndex).Selected = True
            Me.DataGridView_License.CurrentCell = Me.DataGridView_License.Rows(e.RowIndex).Cells(1)
            Me.ContextMenuStrip1.Show(Me.DataGridView_License, e.Location)
            ' The strip is shown a second time at the screen position of the cursor, so this
            ' placement is the one that remains.
            ContextMenuStrip1.Show(Cursor.Position)
        End If
    End Sub

    ''' <summary>
    ''' Column 0 of the selected row holds the Device ID, so a row must be selected before this menu
    ''' item runs. The grid row is removed and the local record is flagged only when DeleteInServer
    ''' returns an empty string.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If MessageBox.Show("Are You sure want to delete Device ID:" & DataGridView_License.SelectedRows.Item(0).Cells.Item(0).Value.ToString & "?",
                           Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            ' The ID is captured before RemoveAt because once the row is removed it can no longer
            ' be read from the selection.
            Dim LineDeviceId As String = DataGridView_License.SelectedRows.Item(0).Cells.Item(0).Value.ToString()

            If DeleteInServer() = "" Then
                DataGridView_License.Rows.RemoveAt(DataGridView_License.Rows.GetFirstRow(DataGridViewElementStates.Selected))
                ' The local record is soft-deleted by setting IsDeleted=1, not removed. Single
                ' quotes are doubled so that an ID containing an apostrophe stays inside the SQL
                ' literal.
                Lobj_DBSetting.ExecuteNonQuery("Update Z_License set IsDeleted=1 where DeviceID='" & LineDeviceId.Replace("'", "''") & "'")
            Else
                ' On failure the row is still present and selected, so the ID can be read again
                ' for the message.
                MessageBox.Show("Fail To Delete Device ID:" & DataGridView_License.SelectedRows.Item(0).Cells.Item(0).Value.ToString,
                                           Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
            Me.DataGridView_License.ClearSelection()

        End If
    End Sub

    ''' <summary>
    ''' Each tick checks for demo or expired licenses and then for a newer gateway version.
    ''' str_FunctName and str_LogSummary are updated before each step so that the Catch logs which
    ''' step failed.
    ''' </summary>
    Private Sub LicenseCheck_Tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseCheck_Tmr.Tick
        Dim str_FunctName As String = ""
        Dim str_LogSummary As String = ""
        Try
            str_FunctName = "LicenseCheck_Tmr_Tick"
            str_LogSummary = "Check Demo or Expiring License"
            Lobj_Logger.LogEntry("", str_FunctName, str_LogSummary, TraceEventType.Information)
            ' The timer is disabled while the queries and the version check run, so a slow tick
            ' cannot overlap the next one. The Finally block re-enables it even after an
            ' exception.
            LicenseCheck_Tmr.Enabled = False
            Dim str_SQL As String = ""
            Dim int_Count As Integer = 0

            ' The server's getDate() is compared with Expiring, so expiry follows the database
            ' clock rather than this machine's clock. Rows marked Digit='Demo' match regardless of
            ' date.
            str_SQL = "select * from Z_License where Digit='Demo' or getDate()>Expiring"
            Dim dt_This As DataTable = Lobj_DBSetting.GetDataTable(str_SQL, False, Nothing)
            If dt_This.Rows.Count > 0 Then
                ' RefreshCompanyLicense runs on the form's thread. From another thread it is
                ' called with the blocking Invoke, so the version check below starts only after
                ' the refresh finishes.
                If Me.InvokeRequired Then
                    Dim d As New MethodInvoker(AddressOf RefreshCompanyLicense)
                    Me.Invoke(d)
                Else
                    RefreshCompanyLicense()
                End If
            End If

            str_FunctName = "LicenseCheck_Tmr_Tick"
            str_LogSummary = "Check Latest Gateway version"
            Lobj_Logger.LogEntry("", str_FunctName, str_LogSummary, TraceEventType.Information)
            CheckGatewayLatestVersionFromWebService()

        Catch ex As Exception
            Lobj_Logger.LogEntry("", str_FunctName, str_LogSummary, TraceEventType.Error)
            Lobj_Logger.LogException("", str_FunctName, ex)
        Finally
            LicenseCheck_Tmr.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Acts as a start-up countdown. Each tick logs StartProgramInTime and decrements it. For a
    ''' starting value of 3, ticks report 3, 2 and 1, and the fourth tick stops the timer and starts
    ''' the program.
    ''' </summary>
    Private Sub Timer_DelayProgram_Tick(sender As Object, e As EventArgs) Handles Timer_DelayProgram.Tick
        Dim str_FunctName As String = ""
        Dim str_LogSummary As String = ""
        Try
            str_FunctName = "Timer_DelayProgram"
            str_LogSummary = "Delay Start Program"
            Lobj_Logger.LogEntry("", str_FunctName, str_LogSummary, TraceEventType.Information)

            If StartProgramInTime > 0 Then
                AddToList("Program will be start in " & StartProgramInTime & " Second")
                Lobj_Logger.LogEntry("", str_FunctName, "Program will be start in " & StartProgramInTime & " Second", TraceEventType.Information)
                StartProgramInTime = StartProgramInTime - 1
            Else
                ' The timer is stopped before connecting, so the connection and start sequence
                ' runs only once.
                Timer_DelayProgram.Stop()
                AddToList("Program Start")
                Lobj_Logger.LogEntry("", str_FunctName, "Program Start", TraceEventType.Information)
                '-------- #Initialize DBSetting (From Class "DBSetting") --------
                Lboo_DBConnected = InitDBSetting()

                If Lboo_DBConnected = True Then 'If the connection is set up
                    ' Start_Btn_Click is invoked directly, with Nothing for sender and arguments,
                    ' and only when both the database connection and IsIpValid succeed.
                    If IsIpValid() Then
                        Start_Btn_Click(Nothing, Nothing)
                    End If
                End If
            End If

        Catch ex As Exception
            Lobj_Logger.LogEntry("", str_FunctName, str_LogSummary, TraceEventType.Error)
            Lobj_Logger.LogException("", str_FunctName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Connects to the book named in the config file, logs the accounting user in, creates the gateway's
    ''' tables and views and shows the saved settings. Returns whether the connection stands.
    ''' </summary>
    Private Function InitDBSetting() As Boolean
        Dim str_FunctName As String = "InitDBSetting"
        Dim dt_Setting As DataTable
        Try
            AddToList("Connecting to database " & Lobj_DatabaseConfig.DBName & " on " & Lobj_DatabaseConfig.DBServer)
            ' Lobj_DBSetting is replaced here, and the other methods in this file query through
            ' whatever instance this call leaves.
            Lobj_DBSetting = New BCE.Data.DBSetting(BCE.Data.DBServerType.SQL2000, Lobj_DatabaseConfig.DBServer, Lobj_DatabaseConfig.DBUser, Lobj_DatabaseConfig.DBPassword, Lobj_DatabaseConfig.DBName)
            BCE.AutoCount.MainEntry.Startup.Default.SubProjectStartup(Lobj_DBSetting)
            ' The accounting password is kept encrypted in the config and decrypted only for this
            ' Login call.
            If Not BCE.AutoCount.Authentication.UserAuthentication.GetOrCreate(Lobj_DBSetting).Login(Lobj_DatabaseConfig.AcUser, Std.Utilities.DataProtection.StringProtection_Cls.Decrypt(Lobj_DatabaseConfig.AcPassword)) Then
                AddToList("Login failed for user " & Lobj_DatabaseConfig.AcUser)
                Lobj_Logger.LogEntry("", str_FunctName, "Login failed for user " & Lobj_DatabaseConfig.AcUser, TraceEventType.Error)
                SysStatus_TSLabel.Text = "Database login failed"
                Return False
            End If
            ' Tables and views are checked before the settings are read, so that columns such as
            ' CheckDuplicate and DefaultUnitPrice exist when Z_GatewaySetting is selected below.
            CheckGatewayTables()
            CheckGatewayView()

            dt_Setting = Lobj_DBSetting.GetDataTable("select * from Z_GatewaySetting", False)
            If dt_Setting.Rows.Count > 0 Then
                ' AndAlso stops before the conversion when the value is DBNull, so a NULL flag
                ' shows as unchecked instead of throwing.
                Notification_CheckBox.Checked = Not IsDBNull(dt_Setting.Rows(0)("Notification")) AndAlso dt_Setting.Rows(0)("Notification")
                Duplicate_CheckBox.Checked = Not IsDBNull(dt_Setting.Rows(0)("CheckDuplicate")) AndAlso dt_Setting.Rows(0)("CheckDuplicate")
                ' Convert.ToString turns DBNull into an empty string, which fails the comparison
                ' and leaves the selling-price option selected.
                LatestHistoryPrice_RadioButton.Checked = (Convert.ToString(dt_Setting.Rows(0)("DefaultUnitPrice")) = "Latest History Price")
                SellingPrice_RadioButton.Checked = Not LatestHistoryPrice_RadioButton.Checked
                URL_TextBox.Text = Convert.ToString(dt_Setting.Rows(0)("Url"))
            End If
            dt_Setting = Lobj_DBSetting.GetDataTable("select * from Z_PrintingSetting", False)
            If dt_Setting.Rows.Count > 0 Then
                ' Assigning a DBNull or an out-of-range copy count to a NumericUpDown throws. The
                ' Catch then reports the whole connection as failed and returns False.
                NoOfCopyTaxInvoice_NumericUpDown.Value = dt_Setting.Rows(0)("NoOfCopyTaxInvoice")
                NoOfCopyStockReturn_NumericUpDown.Value = dt_Setting.Rows(0)("NoOfCopyStockReturn")
                NoOfCopyPaymentReceipt_NumericUpDown.Value = dt_Setting.Rows(0)("NoOfCopyPaymentReceipt")
                NoOfCopySalesOrder_NumericUpDown.Value = dt_Setting.Rows(0)("NoOfCopySalesOrder")
            End If
            dt_Setting = Lobj_DBSetting.GetDataTable("select * from Z_PermissionSetting", False)
            If dt_Setting.Rows.Count > 0 Then
                ' These flags are read without a DBNull check, so a NULL permission value also
                ' ends in the Catch.
                AllowEditCashSales_CheckBox.Checked = dt_Setting.Rows(0)("AllowEditCashSales")
                AllowEditStockReturn_CheckBox.Checked = dt_Setting.Rows(0)("AllowEditStockReturn")
                AllowEditSalesOrder_CheckBox.Checked = dt_Setting.Rows(0)("AllowEditSalesOrder")
            End If

            SysStatus_TSLabel.Text = "Database connected"
            AddToList("Connected to database " & Lobj_DatabaseConfig.DBName)
            Lobj_Logger.LogEntry("", str_FunctName, "Connected to database " & Lobj_DatabaseConfig.DBName, TraceEventType.Information)
            Return True
        Catch ex As Exception
            ' Any exception, including one from reading the settings after a successful login, is
            ' reported as a failed connection. Lobj_DBSetting keeps the instance created above.
            AddToList("Connect to database failed! " & ex.Message)
            Lobj_Logger.LogException("", str_FunctName, ex)
            SysStatus_TSLabel.Text = "Database connection failed"
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The dialog gets the selected row's Device ID, the shared database setting and the current
    ''' download config. Because ShowDialog is modal, the config is read back only after the dialog
    ''' closes.
    ''' </summary>
    Private Sub DownloadSettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadSettingToolStripMenuItem.Click
        Dim frm As New DownloadSettings_Frm
        frm.str_DeviceId = DataGridView_License.SelectedRows.Item(0).Cells.Item(0).Value.ToString
        frm.Lobj_DBSetting = Lobj_DBSetting
        frm.Lobj_DBConfig = Lobj_DownloadSettingConfig

        frm.ShowDialog()

        ' A Nothing config left by the dialog keeps the previous Lobj_DownloadSettingConfig
        ' instead of clearing it.
        If Not frm.Lobj_DBConfig Is Nothing Then
            Lobj_DownloadSettingConfig = frm.Lobj_DBConfig
        End If

    End Sub

    ''' <summary>
    ''' Runs on demand the same version check that LicenseCheck_Tmr_Tick runs on every tick.
    ''' </summary>
    Private Sub CheckVersion_Btn_Click(sender As Object, e As EventArgs) Handles CheckVersion_Btn.Click
        CheckGatewayLatestVersionFromWebService()
    End Sub

    ''' <summary>
    ''' Process.Start hands the address to the system's default handler, normally the browser.
    ''' </summary>
    Private Sub Download_LinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles Download_LinkLabel.LinkClicked
        System.Diagnostics.Process.Start("http://updates.example:10088/Downloads/AutoCountGateway/")
    End Sub

    ''' <summary>
    ''' Pairs a result code with a description. The parameterless constructor yields OK with an
    ''' empty description, so a caller only needs to set fields on error.
    ''' </summary>
    Public Class Response
        Public Result As Result_Enum = Result_Enum.OK
        Public ResultDesc As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal enm_Result As Result_Enum, ByVal str_ResultDesc As String)
            Result = enm_Result
            ResultDesc = str_ResultDesc
        End Sub

        ''' <summary>
        ''' The values are fixed at 0 for OK and 1 for Error, so the numeric form of the enum stays
        ''' stable.
        ''' </summary>
        Public Enum Result_Enum As Integer
            OK = 0
            [Error] = 1
        End Enum
    End Class
End Class
