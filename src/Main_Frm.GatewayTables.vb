' Makes sure the gateway's SQL Server schema exists before the form relies on it, using
' Lobj_DBSetting for every query and Lobj_Logger for every log entry. CheckGatewayTables creates
' each missing user table, seeds some single-row settings tables, and hands existing Z_License and
' Z_GatewaySetting tables to column-upgrade helpers such as CheckGatewayTablesColumn.
' CheckGatewayView builds selling-price history views that read from one another, so they must be
' created in order. Every step follows one pattern: count the object, run the DDL, count again to
' confirm, then log. Unconfirmed steps are also passed to AddToList.
Imports BCE.Data
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Configuration
Imports Newtonsoft.Json.Linq
Imports BCE.Application
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.ApplicationServices
Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Create Gateway Tables"
    ''' <summary>
    ''' Creates each gateway table that is missing, in a fixed order, and seeds the single-row
    ''' settings tables when they are created. When a creation cannot be confirmed, the function
    ''' exits with False, the Boolean default, and the later tables are skipped. An exception is
    ''' logged and the function returns False.
    ''' </summary>
    Private Function CheckGatewayTables() As Boolean
        ' ExecStatus stores each ExecuteNonQuery result, but success is judged only by re-counting
        ' the object afterwards.
        Dim strSQL As String = ""
        Dim ExecStatus As Integer = 0
        Dim resultTable As DataTable
        ' intCount is reused by every check in this function, and each count query overwrites it
        ' before it is tested.
        Dim intCount As Integer = 0

        Try
            'Checking License Tables
            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_License'"
            ' COUNT(*) always returns exactly one row with one column. With type 'U', sysobjects
            ' only counts user tables, so a view or procedure with the same name gives 0 here.
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                ' The Object cell is converted implicitly to Integer. A result of 1 means the
                ' table exists, and 0 means it must be created.
                intCount = resultTable.Rows(0).Item(0)
            End If

            ' A new Z_License already has the full column list, including IsDeleted, ResetPassword
            ' and AllowCSNegativeQty. The column-upgrade helpers are therefore only needed in the
            ' Else branch, for tables created by older schemas.
            If intCount = 0 Then 'if table not exist, create table
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_License table", TraceEventType.Information)

                strSQL = "CREATE TABLE [dbo].[Z_License]([DeviceID] [nvarchar](150) NOT NULL,[Platform] [nvarchar](100) NULL,[Model] [nvarchar](100) NULL,[DeviceVersion] [nvarchar](50) NULL,[SoftwareVersion] [nvarchar](50) NULL,[Expiring] [datetime] NULL,[LastRenew] [datetime] NOT NULL,[Encrypt] [nvarchar](150) NULL,[Digit] [nvarchar](50) NULL,[Agent] [nvarchar](50) NULL,[Location] [nvarchar](100) NULL,[Disable] [bit] NULL,[AllowCashSales] [bit] NULL,[AllowCreditSales] [bit] NULL,[IsDeleted] [bit] NULL,[ResetPassword] [bit] NULL,[AllowCSNegativeQty] [bit] NULL) ON [PRIMARY]"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)


                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_License'"
                ' The second count confirms the CREATE took effect. A failed CREATE that did not
                ' throw would leave intCount at 0 and reach the error branch.
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_License table ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_License table ... Error", TraceEventType.Error)
                    ' The error text is passed to AddToList as well as the log, and the function
                    ' then returns its default False.
                    AddToList("Creating Z_LicenseNumber table ... Error")
                    Exit Function
                End If
            Else
                'Check Table Columns
                CheckGatewayTablesColumn()
                ' These helpers run only when Z_License already existed. Their Boolean results are
                ' not checked, so table checking continues to Z_GatewaySetting whatever they
                ' return.
                CheckGatewayTablesAllowCSNegativeQtyColumn()
                CheckGatewayTablesResetPasswordColumn()
            End If

            'Checking Gateway Setting Tables
            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_GatewaySetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then 'if table not exist, create table
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_GatewaySetting table", TraceEventType.Information)

                ' DBVersion gets a named default constraint of '1.0.0', so rows inserted without
                ' that column start at that version. No row is inserted into this table here.
                strSQL = "CREATE TABLE [dbo].[Z_GatewaySetting]([Url] [nvarchar](max) NULL,[Notification] [bit] NULL,[DBVersion] [nvarchar](10) NULL CONSTRAINT [DF_Z_GatewaySetting_DBVersion]  DEFAULT ('1.0.0'),[CheckDuplicate] [bit] NULL,[DefaultUnitPrice] [nvarchar](100) NULL) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)


                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_GatewaySetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_GatewaySetting table ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_GatewaySetting table ... Error", TraceEventType.Error)
                    AddToList("Creating Z_LicenseNumber table ... Error")
                    Exit Function
                End If
            Else
                'Check Table Columns
                CheckGatewaySettingTablesColumn()
                ' This branch runs only for an existing Z_GatewaySetting, in the same way as the
                ' Z_License helpers above. It continues regardless of their results.
                CheckGatewaySettingTablesDefaultUnitPriceColumn()
            End If

            'Checking LicenseNumber Tables
            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_LicenseNumber'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            ' Z_LicenseNumber has no column-upgrade branch, so an existing table is left exactly
            ' as it is.
            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_LicenseNumber table", TraceEventType.Information)

                strSQL = "CREATE TABLE [dbo].[Z_LicenseNumber]([Name] [nvarchar](50) NULL,[NextNumber] [nvarchar](50) NULL,[Hexadecimal] [nvarchar](50) NULL) ON [PRIMARY]"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_LicenseNumber'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_LicenseNumber table ... Done", TraceEventType.Information)

                    ' The seed row is inserted only in the same run that created the table. Later
                    ' runs see the table and skip this block, so the row is never duplicated. SQL
                    ' Server converts the numeric literal 1 to the nvarchar NextNumber column.
                    strSQL = "INSERT INTO Z_LicenseNumber (Name,NextNumber,Hexadecimal) VALUES ('',1,'0001')"
                    Lobj_DBSetting.ExecuteNonQuery(strSQL)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_LicenseNumber table ... Error", TraceEventType.Error)
                    AddToList("Creating Z_LicenseNumber table ... Error")
                    Exit Function
                End If
            End If

            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadCustomerTypeSetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadCustomerTypeSetting table", TraceEventType.Information)

                ' DeviceID uses the same nvarchar(150) width as Z_License.DeviceID. No key or
                ' uniqueness is declared, so one device can have any number of CustomerType rows.
                strSQL = "CREATE TABLE [dbo].[Z_DownloadCustomerTypeSetting]([DeviceID] [nvarchar](150) NULL,[CustomerType] [nvarchar] (50) NULL,) ON [PRIMARY] "
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadCustomerTypeSetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadCustomerTypeSetting table ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadCustomerTypeSetting table ... Error", TraceEventType.Error)
                    AddToList("Creating Z_DownloadCustomerTypeSetting table ... Error")
                    Exit Function
                End If
            End If

            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadItemGroupSetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadItemGroupSetting table", TraceEventType.Information)

                ' This follows the same shape as Z_DownloadCustomerTypeSetting: one DeviceID plus
                ' one value column, with no key and no seed rows.
                strSQL = "CREATE TABLE [dbo].[Z_DownloadItemGroupSetting]([DeviceID] [nvarchar](150) NULL,[ItemGroup] [nvarchar](50) NULL,) ON [PRIMARY]"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadItemGroupSetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadItemGroupSetting table ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadItemGroupSetting table ... Error", TraceEventType.Error)
                    AddToList("Creating Z_DownloadItemGroupSetting table ... Error")
                    Exit Function
                End If
            End If


            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadItemTypeSetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadItemTypeSetting table", TraceEventType.Information)

                ' The ItemType variant of the per-device download filters. It is created only when
                ' missing and never altered here.
                strSQL = "CREATE TABLE [dbo].[Z_DownloadItemTypeSetting]([DeviceID] [nvarchar](150) NULL,[ItemType] [nvarchar](50) NULL,) ON [PRIMARY]"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadItemTypeSetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadItemTypeSetting table ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadItemTypeSetting table ... Error", TraceEventType.Error)
                    AddToList("Creating Z_DownloadItemTypeSetting table ... Error")
                    Exit Function
                End If
            End If

            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadSetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadSetting table", TraceEventType.Information)

                ' Z_DownloadSetting holds nullable bit flags per DeviceID. Nothing is seeded, so a
                ' device has no row until other code inserts one.
                strSQL = "CREATE TABLE [dbo].[Z_DownloadSetting]([DeviceID] [nvarchar](150) NULL,[Outstanding] [bit] NULL,[Aging] [bit] NULL,[HasDownloadSetting] [bit] NULL,) ON [PRIMARY]"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_DownloadSetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadSetting table ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTables()", "Creating Z_DownloadSetting table ... Error", TraceEventType.Error)
                    AddToList("Creating Z_DownloadSetting table ... Error")
                    Exit Function
                End If
            End If

            'Checking Print Default Tables
            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_PrintingSetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                ' Entries for this table are logged under the label
                ' CheckingPrintingSettingTables(), not CheckGatewayTables(), so search the log by
                ' that label.
                Lobj_Logger.LogEntry("", "CheckingPrintingSettingTables()", "Creating Z_PrintingSetting table", TraceEventType.Information)

                strSQL = "CREATE TABLE [dbo].[Z_PrintingSetting]([NoOfCopyTaxInvoice] [int] NULL,[NoOfCopyStockReturn] [int] NULL,[NoOfCopyPaymentReceipt] [int] NULL,[NoOfCopySalesOrder] [int] NULL) ON [PRIMARY] "
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_PrintingSetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckingPrintingSettingTables()", "Creating PrintingSetting table ... Done", TraceEventType.Information)

                    ' The seed sets one copy for each of the four document kinds. Like
                    ' Z_LicenseNumber, it is inserted only when the table was just created and
                    ' confirmed.
                    strSQL = "INSERT INTO Z_PrintingSetting (NoOfCopyTaxInvoice,NoOfCopyStockReturn,NoOfCopyPaymentReceipt,NoOfCopySalesOrder) VALUES (1,1,1,1)"
                    Lobj_DBSetting.ExecuteNonQuery(strSQL)
                Else
                    Lobj_Logger.LogEntry("", "CheckingPrintingSettingTables()", "Creating PrintingSetting table ... Error", TraceEventType.Error)
                    AddToList("Creating PrintingSetting table ... Error")
                    Exit Function
                End If
            End If

            'Checking Permission Tables
            strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_PermissionSetting'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                ' The permission-table entries are also logged under their own label,
                ' CheckingPermissionSettingTables().
                Lobj_Logger.LogEntry("", "CheckingPermissionSettingTables()", "Creating Z_PermissionSetting table", TraceEventType.Information)

                strSQL = "CREATE TABLE [dbo].[Z_PermissionSetting]([AllowEditCashSales] [bit] NULL,[AllowEditStockReturn] [bit] NULL,[AllowEditPaymentReceipt] [bit] NULL,[AllowEditSalesOrder] [bit] NULL) ON [PRIMARY] "
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sysobjects WHERE type = 'U' and name = 'Z_PermissionSetting'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckingPermissionSettingTables()", "Creating PermissionSetting table ... Done", TraceEventType.Information)

                    ' The first two values come from the form's checkboxes, so their state at the
                    ' time of this call becomes the stored default. Boolean concatenation yields
                    ' 'True' or 'False', which SQL Server converts to bit. For example, checked
                    ' and unchecked give 'True','False', which store as 1 and 0. The last two
                    ' columns are always seeded true.
                    strSQL = "INSERT INTO Z_PermissionSetting (AllowEditCashSales,AllowEditStockReturn,AllowEditPaymentReceipt,AllowEditSalesOrder) VALUES ('" & AllowEditCashSales_CheckBox.Checked & "','" & AllowEditStockReturn_CheckBox.Checked & "','true','true' )"
                    Lobj_DBSetting.ExecuteNonQuery(strSQL)
                Else
                    Lobj_Logger.LogEntry("", "CheckingPermissionSettingTables()", "Creating PermissionSetting table ... Error", TraceEventType.Error)
                    AddToList("Creating PermissionSetting table ... Error")
                    Exit Function
                End If
            End If

        Catch ex As Exception
            ' Any exception (connection, SQL error or an empty result table) is logged and returns
            ' False. Tables already created earlier in this run are left in place.
            Lobj_Logger.LogException("", "CheckGatewayTables()", ex)
            Return False
        End Try

        Return True
    End Function
