' Builds the settings package a device downloads, returning a GetSettingListRsp2. After confirming
' the device's license is not disabled, it fills the response in order: GST flags from the
' registry, the sales footer, the first company profile row, sales tax types, terms, payment
' methods, currencies and the device's cash and credit sales permissions. All reads go through the
' form-level Lobj_DBSetting. Any exception is logged and its text placed in the response's
' Message, so callers get a response object rather than an exception.
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Description

Imports BCE
Imports BCE.Data
Imports BCE.Application
Imports BCE.AutoCount
Imports BCE.AutoCount.Common
Imports BCE.AutoCount.Invoicing
Imports BCE.AutoCount.Stock.InventoryItem
Imports BCE.AutoCount.Manufacturing.BOM
Imports BCE.AutoCount.Document
Imports BCE.AutoCount.MobileService
Imports BCE.Localization

Imports System.Xml.Serialization

Imports Newtonsoft.Json

Imports drabeLia.GlobalVariable
Imports drabeLia.imSalesAssistProCls
Imports drabeLia.drabeLiaCls
Imports drabeLia.Basic_Cls
Imports drabeLia.Supporting_Cls
Imports drabeLia.Search_Cls
Imports drabeLia.AutoCountCls
Imports drabeLia.SQLCls

Partial Public Class Main_Frm

    Inherits System.Windows.Forms.Form

    'AutoCount

