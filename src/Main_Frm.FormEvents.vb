' Runs a tray-resident gateway server and manages device licenses from the main window's event
' handlers. On load, the form lists the host's IPv4 addresses and restores the saved database and
' listen settings. If the settings are valid it starts a start-up delay timer, and Start and
' Refresh refuse to run while that timer is enabled. Start copies the listen settings into
' Lobj_DatabaseConfig, saves them, then configures and starts the shared Lobj_GatewayServer and
' sets Lboo_Connected. That flag makes closing hide the form instead of exiting, until Stop clears
' it. A periodic timer polls the server's ConnectionStatus and logs each change, and server events
' log client connects and disconnects.
Imports System.Net.Mail
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Data.SqlClient
Imports drabeLia.imFoneAPI2
Imports drabeLia.LicenseService
Imports BCE.AutoCount.Common
Imports System.ServiceModel

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the ClientConnected and ClientDisconnected handlers at the end attach
    ''' automatically. It stays Nothing until the first successful Start, and that one instance is
    ''' then reused across later Stop and Start cycles.
    ''' </summary>
    Private WithEvents Lobj_GatewayServer As GatewayServer

    ''' <summary>
    ''' Reached only when FormClosing did not cancel. End then terminates the whole process,
    ''' including any remaining threads or timers.
    ''' </summary>
    Private Sub Main_Frm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    Private Sub Main_Frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' While the server is running, closing is cancelled and the window only hides to the tray,
        ' so the user must press Stop before the application can really exit.
        If Lboo_Connected = True Then
            e.Cancel = True
            Me.Hide()
        Else
            ' Any exception from Dispose is ignored so closing always proceeds. This includes the
            ' null reference raised when Start was never clicked and Lobj_GatewayServer is still
            ' Nothing.
            Try
                Lobj_GatewayServer.Dispose()
            Catch ex As Exception
            End Try
            ' Hides the tray icon explicitly so it does not stay in the notification area after
            ' End kills the process.
            NotifyIcon1.Visible = False
            Lboo_Connected = False
        End If
    End Sub

    Private Sub Main_Frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str_HostName As String = System.Net.Dns.GetHostName()
        Dim list_IP As IPAddress() = Dns.GetHostAddresses(str_HostName)
        ' Only IPv4 addresses are offered. This list is later the reference for deciding whether
        ' the saved ListenIpAddr is still usable on this machine.
        For Each IpAddr As IPAddress In list_IP
            If IpAddr.AddressFamily = AddressFamily.InterNetwork Then
                Me.IpAddr_CBox.Items.Add(IpAddr.ToString)
            End If
        Next
        ' The title is the assembly description followed by the version in brackets. It is reused
        ' as the tray tooltip and as the caption of most message boxes.
        Me.Text = My.Application.Info.Description + " [" + My.Application.Info.Version.ToString + "]"
        Me.SysStatus_TSLabel.Text = ""
        Me.NotifyIcon1.Text = Me.Text
        Me.NotifyIcon1.ShowBalloonTip(3000, Me.Text, "Starting ...", ToolTipIcon.Info)

        CurrentVersion_Lbl.Text = My.Application.Info.Version.ToString
        ' If the configuration fails to load, Close runs FormClosing with Lboo_Connected still
        ' false, and FormClosed then ends the process.
        If Not LoadDatabaseConfig() Then
            MessageBox.Show("Error in loading database configuration!" + vbCrLf + "Please consult the system administrator.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        Else
            ' Invalid settings only offer the settings dialog. The delay timer is not started in
            ' this case, so Start and Refresh are not blocked by it.
            If Not IsDBSettingValid() Then

                If MessageBox.Show("Invalid database setting!" + vbCrLf + "Click OK to proceed to the settings.", Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                    DBSettings_Btn_Click(Nothing, Nothing)
                End If

            Else
                ' The stored DelayProgram must lie within the control's Minimum and Maximum,
                ' because NumericUpDown.Value rejects values outside that range.
                ' StartProgramInTime is then read back from the control as an Int32.
                NumericUpDown_DelayProgram.Value = Lobj_DatabaseConfig.DelayProgram
                StartProgramInTime = Convert.ToInt32(Me.NumericUpDown_DelayProgram.Value)
                ' Starts the start-up delay. Start_Btn_Click and Refresh_Btn_Click both refuse to
                ' run while this timer is enabled.
                Me.Timer_DelayProgram.Enabled = True
            End If
            ' An empty saved address only raises a warning. A saved address that is no longer one
            ' of this host's IPv4 addresses is cleared in memory, so a stale address is never
            ' preselected.
            If Lobj_DatabaseConfig.ListenIpAddr.Trim.Length = 0 Then
                Me.NotifyIcon1.ShowBalloonTip(3000, Me.Text, "IP Address not set.", ToolTipIcon.Warning)
            Else
                If Me.IpAddr_CBox.Items.Contains(Lobj_DatabaseConfig.ListenIpAddr) Then
                    Me.IpAddr_CBox.Text = Lobj_DatabaseConfig.ListenIpAddr
                Else
                    Lobj_DatabaseConfig.ListenIpAddr = ""
                End If
            End If
            If Lobj_DatabaseConfig.ListenIpPort <= 0 Then
                Me.NotifyIcon1.ShowBalloonTip(3000, Me.Text, "Port not set.", ToolTipIcon.Warning)
            Else
                ' The port is restored only when the saved address survived the check above. A
                ' cleared address is "", which is never in the list, so in that case the port
                ' control keeps its default.
                If Me.IpAddr_CBox.Items.Contains(Lobj_DatabaseConfig.ListenIpAddr) Then
                    Me.PortNo_NumUD.Value = Lobj_DatabaseConfig.ListenIpPort

                End If
            End If
            ' Maximum connections are restored whatever the state of the address and port.
            Me.MaxConn_NumUD.Value = Lobj_DatabaseConfig.ListenMaxConn

        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon is the way back to the window after it has been hidden by
    ''' minimising or closing.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
    End Sub

    Private Sub Main_Frm_MinimumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MinimumSizeChanged
        Me.Hide()
    End Sub

    Private Sub Main_Frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimising hides the form entirely, leaving only the tray icon.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    Private Sub Start_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start_Btn.Click
        ' Starting is refused during the start-up delay and whenever no IP address is selected in
        ' the combo.
        If Me.Timer_DelayProgram.Enabled = True Then
            MessageBox.Show("Please Wait Program Start Up", "Error Message")
            Exit Sub
        End If
        If IsNothing(Me.IpAddr_CBox.SelectedItem) Then
            MessageBox.Show("Please select IP address", "Error Message")
            Exit Sub
        End If
        Me.Lobj_DatabaseConfig.ListenIpAddr = Me.IpAddr_CBox.Text
        Me.Lobj_DatabaseConfig.ListenIpPort = Me.PortNo_NumUD.Value
        Me.Lobj_DatabaseConfig.ListenMaxConn = Me.MaxConn_NumUD.Value
        ' The listen settings are persisted before IsIpValid is checked, so they are saved even
        ' when the start is rejected.
        SaveDatabaseConfig(Nothing)
        If IsIpValid() Then
            ' The server object is reused, but logger, limit, address and port are reassigned on
            ' every Start. A changed maximum-connections value therefore takes effect at the next
            ' Start, because that control is not disabled while the server runs.
            If Lobj_GatewayServer Is Nothing Then
                Lobj_GatewayServer = New GatewayServer
            End If
            Lobj_GatewayServer.Logger = Lobj_Logger

            Lobj_GatewayServer.MaxConnection = Me.MaxConn_NumUD.Value
            Lobj_GatewayServer.ListenIP = Me.IpAddr_CBox.Text
            Lobj_GatewayServer.ListenPort = Me.PortNo_NumUD.Value
            Lobj_GatewayServer.Start()
            Me.Stop_Btn.Enabled = True
            Me.Start_Btn.Enabled = False
            ' From here on, closing the window only hides it (see Main_Frm_FormClosing). The
            ' address and port controls are locked to match the running listener.
            Lboo_Connected = True
            Me.IpAddr_CBox.Enabled = False
            Me.PortNo_NumUD.Enabled = False
        Else
            MessageBox.Show("Invalid IP address", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


    Private Sub Stop_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Stop_Btn.Click
        ' Stop acts only when the server reports a non-empty ConnectionStatus. Otherwise the
        ' buttons, the flag and the locked controls stay as they are.
        If Me.Lobj_GatewayServer.ConnectionStatus <> "" Then
            Me.Lobj_GatewayServer.Stop()
            Lboo_Connected = False
            Me.Start_Btn.Enabled = True
            Me.Stop_Btn.Enabled = False

            Me.IpAddr_CBox.Enabled = True
            Me.PortNo_NumUD.Enabled = True
        End If
    End Sub


    Private Sub Refresh_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Refresh_Btn.Click
        ' The same start-up guard as Start applies. The refresh itself is done by
        ' RefreshCompanyLicense.
        If Me.Timer_DelayProgram.Enabled = True Then
            MessageBox.Show("Please Wait Program Start Up", "Error Message")
            Exit Sub
        End If
        RefreshCompanyLicense()

    End Sub

    Private Sub Btn_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Save.Click
        Call SavePhoneInfo()
    End Sub


    ''' <summary>
    ''' Hands the current configuration to the settings dialog. A non-Nothing Lobj_DBConfig after
    ''' the dialog closes is treated as accepted, then adopted and saved. The new connection is used
    ''' only after a restart, as the message says.
    ''' </summary>
    Private Sub DBSettings_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DBSettings_Btn.Click
        Dim Lfrm_DBSettings As New DBSettings_Frm

        Lfrm_DBSettings.Lobj_DBConfig = Lobj_DatabaseConfig
        Lfrm_DBSettings.ShowDialog()
        If Not Lfrm_DBSettings.Lobj_DBConfig Is Nothing Then
            Lobj_DatabaseConfig = Lfrm_DBSettings.Lobj_DBConfig
            SaveDatabaseConfig(Lfrm_DBSettings.Lobj_DBConfig)

            SysStatus_TSLabel.Text = "Database configuration changed. Restart is required."
            MessageBox.Show("Please restart " + Me.Text + " for the new database configuration to take effect", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Lobj_Logger.LogEntry("", "DBSettings_Btn.Click", "Database Configuration changed .Restart is Required", TraceEventType.Information)
            AddToList("Database configuration changed. Restart is required.")
        End If

    End Sub

    ''' <summary>
    ''' Refreshes device licenses against the license web service. It reads the register number from
    ''' the first Profile row and packs every Z_License row into a License_Cls list. It sends that
    ''' list, the register number and CompanyName to the service, writes each returned license back
    ''' to Z_License, then rebuilds the license grid with editable Agent, Location and Disable
    ''' columns. Every step is logged under the name "RefreshCompanyLicense", and any exception ends
    ''' the whole refresh in the Catch block.
    ''' </summary>
    Private Sub Button1_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim Ldte_ExpiringDate As Date
        Dim Ldte_LastReNew As Date
        Dim Lstr_DeviceId As String = ""
        Dim Lstr_Model As String = ""
        Dim Lstr_Platform As String = ""
        Dim Lstr_DeviceVersion As String = ""
        Dim Lstr_SoftwareVersion As String = ""
        Dim Lstr_Encrypt As String = ""
        Dim Lstr_Digit As String = ""
        Dim Lstr_OriDigit As String = ""
        Dim Lstr_ErrMessage As String = ""
        Dim Lstr_Function As String = ""
        ' Clearing the data source first leaves the grid empty if a later step throws.
        DataGridView_License.DataSource = Nothing
        Dim Ldt_CompanyProfile As DataTable
        Dim LCompanyLicense As DataTable
        Dim Licenses As List(Of drabeLia.LicenseService.License_Cls)
        Dim LstrRegisterNo As String
        Dim Lobj_LicenseService As LicenseServiceSoapClient

        Dim LendpointAddress As EndpointAddress
        Try
            Lstr_Function = "RefreshCompanyLicense"
            Lstr_ErrMessage = "Get Company profile "
            Lobj_Logger.LogEntry("", Lstr_Function, Lstr_ErrMessage, TraceEventType.Information)
            AddToList(Lstr_ErrMessage)
            Ldt_CompanyProfile = Lobj_DBSetting.GetDataTable("select RegisterNo from Profile", False)
            ' Only the first Profile row is used. An empty Profile table throws here, and the
            ' error is logged by the Catch block.
            LstrRegisterNo = CStr(Ldt_CompanyProfile.Rows(0).Item("RegisterNo"))
            Lstr_Function = "RefreshCompanyLicense"
            Lstr_ErrMessage = "Refresh License from server"
            Lobj_Logger.LogEntry("", Lstr_Function, Lstr_ErrMessage, TraceEventType.Information)
            AddToList(Lstr_ErrMessage)
            LCompanyLicense = Lobj_DBSetting.GetDataTable("select * from Z_License", False)
            Licenses = New List(Of drabeLia.LicenseService.License_Cls)
            For i = 0 To LCompanyLicense.Rows.Count - 1
                Dim objLicense As drabeLia.LicenseService.License_Cls
                objLicense = New drabeLia.LicenseService.License_Cls
                ' Each of these columns must hold a non-null value, because CStr or CDate on
                ' DBNull throws and aborts the refresh before the service is called.
                objLicense.DeviceID = CStr(LCompanyLicense.Rows(i).Item("DeviceID"))
                objLicense.Platform = CStr(LCompanyLicense.Rows(i).Item("Platform"))
                objLicense.Model = CStr(LCompanyLicense.Rows(i).Item("Model"))
                objLicense.DeviceVersion = CStr(LCompanyLicense.Rows(i).Item("DeviceVersion"))
                objLicense.SoftwareVersion = CStr(LCompanyLicense.Rows(i).Item("SoftwareVersion"))
                objLicense.ExpiringDate = CDate(LCompanyLicense.Rows(i).Item("Expiring"))
                objLicense.LastRenew = CDate(LCompanyLicense.Rows(i).Item("LastRenew"))
                objLicense.Encrypt = CStr(LCompanyLicense.Rows(i).Item("Encrypt"))
                objLicense.Digit = CStr(LCompanyLicense.Rows(i).Item("Digit"))
                Licenses.Add(objLicense)
            Next
            Lobj_LicenseService = New LicenseServiceSoapClient

            LendpointAddress = New EndpointAddress("http://" + Me.URL_TextBox.Text + "/LicenseService.asmx")

            Lobj_LicenseService.Endpoint.Address = LendpointAddress
            ' The local list is replaced by the service's reply. Only the first element's Respon
            ' is checked, case-sensitively against "Ok", to decide whether the whole reply is
            ' applied.
            Licenses = Lobj_LicenseService.RefreshCompanyLicense(Licenses, LstrRegisterNo, Me.CompanyName)
            If Licenses.Count > 0 Then
                If Licenses(0).Respon = "Ok" Then
                    For i = 0 To Licenses.Count - 1
                        Lstr_DeviceId = Licenses(i).DeviceID
                        Lstr_Model = Licenses(i).Model
                        Lstr_Platform = Licenses(i).Platform
                        Lstr_DeviceVersion = Licenses(i).DeviceVersion
                        Lstr_SoftwareVersion = Licenses(i).SoftwareVersion
                        Ldte_ExpiringDate = Licenses(i).ExpiringDate

                        Ldte_LastReNew = Licenses(i).LastRenew
                        Lstr_Encrypt = Licenses(i).Encrypt
                        Lstr_Digit = Licenses(i).Digit
                        ' A license that has not expired and whose Digit is "Demo" receives a
                        ' number from the Z_LicenseNumber counter. The counter is read again for
                        ' each such device, so consecutive demo devices get consecutive numbers.
                        ' All other licenses keep their existing Digit.
                        If Ldte_ExpiringDate > Date.Now AndAlso Lstr_Digit = "Demo" Then
                            Dim LintNextNumber As Integer
                            Dim Ldt_LicenseNumber As DataTable
                            Ldt_LicenseNumber = Lobj_DBSetting.GetDataTable("select * from Z_LicenseNUmber", False)
                            LintNextNumber = CInt(Ldt_LicenseNumber.Rows(0).Item("NextNumber"))

                            ' At this counter value, the counter is reset to 0 and only this
                            ' device's Digit is set to '0000'. Its other columns are not updated
                            ' in this branch.
                            If LintNextNumber = 65565 Then
                                Lobj_DBSetting.ExecuteNonQuery("Update Z_LicenseNumber set NextNumber='0'")
                                Lobj_DBSetting.ExecuteNonQuery("Update Z_License set Digit='0000' where DeviceId='" + Replace(Lstr_DeviceId, "'", "''") + "'")
                            Else
                                ' The counter is written as four uppercase hex digits. For
                                ' example, 255 gives "00FF" and 4096 gives "1000". The counter is
                                ' incremented only after the license row has been updated.
                                Lstr_OriDigit = LintNextNumber.ToString("x4").ToUpper
                                ' Single quotes in text values are doubled before concatenation.
                                ' The dates go through CStr, which uses the current culture, and
                                ' are then parsed with SQL Server style 105 (dd-mm-yyyy), so the
                                ' culture's date format must match that.
                                Lobj_DBSetting.ExecuteNonQuery("Update z_License set platform='" + Replace(Lstr_Platform, "'", "''") + "',Model='" + Replace(Lstr_Model, "'", "''") + "', DeviceVersion='" + Replace(Lstr_DeviceVersion, "'", "''") + _
                                                       "', SoftwareVersion='" + Replace(Lstr_SoftwareVersion, "'", "''") + "', Expiring=convert(datetime,'" + CStr(Ldte_ExpiringDate) + "',105),LastRenew= convert(datetime,'" + CStr(Ldte_LastReNew) + _
                                                       "',105),Encrypt='" + Replace(Lstr_Encrypt, "'", "''") + "',Digit='" + Lstr_OriDigit + "' where DeviceID='" + Replace(Lstr_DeviceId, "'", "''") + "'")
                                Lobj_DBSetting.ExecuteNonQuery("Update Z_LicenseNumber set NextNumber='" + CStr(LintNextNumber + 1) + "'")
                            End If
                        Else
                            ' The same update as the demo path but without Digit, so the stored
                            ' Digit of a non-demo license is preserved.
                            Lobj_DBSetting.ExecuteNonQuery("Update z_License set platform='" + Replace(Lstr_Platform, "'", "''") + "',Model='" + Replace(Lstr_Model, "'", "''") + "', DeviceVersion='" + Replace(Lstr_DeviceVersion, "'", "''") + _
                                         "', SoftwareVersion='" + Replace(Lstr_SoftwareVersion, "'", "''") + "', Expiring=convert(datetime,'" + CStr(Ldte_ExpiringDate) + "',105),LastRenew= convert(datetime,'" + CStr(Ldte_LastReNew) + _
                                         "',105),Encrypt='" + Replace(Lstr_Encrypt, "'", "''") + "' where DeviceID='" + Replace(Lstr_DeviceId, "'", "''") + "'")
                        End If
                    Next
                    ' Lstr_ErrMessage still holds "Refresh License from server", so this logs that
                    ' text followed by the result and the returned license count.
                    Lstr_ErrMessage = Lstr_ErrMessage + ", Result : OK, License : " + CStr(Licenses.Count)
                    AddToList(Lstr_ErrMessage)
                    Lobj_Logger.LogEntry("", Lstr_Function, Lstr_ErrMessage, TraceEventType.Information)
                    Dim LCompanyProfile As DataTable
                    Dim LCompanyLicenses As DataTable
                    ' SQL FORMAT turns the dates into yyyy-MM-dd strings for display. This result,
                    ' not Z_License itself, becomes the grid's data source.
                    LCompanyProfile = Lobj_DBSetting.GetDataTable("select DeviceID,Platform,Model,DeviceVersion,SoftwareVersion,FORMAT(Expiring,'yyyy-MM-dd') as Expiring,FORMAT(LastRenew,'yyyy-MM-dd') AS LastRenew,Digit,Agent,Location,Disable from Z_License", False)

                    LCompanyLicenses = New DataTable

                    ' Grid columns are built by hand in query order. Agent and Location become
                    ' combo boxes filled from the SalesAgent and Location tables, Disable becomes
                    ' a checkbox, and every other column becomes plain text. DataPropertyName is
                    ' set by the same index, which assumes grid column positions line up
                    ' one-to-one with the query's columns.
                    For LintColumn As Integer = 0 To LCompanyProfile.Columns.Count - 1
                        If LCompanyProfile.Columns(LintColumn).Caption = "Agent" Then
                            Dim Agent As New DataGridViewComboBoxColumn
                            DataGridView_License.Columns.Add(Agent)
                            Agent.Name = "Agent"
                            Agent.HeaderText = "Agent"
                            Agent.DisplayMember = "SalesAgent"
                            Agent.ValueMember = "SalesAgent"
                            Agent.FlatStyle = FlatStyle.Flat

                            ' A combo cell can only show values present in its Items. An Agent
                            ' stored in Z_License but missing from SalesAgent cannot be displayed
                            ' as a valid choice.
                            Dim LAgent As DataTable = Lobj_DBSetting.GetDataTable("select SalesAgent from SalesAgent", False)
                            For Each row As DataRow In LAgent.Rows
                                Agent.Items.Add(row.Item("SalesAgent"))
                            Next
                            DataGridView_License.Columns(LintColumn).DataPropertyName = LCompanyProfile.Columns(LintColumn).Caption
                        ElseIf LCompanyProfile.Columns(LintColumn).Caption = "Location" Then

                            Dim Location As New DataGridViewComboBoxColumn
                            DataGridView_License.Columns.Add(Location)
                            Location.Name = "Location"
                            Location.HeaderText = "Location"
                            Location.DisplayMember = "Location"
                            Location.ValueMember = "Location"
                            Location.FlatStyle = FlatStyle.Flat

                            Dim LLocation As DataTable = Lobj_DBSetting.GetDataTable("select * from Location", False)
                            For Each row As DataRow In LLocation.Rows
                                Location.Items.Add(row.Item("Location"))
                            Next
                            DataGridView_License.Columns(LintColumn).DataPropertyName = LCompanyProfile.Columns(LintColumn).Caption

                        ElseIf LCompanyProfile.Columns(LintColumn).Caption = "Disable" Then
                            Dim disable As New DataGridViewCheckBoxColumn
                            DataGridView_License.Columns.Add(disable)
                            disable.Name = "Disable"
                            disable.HeaderText = "Disable"
                            disable.FlatStyle = FlatStyle.Flat
                            DataGridView_License.Columns(LintColumn).DataPropertyName = LCompanyProfile.Columns(LintColumn).Caption
                        Else
                            DataGridView_License.Columns.Add(LCompanyProfile.Columns(LintColumn).Caption, LCompanyProfile.Columns(LintColumn).Caption)
                            DataGridView_License.Columns(LintColumn).DataPropertyName = LCompanyProfile.Columns(LintColumn).Caption

                        End If
                    Next
                    ' Only Agent, Location and Disable are left editable. Every other column is
                    ' read-only because the service refresh overwrites those values.
                    For LintColumn As Integer = 0 To DataGridView_License.ColumnCount - 1
                        If DataGridView_License.Columns(LintColumn).Name = "Agent" Then
                            DataGridView_License.Columns(LintColumn).ReadOnly = False
                        ElseIf DataGridView_License.Columns(LintColumn).Name = "Location" Then
                            DataGridView_License.Columns(LintColumn).ReadOnly = False
                        ElseIf DataGridView_License.Columns(LintColumn).Name = "Disable" Then
                            DataGridView_License.Columns(LintColumn).ReadOnly = False
                        Else
                            DataGridView_License.Columns(LintColumn).ReadOnly = True
                        End If

                    Next

                    ' The data is bound after the columns exist, so cells are filled through each
                    ' column's DataPropertyName.
                    DataGridView_License.DataSource = LCompanyProfile
                End If
            Else
                ' An empty reply from the service shows this message and leaves the grid unbound.
                MessageBox.Show("Do not have Data")
            End If
        Catch ex As Exception
            ' Database, service and conversion failures all end here. The message is shown in the
            ' list and logged twice, once as an entry and once with full exception details.
            Lstr_ErrMessage = ex.Message
            AddToList(Lstr_ErrMessage)
            Lobj_Logger.LogEntry("", Lstr_Function, Lstr_ErrMessage, TraceEventType.Error)
            Lobj_Logger.LogException("", Lstr_Function, ex)
        End Try
    End Sub

    Private Sub Btn_SaveSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SaveSetting.Click
        ' The delay value is written to the XML file before the remaining settings are saved by
        ' SaveSetting.
        SaveDelayProgramToxmlFile()
        SaveSetting()

    End Sub

    Private Sub System_Tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles System_Tmr.Tick
        Me.SysTime_TSLabel.Text = Now
        ' The status label shows the status recorded on an earlier tick, so a change appears one
        ' tick after it is detected.
        Me.SysStatus_TSLabel.Text = Me.Lstr_LastConnStatus
        If Not Me.Lobj_GatewayServer Is Nothing Then
            ' Only changes are listed and logged. A constant status produces a single entry, not
            ' one per tick.
            If Me.Lobj_GatewayServer.ConnectionStatus <> Me.Lstr_LastConnStatus Then
                Me.Lstr_LastConnStatus = Me.Lobj_GatewayServer.ConnectionStatus
                AddToList(Me.Lstr_LastConnStatus)
                Lobj_Logger.LogEntry("", Me.GetType.Name & ".System_Tmr_Tick()", Me.Lstr_LastConnStatus, TraceEventType.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each disconnect reported by the gateway server is recorded in both the on-screen list and
    ''' the log, with its client id.
    ''' </summary>
    Private Sub Lobj_GatewayServer_ClientDisconnected(ByVal int_ClientId As Integer) Handles Lobj_GatewayServer.ClientDisconnected
        AddToList("Client Disconnected : " & int_ClientId)
        Lobj_Logger.LogEntry("", "Lobj_GatewayServer_ClientDisconnected", "Client Disconnected : " & int_ClientId, TraceEventType.Information)
    End Sub
    ''' <summary>
    ''' Connects are recorded the same way, adding the remote endpoint text supplied by the server
    ''' after the client id.
    ''' </summary>
    Private Sub Lobj_GatewayServer_ClientConnected(ByVal int_ClientId As Integer, ByVal str_Remote As String) Handles Lobj_GatewayServer.ClientConnected
        AddToList("Client Connected : " & int_ClientId & "," & str_Remote)
        Lobj_Logger.LogEntry("", "Lobj_GatewayServer_ClientConnected", "Client Connected : " & int_ClientId & "," & str_Remote, TraceEventType.Information)
    End Sub

End Class