#End Region

#Region "CheckGatewayView"

    ''' <summary>
    ''' Creates the selling-price history views in dependency order: invoice history, cash-sale
    ''' history, their union, then a top-5 view over the union. The first three are created only
    ''' when missing. Zv_IVDtl_Top5 is dropped and recreated on every call so its definition always
    ''' matches the text below. The function returns True only if every step completes, and an
    ''' unconfirmed creation exits with the Boolean default False.
    ''' </summary>
    Private Function CheckGatewayView() As Boolean
        Dim strSQL As String = ""
        Dim ExecStatus As Integer = 0
        Dim resultTable As DataTable
        Dim intCount As Integer = 0

        Try
            ' The view checks count sys.views rather than sysobjects, so only views match these
            ' names.
            strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Z_VlvSellingPriceHistory'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not resultTable Is Nothing Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating [Z_VlvSellingPriceHistory] view", TraceEventType.Information)

                ' Joins each IV header to its IVDTL lines on DocKey, dropping lines without an
                ' ItemCode. This gives one row per item line with the header's DocDate and
                ' DebtorCode.
                strSQL = "CREATE VIEW [dbo].[Z_VlvSellingPriceHistory]" & _
                    " AS" & _
                    " SELECT dbo.IV.DocDate, dbo.IV.DebtorCode, dbo.IVDTL.ItemCode, dbo.IVDTL.UOM, dbo.IVDTL.Qty, dbo.IVDTL.UnitPrice" & _
                    " FROM dbo.IV INNER JOIN dbo.IVDTL ON dbo.IV.DocKey = dbo.IVDTL.DocKey" & _
                    " WHERE  (dbo.IVDTL.ItemCode IS NOT NULL)"

                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)


                ' The view's existence is re-counted to confirm the CREATE, using the same rule as
                ' for the tables.
                strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Z_VlvSellingPriceHistory'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VlvSellingPriceHistory View ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VlvSellingPriceHistory View ... Error", TraceEventType.Error)
                    AddToList("Creating Z_VlvSellingPriceHistory View ... Error")
                    Exit Function
                End If
            End If

            strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Z_VCSSellingPriceHistory'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayView()", " Creating Z_VCSSellingPriceHistory View", TraceEventType.Information)
                ' The cash-sale view must keep the same column order and types as
                ' Z_VlvSellingPriceHistory. The union view combines the two by position.
                strSQL = "CREATE VIEW [dbo].[Z_VCSSellingPriceHistory]" & _
                    " AS" & _
                    " SELECT dbo.CS.DocDate, dbo.CS.DebtorCode, dbo.CSDTL.ItemCode, dbo.CSDTL.UOM, dbo.CSDTL.Qty, dbo.CSDTL.UnitPrice" & _
                    " FROM dbo.CS INNER JOIN dbo.CSDTL ON dbo.CS.DocKey = dbo.CSDTL.DocKey" & _
                    " WHERE (dbo.CSDTL.ItemCode IS NOT NULL)"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)


                strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Z_VCSSellingPriceHistory'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VCSSellingPriceHistory View ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VCSSellingPriceHistory View ... Error", TraceEventType.Error)
                    AddToList("Creating Z_VCSSellingPriceHistory View... Error")
                    Exit Function
                End If
            End If

            ' The union view is checked only after both source views exist, because its CREATE
            ' would fail if either were missing.
            strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Z_VUnionSellingriceHistory'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VUnionSellingriceHistory view", TraceEventType.Information)

                ' SELECT * from both views with UNION ALL keeps every row, including identical
                ' sale lines from the two sources. Adding a column to only one source view would
                ' break this union.
                strSQL = "CREATE VIEW [Z_VUnionSellingriceHistory]" & _
                    " AS SELECT * FROM Z_VCSSellingPriceHistory" & _
                    " UNION ALL" & _
                    " SELECT * FROM Z_VlvSellingPriceHistory"

                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Z_VUnionSellingriceHistory'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VUnionSellingriceHistory View ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Z_VUnionSellingriceHistory View ... Error", TraceEventType.Error)
                    AddToList("Creating Z_VUnionSellingriceHistory View ... Error")
                    Exit Function
                End If
            End If

            strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Zv_IVDtl_Top5'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not (resultTable Is Nothing) Then
                intCount = resultTable.Rows(0).Item(0)
            End If


            If intCount = 0 Then
                Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Zv_IVDtl_Top5 view", TraceEventType.Information)

                ' ROW_NUMBER numbers each DebtorCode, ItemCode and UOM group from the newest
                ' DocDate down, and only rows 1 to 5 are kept. Zero and negative prices are
                ' excluded first. For example, a customer with seven priced sales of one item in
                ' one UOM yields the five latest. Rows sharing a DocDate have no defined order
                ' among themselves.
                strSQL = "CREATE VIEW [dbo].[Zv_IVDtl_Top5] AS" & _
                " SELECT DocDate,ItemCode,UOM, Qty,UnitPrice, DebtorCode" & _
                " FROM (SELECT DocDate,ItemCode,UOM, Qty,UnitPrice, DebtorCode, ROW_NUMBER() OVER(PARTITION BY DebtorCode,ItemCode,UOM ORDER BY DocDate desc)" & _
                " num FROM Z_VUnionSellingriceHistory where UnitPrice>0 ) X WHERE num <= 5"

                ' Here Zv_IVDtl_Top5 did not exist, so it is created once and confirmed below.
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Zv_IVDtl_Top5'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Zv_IVDtl_Top5 View ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "Creating Zv_IVDtl_Top5 View ... Error", TraceEventType.Error)
                    AddToList("Creating Zv_IVDtl_Top5 View ... Error")
                    Exit Function
                End If

            Else
                ' An existing Zv_IVDtl_Top5 is always dropped and rebuilt, so changes to the
                ' definition reach databases that already have the view. Between the DROP and the
                ' CREATE the view does not exist. If the CREATE fails, it stays missing and the
                ' function returns False.
                Lobj_Logger.LogEntry("", "CheckGatewayView()", "Drop Zv_IVDtl_Top5 view", TraceEventType.Information)
                strSQL = "DROP VIEW Zv_IVDtl_Top5"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                Lobj_Logger.LogEntry("", "CheckGatewayView()", "ReCreating Zv_IVDtl_Top5 view", TraceEventType.Information)
                ' This definition must be kept identical to the one in the create branch above.
                ' Otherwise the result would depend on whether the view already existed.
                strSQL = "CREATE VIEW [dbo].[Zv_IVDtl_Top5] AS" & _
                " SELECT DocDate,ItemCode,UOM, Qty,UnitPrice, DebtorCode" & _
                " FROM (SELECT DocDate,ItemCode,UOM, Qty,UnitPrice, DebtorCode, ROW_NUMBER() OVER(PARTITION BY DebtorCode,ItemCode,UOM ORDER BY DocDate desc)" & _
                " num FROM Z_VUnionSellingriceHistory where UnitPrice>0 ) X WHERE num <= 5"
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                ' The confirmation count runs after recreation, as in the create branch, so a
                ' failed rebuild is reported.
                strSQL = "SELECT COUNT(*) FROM sys.views WHERE name = 'Zv_IVDtl_Top5'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not (resultTable Is Nothing) Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "ReCreating Zv_IVDtl_Top5 View ... Done", TraceEventType.Information)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayView()", "ReCreating Zv_IVDtl_Top5 View ... Error", TraceEventType.Error)
                    AddToList("ReCreating Zv_IVDtl_Top5 View ... Error")
                    Exit Function
                End If
            End If

        Catch ex As Exception
            ' An exception here, including one from the DROP or the recreate, is logged under the
            ' CheckGatewayTables() label and returns False.
            Lobj_Logger.LogException("", "CheckGatewayTables()", ex)
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "Check Gateway Tables Column"

    ''' <summary>
    ''' Adds the IsDeleted bit column to an existing Z_License when it is missing, confirms the
    ''' column through information_schema, then sets it to 0 for all current rows. It returns True
    ''' when the column was already present or was added and confirmed. It returns False on an
    ''' unconfirmed add or an exception.
    ''' </summary>
    Private Function CheckGatewayTablesColumn() As Boolean
        Dim strSQL As String = ""
        Dim ExecStatus As Integer = 0
        Dim resultTable As DataTable
        Dim intCount As Integer = 0

        Try
            ' information_schema.COLUMNS is filtered by table and column name only, so a Z_License
            ' in any schema with an IsDeleted column counts as present.
            strSQL = "SELECT Count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_License' AND COLUMN_NAME = 'IsDeleted'"
            resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

            If Not resultTable Is Nothing Then
                intCount = resultTable.Rows(0).Item(0)
            End If

            If intCount = 0 Then
                ' The new column is nullable with no default, so existing rows would hold NULL
                ' until the update below.
                strSQL = "Alter Table Z_License Add IsDeleted bit "
                ExecStatus = Lobj_DBSetting.ExecuteNonQuery(strSQL)

                strSQL = "SELECT count(*) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'Z_License' AND COLUMN_NAME = 'IsDeleted'"
                resultTable = Lobj_DBSetting.GetDataTable(strSQL, False)

                If Not resultTable Is Nothing Then
                    intCount = resultTable.Rows(0).Item(0)
                End If

                If intCount > 0 Then
                    Lobj_Logger.LogEntry("", "CheckGatewayTablesColumn()", "Add Isdeleted Column in Z_LicenseNumber table ... Done", TraceEventType.Information)

                    ' The back-fill runs only in the run that added the column. On later runs the
                    ' column is found at once, so IsDeleted values set since then are never reset
                    ' to 0.
                    strSQL = "Update Z_License set IsDeleted=0"
                    Lobj_DBSetting.ExecuteNonQuery(strSQL)
                Else
                    Lobj_Logger.LogEntry("", "CheckGatewayTablesColumn()", " Add Isdeleted Column in Z_LicenseNumber table ... Error", TraceEventType.Error)
                    AddToList("Add Isdeleted Column in Z_LicenseNumber table ... Error")
                    ' Returning the default False leaves the column absent. The next call will try
                    ' the ALTER again.
                    Exit Function
                End If
            End If

        Catch ex As Exception
            ' An exception from the ALTER or the update is logged and returns False. If the ALTER
            ' succeeded before the failure, the column may already exist without the back-fill.
            Lobj_Logger.LogException("", "CheckGatewayTablesColumn()", ex)
            Return False
        End Try

        Return True
    End Function

#End Region

End Class
