' Builds the settings package that a device downloads and returns it as one GetSettingListRsp2.
' The package holds GST flags, the sales footer, the company profile, sales tax types, terms,
' payment methods, currencies, the device's cash and credit sales permissions, and printing copy
' counts. The single function first checks that the device is not disabled. It then reads the
' AutoCount registry and database tables one after another through Lobj_DBSetting, logging
' progress with Lobj_Logger and AddToList. Any exception is caught and reported in the response's
' Message instead of being thrown, and any fields filled before the failure stay in the returned
' object.
Imports System.IO
Imports BCE.AutoCount.Invoicing.Sales.Invoice
Imports BCE.AutoCount.Invoicing.Sales.SalesOrder
Imports BCE.AutoCount.Invoicing.Sales.Quotation
Imports BCE.AutoCount.Invoicing.Sales.Prospect
Imports BCE.AutoCount.Invoicing
Imports BCE.AutoCount.Invoicing.Sales
Imports BCE.AutoCount.Invoicing.DeliveryOrder
Imports BCE.AutoCount.Invoicing.Sales.CreditNote
Imports BCE.AutoCount.Invoicing.Sales.Payment
Imports BCE.AutoCount.Invoicing.Sales.DeliveryOrder
Imports BCE.AutoCount.Invoicing.Purchase.PaymentVoucher
Imports BCE.AutoCount.Invoicing.Purchase.PurchaseOrder
Imports BCE.AutoCount.Invoicing.Purchase.PurchaseInvoice
Imports BCE.AutoCount.Invoicing.Purchase.DebitNote
Imports BCE.Data
Imports BCE.AutoCount.Common.Converter
Imports BCE.Application
Imports BCE.AutoCount.Invoicing.Sales.DeliveryOrder.DeliveryOrder
Imports BCE.AutoCount.Inventory.Stock
Imports BCE.AutoCount.Common
Imports BCE.AutoCount.Common.UI

