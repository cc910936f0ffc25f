' Edits a server configuration object: the SQL Server connection, the BCE login, and the licence
' mode (dongle or licence code). Load copies the object's values into the controls, and Save
' copies them back. Test Connection and the database list work only from the current control
' values. The caller reads the public config object after the form closes. It is Nothing unless
' Save ran, so a closed or cancelled form yields no config.
Imports System.Windows.Forms
Imports System.Data.SqlClient

Public Class DBSettings_Frm
    ''' <summary>
    ''' Filled by the caller before showing the form; Load reads it, so it must not be Nothing at
    ''' that point.
    ''' </summary>
    Public Lobj_DBConfig As New ServerConfig_Cls
    ''' <summary>
    ''' Stays empty when the window is closed without a button; FormClosing treats that as a cancel.
    ''' </summary>
    Dim Lstr_Action As String = ""
    ''' <summary>
    ''' Has no control on the form; it is read at Load and written back unchanged at Save, so the
    ''' value survives an edit.
    ''' </summary>
    Dim int_DelayProgram As Integer = 0
    Dim Lobj_Logger As New Logger_Cls

    Private Sub DBSettings_Frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Covers closing from the title bar: without this the caller would receive the config
        ' unchanged but still non-Nothing, as if saved.
        If Lstr_Action = "" Then
            Lobj_DBConfig = Nothing
        End If
    End Sub

    Private Sub DBSettings_Frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This must run before the login fields are filled. Changing the check fires
        ' DefaultSA_CheckBox_CheckedChanged, which overwrites or clears the user name and password.
        DefaultSA_CheckBox.Checked = Lobj_DBConfig.DefaultSA
        SqlInstance_CBox.Text = Lobj_DBConfig.DBServer
        UserName_TBox.Text = Lobj_DBConfig.DBUser
        Password_TBox.Text = Lobj_DBConfig.DBPassword
        DBName_CBox.Text = Lobj_DBConfig.DBName
        AcUserName_TBox.Text = Lobj_DBConfig.AcUser
        ' The stored login password is encrypted; Save_Btn_Click encrypts it again with the
        ' matching Encrypt call.
        AcPassword_TBox.Text = Std.Utilities.DataProtection.StringProtection_Cls.Decrypt(Lobj_DBConfig.AcPassword)
        ' Any value other than "Dongle", including an empty one, selects licence-code mode.
        If Lobj_DBConfig.LicenseType = "Dongle" Then
            Dongle_RadioButton.Checked = True
        Else
            LicenseCode_RadioButton.Checked = True
        End If
        ' Must follow the radio selection. Checking LicenseCode_RadioButton clears these two
        ' controls in its handler, and these lines then restore the stored values.
        DongleServerName_TBox.Text = Lobj_DBConfig.DongleServerName
        ' NumericUpDown rejects a stored port outside its Minimum–Maximum range with an exception.
        DonglePort_NumUD.Value = Lobj_DBConfig.DonglePort
        int_DelayProgram = Lobj_DBConfig.DelayProgram
    End Sub

    Private Sub SearchSqlServer_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSqlServer_Btn.Click
        Dim myDataTable As DataTable
        Dim drow As DataRow

        Cursor = Cursors.WaitCursor
        ' Network-wide discovery can take several seconds, hence the wait cursor. The list also
        ' holds only servers that answer in time.
        myDataTable = System.Data.Sql.SqlDataSourceEnumerator.Instance.GetDataSources()
        SqlInstance_CBox.Items.Clear()
        SqlInstance_CBox.Items.Add("(local)")
        For Each drow In myDataTable.Rows
            ' A default instance has a null or empty InstanceName and is listed by server name
            ' alone. A named instance becomes e.g. "SRV1\SQLEXPRESS".
            If Not IsDBNull(drow("InstanceName")) AndAlso drow("InstanceName") <> "" Then
                SqlInstance_CBox.Items.Add(drow("ServerName") & "\" & drow("InstanceName"))
            Else
                SqlInstance_CBox.Items.Add(drow("ServerName"))
            End If
        Next
        Cursor = Cursors.Default
    End Sub

    Private Sub ListDatabase()
        ' Uses SQL Server authentication from the user name and password boxes; no Initial Catalog
        ' is set, so the login's default database is used.
        Dim MySQLConnBuilder As New SqlConnectionStringBuilder()
        MySQLConnBuilder.DataSource = SqlInstance_CBox.Text
        MySQLConnBuilder.UserID = UserName_TBox.Text
        MySQLConnBuilder.Password = Password_TBox.Text
        Dim MySQLConnString As String = MySQLConnBuilder.ConnectionString
        Dim MySQLDataTable As DataTable = Nothing
        Dim MySQLConnection As SqlConnection
        Dim MyRow As DataRow

        Try
            MySQLConnection = New SqlConnection(MySQLConnString)
            Try
                MySQLConnection.Open()
                ' In the "Databases" schema table, column 0 holds the database name.
                MySQLDataTable = MySQLConnection.GetSchema("Databases")
                MySQLConnection.Close()
            Finally
                If Not MySQLConnection Is Nothing Then
                    CType(MySQLConnection, IDisposable).Dispose()
                End If
            End Try
            ' Reached only if the query succeeded; a connect failure jumps to the Catch and leaves
            ' the previous list in place.
            DBName_CBox.Items.Clear()
            If Not MySQLDataTable Is Nothing Then
                For Each MyRow In MySQLDataTable.Rows
                    ' Hides the four SQL Server system databases, so only user databases can be
                    ' chosen.
                    If MyRow(0) <> "master" AndAlso MyRow(0) <> "model" AndAlso MyRow(0) <> "msdb" AndAlso MyRow(0) <> "tempdb" Then
                        DBName_CBox.Items.Add(MyRow(0))
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error in listing database!" & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DBName_CBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DBName_CBox.Click
        ' Loads the list lazily on first click. Once filled, it is not re-queried, even if the
        ' server or login fields change.
        If DBName_CBox.Items.Count = 0 Then ListDatabase()
    End Sub

    Private Sub TestConn_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestConn_Btn.Click
        ' Checks fields in screen order and stops at the first empty one, moving focus there.
        If SqlInstance_CBox.Text = "" Then
            MessageBox.Show("Database Server is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            SqlInstance_CBox.Focus()
        ElseIf UserName_TBox.Text = "" Then
            MessageBox.Show("User Name is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            UserName_TBox.Focus()
        ElseIf Password_TBox.Text = "" Then
            MessageBox.Show("Password is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Password_TBox.Focus()
        ElseIf DBName_CBox.Text = "" Then
            MessageBox.Show("Database Name is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            DBName_CBox.Focus()
        ElseIf AcUserName_TBox.Text = "" Then
            MessageBox.Show("AutoCount User Name is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            AcUserName_TBox.Focus()
        ElseIf AcPassword_TBox.Text = "" Then
            MessageBox.Show("AutoCount Password is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            AcPassword_TBox.Focus()
        Else
            Dim booIsOK As Boolean = False
            Dim strErrMsg As String = ""
            Dim oDBSetting As BCE.Data.DBSetting
            Try
                ' Builds the BCE connection from the current controls, not from the saved config,
                ' so unsaved edits are what get tested.
                oDBSetting = New BCE.Data.DBSetting(BCE.Data.DBServerType.SQL2000, SqlInstance_CBox.Text, UserName_TBox.Text, Password_TBox.Text, DBName_CBox.Text)
                Try
                    ' A startup failure is recorded but does not stop the login attempt below; a
                    ' failed login replaces the recorded message.
                    BCE.AutoCount.MainEntry.Startup.Default.SubProjectStartup(oDBSetting)
                Catch ex As Exception
                    strErrMsg = "Connect to database failed!" & vbCrLf & ex.Message
                End Try
                If BCE.AutoCount.Authentication.UserAuthentication.GetOrCreate(oDBSetting).Login(AcUserName_TBox.Text, AcPassword_TBox.Text) Then
                    booIsOK = True
                Else
                    strErrMsg = "Login to AutoCount failed!"
                End If
                If booIsOK Then
                    If Not oDBSetting Is Nothing Then
                        booIsOK = True
                    Else
                        booIsOK = False
                    End If
                End If
            Catch ex As Exception
                strErrMsg = ex.Message
            End Try

            If booIsOK Then
                MessageBox.Show("Test connection success!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(strErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    Private Sub Cancel_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Btn.Click
        ' Cancel gives the caller Nothing. Setting the action first keeps FormClosing's check
        ' consistent.
        Lobj_DBConfig = Nothing
        Lstr_Action = "Cancel"
        Me.Close()
    End Sub

    Private Sub Save_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save_Btn.Click
        Lobj_DBConfig.DBServer = SqlInstance_CBox.Text
        Lobj_DBConfig.DBUser = UserName_TBox.Text
        Lobj_DBConfig.DBPassword = Password_TBox.Text
        Lobj_DBConfig.DBName = DBName_CBox.Text
        Lobj_DBConfig.AcUser = AcUserName_TBox.Text
        ' Stored encrypted; Load decrypts it with the matching Decrypt call.
        Lobj_DBConfig.AcPassword = Std.Utilities.DataProtection.StringProtection_Cls.Encrypt(AcPassword_TBox.Text)
        If Dongle_RadioButton.Checked = True Then
            Lobj_DBConfig.LicenseType = "Dongle"
            ' Dongle mode needs both a server name and a non-zero port; on failure the form stays
            ' open with focus on the offending field.
            If DongleServerName_TBox.Text = "" Then
                MessageBox.Show("Dongle Server Name is empty!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                DongleServerName_TBox.Focus()
                Exit Sub
            End If
            If DonglePort_NumUD.Value = 0 Then
                MessageBox.Show("Dongle Port is Zero!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                DonglePort_NumUD.Focus()
                Exit Sub
            End If
        Else
            Lobj_DBConfig.LicenseType = "LicenseCode"
        End If
        Lobj_DBConfig.DongleServerName = DongleServerName_TBox.Text
        ' The control's Decimal value is narrowed implicitly into the config property.
        Lobj_DBConfig.DonglePort = DonglePort_NumUD.Value
        Lobj_DBConfig.DelayProgram = int_DelayProgram
        Lobj_DBConfig.DefaultSA = DefaultSA_CheckBox.Checked

        Lstr_Action = "Save"
        ' Marks the form as saved before closing, so FormClosing keeps the config for the caller.
        Lobj_Logger.LogEntry("", "ServerSettings_Frm.Save_Btn_Click", "Save Setting", TraceEventType.Information)
        Me.Close()
    End Sub

    Private Sub Dongle_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles Dongle_RadioButton.CheckedChanged
        DongleServerName_TBox.Enabled = True
        DonglePort_NumUD.Enabled = True
    End Sub

    Private Sub LicenseCode_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LicenseCode_RadioButton.CheckedChanged
        DongleServerName_TBox.Enabled = False
        DonglePort_NumUD.Enabled = False
        DongleServerName_TBox.Text = ""
        ' Licence-code mode stores an empty dongle server and port 0, since Save copies these
        ' controls as they are.
        DonglePort_NumUD.Value = 0
    End Sub

    Private Sub DefaultSA_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles DefaultSA_CheckBox.CheckedChanged
        If DefaultSA_CheckBox.Checked = True Then
            ' Checking the box fills in "sa" and a fixed password and locks both boxes. Unchecking
            ' clears them, so the user must retype their own login.
            UserName_TBox.Text = "sa"
            Password_TBox.Text = "<DEFAULT_SA_PASSWORD>"

            UserName_TBox.Enabled = False
            Password_TBox.Enabled = False
        ElseIf DefaultSA_CheckBox.Checked = False Then
            UserName_TBox.Text = ""
            Password_TBox.Text = ""

            UserName_TBox.Enabled = True
            Password_TBox.Enabled = True
        End If
    End Sub
End Class