#Region "GetSetting"
    ''' <summary>
    ''' On failure the response keeps every section filled before the exception, with Message set to
    ''' the error text. A disabled device gets only Message set here, to "License Disable".
    ''' </summary>
    Private Function GetSettingWithCurrency(ByVal str_DeviceID As String) As GetSettingListRsp2

        'Message
        Dim str_MSG As String = ""
        ' Declared outside the Try so the Catch can log with it; an exception raised by
        ' CheckDisable is logged with an empty title because the title is only set afterwards.
        Dim str_Title As String = ""
        Dim obj_Rsp As New GetSettingListRsp2

        ' Turned into a byte array for use when the profile's Logo column is DBNull, so the CType
        ' to Byte() at the logo line has an array to convert instead of DBNull.
        Dim str_Empty As String = ""
        Dim arrbyt_EmptyLogo() As Byte
        arrbyt_EmptyLogo = System.Text.Encoding.ASCII.GetBytes(str_Empty)

        Dim str_CompanyName As String
        Dim str_RegisterNo As String
        Dim str_Address1 As String
        Dim str_Address2 As String
        Dim str_Address3 As String
        Dim str_Address4 As String
        Dim str_Phone1 As String
        Dim str_Fax1 As String
        Dim str_TaxRegisterNo As String
        Dim obj_SalesFooter As Footer

        Try

            ' The license check runs before any logging or database reads, so a disabled device
            ' returns without touching the company data.
            If CheckDisable(str_DeviceID) = True Then
                obj_Rsp.Message = "License Disable"
                Return obj_Rsp
            Else

                str_Title = "GetSetting"
                str_MSG = "Download setting"
                Lobj_Logger.LogEntry("", str_Title, str_MSG, TraceEventType.Information)
                AddToList(str_MSG)

                'GST
                Dim Lobj_Reg As DBRegistry = DBRegistry.Create(Lobj_DBSetting)
                Dim Lobj_RegID As BaseRegistryID

                Lobj_RegID = New BCE.AutoCount.RegistryID.Misc.UseTaxType
                ' CStr of the registry Boolean sends the GST flags to the device as the strings
                ' "True" or "False".
                obj_Rsp.GstSetting.MyGSTEnabled = CStr(Lobj_Reg.GetBoolean(Lobj_RegID))
                Lobj_RegID = New BCE.AutoCount.RegistryID.Misc.InclusiveSalesGST
                obj_Rsp.GstSetting.Inclusive = CStr(Lobj_Reg.GetBoolean(Lobj_RegID))

                'Footer
                obj_SalesFooter = Footer.CreateFooter(Lobj_DBSetting)
                ' The footer must be loaded before Caption and Enable are read below.
                obj_SalesFooter.LoadSalesFooter(1)

                obj_Rsp.Footer.Caption = obj_SalesFooter.Caption
                obj_Rsp.Footer.Enable = CStr(obj_SalesFooter.Enable)

                'CompanyProfile
                Dim dt_AC As DataTable = Lobj_DBSetting.GetDataTable("select * from Profile", False)
                ' Only the first Profile row is used. An empty Profile table makes Rows(0) throw,
                ' and the Catch then reports that message.
                str_CompanyName = dt_AC.Rows(0)("CompanyName")
                ' Each nullable profile column becomes "" when DBNull. IIf evaluates both
                ' branches, which is harmless here because both are plain reads.
                str_RegisterNo = IIf(IsDBNull(dt_AC.Rows(0)("RegisterNo")), "", dt_AC.Rows(0)("RegisterNo"))
                str_Address1 = IIf(IsDBNull(dt_AC.Rows(0)("Address1")) = True, "", dt_AC.Rows(0)("Address1"))
                str_Address2 = IIf(IsDBNull(dt_AC.Rows(0)("Address2")) = True, "", dt_AC.Rows(0)("Address2"))
                str_Address3 = IIf(IsDBNull(dt_AC.Rows(0)("Address3")) = True, "", dt_AC.Rows(0)("Address3"))
                str_Address4 = IIf(IsDBNull(dt_AC.Rows(0)("Address4")) = True, "", dt_AC.Rows(0)("Address4"))
                str_Phone1 = IIf(IsDBNull(dt_AC.Rows(0)("Phone1")) = True, "", dt_AC.Rows(0)("Phone1"))
                str_Fax1 = IIf(IsDBNull(dt_AC.Rows(0)("Fax1")) = True, "", dt_AC.Rows(0)("Fax1"))
                str_TaxRegisterNo = IIf(IsDBNull(dt_AC.Rows(0)("TaxRegisterNo")) = True, "", dt_AC.Rows(0)("TaxRegisterNo"))
                ' For example, a profile with no logo yields CompanyProfile.Logo set to the array
                ' built from str_Empty.
                Dim arrbyt_ProfileLogo() As Byte = CType(IIf(IsDBNull(dt_AC.Rows(0)("Logo")) = True, arrbyt_EmptyLogo, dt_AC.Rows(0)("Logo")), Byte())

                obj_Rsp.CompanyProfile.CompanyName = str_CompanyName
                obj_Rsp.CompanyProfile.RegisterNo = str_RegisterNo
                obj_Rsp.CompanyProfile.Address1 = str_Address1
                obj_Rsp.CompanyProfile.Address2 = str_Address2
                obj_Rsp.CompanyProfile.Address3 = str_Address3
                obj_Rsp.CompanyProfile.Address4 = str_Address4
                obj_Rsp.CompanyProfile.Phone1 = str_Phone1
                obj_Rsp.CompanyProfile.Fax1 = str_Fax1
                obj_Rsp.CompanyProfile.TaxRegisterNo = str_TaxRegisterNo
                obj_Rsp.CompanyProfile.Logo = arrbyt_ProfileLogo

                'Tax
                Dim dt_TaxType As DataTable = Lobj_DBSetting.GetDataTable("select * from TaxType where SupplyPurchase = 'S'", False)
                For Each dr As DataRow In dt_TaxType.Rows
                    Dim obj_Tax As New GetSettingListRsp2.Tax_Cls2
                    obj_Tax.TaxType = CStr(dr("TaxType"))
                    ' A null TaxRate is sent as 0 rather than dropping the tax type from the list.
                    obj_Tax.Percentage = CDec(IIf(IsDBNull(dr("TaxRate")), 0, dr("TaxRate")))
                    ' IsDefault is passed on as its string form, with DBNull becoming "".
                    obj_Tax.IsDefault = CStr(IIf(IsDBNull(dr("IsDefault")), "", dr("IsDefault")))
                    obj_Rsp.Tax.Add(obj_Tax)
                Next

                'Terms
                Dim dt_Terms As DataTable = Lobj_DBSetting.GetDataTable("select DisplayTerm,Terms from Terms ", False)
                For Each dr As DataRow In dt_Terms.Rows
                    Dim obj_Terms As New GetSettingListRsp2.Term_Cls2
                    obj_Terms.DisplayTerm = CStr(IIf(IsDBNull(dr("DisplayTerm")), "", dr("DisplayTerm")))
                    obj_Terms.Terms = CStr(IIf(IsDBNull(dr("Terms")), "", dr("Terms")))
                    obj_Rsp.Term.Add(obj_Terms)
                Next

                'PaymentMethod
                Dim dt_PaymentMethod As DataTable = Lobj_DBSetting.GetDataTable("select PaymentMethod,PaymentBy from PaymentMethod ", False)
                For Each dr As DataRow In dt_PaymentMethod.Rows
                    Dim obj_PaymentMethod As New GetSettingListRsp2.PaymentMethod_Cls2
                    obj_PaymentMethod.PaymentMethod = CStr(IIf(IsDBNull(dr("PaymentMethod")), "", dr("PaymentMethod")))
                    obj_PaymentMethod.PaymentBy = CStr(IIf(IsDBNull(dr("PaymentBy")), "", dr("PaymentBy")))
                    obj_Rsp.PaymentMethod.Add(obj_PaymentMethod)
                Next

                'Currency
                Dim dt_currency As DataTable = Lobj_DBSetting.GetDataTable("select CurrencyCode,CurrencySymbol from Currency", False)
                For Each dr As DataRow In dt_currency.Rows
                    Dim obj_currency As New GetSettingListRsp2.Currency_Cls2
                    obj_currency.CurrencyCode = CStr(IIf(IsDBNull(dr("CurrencyCode")), "", dr("CurrencyCode")))
                    obj_currency.CurrencySymbol = CStr(IIf(IsDBNull(dr("CurrencySymbol")), "", dr("CurrencySymbol")))
                    obj_Rsp.Currency.Add(obj_currency)
                Next

                'Permission
                Dim dt_Permission As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" & SQLString(str_DeviceID) & "' ", False)
                ' With no Z_License row for the device, the Permission fields are left as the
                ' response object created them.
                If dt_Permission.Rows.Count > 0 Then
                    ' Only the first matching license row is read; nulls become "".
                    Dim str_AllowCash As String = CStr(IIf(IsDBNull(dt_Permission.Rows(0)("AllowCashSales")), "", dt_Permission.Rows(0)("AllowCashSales")))
                    Dim str_AllowCredit As String = CStr(IIf(IsDBNull(dt_Permission.Rows(0)("AllowCreditSales")), "", dt_Permission.Rows(0)("AllowCreditSales")))

                    obj_Rsp.Permission.AllowCashSales = str_AllowCash
                    obj_Rsp.Permission.AllowCreditSales = str_AllowCredit
                End If
            End If

        Catch ex As Exception
            ' objRst only carries the message. The data returned is still obj_Rsp, which keeps
            ' whatever sections were filled before the failure.
            Dim objRst As New GetSettingListRsp2
            str_MSG = ex.Message
            AddToList(str_MSG)
            Lobj_Logger.LogEntry("", str_Title, str_MSG, TraceEventType.Error)
            Lobj_Logger.LogException("", str_Title, ex)
            objRst.Message = str_MSG
            obj_Rsp.Message = objRst.Message
        End Try
        ' Both the success path and the error path reach this single return. The disabled-license
        ' case has already returned earlier.
        Return obj_Rsp

    End Function
#End Region

End Class