Imports BCE.AutoCount.Invoicing.Sales.OfficialReceipt

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each nullable text column is turned into an empty string and each nullable number into a
    ''' fixed default, so callers get plain values instead of DBNull. The caller must read Message
    ''' to tell a disabled device or a failed read apart from a full response.
    ''' </summary>
    Private Function GetSettingWithPrinting(ByVal str_DeviceID As String) As GetSettingListRsp2
        Dim bytEmptyLogo As Byte()
        Dim objRsp As GetSettingListRsp2
        Dim strFunction As String
        Dim strMessage As String = ""
        strFunction = ""
        objRsp = New GetSettingListRsp2()
        ' Used as the Logo when the Profile row's Logo column is NULL, so the response never
        ' carries DBNull for the logo.
        bytEmptyLogo = System.Text.Encoding.ASCII.GetBytes("")
        Dim strAddress1, strAddress2, strAddress3, strAddress4, strCompanyName As String
        Dim dtProfile, dtCurrency As DataTable
        Dim strFax1 As String
        Dim objFooter As BCE.AutoCount.Invoicing.Footer
        Dim bytLogo As Byte()
        Dim dtPaymentMethod, dtLicense As DataTable
        Dim strPhone1 As String
        Dim dtPrinting As DataTable
        Dim objRegistry As DBRegistry
        Dim objRegistryID As BaseRegistryID
        Dim strRegisterNo As String
        Dim dtTax As DataTable
        Dim strTaxRegisterNo As String
        Dim dtTerm As DataTable
        Dim objTax As GetSettingListRsp2.Tax_Cls2
        Dim objTerm As GetSettingListRsp2.Term_Cls2
        Dim objPaymentMethod As GetSettingListRsp2.PaymentMethod_Cls2
        Dim objCurrency As GetSettingListRsp2.Currency_Cls2
        Dim strAllowCashSales, strAllowCreditSales As String
        Dim objErrRsp As GetSettingListRsp2

        Try
            ' The disabled check runs before any logging or database read, so a disabled device
            ' gets a freshly constructed response with only this message set.
            If CheckDisable(str_DeviceID) Then
                objRsp.Message = "License Disable"
                Return objRsp
            End If

            strFunction = "GetSetting"
            strMessage = "Download setting"
            Lobj_Logger.LogEntry("", strFunction, strMessage, TraceEventType.Information)
            AddToList(strMessage)

            objRegistry = DBRegistry.Create(Lobj_DBSetting)
            objRegistryID = New BCE.AutoCount.RegistryID.Misc.UseTaxType()
            ' CStr of a Boolean yields "True" or "False", so both GST flags travel as strings
            ' rather than booleans.
            objRsp.GstSetting.MyGSTEnabled = CStr(objRegistry.GetBoolean(objRegistryID))
            objRegistryID = New BCE.AutoCount.RegistryID.Misc.InclusiveSalesGST()
            objRsp.GstSetting.Inclusive = CStr(objRegistry.GetBoolean(objRegistryID))

            objFooter = BCE.AutoCount.Invoicing.Footer.CreateFooter(Lobj_DBSetting)
            ' The footer is loaded for argument 1, and only its caption and its enable flag (as a
            ' string) are copied out.
            objFooter.LoadSalesFooter(1)
            objRsp.Footer.Caption = objFooter.Caption
            objRsp.Footer.Enable = CStr(objFooter.Enable)

            ' Only the first Profile row is used. An empty table makes Rows(0) throw, and the
            ' Catch below then reports the error message.
            dtProfile = Lobj_DBSetting.GetDataTable("select * from Profile", False)
            ' CompanyName has no DBNull guard, unlike the columns after it, so a NULL here fails
            ' the cast and ends in the Catch.
            strCompanyName = CStr(dtProfile.Rows(0)("CompanyName"))
            ' IIf evaluates both branches, but only the chosen one is returned. For example, a
            ' NULL RegisterNo gives "" and a value "123" gives "123".
            strRegisterNo = CStr(IIf(IsDBNull(dtProfile.Rows(0)("RegisterNo")), "", dtProfile.Rows(0)("RegisterNo")))
            strAddress1 = CStr(IIf(IsDBNull(dtProfile.Rows(0)("Address1")), "", dtProfile.Rows(0)("Address1")))
            strAddress2 = CStr(IIf(IsDBNull(dtProfile.Rows(0)("Address2")), "", dtProfile.Rows(0)("Address2")))
            strAddress3 = CStr(IIf(IsDBNull(dtProfile.Rows(0)("Address3")), "", dtProfile.Rows(0)("Address3")))
            strAddress4 = CStr(IIf(IsDBNull(dtProfile.Rows(0)("Address4")), "", dtProfile.Rows(0)("Address4")))
            strPhone1 = CStr(IIf(IsDBNull(dtProfile.Rows(0)("Phone1")), "", dtProfile.Rows(0)("Phone1")))
            strFax1 = CStr(IIf(IsDBNull(dtProfile.Rows(0)("Fax1")), "", dtProfile.Rows(0)("Fax1")))
            strTaxRegisterNo = CStr(IIf(IsDBNull(dtProfile.Rows(0)("TaxRegisterNo")), "", dtProfile.Rows(0)("TaxRegisterNo")))
            bytLogo = CType(IIf(IsDBNull(dtProfile.Rows(0)("Logo")), bytEmptyLogo, dtProfile.Rows(0)("Logo")), Byte())

            objRsp.CompanyProfile.CompanyName = strCompanyName
            objRsp.CompanyProfile.RegisterNo = strRegisterNo
            objRsp.CompanyProfile.Address1 = strAddress1
            objRsp.CompanyProfile.Address2 = strAddress2
            objRsp.CompanyProfile.Address3 = strAddress3
            objRsp.CompanyProfile.Address4 = strAddress4
            objRsp.CompanyProfile.Phone1 = strPhone1
            objRsp.CompanyProfile.Fax1 = strFax1
            objRsp.CompanyProfile.TaxRegisterNo = strTaxRegisterNo
            objRsp.CompanyProfile.Logo = bytLogo

            ' Only supply-side tax types (SupplyPurchase = 'S') are sent. A NULL TaxRate becomes
            ' 0, and IsDefault is passed as text, with NULL giving "".
            dtTax = Lobj_DBSetting.GetDataTable("select * from TaxType where SupplyPurchase = 'S'", False)
            For Each drTax As DataRow In dtTax.Rows
                objTax = New GetSettingListRsp2.Tax_Cls2()
                objTax.TaxType = CStr(drTax("TaxType"))
                objTax.Percentage = CDec(IIf(IsDBNull(drTax("TaxRate")), 0, drTax("TaxRate")))
                objTax.IsDefault = CStr(IIf(IsDBNull(drTax("IsDefault")), "", drTax("IsDefault")))
                objRsp.Tax.Add(objTax)
            Next

            ' Every Terms row is sent in the order the query returns it, with NULLs in either
            ' column becoming "".
            dtTerm = Lobj_DBSetting.GetDataTable("select DisplayTerm,Terms from Terms ", False)
            For Each drTerm As DataRow In dtTerm.Rows
                objTerm = New GetSettingListRsp2.Term_Cls2()
                objTerm.DisplayTerm = CStr(IIf(IsDBNull(drTerm("DisplayTerm")), "", drTerm("DisplayTerm")))
                objTerm.Terms = CStr(IIf(IsDBNull(drTerm("Terms")), "", drTerm("Terms")))
                objRsp.Term.Add(objTerm)
            Next

            ' Every payment method row is sent, and a NULL PaymentBy becomes "".
            dtPaymentMethod = Lobj_DBSetting.GetDataTable("select PaymentMethod,PaymentBy from PaymentMethod ", False)
            For Each drPaymentMethod As DataRow In dtPaymentMethod.Rows
                objPaymentMethod = New GetSettingListRsp2.PaymentMethod_Cls2()
                objPaymentMethod.PaymentMethod = CStr(drPaymentMethod("PaymentMethod"))
                objPaymentMethod.PaymentMethod = CStr(IIf(IsDBNull(drPaymentMethod("PaymentMethod")), "", drPaymentMethod("PaymentMethod")))
                objPaymentMethod.PaymentBy = CStr(IIf(IsDBNull(drPaymentMethod("PaymentBy")), "", drPaymentMethod("PaymentBy")))
                objRsp.PaymentMethod.Add(objPaymentMethod)
            Next

            ' Every currency row is sent as a code and symbol pair, with NULLs becoming "".
            dtCurrency = Lobj_DBSetting.GetDataTable("select CurrencyCode,CurrencySymbol from Currency", False)
            For Each drCurrency As DataRow In dtCurrency.Rows
                objCurrency = New GetSettingListRsp2.Currency_Cls2()
                objCurrency.CurrencyCode = CStr(IIf(IsDBNull(drCurrency("CurrencyCode")), "", drCurrency("CurrencyCode")))
                objCurrency.CurrencySymbol = CStr(IIf(IsDBNull(drCurrency("CurrencySymbol")), "", drCurrency("CurrencySymbol")))
                objRsp.Currency.Add(objCurrency)
            Next

            ' The device ID goes through SQLString before being joined into the SQL text. Only the
            ' first matching license row is read, and with no match the Permission fields keep
            ' their constructed values.
            dtLicense = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" & SQLString(str_DeviceID) & "' ", False)
            If dtLicense.Rows.Count > 0 Then
                strAllowCashSales = CStr(IIf(IsDBNull(dtLicense.Rows(0)("AllowCashSales")), "", dtLicense.Rows(0)("AllowCashSales")))
                strAllowCreditSales = CStr(IIf(IsDBNull(dtLicense.Rows(0)("AllowCreditSales")), "", dtLicense.Rows(0)("AllowCreditSales")))
                objRsp.Permission.AllowCashSales = strAllowCashSales
                objRsp.Permission.AllowCreditSales = strAllowCreditSales
            End If

            ' Only the first Z_PrintingSetting row is read. Each NULL copy count defaults to 1, so
            ' a NULL NoOfCopySalesOrder with NoOfCopyTaxInvoice = 3 gives copy counts of 3 and 1.
            ' With no rows, the Printing fields keep their constructed values.
            dtPrinting = Lobj_DBSetting.GetDataTable("select * from Z_PrintingSetting", False)
            If dtPrinting.Rows.Count > 0 Then
                objRsp.Printing.NoOfCopyTaxInvoice = CInt(IIf(IsDBNull(dtPrinting.Rows(0)("NoOfCopyTaxInvoice")), 1, dtPrinting.Rows(0)("NoOfCopyTaxInvoice")))
                objRsp.Printing.NoOfCopyStockReturn = CInt(IIf(IsDBNull(dtPrinting.Rows(0)("NoOfCopyStockReturn")), 1, dtPrinting.Rows(0)("NoOfCopyStockReturn")))
                objRsp.Printing.NoOfCopyPaymentReceipt = CInt(IIf(IsDBNull(dtPrinting.Rows(0)("NoOfCopyPaymentReceipt")), 1, dtPrinting.Rows(0)("NoOfCopyPaymentReceipt")))
                objRsp.Printing.NoOfCopySalesOrder = CInt(IIf(IsDBNull(dtPrinting.Rows(0)("NoOfCopySalesOrder")), 1, dtPrinting.Rows(0)("NoOfCopySalesOrder")))
            End If
        Catch ex As Exception
            ' objErrRsp exists only to carry the message, which is copied onto objRsp. The caller
            ' therefore receives the partly filled response with the exception text in Message.
            objErrRsp = New GetSettingListRsp2()
            strMessage = ex.Message
            AddToList(strMessage)
            ' The failure is logged twice, once as an error entry with the message and once with
            ' the full exception. Because strFunction is set only after the disabled check, both
            ' entries name "GetSetting" for any failure after that point.
            Lobj_Logger.LogEntry("", strFunction, strMessage, TraceEventType.Error)
            Lobj_Logger.LogException("", strFunction, ex)
            objErrRsp.Message = strMessage
            objRsp.Message = objErrRsp.Message
        End Try

        ' The same object is returned on success and on failure, so only its Message tells the two
        ' apart.
        Return objRsp
    End Function

End Class
