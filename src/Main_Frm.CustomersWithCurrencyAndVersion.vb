' Serves a gateway that a mobile app and a SOAP license service call. It builds customer detail
' records from debtor data, an aging inquiry and a currency query, and reports the running
' assembly version. It also removes or updates device license rows, compares the running version
' with the newest one the license service reports, and loads or saves the XML database
' configuration kept under the system drive root. The methods share form state: Lobj_DBSetting for
' database access, Lobj_Logger and AddToList for logging each call, URL_TextBox for the service
' host, and Lobj_DatabaseConfig, which LoadDatabaseConfig fills and IsDBSettingValid and
' SaveDatabaseConfig read. Most methods catch exceptions and return the message in a response
' field or only log it, so callers never see a throw.
Imports System.IO
Imports BCE.AutoCount.ARAP.Debtor
Imports BCE.Data
Imports drabeLia.Std.Utilities.DataProtection
Imports drabeLia.Std.Utilities.Serializer


Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"


#End Region

#Region "Function"


    ''' <summary>
    ''' Returns one GetCustomersDetailRsp2 per account number, in input order. An empty list gives
    ''' an empty result after the log entry. Any exception ends the loop: records already built are
    ''' kept and one extra record carrying only the exception text in Message is appended, so
    ''' callers should check Message on the last item.
    ''' </summary>
    Private Function GetCustomersWithCurrencyCode(ByVal AccNo As List(Of String)) As List(Of GetCustomersDetailRsp2)


        Dim str_Detail As String = "Download Customers"
        Dim str_FunctionName As String = "GetCustomers"
        Dim Customersdetail As New List(Of GetCustomersDetailRsp2)
        Dim tmpTable As DataTable
        ' These seven values hold the aging buckets. They are reset to zero for each account that
        ' has no aging row, so such a customer never inherits the previous customer's values.
        Dim SOAging0, SOAging1, SOAging2, SOAging3, SOAging4, SOAging5, SOAging6 As Decimal
        Dim tmpTable_debtor As DataTable

        SOAging0 = 0
        SOAging1 = 0
        SOAging2 = 0
        SOAging3 = 0
        SOAging4 = 0
        SOAging5 = 0
        SOAging6 = 0

        Lobj_Logger.LogEntry("", str_FunctionName, str_Detail, TraceEventType.Information)

        AddToList(str_Detail)


        Try

            For Each item_AccNo As String In AccNo

                Dim Debtor As DebtorDataAccess = DebtorDataAccess.Create(Lobj_DBSetting)
                Dim DebtorCriteria As New DebtorSearchCriteria(Lobj_DBSetting)
                DebtorCriteria.AccNo = item_AccNo
                tmpTable = Debtor.LoadDebtorData({"AccNo", "Outstanding", "CompanyName", "CreditLimit", "DebtorType", "DisplayTerm", "IsActive", "OverdueLimit", "SalesAgent", "Phone1", "Phone2", "Fax1", "Fax2", _
                                                                  "Address1", "Address2", "Address3", "Address4", "DeliverAddr1", "DeliverAddr2", "DeliverAddr3", "DeliverAddr4", "Attention", "EmailAddress"}, DebtorCriteria)
                ' Only rows whose AccNo equals the requested value survive. Walking from the end
                ' lets RemoveAt drop a row without skipping the one after it. If no row survives,
                ' Rows(0) below throws and the catch path ends the whole loop.
                For i As Integer = tmpTable.Rows.Count - 1 To 0 Step -1

                    If tmpTable.Rows(i).Item("AccNo") <> item_AccNo Then
                        tmpTable.Rows.RemoveAt(i)
                    End If
                Next
                tmpTable.AcceptChanges()
                ' The currency code is read straight from the Debtor table because it is not among
                ' the columns loaded above. If this query finds no row, Rows(0) at the currency
                ' assignment throws.
                tmpTable_debtor = Lobj_DBSetting.GetDataTable("SELECT CurrencyCode,AccNo FROM [Debtor]where AccNo='" + SQLString(item_AccNo) + "'", False)

                Dim AgingCriteria As New BCE.AutoCount.ARAP.DebtorAging.DebtorAgingCriteria()
                AgingCriteria.DebtorFilter.ByOne(item_AccNo)
                ' Aging is computed as of the moment of the call, so repeated calls can move
                ' amounts between buckets as days pass.
                AgingCriteria.ReportDate = DateTime.Now
                Dim dataAccess As BCE.AutoCount.ARAP.DebtorAging.DebtorAging = BCE.AutoCount.ARAP.DebtorAging.DebtorAging.Create(Lobj_DBSetting)
                Dim tmpAging As DataTable = dataAccess.Inquire(AgingCriteria)
                If tmpAging.Rows.Count > 0 Then
                    SOAging0 = tmpAging.Rows(0).Item("Aging0")
                    SOAging1 = tmpAging.Rows(0).Item("Aging1")
                    SOAging2 = tmpAging.Rows(0).Item("Aging2")
                    SOAging3 = tmpAging.Rows(0).Item("Aging3")
                    SOAging4 = tmpAging.Rows(0).Item("Aging4")
                    SOAging5 = tmpAging.Rows(0).Item("Aging5")
                    SOAging6 = tmpAging.Rows(0).Item("Aging6AndOver")
                Else
                    SOAging0 = 0
                    SOAging1 = 0
                    SOAging2 = 0
                    SOAging3 = 0
                    SOAging4 = 0
                    SOAging5 = 0
                    SOAging6 = 0
                End If

                Dim tmpcustomerdetail As New GetCustomersDetailRsp2()

                ' Every field comes from Rows(0), which the filter above guarantees has the
                ' requested AccNo. DBNull maps to "" for text fields and to 0 for the two limits.
                tmpcustomerdetail.AccNo = tmpTable.Rows(0).Item("AccNo")
                tmpcustomerdetail.CompanyName = IIf(IsDBNull(tmpTable.Rows(0).Item("CompanyName")), "", tmpTable.Rows(0).Item("CompanyName"))
                tmpcustomerdetail.CustomerType = IIf(IsDBNull(tmpTable.Rows(0).Item("DebtorType")), "", tmpTable.Rows(0).Item("DebtorType"))
                tmpcustomerdetail.CreditTerm = IIf(IsDBNull(tmpTable.Rows(0).Item("DisplayTerm")), "", tmpTable.Rows(0).Item("DisplayTerm"))
                tmpcustomerdetail.Attention = IIf(IsDBNull(tmpTable.Rows(0).Item("Attention")), "", tmpTable.Rows(0).Item("Attention"))
                tmpcustomerdetail.CreditLimit = IIf(IsDBNull(tmpTable.Rows(0).Item("CreditLimit")), 0, tmpTable.Rows(0).Item("CreditLimit"))
                tmpcustomerdetail.OverdueLimit = IIf(IsDBNull(tmpTable.Rows(0).Item("OverdueLimit")), 0, tmpTable.Rows(0).Item("OverdueLimit"))
                tmpcustomerdetail.SalesAgent = IIf(IsDBNull(tmpTable.Rows(0).Item("SalesAgent")), "", tmpTable.Rows(0).Item("SalesAgent"))
                tmpcustomerdetail.Phone1 = IIf(IsDBNull(tmpTable.Rows(0).Item("Phone1")), "", tmpTable.Rows(0).Item("Phone1"))
                tmpcustomerdetail.Phone2 = IIf(IsDBNull(tmpTable.Rows(0).Item("Phone2")), "", tmpTable.Rows(0).Item("Phone2"))
                tmpcustomerdetail.Fax1 = IIf(IsDBNull(tmpTable.Rows(0).Item("Fax1")), "", tmpTable.Rows(0).Item("Fax1"))
                tmpcustomerdetail.Fax2 = IIf(IsDBNull(tmpTable.Rows(0).Item("Fax2")), "", tmpTable.Rows(0).Item("Fax2"))
                tmpcustomerdetail.Email = IIf(IsDBNull(tmpTable.Rows(0).Item("EmailAddress")), "", tmpTable.Rows(0).Item("EmailAddress"))
                ' The address parts are joined with single spaces, and a null Address2 to Address4
                ' contributes " " rather than "". For example, Address1 "A" with the other three
                ' null yields "A" followed by six spaces.
                tmpcustomerdetail.BillingAddress = IIf(IsDBNull(tmpTable.Rows(0).Item("Address1")), "", tmpTable.Rows(0).Item("Address1")) + " " + IIf(IsDBNull(tmpTable.Rows(0).Item("Address2")), " ", tmpTable.Rows(0).Item("Address2")) + " " + IIf(IsDBNull(tmpTable.Rows(0).Item("Address3")), " ", tmpTable.Rows(0).Item("Address3")) + " " + IIf(IsDBNull(tmpTable.Rows(0).Item("Address4")), " ", tmpTable.Rows(0).Item("Address4"))
                ' Here the first part also falls back to " ", so a delivery address with all four
                ' parts null becomes seven spaces.
                tmpcustomerdetail.DeliveryAddress = IIf(IsDBNull(tmpTable.Rows(0).Item("DeliverAddr1")), " ", tmpTable.Rows(0).Item("DeliverAddr1")) + " " + IIf(IsDBNull(tmpTable.Rows(0).Item("DeliverAddr2")), " ", tmpTable.Rows(0).Item("DeliverAddr2")) + " " + IIf(IsDBNull(tmpTable.Rows(0).Item("DeliverAddr3")), " ", tmpTable.Rows(0).Item("DeliverAddr3")) + " " + IIf(IsDBNull(tmpTable.Rows(0).Item("DeliverAddr4")), " ", tmpTable.Rows(0).Item("DeliverAddr4"))
                tmpcustomerdetail.IsActive = IIf(IsDBNull(tmpTable.Rows(0).Item("IsActive")), "", tmpTable.Rows(0).Item("IsActive"))
                tmpcustomerdetail.OutStanding = IIf(IsDBNull(tmpTable.Rows(0).Item("OutStanding")), "", tmpTable.Rows(0).Item("OutStanding"))
                tmpcustomerdetail.Aging0 = SOAging0
                tmpcustomerdetail.Aging1 = SOAging1
                tmpcustomerdetail.Aging2 = SOAging2
                tmpcustomerdetail.Aging3 = SOAging3
                tmpcustomerdetail.Aging4 = SOAging4
                tmpcustomerdetail.Aging5 = SOAging5
                tmpcustomerdetail.Aging6 = SOAging6
                tmpcustomerdetail.Message = ""
                tmpcustomerdetail.CurrencyCode = IIf(IsDBNull(tmpTable_debtor.Rows(0).Item("CurrencyCode")), "", tmpTable_debtor.Rows(0).Item("CurrencyCode"))
                Customersdetail.Add(tmpcustomerdetail)

            Next

        Catch ex As Exception

            ' This error record has only Message set; all of its other fields keep their defaults.
            Dim tmpcustomerdetail As New GetCustomersDetailRsp2()

            str_Detail = ex.Message

            AddToList(str_Detail)
            Lobj_Logger.LogEntry("", str_FunctionName, str_Detail, TraceEventType.Error)
            Lobj_Logger.LogException("", str_FunctionName, ex)
            tmpcustomerdetail.Message = str_Detail
            Customersdetail.Add(tmpcustomerdetail)

        End Try
        Return Customersdetail

    End Function


    ''' <summary>
    ''' Returns the running gateway's own assembly version. The app version passed in is only logged
    ''' and is not compared with anything.
    ''' </summary>
    Public Function GetGatewayVersion(ByVal str_AppVer As String) As GetGatewayVersionRsp
        Dim str_FunctionName As String
        Dim str_Detail As String

        str_FunctionName = "GetGatewayVersion"
        str_Detail = "App Version : " & str_AppVer


        Dim GetGatewayVersionRsp As New GetGatewayVersionRsp

        Lobj_Logger.LogEntry("", str_FunctionName, str_Detail, TraceEventType.Information)

        AddToList(str_Detail)
        Try

            GetGatewayVersionRsp.GatewayVersion = My.Application.Info.Version.ToString()

        Catch ex As Exception
            str_Detail += ", Result : Error, Exception : " & ex.Message
            GetGatewayVersionRsp.Message = ex.Message
            Lobj_Logger.LogException("", str_FunctionName, ex)
        End Try

        Return GetGatewayVersionRsp

    End Function
    ''' <summary>
    ''' Sends the license of the device selected in DataGridView_License to the license service for
    ''' deletion, together with the register number and company name from Profile. The result is the
    ''' service's reply string, or "" when anything throws, including when no grid row is selected
    ''' or Profile is empty. When Z_License has no row for the device, an empty License_Cls is still
    ''' sent.
    ''' </summary>
    Public Function DeleteInServer() As String

        Dim Result As String = ""
        Dim MobileRegister As DataTable
        Dim License As DataTable
        Dim str_FunctionName As String
        Dim str_Detail As String

        str_FunctionName = "DeleteInServer"
        str_Detail = "Delete License in server "

        Try
            '--- Call Web service ---

            Lobj_Logger.LogEntry("", str_FunctionName, str_Detail, TraceEventType.Information)
            AddToList(str_Detail)

            Dim GetLicenseWebService As New LicenseService.LicenseServiceSoapClient
            Dim ServiceURL As New System.ServiceModel.EndpointAddress("http://" & URL_TextBox.Text & "/LicenseService.asmx")
            GetLicenseWebService.Endpoint.Address = ServiceURL

            Dim Lstr_DeviceID As String = DataGridView_License.SelectedRows(0).Cells(0).Value.ToString()

            ' Only the first Profile row is used; an empty table makes Rows(0) throw into the
            ' catch.
            MobileRegister = Lobj_DBSetting.GetDataTable("select RegisterNo,CompanyName from Profile", False)
            Dim Lstr_RegisterNo As String = IIf(IsDBNull(MobileRegister.Rows(0).Item("RegisterNo")), "", MobileRegister.Rows(0).Item("RegisterNo"))
            Dim Lstr_Company As String = IIf(IsDBNull(MobileRegister.Rows(0).Item("CompanyName")), "", MobileRegister.Rows(0).Item("CompanyName"))

            License = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" & SQLString(Lstr_DeviceID) & "' ", False)
            Dim LocalLicense As New LicenseService.License_Cls()
            If (License.Rows.Count > 0) Then
                LocalLicense.DeviceID = License.Rows(0).Item("DeviceID")
                LocalLicense.Platform = License.Rows(0).Item("Platform")
                LocalLicense.Model = License.Rows(0).Item("Model")
                LocalLicense.DeviceVersion = License.Rows(0).Item("DeviceVersion")
                LocalLicense.SoftwareVersion = License.Rows(0).Item("SoftwareVersion")
                LocalLicense.ExpiringDate = License.Rows(0).Item("Expiring")
                LocalLicense.LastRenew = License.Rows(0).Item("LastRenew")
                LocalLicense.Encrypt = License.Rows(0).Item("Encrypt")
                LocalLicense.Digit = License.Rows(0).Item("Digit")

            End If

            Result = GetLicenseWebService.DeleteInServer(LocalLicense, Lstr_RegisterNo, Lstr_Company)

        Catch ex As Exception
            str_Detail = ex.Message
            AddToList(str_Detail)
            Lobj_Logger.LogEntry("", str_FunctionName, str_Detail, TraceEventType.Error)
            Lobj_Logger.LogException("", str_FunctionName, ex)

        End Try

        Return Result

    End Function
    ''' <summary>
    ''' Clears the ResetPassword flag for one device. ResetPassowrdToFalseComplete is True only when
    ''' at least one Z_License row was updated, and only then is the license view refreshed. An
    ''' exception leaves the flag at its default and puts the text in Message.
    ''' </summary>
    Public Function UpdateResetPasswordToFalse(ByVal str_DeviceID As String) As ResetPasswordRsp
        Dim str_FunctionName As String
        Dim int_Update As Integer
        Dim str_Detaill As String
        str_FunctionName = "UpdateResetPasswordToFalse"
        str_Detaill = "Update Reset Password To False DeviceID : " & str_DeviceID

        Dim UpdateResetPasswordRsp As New ResetPasswordRsp()
        Lobj_Logger.LogEntry("", str_FunctionName, str_Detaill, TraceEventType.Information)

        AddToList(str_Detaill)

        Try
            int_Update = Lobj_DBSetting.ExecuteNonQuery("Update [Z_License] set ResetPassword=0 where DeviceID='" + SQLString(str_DeviceID) + "'", False)
            If int_Update > 0 Then


                UpdateResetPasswordRsp.ResetPassowrdToFalseComplete = True
                ' This method can run on a thread other than the one that created the form. Invoke
                ' then runs ShowCompanyLicense on the form's thread, because controls may only be
                ' touched there.
                If (Me.InvokeRequired) Then
                    Me.Invoke(New MethodInvoker(AddressOf ShowCompanyLicense))
                Else
                    ShowCompanyLicense()
                End If

                Lobj_Logger.LogEntry("", str_FunctionName, "Update Reset Passeord to false Ok", TraceEventType.Information)
            Else
                UpdateResetPasswordRsp.ResetPassowrdToFalseComplete = False
                Lobj_Logger.LogEntry("", str_FunctionName, "Update Reset Passeord to false Fail", TraceEventType.Information)
            End If
        Catch ex As Exception
            str_Detaill += ", Result : Error, Exception : " & ex.Message
            UpdateResetPasswordRsp.Message = ex.Message
            Lobj_Logger.LogException("", str_FunctionName, ex)

        End Try

        Return UpdateResetPasswordRsp

    End Function
    ''' <summary>
    ''' Asks the license service for the newest gateway version and shows it, then compares it with
    ''' the running version to set the notice labels and balloon. Any failure is only logged and
    ''' leaves the labels as they were. This includes a missing Profile row, a service error, or a
    ''' reply that is not a version string.
    ''' </summary>
    Private Sub CheckGatewayLatestVersionFromWebService()


        Dim Str_AppID As String = ""
        Dim str_FunctionName As String = ""
        Try

            str_FunctionName = "CheckGatewayLatestVersionFromWebService"

            Str_AppID = "Check Latest Gateway version "

            Lobj_Logger.LogEntry("", str_FunctionName, Str_AppID, TraceEventType.Information)
            AddToList(Str_AppID)

            Dim MobileRegister As DataTable
            Dim RegisterNo As String

            Dim CompanyName As String
            MobileRegister = Lobj_DBSetting.GetDataTable("select RegisterNo,CompanyName from Profile", False)
            RegisterNo = IIf(IsDBNull(MobileRegister.Rows(0).Item("RegisterNo")), "", MobileRegister.Rows(0).Item("RegisterNo"))
            CompanyName = IIf(IsDBNull(MobileRegister.Rows(0).Item("CompanyName")), "", MobileRegister.Rows(0).Item("CompanyName"))


            '--- Call Web service ---

            Dim GetLicenseWebService As New LicenseService.LicenseServiceSoapClient
            Dim ServiceURL As New System.ServiceModel.EndpointAddress("http://" & URL_TextBox.Text & "/LicenseService.asmx")
            GetLicenseWebService.Endpoint.Address = ServiceURL

            Dim result As String = GetLicenseWebService.GetLatestGatewayVersion(CompanyName, RegisterNo, My.Application.Info.Version.ToString())

            Latestversion_Lbl.Text = result

            Dim v2 As Version = New Version(result)
            Dim v1 As Version = New Version(My.Application.Info.Version.ToString())

            If v2 > v1 Then
                Note_Lbl.Text = "Please Install Latest Gateway Version " + v2.ToString()

                AddToList("Please Install Latest Gateway Version " + v2.ToString())
                Lobj_Logger.LogEntry("", str_FunctionName, "Please Install Latest Gateway Version " + v2.ToString(), TraceEventType.Information)
                NotifyIcon1.Text = Me.Text
                ' The balloon is asked to stay for 9000 ms and uses the form's title as its
                ' heading.
                NotifyIcon1.ShowBalloonTip(9000, Me.Text, "Latest Gateway Version available,Please update it", ToolTipIcon.Info)

                LatestVersionNotification_Lbl.ForeColor = Color.Red
                LatestVersionNotification_Lbl.Text = "Latest Gateway Version available,Please update it"
            Else
                ' Reached both when the server's version equals the running one and when it is
                ' older.
                Note_Lbl.Text = "Latest Gateway Version Install"
                Lobj_Logger.LogEntry("", str_FunctionName, "Latest Gateway Version Install", TraceEventType.Information)
                LatestVersionNotification_Lbl.ForeColor = Color.Green
                LatestVersionNotification_Lbl.Text = "Latest Gateway Version Install"
            End If

        Catch ex As Exception
            Lobj_Logger.LogException("", "CheckGatewayLatestVersionFromWebService()", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Passes straight through to StringProtection_Cls.Encrypt; DecryptFunction is its counterpart.
    ''' </summary>
    Private Function EncryptFunction(ByVal str_Text As String) As String


        Return StringProtection_Cls.Encrypt(str_Text)

    End Function

    Private Function DecryptFunction(ByVal str_Text As String) As String

        Return StringProtection_Cls.Decrypt(str_Text)

    End Function

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' SQL literal; for example, it's
    ''' becomes it''s. It is Shared so it can be called without a form instance.
    ''' </summary>
    Public Shared Function SQLString(ByVal str_SQL As String) As String

        Return Replace(str_SQL, "'", "''")

    End Function

    ''' <summary>
    ''' Returns False when OverdueLimitExceed is positive, and True when it is zero or negative.
    ''' </summary>
    Private Function doc_ViolateOverdueLimitEvent(ByVal creditcontrol As BCE.AutoCount.Invoicing.Sales.CreditControl, ByVal doc As BCE.AutoCount.Invoicing.InvoicingDocument) As Boolean
        If (creditcontrol.OverdueLimitExceed > 0) Then
            Return False
        Else

            Return True

        End If

    End Function
    ''' <summary>
    ''' Returns False when CreditLimitExceed is positive, and True when it is zero or negative.
    ''' </summary>
    Private Function doc_ViolateCreditLimitEvent(ByVal creditcontrol As BCE.AutoCount.Invoicing.Sales.CreditControl, ByVal doc As BCE.AutoCount.Invoicing.InvoicingDocument) As Boolean
        If (creditcontrol.CreditLimitExceed > 0) Then
            Return False

        Else

            Return True

        End If
    End Function
    ''' <summary>
    ''' Resolves the config path, creates the folder if it is missing, and writes a default
    ''' ServerConfig_Cls when no file exists. It then deserializes the file into
    ''' Lobj_DatabaseConfig. It returns False only when the file is still absent after those steps;
    ''' a folder that cannot be created is reported in a message box rather than thrown.
    ''' </summary>
    Private Function LoadDatabaseConfig() As Boolean
        ' configuration file
        Dim str_File As String = "\GatewayConfig.xml"
        Dim str_Folder As String = "elvaDor Data"
        ' Root of the system drive, e.g. C:\Windows\system32 gives "C:\", so the folder is
        ' "C:\elvaDor Data" with no extra separator.
        Dim rootDirectory As String = System.IO.Directory.GetDirectoryRoot(If(Environment.SystemDirectory = "", "/", Environment.SystemDirectory))
        str_Folder = rootDirectory + str_Folder
        If Not Directory.Exists(str_Folder) Then
            Try
                Directory.CreateDirectory(str_Folder)
            Catch ex As Exception
                MessageBox.Show("Failed to create directory at '" & str_Folder & "' due to " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        str_File = str_Folder & str_File
        If Not File.Exists(str_File) Then
            ' On first run this writes a default config, so the read below always has a file to
            ' load.
            MySerializer_Cls.SerializeIntoFile(str_File, New ServerConfig_Cls)
        End If

        If File.Exists(str_File) Then
            Lobj_DatabaseConfig = CType(MySerializer_Cls.DeserializeFromFile(str_File, GetType(ServerConfig_Cls)), ServerConfig_Cls)
            Return True

        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes the config file that LoadDatabaseConfig reads; Nothing writes the current Lobj_DatabaseConfig.
    ''' </summary>
    Private Sub SaveDatabaseConfig(ByVal obj_Config As ServerConfig_Cls)
        ' This builds the same path as LoadDatabaseConfig, but inline, so both must change
        ' together if the location moves.
        Dim str_Folder As String = System.IO.Directory.GetDirectoryRoot(If(Environment.SystemDirectory = "", "/", Environment.SystemDirectory)) + "elvaDor Data"
        If obj_Config Is Nothing Then obj_Config = Lobj_DatabaseConfig
        If Not Directory.Exists(str_Folder) Then Directory.CreateDirectory(str_Folder)
        MySerializer_Cls.SerializeIntoFile(str_Folder & "\GatewayConfig.xml", obj_Config)
    End Sub

    ''' <summary>
    ''' Requires all three of DBServer, DBName and AcUser to be non-empty. It reads whatever
    ''' LoadDatabaseConfig or other code last put in Lobj_DatabaseConfig.
    ''' </summary>
    Private Function IsDBSettingValid() As Boolean
        Return Lobj_DatabaseConfig.DBServer <> "" AndAlso Lobj_DatabaseConfig.DBName <> "" AndAlso Lobj_DatabaseConfig.AcUser <> ""
    End Function

    ''' <summary>
    ''' True only when the text in IpAddr_CBox parses as an IPv4 address that a DNS lookup of this
    ''' machine's host name returns, so an IPv6 text such as "::1" fails. AndAlso short-circuits, so
    ''' the DNS lookup runs only after parsing succeeds and obj_Ip is never Nothing when it is read.
    ''' </summary>
    Private Function IsIpValid() As Boolean
        Dim obj_Ip As System.Net.IPAddress = Nothing
        Return System.Net.IPAddress.TryParse(IpAddr_CBox.Text, obj_Ip) AndAlso obj_Ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork AndAlso _
               System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName()).Contains(obj_Ip)
    End Function

#End Region

End Class
