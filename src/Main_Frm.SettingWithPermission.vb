' Gathers a device's sales settings into one GetSettingListRsp2 reply, reading everything through
' the shared Lobj_DBSetting connection and reporting progress through Lobj_Logger and AddToList. A
' disabled licence ends the call at once with only Message set. Otherwise it reads, in this order:
' the GST registry flags, the sales footer, the company profile, the tax, term, payment-method and
' currency lists, the device's permission row, and then the printing, permission and gateway
' settings. Any exception stops the reading where it occurred, and its message becomes the reply's
' Message alongside whatever was already filled.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports BCE.Data
Imports BCE.Misc
Imports BCE.AutoCount
Imports BCE.AutoCount.CommonAccounting
Imports drabeLia.wService
Imports drabeLia.wService2
Imports drabeLia.wService3

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Get Setting List"

    ''' <summary>
    ''' Returns the same response object on every path: the licence-disabled early return, a full
    ''' read, or a partial read ended by an exception.
    ''' </summary>
    Private Function GetSettingWithPermission(ByVal str_DeviceID As String) As GetSettingListRsp2
        Dim str_Action As String = ""
        Dim str_LogDetail As String = ""

        Dim Lobj_Rsp As New GetSettingListRsp2

        ' Used as the Logo value when the Profile row's Logo column is null, so the reply carries
        ' a byte array rather than a DBNull.
        Dim byt_EmptyLogo() As Byte = System.Text.Encoding.ASCII.GetBytes("")

        Try
            'Check Disable License
            If CheckDisable(str_DeviceID) Then
                Lobj_Rsp.Message = "License Disable"
                Return Lobj_Rsp
            End If

            ' Set after the licence check, so an exception thrown inside CheckDisable is logged by
            ' the Catch block with an empty detail string.
            str_LogDetail = "GetSettingWithPermission"

            str_Action = "Download setting"
            Lobj_Logger.LogEntry("", str_LogDetail, str_Action, System.Diagnostics.TraceEventType.Information)
            AddToList(str_Action)

            ' The two GST flags come from the registry values keyed by the RegistryID classes,
            ' read as booleans, not from a table query.
            Dim Lobj_DBRegistry As BCE.Data.DBRegistry = BCE.Data.DBRegistry.Create(Lobj_DBSetting)
            Dim RegID As BCE.Data.BaseRegistryID
            'Check UseTaxType
            RegID = New BCE.AutoCount.RegistryID.Misc.UseTaxType
            Lobj_Rsp.GstSetting.MyGSTEnabled = Lobj_DBRegistry.GetBoolean(RegID)
            'Check InclusiveSalesGST
            RegID = New BCE.AutoCount.RegistryID.Misc.InclusiveSalesGST
            Lobj_Rsp.GstSetting.Inclusive = Lobj_DBRegistry.GetBoolean(RegID)

            ' The footer is loaded with argument 1 and only its Caption and Enable are copied into
            ' the reply.
            Dim Lobj_SalesFooter As BCE.AutoCount.Invoicing.Footer = BCE.AutoCount.Invoicing.Footer.CreateFooter(Lobj_DBSetting)
            Lobj_SalesFooter.LoadSalesFooter(1)
            Lobj_Rsp.Footer.Caption = Lobj_SalesFooter.Caption
            Lobj_Rsp.Footer.Enable = Lobj_SalesFooter.Enable

            'Company Profile
            Dim dt_Profile As DataTable = Lobj_DBSetting.GetDataTable("select * from Profile", False)
            ' The code assumes Profile has at least one row and that CompanyName is not null. An
            ' empty table or a null name throws, and the Catch returns the GST and footer values
            ' already set plus the error message.
            Dim str_Company As String = dt_Profile.Rows(0)("CompanyName")
            ' IIf evaluates both branches, which is harmless here because reading a DBNull column
            ' does not throw. For example, a null RegisterNo yields "", and any other value is
            ' converted implicitly to String.
            Dim str_CompanyRegister As String = IIf(IsDBNull(dt_Profile.Rows(0)("RegisterNo")) = True, "", dt_Profile.Rows(0)("RegisterNo"))

            Dim str_Address1, str_Address2, str_Address3, str_Address4 As String
            Dim str_Phone, str_Fax As String

            str_Address1 = IIf(IsDBNull(dt_Profile.Rows(0)("Address1")) = True, "", dt_Profile.Rows(0)("Address1"))
            str_Address2 = IIf(IsDBNull(dt_Profile.Rows(0)("Address2")) = True, "", dt_Profile.Rows(0)("Address2"))
            str_Address3 = IIf(IsDBNull(dt_Profile.Rows(0)("Address3")) = True, "", dt_Profile.Rows(0)("Address3"))
            str_Address4 = IIf(IsDBNull(dt_Profile.Rows(0)("Address4")) = True, "", dt_Profile.Rows(0)("Address4"))

            str_Phone = IIf(IsDBNull(dt_Profile.Rows(0)("Phone1")) = True, "", dt_Profile.Rows(0)("Phone1"))
            str_Fax = IIf(IsDBNull(dt_Profile.Rows(0)("Fax1")) = True, "", dt_Profile.Rows(0)("Fax1"))
            Dim str_TaxNo As String = IIf(IsDBNull(dt_Profile.Rows(0)("TaxRegisterNo")) = True, "", dt_Profile.Rows(0)("TaxRegisterNo"))
            ' Only the first Profile row is used for every company field, including the logo
            ' bytes.
            Dim byt_Logo() As Byte = IIf(IsDBNull(dt_Profile.Rows(0)("Logo")) = True, byt_EmptyLogo, dt_Profile.Rows(0)("Logo"))

            Lobj_Rsp.CompanyProfile.CompanyName = str_Company
            Lobj_Rsp.CompanyProfile.RegisterNo = str_CompanyRegister
            Lobj_Rsp.CompanyProfile.Address1 = str_Address1
            Lobj_Rsp.CompanyProfile.Address2 = str_Address2
            Lobj_Rsp.CompanyProfile.Address3 = str_Address3
            Lobj_Rsp.CompanyProfile.Address4 = str_Address4
            Lobj_Rsp.CompanyProfile.Phone1 = str_Phone
            Lobj_Rsp.CompanyProfile.Fax1 = str_Fax
            Lobj_Rsp.CompanyProfile.TaxRegisterNo = str_TaxNo
            Lobj_Rsp.CompanyProfile.Logo = byt_Logo
            'End Company Profile
            'Tax
            Dim dt_Tax As DataTable = Lobj_DBSetting.GetDataTable("select * from TaxType where SupplyPurchase = 'S'", False)
            ' Only tax types whose SupplyPurchase is 'S' reach this loop. TaxType is copied
            ' without a null check, while a null TaxRate becomes 0.
            For Each Lrow_Tax As DataRow In dt_Tax.Rows
                Dim Lobj_Tax As New GetSettingListRsp2.Tax_Cls2
                Lobj_Tax.TaxType = Lrow_Tax("TaxType")
                Lobj_Tax.Percentage = IIf(IsDBNull(Lrow_Tax("TaxRate")) = True, 0, Lrow_Tax("TaxRate"))
                ' A null IsDefault is turned into an empty string before being assigned to the
                ' reply's IsDefault field.
                Lobj_Tax.IsDefault = IIf(IsDBNull(Lrow_Tax("IsDefault")) = True, "", Lrow_Tax("IsDefault"))

                Lobj_Rsp.Tax.Add(Lobj_Tax)
            Next
            'End Tax

            'Term
            Dim dt_Term As DataTable = Lobj_DBSetting.GetDataTable("select DisplayTerm,Terms from Terms ", False)
            ' Each Terms row adds one entry in table order, with a null DisplayTerm or Terms
            ' becoming "".
            For Each Lrow_Term As DataRow In dt_Term.Rows
                Dim Lobj_Term As New GetSettingListRsp2.Term_Cls2

                Lobj_Term.DisplayTerm = IIf(IsDBNull(Lrow_Term("DisplayTerm")) = True, "", Lrow_Term("DisplayTerm"))
                Lobj_Term.Terms = IIf(IsDBNull(Lrow_Term("Terms")) = True, "", Lrow_Term("Terms"))

                Lobj_Rsp.Term.Add(Lobj_Term)
            Next
            'End Term

            'PaymentMethod
            Dim dt_PaymentMethod As DataTable = Lobj_DBSetting.GetDataTable("select PaymentMethod,PaymentBy from PaymentMethod ", False)
            ' Each PaymentMethod row adds one entry, with a null PaymentBy becoming "".
            For Each Lrow_PaymentMethod As DataRow In dt_PaymentMethod.Rows
                Dim Lobj_PaymentMethod As New GetSettingListRsp2.PaymentMethod_Cls2

                Lobj_PaymentMethod.PaymentMethod = Lrow_PaymentMethod("PaymentMethod")
                Lobj_PaymentMethod.PaymentMethod = IIf(IsDBNull(Lrow_PaymentMethod("PaymentMethod")) = True, "", Lrow_PaymentMethod("PaymentMethod"))
                Lobj_PaymentMethod.PaymentBy = IIf(IsDBNull(Lrow_PaymentMethod("PaymentBy")) = True, "", Lrow_PaymentMethod("PaymentBy"))

                Lobj_Rsp.PaymentMethod.Add(Lobj_PaymentMethod)
            Next
            'End PaymentMethod

            'Currency
            Dim dt_Currency As DataTable = Lobj_DBSetting.GetDataTable("select CurrencyCode,CurrencySymbol from Currency", False)
            ' Each Currency row adds one entry, with a null code or symbol becoming "".
            For Each Lrow_Currency As DataRow In dt_Currency.Rows
                Dim Lobj_Currency As New GetSettingListRsp2.Currency_Cls2

                Lobj_Currency.CurrencyCode = IIf(IsDBNull(Lrow_Currency("CurrencyCode")) = True, "", Lrow_Currency("CurrencyCode"))
                Lobj_Currency.CurrencySymbol = IIf(IsDBNull(Lrow_Currency("CurrencySymbol")) = True, "", Lrow_Currency("CurrencySymbol"))

                Lobj_Rsp.Currency.Add(Lobj_Currency)
            Next
            'End Currency

            'Permision
            Dim dt_permission As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" & SQLString(str_DeviceID) & "' ", False)
            ' The licence row is matched on the device id passed through SQLString, and only the
            ' first match is read. With no match, the reply's Permission keeps the values it had
            ' when constructed. Null columns become "".
            If dt_permission.Rows.Count > 0 Then
                Dim str_AllowCashSales, str_AllowCreditSales, str_AllowCSNegativeQty As String

                str_AllowCashSales = IIf(IsDBNull(dt_permission.Rows(0)("AllowCashSales")), "", dt_permission.Rows(0)("AllowCashSales"))
                str_AllowCreditSales = IIf(IsDBNull(dt_permission.Rows(0)("AllowCreditSales")), "", dt_permission.Rows(0)("AllowCreditSales"))
                str_AllowCSNegativeQty = IIf(IsDBNull(dt_permission.Rows(0)("AllowCSNegativeQty")), "", dt_permission.Rows(0)("AllowCSNegativeQty"))

                Lobj_Rsp.Permission.AllowCSNegativeQty = str_AllowCSNegativeQty
                Lobj_Rsp.Permission.AllowCashSales = str_AllowCashSales
                Lobj_Rsp.Permission.AllowCreditSales = str_AllowCreditSales
            End If
            'End Permision

            'Printing
            Dim dt_Printing As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_PrintingSetting", False)
            ' Only the first Z_PrintingSetting row counts. Each null copy count falls back to 1,
            ' so a row with only NoOfCopySalesOrder = 2 gives 1, 1, 1, 2. With no rows, the
            ' Printing values are left as constructed.
            If dt_Printing.Rows.Count > 0 Then
                Lobj_Rsp.Printing.NoOfCopyTaxInvoice = IIf(IsDBNull(dt_Printing.Rows(0)("NoOfCopyTaxInvoice")) = True, 1, dt_Printing.Rows(0)("NoOfCopyTaxInvoice"))
                Lobj_Rsp.Printing.NoOfCopyStockReturn = IIf(IsDBNull(dt_Printing.Rows(0)("NoOfCopyStockReturn")) = True, 1, dt_Printing.Rows(0)("NoOfCopyStockReturn"))
                Lobj_Rsp.Printing.NoOfCopyPaymentReceipt = IIf(IsDBNull(dt_Printing.Rows(0)("NoOfCopyPaymentReceipt")) = True, 1, dt_Printing.Rows(0)("NoOfCopyPaymentReceipt"))
                Lobj_Rsp.Printing.NoOfCopySalesOrder = IIf(IsDBNull(dt_Printing.Rows(0)("NoOfCopySalesOrder")) = True, 1, dt_Printing.Rows(0)("NoOfCopySalesOrder"))
            End If
            'End Printing

            'Permission Setting
            Dim dt_PermissionSetting As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_PermissionSetting", False)
            ' Each null edit flag in the first Z_PermissionSetting row defaults to True, which
            ' allows editing for that document type.
            If dt_PermissionSetting.Rows.Count > 0 Then
                Lobj_Rsp.PermissionSetting.AllowEditCashSales = IIf(IsDBNull(dt_PermissionSetting.Rows(0)("AllowEditCashSales")) = True, True, dt_PermissionSetting.Rows(0)("AllowEditCashSales"))
                Lobj_Rsp.PermissionSetting.AllowEditStockReturn = IIf(IsDBNull(dt_PermissionSetting.Rows(0)("AllowEditStockReturn")) = True, True, dt_PermissionSetting.Rows(0)("AllowEditStockReturn"))
                Lobj_Rsp.PermissionSetting.AllowEditPaymentReceipt = IIf(IsDBNull(dt_PermissionSetting.Rows(0)("AllowEditPaymentReceipt")) = True, True, dt_PermissionSetting.Rows(0)("AllowEditPaymentReceipt"))
                Lobj_Rsp.PermissionSetting.AllowEditSalesOrder = IIf(IsDBNull(dt_PermissionSetting.Rows(0)("AllowEditSalesOrder")) = True, True, dt_PermissionSetting.Rows(0)("AllowEditSalesOrder"))
            End If
            'End Permission Setting

            'Gateway Setting
            Dim dt_GatewaySetting As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_GatewaySetting", False)
            ' A null DefaultUnitPrice becomes the text "Latest History Price". With no gateway
            ' row, DefaultItemUnitPrice is not set.
            If dt_GatewaySetting.Rows.Count > 0 Then
                Lobj_Rsp.DefaultItemUnitPrice = IIf(IsDBNull(dt_GatewaySetting.Rows(0)("DefaultUnitPrice")) = True, "Latest History Price", dt_GatewaySetting.Rows(0)("DefaultUnitPrice"))
            End If
            'End Gateway Setting


        Catch ex As Exception
            ' Lobj_Rsp2 only carries the message across. The returned object is still Lobj_Rsp, so
            ' fields filled before the failure stay in place.
            Dim Lobj_Rsp2 As New GetSettingListRsp2
            str_Action = ex.Message
            AddToList(str_Action)
            ' The failure is logged twice, once as an Error entry holding the message and once
            ' with the full exception.
            Lobj_Logger.LogEntry("", str_LogDetail, str_Action, System.Diagnostics.TraceEventType.Error)
            Lobj_Logger.LogException("", str_LogDetail, ex)
            Lobj_Rsp2.Message = str_Action
            Lobj_Rsp.Message = Lobj_Rsp2.Message
        End Try

        ' Callers must check Message to tell a full result from a partial one, since the same type
        ' is returned in every case.
        Return Lobj_Rsp
    End Function

#End Region


End Class
