' Handles device licensing requests and the save actions of the settings screens, working on
' license and settings tables through Lobj_DBSetting. GetLicense and CheckDisable look up a
' device's Z_License row by device ID. GetLicense registers an unknown device with default demo
' values and returns its expiry and flags, while CheckDisable only reports whether the device is
' disabled. SavePhoneInfo and SaveSetting write grid and control values back, and
' SaveDelayProgramToxmlFile saves the listener and delay values to the database configuration.
' Errors inside each method's Try block are logged through Lobj_Logger rather than thrown, so
' callers get a result object, flag or message.
Imports System.Data.SqlClient
Imports BCE
Imports BCE.AutoCount
Imports BCE.AutoCount.Invoicing
Imports BCE.Data
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports system.Xml
Imports system.Xml.Serialization
Imports drabeLia.Std.Utilities
Imports drabeLia.Std.Utilities.DataProtection
Imports System.Drawing.Printing
Imports BCE.AutoCount.Notification

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the license answer for one device. It looks the device up by ID, inserts a row when
    ''' none exists or refreshes its version columns when one does, and fills the response from the
    ''' row only when that write changed a row. A failed write or an exception leaves the license
    ''' fields at their defaults and puts the reason in Message, so callers must check Message and
    ''' IsValid.
    ''' </summary>
    Private Function GetLicense(obj_License As GetLicenseReq) As GetLicenseRsp
        '---------------------------------------------------
        '20180730
        '1.Get License
        '2.Create if License Not Exist
        '3.Send Back Expiring Date (Expiring Date decript
        '  from Database) ,Message
        '4.If Expiry valid send "T" else "F"
        '5.Send Back "LastRenew" date ,Encrypt, Digit,Disable
        '----------------------------------------------------
        Dim Str_LogMessage As String = ""
        Dim _fun As String = ""
        Dim _encrypt As String = ""
        Dim _answer As String = ""
        Dim Respone As New GetLicenseRsp
        ' Set only after the insert or update changed a row; it decides whether the row is copied
        ' into the response.
        Dim Bln_haveRecord As Boolean = False

        Try
            _fun = "GetLicense"
            Str_LogMessage = "Get License,DeviceID:" & obj_License.DeviceID
            Str_LogMessage += ", SoftwareVersion:" & obj_License.SoftwareVersion
            Str_LogMessage += ", Platform:" & obj_License.Platform
            Str_LogMessage += ", DeviceVersion:" & obj_License.DeviceVersion
            Str_LogMessage += ", Model:" & obj_License.Model

            Lobj_Logger.LogEntry("", _fun, Str_LogMessage, TraceEventType.Information)
            AddToList(Str_LogMessage)

            Dim DB_result As Integer = 0
            ' Today's date, formatted yyyy-MM-dd and encrypted, becomes the Encrypt value stored
            ' for a newly inserted device; existing devices ignore it.
            Dim ExpiringDate As Date = Date.Now
            Dim encrypted As String = StringProtection_Cls.Encrypt(ExpiringDate.ToString("yyyy-MM-dd"))
            ' Only row 0 of this result is read later, and the match is on DeviceId alone.
            Dim Dt_Data As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" + SQLString(obj_License.DeviceID) & "'", False)

            ' For an unknown device, the new row gets Expiring and LastRenew from the database's
            ' GETDATE(), Digit 'Demo', Disable 'true', both sales permissions 'true', and
            ' IsDeleted, AllowCSNegativeQty and ResetPassword 'false'. A newly registered device
            ' therefore starts disabled.
            If Dt_Data.Rows.Count = 0 Then
                DB_result = Lobj_DBSetting.ExecuteNonQuery("insert into z_License (DeviceID,Platform,Model,DeviceVersion,SoftwareVersion,Expiring,LastRenew,Encrypt,Digit,Disable,AllowCashSales,AllowCreditSales,IsDeleted,AllowCSNegativeQty,ResetPassword)" & _
                                          "VALUES ('" + SQLString(obj_License.DeviceID) & "','" + SQLString(obj_License.Platform) & "','" + SQLString(obj_License.Model) + "','" + _
                                          SQLString(obj_License.DeviceVersion) + "','" + SQLString(obj_License.SoftwareVersion) + "' ,GETDATE(),GETDATE() ,'" & SQLString(encrypted) & "','Demo','true','true','true','false','false','false' )")
                If DB_result > 0 Then
                    ' The table is read again because the first read was empty and the response
                    ' needs the stored values of the new row.
                    Dt_Data = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" + SQLString(obj_License.DeviceID) & "'", False)
                    'Return DeviceID Expiry Date Information
                    Bln_haveRecord = True

                    _fun = "GetLicense"
                    Str_LogMessage = "Insert Device to local Database Successfully,DeviceID:" & obj_License.DeviceID & ""
                    Lobj_Logger.LogEntry("", _fun, Str_LogMessage, TraceEventType.Information)

                    ' Refreshes the license grid so the new device appears. When this runs off the
                    ' UI thread the call goes through Invoke, because form controls may only be
                    ' touched on the thread that owns them.
                    If Me.InvokeRequired = True Then
                        Me.Invoke(New MethodInvoker(AddressOf RefreshCompanyLicense))
                    Else
                        RefreshCompanyLicense()
                    End If

                Else
                    Respone.Message = "Fail to insert license record to database"

                    _fun = "GetLicense"
                    Str_LogMessage = "Fail insert Device to local Database,DeviceID:" & obj_License.DeviceID & ""
                    Lobj_Logger.LogEntry("", _fun, Str_LogMessage, TraceEventType.Information)

                End If

            ElseIf Dt_Data.Rows.Count > 0 Then
                ' For a known device only DeviceVersion and SoftwareVersion are rewritten. Dt_Data
                ' is not read again, which is enough because the response uses none of the changed
                ' columns.
                DB_result = Lobj_DBSetting.ExecuteNonQuery("Update [Z_License] set DeviceVersion='" + SQLString(obj_License.DeviceVersion) + "' ,SoftwareVersion ='" + SQLString(obj_License.SoftwareVersion) + "' where DeviceID='" + SQLString(obj_License.DeviceID) + "'", False)

                If DB_result > 0 Then
                    'Return DeviceID Expiry Date Information
                    Bln_haveRecord = True

                    _fun = "GetLicense"
                    Str_LogMessage = "Update Device to local Database Successfully,DeviceID:" & obj_License.DeviceID & ""
                    Lobj_Logger.LogEntry("", _fun, Str_LogMessage, TraceEventType.Information)
                Else
                    Respone.Message = "Fail to update license record to database"

                    _fun = "GetLicense"
                    Str_LogMessage = "Fail Update Device to local Database,DeviceID:" & obj_License.DeviceID & ""
                    Lobj_Logger.LogEntry("", _fun, Str_LogMessage, TraceEventType.Information)
                End If
            End If

            ' Without a changed row the response keeps its default fields and the Message set
            ' above.
            If Bln_haveRecord Then

                Respone.ExpiringDate = Dt_Data.Rows(0).Item("Expiring")
                Respone.LastRenew = Dt_Data.Rows(0).Item("LastRenew")
                Respone.Encrypt = Dt_Data.Rows(0).Item("Encrypt")
                Respone.Digit = Dt_Data.Rows(0).Item("Digit")
                Respone.Disable = Dt_Data.Rows(0).Item("Disable")
                ' A NULL ResetPassword reads as False; Expiring, LastRenew and the other fields
                ' are copied without such a check.
                Respone.ResetPassword = IIf(IsDBNull(Dt_Data.Rows(0).Item("ResetPassword")), False, Dt_Data.Rows(0).Item("ResetPassword"))
                ' The decrypted Encrypt text must equal Expiring formatted as yyyy-MM-dd for
                ' IsValid to be "T". Changing Expiring without writing a matching Encrypt value
                ' gives "F". The time of day is dropped by the format, so a just-inserted row
                ' matches when the application and database clocks agree on the day.
                _encrypt = StringProtection_Cls.Decrypt(Dt_Data.Rows(0).Item("Encrypt"))

                'compare date
                If _encrypt.ToString = Respone.ExpiringDate.ToString("yyyy-MM-dd") Then
                    Respone.IsValid = "T"
                Else
                    Respone.IsValid = "F"
                End If

                Respone.Message = ""
            End If


        Catch ex As Exception
            ' The exception text goes both into the request log line and into the returned
            ' Message.
            Str_LogMessage += ", Result : Error, Exception : " & ex.Message

            Respone.Message = ex.Message

            Lobj_Logger.LogException("", _fun, ex)

            AddToList(Str_LogMessage)

        End Try

        Return Respone
    End Function

    ''' <summary>
    ''' Lets a client check that the gateway answers. It logs the client version and returns an
    ''' empty string, or the exception text when logging inside the Try fails.
    ''' </summary>
    Public Function TestConnection(ByVal str_ClientVer As String) As String
        Dim _Error As String = ""
        Dim _fun As String = "TestConnection"
        Dim str_LogMessage As String = "Parameters, Client Version : " & str_ClientVer

        Lobj_Logger.LogEntry("", _fun, str_LogMessage, TraceEventType.Information)

        AddToList(str_LogMessage)


        Try
            ' Replaces the parameter message, so the final log line reads "Test Connection, Result
            ' : OK" on success.
            str_LogMessage = "Test Connection"

            Lobj_Logger.LogEntry("", _fun, str_LogMessage, TraceEventType.Information)

            str_LogMessage += ", Result : OK"
        Catch ex As Exception
            str_LogMessage += ", Result : Error, Exception : " & ex.Message

            _Error = ex.Message

            Lobj_Logger.LogException("", _fun, ex)
        End Try

        Lobj_Logger.LogEntry("", _fun, str_LogMessage, TraceEventType.Information)

        AddToList(str_LogMessage)

        Return _Error
    End Function

    ''' <summary>
    ''' Returns the Disable flag of the device's first matching row, and True for a device ID with
    ''' no row, so unregistered devices count as disabled.
    ''' </summary>
    Public Function CheckDisable(ByVal str_DeviceID As String) As Boolean
        Dim str_LogMessage As String = ""
        Dim _fun As String = ""

        _fun = "CheckDisable"
        str_LogMessage = "Check License,DeviceID:" & str_DeviceID

        Lobj_Logger.LogEntry("", _fun, str_LogMessage, TraceEventType.Information)

        AddToList(str_LogMessage)


        ' This default is also the result when the lookup throws, since the Catch does not assign
        ' the result.
        CheckDisable = False

        Try
            Dim Dt_Data As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" + SQLString(str_DeviceID) & "'", False)

            If Dt_Data.Rows.Count > 0 Then
                CheckDisable = Dt_Data.Rows(0).Item("Disable")
            Else
                CheckDisable = True
            End If

        Catch ex As Exception
            str_LogMessage += ", Result : Error, Exception : " & ex.Message

            Lobj_Logger.LogException("", _fun, ex)

            AddToList(str_LogMessage)
        End Try

    End Function

    ''' <summary>
    ''' Creates a notification with the given header and detail for the configured account user, but
    ''' only when the Notification flag in the first Z_GatewaySetting row is True; otherwise it does
    ''' nothing.
    ''' </summary>
    Private Sub AutoCountNotification(ByVal str_Header As String, ByVal str_Detail As String)
        Dim _fun As String = ""
        Dim Str_Result As String = ""
        Try
            Dim Dt_Data As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_GatewaySetting", False)
            ' With an empty settings table Rows(0) throws and the Catch logs it, so no
            ' notification is sent.
            Dim _NotificationSetting As Boolean = Dt_Data.Rows(0).Item("Notification")
            If _NotificationSetting = True Then
                _fun = "AutoCountNotification"
                Str_Result = "Create AutoCountNotification"

                Lobj_Logger.LogEntry("", _fun, Str_Result, TraceEventType.Information)
                AddToList(Str_Result)

                ' The notification is built through the library's command object on the same
                ' database setting used for queries; nothing is stored until Save.
                Dim notifcmd As New NotifCommand(Lobj_DBSetting)
                Dim notif As Notif = notifcmd.[New]()

                notif.Header = str_Header
                notif.Detail = str_Detail

                notif.Recipients.Add(Lobj_DatabaseConfig.AcUser)

                notif.Save()
            End If
        Catch ex As Exception
            Str_Result = ex.Message
            AddToList(Str_Result)
            Lobj_Logger.LogEntry("", _fun, Str_Result, TraceEventType.Error)
            Lobj_Logger.LogException("", _fun, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the license screen. First it saves the gateway URL when the box is not blank, then the
    ''' editable columns of each license grid row to Z_License, keyed by the DeviceID in column 0.
    ''' </summary>
    Private Sub SavePhoneInfo()
        Dim Str_Result As String = ""
        Dim _fun As String = "SavePhoneInfo"
        Dim _Internal As String = "Save Data"
        Dim _Result As Integer = 0
        Dim _Failed As Boolean = False
        Dim Dt_Data As DataTable

        Try
            If URL_TextBox.Text <> "" Then

                Dt_Data = Lobj_DBSetting.GetDataTable("select * from Z_GatewaySetting", False)
                If Dt_Data.Rows.Count > 0 Then
                    ' This Update has no Where clause, so every settings row gets the URL; the
                    ' Insert branch creates the first row.
                    _Result = Lobj_DBSetting.ExecuteNonQuery("Update Z_GatewaySetting set Url='" + SQLString(Me.URL_TextBox.Text) + "'")
                Else
                    _Result = Lobj_DBSetting.ExecuteNonQuery("insert into Z_GatewaySetting (Url)VALUES ('" & SQLString(Me.URL_TextBox.Text) & "' )")
                End If
                If _Result = 0 Then _Failed = True
            End If

            If DataGridView_License.Rows.Count > 0 Then
                For a As Integer = 0 To DataGridView_License.Rows.Count - 1
                    ' Columns used: 8 Agent, 9 Location, 10 Disable, 11 AllowCashSales, 12
                    ' AllowCreditSales, 13 AllowCSNegativeQty, 14 ResetPassword. Each grid row is
                    ' its own statement with no transaction, so rows already written stay saved
                    ' when a later one fails or throws.
                    _Result = Lobj_DBSetting.ExecuteNonQuery("Update Z_License set Agent='" & SQLString(Convert.ToString(DataGridView_License.Rows(a).Cells(8).Value)) & "',Location='" & SQLString(Convert.ToString(DataGridView_License.Rows(a).Cells(9).Value)) & _
                                                             "',Disable='" & DataGridView_License.Rows(a).Cells(10).Value & "',AllowCashSales='" & DataGridView_License.Rows(a).Cells(11).Value & "',AllowCreditSales='" & DataGridView_License.Rows(a).Cells(12).Value & _
                                                             "',AllowCSNegativeQty='" & DataGridView_License.Rows(a).Cells(13).Value & "',ResetPassword='" & DataGridView_License.Rows(a).Cells(14).Value & "' where DeviceID='" & SQLString(Convert.ToString(DataGridView_License.Rows(a).Cells(0).Value)) & "'")
                    ' _Failed records any statement that changed no row, such as a DeviceID no
                    ' longer in the table; _Result alone reflects only the last statement.
                    If _Result = 0 Then _Failed = True
                Next
            End If

            ' Success needs every statement to change a row. With no URL and no rows it reports
            ' failure.
            If _Result > 0 AndAlso Not _Failed Then
                MessageBox.Show("Successfully save data", "Message")
            Else
                MessageBox.Show("Unable save data", "Message")
            End If

        Catch ex As Exception
            Str_Result = ex.Message
            AddToList(Str_Result)
            Lobj_Logger.LogEntry("", _fun, Str_Result, TraceEventType.Error)
            Lobj_Logger.LogException("", _fun, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the settings tab into the general, printing and permission tables. Each table is
    ''' updated in place when it has rows, or gets one inserted row otherwise.
    ''' </summary>
    Private Sub SaveSetting()
        Dim Str_Result As String = ""
        Dim _fun As String = "SaveSetting"
        Dim _Result As Integer = 0
        Dim _ResultGeneralSetting As Boolean = False
        Dim _ResultPrintingSetting As Boolean = False
        Dim _ResultPermissionSetting As Boolean = False
        Dim _UnitPriceSetting As String = ""
        Dim Dt_Data As DataTable
        Dim Dt_PrintingSetting As DataTable
        Dim Dt_PermissionSetting As DataTable

        Try
            ' The choice is stored as descriptive text in DefaultUnitPrice, so code reading that
            ' column must compare against these exact strings.
            If LatestHistoryPrice_RadioButton.Checked = True Then
                _UnitPriceSetting = "Latest History Price"
            Else
                _UnitPriceSetting = "Selling Price"
            End If
            Dt_Data = Lobj_DBSetting.GetDataTable("select * from Z_GatewaySetting", False)
            If Dt_Data.Rows.Count > 0 Then
                ' Checkbox states are written as Boolean text ("True" or "False") inside quotes.
                ' Updates without a Where clause apply to every row of the table.
                _Result = Lobj_DBSetting.ExecuteNonQuery("Update Z_GatewaySetting set Notification='" & Notification_CheckBox.Checked & "',CheckDuplicate='" & Duplicate_CheckBox.Checked & "',DefaultUnitPrice='" & _UnitPriceSetting & "' ")
            Else
                _Result = Lobj_DBSetting.ExecuteNonQuery("insert into Z_GatewaySetting (Notification,CheckDuplicate,DefaultUnitPrice)VALUES ('" & Notification_CheckBox.Checked & "' ,'" & Duplicate_CheckBox.Checked & "','" & _UnitPriceSetting & "')")
            End If

            If _Result > 0 Then
                _ResultGeneralSetting = True
            End If
            Dt_PrintingSetting = Lobj_DBSetting.GetDataTable("select * from Z_PrintingSetting", False)
            If Dt_PrintingSetting.Rows.Count > 0 Then
                ' NumericUpDown values are Decimal and are written as their text, so a value of 2
                ' is stored as '2'.
                _Result = Lobj_DBSetting.ExecuteNonQuery("Update Z_PrintingSetting set NoOfCopyTaxInvoice='" & NoOfCopyTaxInvoice_NumericUpDown.Value & "', NoOfCopyStockReturn='" & _
                                                         NoOfCopyStockReturn_NumericUpDown.Value & "', NoOfCopyPaymentReceipt='" & NoOfCopyPaymentReceipt_NumericUpDown.Value & "',NoOfCopySalesOrder='" & NoOfCopySalesOrder_NumericUpDown.Value & "' ")
            Else
                _Result = Lobj_DBSetting.ExecuteNonQuery("insert into Z_PrintingSetting (NoOfCopyTaxInvoice,NoOfCopyStockReturn,NoOfCopyPaymentReceipt,NoOfCopySalesOrder)VALUES ('" & NoOfCopyTaxInvoice_NumericUpDown.Value & "','" & _
                                                         NoOfCopyStockReturn_NumericUpDown.Value & "','" & NoOfCopyPaymentReceipt_NumericUpDown.Value & "','" & NoOfCopySalesOrder_NumericUpDown.Value & "')")
            End If

            If _Result > 0 Then
                _ResultPrintingSetting = True
            End If
            Dt_PermissionSetting = Lobj_DBSetting.GetDataTable("select * from Z_PermissionSetting", False)
            If Dt_PermissionSetting.Rows.Count > 0 Then
                ' AllowEditPaymentReceipt is always written as 'true', whatever the form shows.
                _Result = Lobj_DBSetting.ExecuteNonQuery("Update Z_PermissionSetting set AllowEditCashSales='" & AllowEditCashSales_CheckBox.Checked & "', AllowEditStockReturn='" & AllowEditStockReturn_CheckBox.Checked & "', AllowEditPaymentReceipt='true',AllowEditSalesOrder='" & AllowEditSalesOrder_CheckBox.Checked & "' ")
            Else
                _Result = Lobj_DBSetting.ExecuteNonQuery("insert into Z_PermissionSetting (AllowEditCashSales,AllowEditStockReturn,AllowEditPaymentReceipt,AllowEditSalesOrder)VALUES ('" & AllowEditCashSales_CheckBox.Checked & "','" & AllowEditStockReturn_CheckBox.Checked & "','true','" & AllowEditSalesOrder_CheckBox.Checked & "' )")
            End If

            If _Result > 0 Then
                _ResultPermissionSetting = True
            End If

            ' Success needs all three writes to have changed at least one row. Each flag is taken
            ' from _Result right after its own statement, before _Result is reused.
            If _ResultGeneralSetting = True AndAlso _ResultPrintingSetting = True AndAlso _ResultPermissionSetting = True Then
                MessageBox.Show("Successfully save data", "Message")
            Else
                MessageBox.Show("Unable save data", "Message")
                Lobj_Logger.LogEntry("", "SaveSetting", "Unable Save Setting ... Error", TraceEventType.Error)
            End If
        Catch ex As Exception
            Str_Result = ex.Message
            AddToList(Str_Result)
            Lobj_Logger.LogEntry("", _fun, Str_Result, TraceEventType.Error)
            Lobj_Logger.LogException("", _fun, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills Lobj_DBConfig from the current database configuration plus the listener and delay
    ''' controls on the form, saves it with SaveDatabaseConfig, then calls LoadDatabaseConfig.
    ''' </summary>
    Private Sub SaveDelayProgramToxmlFile()
        Dim Str_Result As String = ""
        Dim _fun As String = "SaveDelayProgramToxamlFile"

        Try
            Lobj_DBConfig.DBServer = Lobj_DatabaseConfig.DBServer
            Lobj_DBConfig.DBUser = Lobj_DatabaseConfig.DBUser
            Lobj_DBConfig.DBPassword = Lobj_DatabaseConfig.DBPassword
            Lobj_DBConfig.DBName = Lobj_DatabaseConfig.DBName
            Lobj_DBConfig.AcUser = Lobj_DatabaseConfig.AcUser
            Lobj_DBConfig.AcPassword = Lobj_DatabaseConfig.AcPassword 'we keep password ....
            ' Only two license types are written: any value other than "Dongle" is saved as
            ' "LicenseCode".
            If Lobj_DatabaseConfig.LicenseType = "Dongle" Then
                Lobj_DBConfig.LicenseType = "Dongle"
            Else
                Lobj_DBConfig.LicenseType = "LicenseCode"
            End If
            Lobj_DBConfig.DongleServerName = Lobj_DatabaseConfig.DongleServerName
            Lobj_DBConfig.DonglePort = Lobj_DatabaseConfig.DonglePort

            ' Only these four fields come from the form; the rest are copied from
            ' Lobj_DatabaseConfig. Convert.ToInt32 rounds the Decimal control values.
            Lobj_DBConfig.ListenIpAddr = IpAddr_CBox.Text
            Lobj_DBConfig.ListenIpPort = Convert.ToInt32(PortNo_NumUD.Value)
            Lobj_DBConfig.ListenMaxConn = Convert.ToInt32(MaxConn_NumUD.Value)
            Lobj_DBConfig.DelayProgram = Convert.ToInt32(NumericUpDown_DelayProgram.Value)

            ' Saving comes before LoadDatabaseConfig, so the new values are written before it
            ' runs.
            SaveDatabaseConfig(Lobj_DBConfig)
            LoadDatabaseConfig()

        Catch ex As Exception
            Str_Result = ex.Message
            AddToList(Str_Result)
            Lobj_Logger.LogEntry("", _fun, Str_Result, TraceEventType.Error)
            Lobj_Logger.LogException("", _fun, ex)
        End Try

    End Sub

End Class
