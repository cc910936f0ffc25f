Imports BCE.Data
Imports System.Net
Imports System.Net.Mail
Imports System.ServiceModel
Imports BCE.AutoCount.Invoicing.Sales
Imports BCE.AutoCount.Invoicing
Imports drabeLia.LicenseService

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reconciles the local Z_License device table with the license server and then redraws the
    ''' license grid. It reads the company's RegisterNo and CompanyName from Profile and sends every
    ''' local license row to the server. Devices it has not seen are inserted, and unexpired ones
    ''' are updated. Any exception stops the refresh part-way, is logged, and skips the final
    ''' redraw.
    ''' </summary>
    Private Sub RefreshCompanyLicense()
        Dim LastRenew As Date
        Dim ExpDate As Date
        Dim DeviceID As String = ""
        Dim dtLicense As DataTable
        Dim Digit As String
        Dim RegisterNo As String = ""
        Dim CompanyName As String = ""
        Dim DeviceVersion As String = ""
        Dim SoftwareVersion As String = ""
        Dim Encrypt As String = ""
        Dim Model As String = ""
        Dim Platform As String = ""
        Dim NewDigit As String = ""
        Dim NextNumber As Integer
        Dim LastDigit As String = ""
        Dim ModuleName As String = ""
        Dim ProcName As String = ""
        Dim MessageStr As String = ""
        Dim Isdeleted As Boolean = False
        Try
            ModuleName = "RefreshCompanyLicense"
            MessageStr = "Get Company profile "
            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)
            AddToList(MessageStr)
            Dim dt As DataTable = Lobj_DBSetting.GetDataTable("select RegisterNo,CompanyName from Profile")
            ' Only the first Profile row is read. If Profile is empty, Rows(0) throws and the
            ' catch ends the whole refresh. A null RegisterNo or CompanyName is sent as an empty
            ' string.
            Dim CompanyKey As String = IIf(IsDBNull(dt.Rows(0).Item("RegisterNo")) = True, "", dt.Rows(0).Item("RegisterNo"))
            Dim CompanyName1 As String = IIf(IsDBNull(dt.Rows(0).Item("CompanyName")) = True, "", dt.Rows(0).Item("CompanyName"))

            ModuleName = "RefreshCompanyLicense"
            MessageStr = "Refresh License from server"
            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)

            AddToList(MessageStr)
            ' Every local row is sent, including rows flagged IsDeleted, so the server receives
            ' deleted devices as well.
            dtLicense = Lobj_DBSetting.GetDataTable("select * from Z_License")
            Dim LicenseList As New List(Of LicenseService.License_Cls)
            For i As Integer = 0 To dtLicense.Rows.Count - 1
                Dim Lic As New LicenseService.License_Cls
                ' Columns are assigned straight from the row without DBNull checks. A null in any
                ' of these ten columns raises a conversion error, and the catch aborts the refresh
                ' before the server is contacted.
                Lic.DeviceID = dtLicense.Rows(i).Item("DeviceID")
                Lic.Platform = dtLicense.Rows(i).Item("Platform")
                Lic.Model = dtLicense.Rows(i).Item("Model")
                Lic.DeviceVersion = dtLicense.Rows(i).Item("DeviceVersion")
                Lic.SoftwareVersion = dtLicense.Rows(i).Item("SoftwareVersion")
                Lic.ExpiringDate = dtLicense.Rows(i).Item("Expiring")
                Lic.LastRenew = dtLicense.Rows(i).Item("LastRenew")
                Lic.Encrypt = dtLicense.Rows(i).Item("Encrypt")
                Lic.Digit = dtLicense.Rows(i).Item("Digit")
                Lic.IsDeleted = dtLicense.Rows(i).Item("IsDeleted")
                LicenseList.Add(Lic)
                ModuleName = "RefreshCompanyLicense"
                MessageStr = "Retrieve Device Info from local Database,DeviceID:" + Lic.DeviceID + ",Isdeleted:" & Lic.IsDeleted
                Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)

            Next

            'SYNC LICENSE TO SERVER AND RECEIVE THE DATA FROM SERVER BASE ON COMPANY KEY AND COMPANY NAME
            Dim Client As LicenseServiceSoapClient = New LicenseServiceSoapClient()
            Dim add As System.ServiceModel.EndpointAddress = New System.ServiceModel.EndpointAddress("http://" + URL_TextBox.Text + "/LicenseService.asmx")
            Client.Endpoint.Address = add

            ' CompanyKey and CompanyName1 let the server pick this company's licenses. The reply
            ' is the server's list of devices, which may differ from the list that was sent.
            Dim ServerLicenses As List(Of LicenseService.License_Cls) = Client.RefreshCompanyLicense(LicenseList, CompanyKey, CompanyName1)
            If ServerLicenses.Count > 0 Then
                ' Only the first element's Respon is checked. Any other value skips the whole list
                ' silently, though the grid is still redrawn below.
                If ServerLicenses(0).Respon = "Ok" Then
                    For i As Integer = 0 To ServerLicenses.Count - 1
                        DeviceID = ServerLicenses(i).DeviceID
                        Model = ServerLicenses(i).Model
                        Platform = ServerLicenses(i).Platform
                        DeviceVersion = ServerLicenses(i).DeviceVersion
                        SoftwareVersion = ServerLicenses(i).SoftwareVersion
                        ExpDate = ServerLicenses(i).ExpiringDate
                        LastRenew = ServerLicenses(i).LastRenew
                        Encrypt = ServerLicenses(i).Encrypt
                        Isdeleted = ServerLicenses(i).IsDeleted
                        ' Each server device is matched to a local row by DeviceID alone.
                        ' SQLString is applied to each value embedded in the statement text.
                        Dim DataLicExist As DataTable = Lobj_DBSetting.GetDataTable("select Digit from Z_License where DeviceID='" + SQLString(DeviceID) & "'  ")
                        If DataLicExist.Rows.Count <= 0 Then
                            MessageStr = "Device '" & DeviceID & "' from License Server not found in Gateway database. Add to the Gateway"
                            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)
                            AddToList(MessageStr)
                            ' New devices are inserted with the server's Digit. Agent and Location
                            ' start empty, Disable is 1, cash and credit sales are allowed, and
                            ' AllowCSNegativeQty is 0, so an operator must enable the device in
                            ' the grid. Dates keep their time of day here.
                            Dim Str As String = "Insert Into z_License (DeviceID, Platform, Model, DeviceVersion, SoftwareVersion, Expiring, LastRenew, Encrypt, Digit, Agent, Location, Disable, AllowCashSales, AllowCreditSales,IsDeleted,AllowCSNegativeQty) Values ('" + SQLString(DeviceID) + "','" + SQLString(Platform) + "','" + SQLString(Model) + "','" + SQLString(DeviceVersion) + "','" + SQLString(SoftwareVersion) + "','" & ExpDate.ToString("yyyy-MM-dd HH:mm:ss") & "','" + LastRenew.ToString("yyyy-MM-dd HH:mm:ss") + "','" + SQLString(Encrypt) + "','" + SQLString(ServerLicenses(i).Digit) + "','" + "" + "','" + "" + "', 1, 1, 1,'" & Isdeleted & "',0)"
                            If Lobj_DBSetting.ExecuteNonQuery(Str) > 0 Then
                                MessageStr = "Device '" & DeviceID & "' added to the Gateway database"
                                ' The license counter is advanced only when the insert affected a
                                ' row. A failed insert leaves it unchanged and is only logged.
                                UpdateNextLicenseNumber(ServerLicenses(i).Digit)
                            Else
                                MessageStr = "Failed to add Device '" & DeviceID & "' to the Gateway database"
                            End If
                            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)
                        Else
                            ' For a device already on file, the local Digit decides below whether
                            ' a new number must be issued.
                            LastDigit = DataLicExist.Rows(0).Item("Digit")

                        End If

                        ' Expired server licenses are never written back to existing rows. Only a
                        ' license whose expiry is still in the future updates the local row.
                        If ExpDate > Date.Now Then
                            ' A device whose local Digit is "Demo" is assigned the next number
                            ' from Z_LicenseNumber. Other devices keep their Digit and only have
                            ' their details refreshed.
                            If LastDigit = "Demo" Then
                                Dim dtNextNUmber As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_LicenseNUmber")
                                NextNumber = dtNextNUmber.Rows(0).Item("NextNumber")
                                ' When the stored counter reaches 65535, numbering restarts. This
                                ' device takes 1 and the table is set to 2, which matches the
                                ' increment written after the update.
                                If NextNumber = 65535 Then
                                    Lobj_DBSetting.ExecuteNonQuery("Update Z_LicenseNumber set NextNumber='2'")
                                    NextNumber = 1
                                End If
                                ' The number is written as four upper-case hex digits. For
                                ' example, NextNumber 26 gives "001A" and 300 gives "012C".
                                NewDigit = NextNumber.ToString("x4").ToUpper
                                ' Dates are sent as dd/MM/yyyy to convert with style 105, so only
                                ' the date part is stored and any time of day from the server is
                                ' dropped. Compare the insert above, which keeps the time.
                                Lobj_DBSetting.ExecuteNonQuery("Update z_License set platform='" + SQLString(Platform) + _
                                     "',Model='" + SQLString(Model) + "', DeviceVersion='" + SQLString(DeviceVersion) + _
                                     "', SoftwareVersion='" + SQLString(SoftwareVersion) + "', Expiring=convert(datetime,'" + ExpDate.ToString("dd/MM/yyyy") + _
                                     "',105),LastRenew= convert(datetime,'" + LastRenew.ToString("dd/MM/yyyy") + "',105),Encrypt='" + SQLString(Encrypt) + "',Digit='" + NewDigit + "',Isdeleted='" & Isdeleted & "' where DeviceID='" + SQLString(DeviceID) & "'")
                                ' The counter is bumped only after the device row is updated. If
                                ' the update throws, the number is not consumed.
                                Lobj_DBSetting.ExecuteNonQuery("Update Z_LicenseNumber set NextNumber='" & NextNumber + 1 & "'")
                                MessageStr = "Update Device ID:" & DeviceID & ",Expiring Date:" & ExpDate.ToString("dd/MM/yyyy")
                                Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)
                            Else
                                ' This update is the same as the Demo branch except that Digit is
                                ' left untouched.
                                Dim Str As String = "Update z_License set platform='" + SQLString(Platform) + _
                                    "',Model='" + SQLString(Model) + "', DeviceVersion='" + SQLString(DeviceVersion) + _
                                    "', SoftwareVersion='" + SQLString(SoftwareVersion) + "', Expiring=convert(datetime,'" + ExpDate.ToString("dd/MM/yyyy") + _
                            "',105),LastRenew= convert(datetime,'" + LastRenew.ToString("dd/MM/yyyy") + "',105),Encrypt='" + SQLString(Encrypt) + "',IsDeleted='" & Isdeleted & "' where DeviceID='" + SQLString(DeviceID) + "'"
                                Lobj_DBSetting.ExecuteNonQuery(Str)
                                MessageStr = "Update Devie ID:" & DeviceID & ",Expiring Date:" & ExpDate.ToString("dd/MM/yyyy")
                                Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)
                            End If

                        End If
                    Next
                    MessageStr = "Result : OK, License : " & ServerLicenses.Count
                    AddToList(MessageStr)

                    Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)
                End If

            Else
                ' An empty server reply changes nothing locally. The grid below still shows the
                ' existing local rows.
                AddToList("No registered license on License server,will show data from local database")
                Lobj_Logger.LogEntry("No registered license on License server,will show data from local database ", ModuleName, MessageStr, TraceEventType.Error)
            End If

            ' The grid is redrawn only on paths that reach this line, so an exception anywhere
            ' above leaves the previous grid on screen.
            ShowCompanyLicense()
        Catch ex As Exception
            MessageStr = ex.Message
            AddToList(MessageStr)
            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Error)
            Lobj_Logger.LogException("", ModuleName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView_License from the non-deleted Z_License rows. Agent and Location become
    ''' drop-downs, the flag columns become check boxes, and everything else is read-only text.
    ''' </summary>
    Private Sub ShowCompanyLicense()
        Dim ProcName As String = ""
        Dim MessageStr As String = ""
        Dim ModuleName As String = ""

        Try
            ' The data source and columns are cleared first, so grid column i lines up with query
            ' column i as columns are added in the loop.
            DataGridView_License.DataSource = Nothing
            DataGridView_License.Columns.Clear()

            ModuleName = "ShowCompanyLicense"
            MessageStr = "Show Company License "
            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Information)

            ' Deleted devices are hidden. Expiring and LastRenew are converted with style 23, so a
            ' date shows as yyyy-mm-dd without a time.
            Dim dt As DataTable = Lobj_DBSetting.GetDataTable("select DeviceID AS [Device ID],Platform,Model,DeviceVersion as [Device Version],SoftwareVersion as [Software Version],convert(varchar(12) , Expiring, 23) as Expiring,convert(varchar(12) , LastRenew, 23) AS [Last Renew],Digit,Agent,Location,Disable,AllowCashSales,AllowCreditSales,AllowCSNegativeQty,ResetPassword from Z_License where IsDeleted=0")
            Dim dt2 As New DataTable
            ' With no rows, no columns are built and the grid stays empty after the clear above.
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Columns.Count - 1
                    If dt.Columns(i).Caption = "Agent" Then
                        Dim dgvCmbAgent As New DataGridViewComboBoxColumn
                        DataGridView_License.Columns.Add(dgvCmbAgent)
                        dgvCmbAgent.Name = "Agent"
                        dgvCmbAgent.HeaderText = "Agent"
                        dgvCmbAgent.DisplayMember = "SalesAgent"
                        dgvCmbAgent.ValueMember = "SalesAgent"
                        dgvCmbAgent.FlatStyle = FlatStyle.Flat
                        ' The union with values already stored in Z_License puts every existing
                        ' cell value in the item list. A combo box cell whose value is missing
                        ' from its items fails to display that value.
                        Dim Dt4 As DataTable = Lobj_DBSetting.GetDataTable("select SalesAgent from SalesAgent union select agent as SalesAgent from Z_License where agent <>''")
                        For Each dr As DataRow In Dt4.Rows
                            dgvCmbAgent.Items.Add(dr("SalesAgent"))
                        Next
                        ' The empty item lets rows with no agent, such as newly inserted devices,
                        ' show and keep a blank value.
                        dgvCmbAgent.Items.Add("")
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False
                    ElseIf dt.Columns(i).Caption = "Location" Then
                        Dim dgvCmbLocation As New DataGridViewComboBoxColumn
                        DataGridView_License.Columns.Add(dgvCmbLocation)
                        dgvCmbLocation.Name = "Location"
                        dgvCmbLocation.HeaderText = "Location"
                        dgvCmbLocation.DisplayMember = "Location"
                        dgvCmbLocation.ValueMember = "Location"
                        dgvCmbLocation.FlatStyle = FlatStyle.Flat
                        ' Locations follow the same rule as agents: the master list is merged with
                        ' the values already in use.
                        Dim Dt4 As DataTable = Lobj_DBSetting.GetDataTable("select Location from Location union select Location from Z_License where Location <>''")
                        For Each dr As DataRow In Dt4.Rows
                            dgvCmbLocation.Items.Add(dr("Location"))
                        Next
                        dgvCmbLocation.Items.Add("")
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False
                    ElseIf dt.Columns(i).Caption = "Disable" Then
                        ' Each flag column becomes an editable check box bound by name. These
                        ' edits only change the bound table and are not saved here.
                        Dim CheckIsDisable As New DataGridViewCheckBoxColumn
                        DataGridView_License.Columns.Add(CheckIsDisable)
                        CheckIsDisable.Name = "Disable"
                        CheckIsDisable.HeaderText = "Disable"
                        CheckIsDisable.FlatStyle = FlatStyle.Flat
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False
                    ElseIf dt.Columns(i).Caption = "AllowCashSales" Then
                        Dim CheckAllowCashSales As New DataGridViewCheckBoxColumn
                        DataGridView_License.Columns.Add(CheckAllowCashSales)
                        CheckAllowCashSales.Name = "AllowCashSales"
                        CheckAllowCashSales.HeaderText = "Allow CashSales"
                        CheckAllowCashSales.FlatStyle = FlatStyle.Flat
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False
                    ElseIf dt.Columns(i).Caption = "AllowCreditSales" Then
                        Dim AllowCreditSales As New DataGridViewCheckBoxColumn
                        DataGridView_License.Columns.Add(AllowCreditSales)
                        AllowCreditSales.Name = "AllowCreditSales"
                        AllowCreditSales.HeaderText = "Allow CreditSales"
                        AllowCreditSales.FlatStyle = FlatStyle.Flat
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False
                    ElseIf dt.Columns(i).Caption = "AllowCSNegativeQty" Then
                        Dim AllowCSNegativeQty As New DataGridViewCheckBoxColumn
                        DataGridView_License.Columns.Add(AllowCSNegativeQty)
                        AllowCSNegativeQty.Name = "AllowCSNegativeQty"
                        AllowCSNegativeQty.HeaderText = "Allow CS Negative Qty"
                        AllowCSNegativeQty.FlatStyle = FlatStyle.Flat
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False
                    ElseIf dt.Columns(i).Caption = "ResetPassword" Then
                        Dim CheckisReset As New DataGridViewCheckBoxColumn
                        DataGridView_License.Columns.Add(CheckisReset)
                        CheckisReset.Name = "ResetPassword"
                        CheckisReset.HeaderText = "Reset Password"
                        CheckisReset.FlatStyle = FlatStyle.Flat
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = False

                    Else
                        ' Any column not matched above is added as plain read-only text, keyed and
                        ' captioned by its query alias, for example "Device ID".
                        DataGridView_License.Columns.Add(dt.Columns(i).Caption, dt.Columns(i).Caption)
                        DataGridView_License.Columns(i).DataPropertyName = dt.Columns(i).Caption
                        DataGridView_License.Columns(i).ReadOnly = True
                    End If
                Next
                ' The source is bound only after every column has its DataPropertyName, so each
                ' field lands in the column built for it.
                DataGridView_License.DataSource = dt
            Else
                ' An empty result is reported to the user in a dialog instead of being added to
                ' the activity list.
                MessageBox.Show("No Data on local database", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Lobj_Logger.LogEntry("No Data on local database", ModuleName, MessageStr, TraceEventType.Error)
            End If
        Catch ex As Exception
            ' Errors here are logged and listed but not rethrown. RefreshCompanyLicense therefore
            ' finishes normally even if the grid fails to build.
            MessageStr = ex.Message
            AddToList(MessageStr)
            Lobj_Logger.LogEntry("", ModuleName, MessageStr, TraceEventType.Error)
            Lobj_Logger.LogException("", ModuleName, ex)
        End Try
    End Sub

End Class
