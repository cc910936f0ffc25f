' Serves two requests from a mobile client against the accounting database: reading the settings
' needed for selling, and writing a sales order. Both methods first pass the device ID to
' CheckDisable and return a "License Disable" message when it returns True. They then log through
' Lobj_Logger and AddToList. Both read through the shared Lobj_DBSetting connection and the
' registry it backs, and both report failure in the Message field of their response instead of
' throwing, so callers must check Message. GetSetting only reads, while CreateSo builds an order
' in memory and persists it with a single Save call.
Imports System.Data.SqlClient
Imports System.Text
Imports BCE.AutoCount.CustomerSearch
Imports BCE.AutoCount.SearchFilter
Imports System.Net.IPAddress
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports Newtonsoft.Json
Imports BCE.AutoCount.Scripting.Objects

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Function"

#Region "Sales"
    ''' <summary>
    ''' Builds the settings response for one device: GST flags, the sales footer, the company
    ''' profile, sales tax codes, terms, payment methods and the device's sales permissions. An
    ''' exception at any step skips the remaining steps, so the response keeps whatever was filled
    ''' before it, plus the exception text in Message.
    ''' </summary>
    Private Function GetSetting(ByVal str_DeviceID As String) As GetSettingListRsp
        Dim Ldt_GetData As System.Data.DataTable
        Dim Lstr_CompanyName As String
        Dim Lstr_RegisterNo As String
        Dim Lstr_Address1 As String
        Dim Lstr_Address2 As String
        Dim Lstr_Address3 As String
        Dim Lstr_Address4 As String
        Dim Lstr_Phone1 As String
        Dim Lstr_Fax1 As String
        Dim Lstr_TaxRegisterNo As String
        Dim LTax_dflt As GetSettingListRsp.Tax_Cls
        Dim LTerm_dflt As GetSettingListRsp.Term_Cls
        Dim LPaymentMethod_dflt As GetSettingListRsp.PaymentMethod_Cls
        Dim Lbyte_Logo As Byte()
        Dim Ldt_Tax As System.Data.DataTable
        Dim LdrRow_Tax As System.Data.DataRow
        Dim Lstr_LogMsg As String = ""
        Dim Lstr_Method As String = ""
        Dim Ldt_ToCheckLicense As System.Data.DataTable
        Dim Lstr_AllowCashSales As String
        Dim Lstr_AllowCreditSales As String
        Dim Lobj_ReturnResult As GetSettingListRsp
        Dim Lobj_Dbreg As BCE.Data.DBRegistry
        Dim Lobj_Dbreg_id As BCE.Data.BaseRegistryID
        Dim Lobj_Footer As BCE.AutoCount.Invoicing.Footer
        Dim Lobj_RetValue As GetSettingListRsp

        Lobj_ReturnResult = New GetSettingListRsp

        ' Empty byte array that stands in for the logo when the Profile column is NULL, so the
        ' client gets a zero-length logo rather than DBNull.
        Dim Lbyte_Default As Byte() = System.Text.Encoding.ASCII.GetBytes("")
        Try
            Dim Lblnbol_IsDisable As Boolean

            Lblnbol_IsDisable = CheckDisable(str_DeviceID)

            ' A disabled device gets an otherwise empty response: nothing is logged and no table
            ' is read.
            If Lblnbol_IsDisable = True Then
                Lobj_ReturnResult.Message = "License Disable"
                Return Lobj_ReturnResult
            End If

            Lstr_Method = "GetSetting"
            Lstr_LogMsg = "Download setting"
            Lobj_Logger.LogEntry("", Lstr_Method, Lstr_LogMsg, TraceEventType.Information)
            AddToList(Lstr_LogMsg)

            'retrieve GST Setting
            Lobj_Dbreg = BCE.Data.DBRegistry.Create(Lobj_DBSetting)
            Lobj_Dbreg_id = New BCE.AutoCount.RegistryID.Misc.UseTaxType
            ' The registry booleans are sent as their string form, "True" or "False", not as
            ' Boolean values.
            Lobj_ReturnResult.GstSetting.MyGSTEnabled = CStr(Lobj_Dbreg.GetBoolean(Lobj_Dbreg_id))
            Lobj_Dbreg_id = New BCE.AutoCount.RegistryID.Misc.InclusiveSalesGST
            Lobj_ReturnResult.GstSetting.Inclusive = CStr(Lobj_Dbreg.GetBoolean(Lobj_Dbreg_id))


            Lobj_Footer = BCE.AutoCount.Invoicing.Footer.CreateFooter(Lobj_DBSetting)
            ' Loads the sales footer with argument 1; only its caption and enable flag are passed
            ' on to the client.
            Lobj_Footer.LoadSalesFooter(1)
            Lobj_ReturnResult.Footer.Caption = Lobj_Footer.Caption
            Lobj_ReturnResult.Footer.Enable = Lobj_Footer.Enable

            Ldt_GetData = Lobj_DBSetting.GetDataTable("select * from Profile", False)

            ' Only the first Profile row is used. CompanyName is read without a DBNull check, so a
            ' NULL there, or an empty Profile table, raises an exception and sends the flow to the
            ' Catch block.
            Lstr_CompanyName = Ldt_GetData.Rows(0)("CompanyName")
            ' IIf evaluates both branches, which is harmless here because each branch only reads
            ' the same column; a NULL column becomes an empty string.
            Lstr_RegisterNo = IIf(IsDBNull(Ldt_GetData.Rows(0)("RegisterNo")), "", Ldt_GetData.Rows(0)("RegisterNo"))
            Lstr_Address1 = IIf(IsDBNull(Ldt_GetData.Rows(0)("Address1")), "", Ldt_GetData.Rows(0)("Address1"))
            Lstr_Address2 = IIf(IsDBNull(Ldt_GetData.Rows(0)("Address2")), "", Ldt_GetData.Rows(0)("Address2"))
            Lstr_Address3 = IIf(IsDBNull(Ldt_GetData.Rows(0)("Address3")), "", Ldt_GetData.Rows(0)("Address3"))
            Lstr_Address4 = IIf(IsDBNull(Ldt_GetData.Rows(0)("Address4")), "", Ldt_GetData.Rows(0)("Address4"))
            Lstr_Phone1 = IIf(IsDBNull(Ldt_GetData.Rows(0)("Phone1")), "", Ldt_GetData.Rows(0)("Phone1"))
            Lstr_Fax1 = IIf(IsDBNull(Ldt_GetData.Rows(0)("Fax1")), "", Ldt_GetData.Rows(0)("Fax1"))
            Lstr_TaxRegisterNo = IIf(IsDBNull(Ldt_GetData.Rows(0)("TaxRegisterNo")), "", Ldt_GetData.Rows(0)("TaxRegisterNo"))
            Lbyte_Logo = IIf(IsDBNull(Ldt_GetData.Rows(0)("Logo")), Lbyte_Default, Ldt_GetData.Rows(0)("Logo"))

            Lobj_ReturnResult.CompanyProfile.CompanyName = Lstr_CompanyName
            Lobj_ReturnResult.CompanyProfile.RegisterNo = Lstr_RegisterNo
            Lobj_ReturnResult.CompanyProfile.Address1 = Lstr_Address1
            Lobj_ReturnResult.CompanyProfile.Address2 = Lstr_Address2
            Lobj_ReturnResult.CompanyProfile.Address3 = Lstr_Address3
            Lobj_ReturnResult.CompanyProfile.Address4 = Lstr_Address4
            Lobj_ReturnResult.CompanyProfile.Phone1 = Lstr_Phone1
            Lobj_ReturnResult.CompanyProfile.Fax1 = Lstr_Fax1
            Lobj_ReturnResult.CompanyProfile.TaxRegisterNo = Lstr_TaxRegisterNo
            Lobj_ReturnResult.CompanyProfile.Logo = Lbyte_Logo

            ' Only tax codes marked 'S' in SupplyPurchase are listed. A NULL TaxRate is sent as 0
            ' and a NULL IsDefault as an empty string.
            Ldt_Tax = Lobj_DBSetting.GetDataTable("select * from TaxType where SupplyPurchase = 'S'", False)
            For Each LdrRow_Tax In Ldt_Tax.Rows
                LTax_dflt = New GetSettingListRsp.Tax_Cls
                LTax_dflt.TaxType = LdrRow_Tax("TaxType")
                LTax_dflt.Percentage = IIf(IsDBNull(LdrRow_Tax("TaxRate")), 0, LdrRow_Tax("TaxRate"))
                LTax_dflt.IsDefault = IIf(IsDBNull(LdrRow_Tax("IsDefault")), "", LdrRow_Tax("IsDefault"))
                Lobj_ReturnResult.Tax.Add(LTax_dflt)
            Next
            ' The same table and row variables are reused for terms and then payment methods. Each
            ' list holds the rows in the order the query returns them and may be empty.
            Ldt_Tax = Lobj_DBSetting.GetDataTable("select DisplayTerm,Terms from Terms ", False)
            For Each LdrRow_Tax In Ldt_Tax.Rows
                LTerm_dflt = New GetSettingListRsp.Term_Cls
                LTerm_dflt.DisplayTerm = IIf(IsDBNull(LdrRow_Tax("DisplayTerm")), "", LdrRow_Tax("DisplayTerm"))
                LTerm_dflt.Terms = IIf(IsDBNull(LdrRow_Tax("Terms")), "", LdrRow_Tax("Terms"))
                Lobj_ReturnResult.Term.Add(LTerm_dflt)
            Next
            Ldt_Tax = Lobj_DBSetting.GetDataTable("select PaymentMethod,PaymentBy from PaymentMethod ", False)
            For Each LdrRow_Tax In Ldt_Tax.Rows
                LPaymentMethod_dflt = New GetSettingListRsp.PaymentMethod_Cls
                ' PaymentMethod is copied without a DBNull check, unlike PaymentBy.
                LPaymentMethod_dflt.PaymentMethod = LdrRow_Tax("PaymentMethod")
                LPaymentMethod_dflt.PaymentBy = IIf(IsDBNull(LdrRow_Tax("PaymentBy")), "", LdrRow_Tax("PaymentBy"))
                Lobj_ReturnResult.PaymentMethod.Add(LPaymentMethod_dflt)
            Next

            ' Permissions come from the Z_License row whose DeviceId matches the request. With no
            ' such row, this method leaves the Permission fields unset.
            Ldt_ToCheckLicense = Lobj_DBSetting.GetDataTable("select * from Z_License where DeviceId='" + SQLString(str_DeviceID) + "' ", False)
            If Ldt_ToCheckLicense.Rows.Count > 0 Then
                Lstr_AllowCashSales = IIf(IsDBNull(Ldt_ToCheckLicense.Rows(0)("AllowCashSales")), "", Ldt_ToCheckLicense.Rows(0)("AllowCashSales"))
                Lstr_AllowCreditSales = IIf(IsDBNull(Ldt_ToCheckLicense.Rows(0)("AllowCreditSales")), "", Ldt_ToCheckLicense.Rows(0)("AllowCreditSales"))
                Lobj_ReturnResult.Permission.AllowCashSales = Lstr_AllowCashSales
                Lobj_ReturnResult.Permission.AllowCreditSales = Lstr_AllowCreditSales
            End If

        Catch ex As Exception
            ' Lobj_RetValue only carries the message; the object returned is still
            ' Lobj_ReturnResult, so partly filled lists go back together with the error text. If
            ' the failure happens before Lstr_Method is set, the error is logged with an empty
            ' method name.
            Lobj_RetValue = New GetSettingListRsp
            Lstr_LogMsg = ex.Message
            AddToList(Lstr_LogMsg)
            Lobj_Logger.LogEntry("", Lstr_Method, Lstr_LogMsg, TraceEventType.Error)
            Lobj_Logger.LogException("", Lstr_Method, ex)
            Lobj_RetValue.Message = Lstr_LogMsg
            Lobj_ReturnResult.Message = Lobj_RetValue.Message
        End Try
        Return Lobj_ReturnResult
    End Function
    ''' <summary>
    ''' Turns one mobile order request into a saved sales order and returns its document number. The
    ''' steps run in a fixed order: license check, optional duplicate check, header fields, agent,
    ''' header discount, one detail per request line, credit and overdue handlers, then Save. Any
    ''' exception ends in the Catch block, which returns the message and leaves AutocountSoNo unset.
    ''' </summary>
    Private Function CreateSo(ByVal obj_SoHeader As CreateSalesOrderReq) As CreateSalesOrderRsp
        Dim Lobj_SO_Cmd As BCE.AutoCount.Invoicing.Sales.SalesOrder.SalesOrderCommand
        Dim LobjSOMst As BCE.AutoCount.Invoicing.Sales.SalesOrder.SalesOrder
        Dim Item As CreateSalesOrderReq

        Dim Ldecimal_DiscPercent As Decimal
        Dim Lstr_LogMsg As String = ""
        Dim Lstr_Method As String = ""
        Dim LFo_Return_Result As New CreateSalesOrderRsp
        Dim SalesOrderDetail As BCE.AutoCount.Invoicing.Sales.SalesOrder.SalesOrderDetail
        Dim Lidx As Integer
        Dim Lintbol_UseTaxType As Boolean
        Dim Lobj_Dbreg As BCE.Data.DBRegistry
        Dim Lobj_Dbreg_id As BCE.Data.BaseRegistryID

        Dim Lobj_dt_AgentCode As DataTable

        Dim Lobj_ReturnResult As CreateSalesOrderRsp
        Dim Lobj_DupSOChecking As System.Data.DataTable
        Dim Lobj_SOChecking As DataTable

        Try
            Dim Lblnbol_IsDisable As Boolean

            Lblnbol_IsDisable = CheckDisable(obj_SoHeader.DeviceID)

            If Lblnbol_IsDisable = True Then
                Dim Lobj_retvalue_LicenseDisable As New CreateSalesOrderRsp
                Lobj_retvalue_LicenseDisable.Message = "License Disable"
                Return Lobj_retvalue_LicenseDisable
            End If

            Lstr_Method = "CreateSo"
            Lstr_LogMsg = "Create SO request,RefDocNo:" & obj_SoHeader.SoNo & ",Debtor Code:" & obj_SoHeader.AccNo
            Lobj_Logger.LogEntry("", Lstr_Method, Lstr_LogMsg, TraceEventType.Information)
            AddToList(Lstr_LogMsg)
            Lobj_SO_Cmd = BCE.AutoCount.Invoicing.Sales.SalesOrder.SalesOrderCommand.Create(Lobj_DBSetting)
            ' AddNew creates the order in memory only. Nothing reaches the database until Save, so
            ' each early Return below simply discards it.
            LobjSOMst = Lobj_SO_Cmd.AddNew
            'start checking ref duplicate option
            Lobj_SOChecking = Lobj_DBSetting.GetDataTable("select * from [Z_GatewaySetting] ", False)
            If Lobj_SOChecking.Rows.Count > 0 Then
                ' The duplicate check runs only when the first Z_GatewaySetting row has
                ' CheckDuplicate set.
                If Lobj_SOChecking.Rows(0)("CheckDuplicate") = True Then
                    ' A match needs the same reference number, the same debtor, and the device ID
                    ' somewhere in Note. This works because the Note set below embeds "Device ID:"
                    ' followed by the device ID. For example, request SoNo A1 from device D9 for a
                    ' debtor is rejected when an earlier order from D9 with RefDocNo A1 and the
                    ' same debtor exists.
                    Lobj_DupSOChecking = Lobj_DBSetting.GetDataTable("select DocNo,RefDocNo from SO where RefDocNo='" + SQLString(obj_SoHeader.SoNo) + "' and DebtorCode='" + SQLString(obj_SoHeader.AccNo) + "' and Note like '%" + SQLString(obj_SoHeader.DeviceID) + "%'", False)
                    'if duplicate,return As unsuccess
                    If Lobj_DupSOChecking.Rows.Count > 0 AndAlso Not IsDBNull(Lobj_DupSOChecking.Rows(0)("RefDocNo")) AndAlso Lobj_DupSOChecking.Rows(0)("RefDocNo") <> "" Then
                        Lobj_ReturnResult = New CreateSalesOrderRsp
                        Lobj_ReturnResult.Message = "Ref Doc No:" & Lobj_DupSOChecking.Rows(0)("RefDocNo") & " Exist.Please Check in autocount.you can by pass this Ref document No Checking in other Setting"
                        Lobj_Logger.LogEntry("", Lstr_Method, Lobj_ReturnResult.Message, TraceEventType.Information)
                        AddToList(Lobj_ReturnResult.Message)
                        Return Lobj_ReturnResult
                    End If
                End If
            End If

            Item = obj_SoHeader
            LobjSOMst.Description = "SALES ORDER"
            LobjSOMst.DebtorCode = Item.AccNo
            LobjSOMst.DocDate = Item.SoDate
            LobjSOMst.Attention = Item.Attention
            LobjSOMst.Remark1 = Item.Remark
            LobjSOMst.RefDocNo = Item.SoNo
            ' The Note records the device details and the mobile SoNo on separate lines; the
            ' duplicate check above depends on the device ID text being here.
            LobjSOMst.Note = "Create From Mobile " + vbCrLf + "Device ID:" + Item.DeviceID + vbCrLf + "Platform:" + Item.Platform + vbCrLf + "Model:" + Item.Model + vbCrLf + "Version:" + Item.Version + vbCrLf + "SoNo:" + Item.SoNo
            LobjSOMst.DisplayTerm = Item.Term

            LobjSOMst.Tax = Item.Taxable

            Lobj_dt_AgentCode = Lobj_DBSetting.GetDataTable("select Agent from Z_License where DeviceID='" + SQLString(Item.DeviceID) + "'", False)
            ' The agent comes from the device's license row and is set only when it is present and
            ' non-empty; otherwise the order keeps the agent that AddNew gave it.
            If Lobj_dt_AgentCode.Rows.Count > 0 AndAlso Not IsDBNull(Lobj_dt_AgentCode.Rows(0)("Agent")) AndAlso Lobj_dt_AgentCode.Rows(0)("Agent") <> "" Then
                LobjSOMst.Agent = Lobj_dt_AgentCode.Rows(0)("Agent")

            End If

            ' A positive percentage goes to Footer1Param and AmountDiscount is ignored. Otherwise
            ' the parameter is cleared and the amount discount is stored negated in Footer1Amt.
            ' For example, PercentageDiscount 0 and AmountDiscount 5 give Footer1Amt -5, while
            ' PercentageDiscount 10 gives Footer1Param 10.
            If Item.PercentageDiscount > 0 Then
                LobjSOMst.Footer1Param = Item.PercentageDiscount
            Else
                LobjSOMst.Footer1Param = Nothing
                LobjSOMst.Footer1Amt = -Item.AmountDiscount
            End If

            Lobj_Dbreg = BCE.Data.DBRegistry.Create(Lobj_DBSetting)
            Lobj_Dbreg_id = New BCE.AutoCount.RegistryID.Misc.UseTaxType()
            ' Read once before the loop; it decides whether each line's tax fields are copied from
            ' the request or cleared.
            Lintbol_UseTaxType = Lobj_Dbreg.GetBoolean(Lobj_Dbreg_id)

            SalesOrderDetail = Nothing

            For Lidx = 0 To obj_SoHeader.Details.Count - 1
                SalesOrderDetail = LobjSOMst.AddDetail

                SalesOrderDetail.ItemCode = obj_SoHeader.Details(Lidx).ItemCode
                SalesOrderDetail.Description = obj_SoHeader.Details(Lidx).Description
                SalesOrderDetail.Qty = obj_SoHeader.Details(Lidx).Qty
                SalesOrderDetail.UOM = obj_SoHeader.Details(Lidx).SalesUOM
                SalesOrderDetail.UnitPrice = obj_SoHeader.Details(Lidx).Price

                If Lintbol_UseTaxType = True Then
                    ' With tax types in use, a blank line tax type clears the type and rate but
                    ' still copies TaxAmount into TaxableAmt.
                    If String.IsNullOrWhiteSpace(obj_SoHeader.Details(Lidx).TaxType) = True Then
                        SalesOrderDetail.TaxType = System.DBNull.Value
                        SalesOrderDetail.TaxRate = System.DBNull.Value
                        SalesOrderDetail.TaxableAmt = obj_SoHeader.Details(Lidx).TaxAmount
                    Else
                        SalesOrderDetail.TaxType = obj_SoHeader.Details(Lidx).TaxType
                        SalesOrderDetail.TaxRate = obj_SoHeader.Details(Lidx).TaxRate
                        SalesOrderDetail.TaxableAmt = obj_SoHeader.Details(Lidx).TaxAmount
                    End If
                Else
                    ' When tax types are off, TaxableAmt is not touched and keeps the value
                    ' AddDetail gave it.
                    SalesOrderDetail.TaxType = System.DBNull.Value
                    SalesOrderDetail.TaxRate = System.DBNull.Value
                End If

                ' Discount is a text field. A non-blank, non-zero amount is copied as it is. When
                ' both the amount and the percentage are zero, the discount is emptied. Otherwise
                ' the percentage is divided by 100 and formatted with "p" under the current
                ' culture. For example, 12.5 becomes 0.125 and then a percent string such as 12.50
                ' %.
                If String.IsNullOrWhiteSpace(obj_SoHeader.Details(Lidx).AmountDiscount) = False AndAlso Convert.ToDouble(obj_SoHeader.Details(Lidx).AmountDiscount) <> "0" Then
                    SalesOrderDetail.Discount = obj_SoHeader.Details(Lidx).AmountDiscount
                ElseIf obj_SoHeader.Details(Lidx).AmountDiscount = 0 AndAlso obj_SoHeader.Details(Lidx).PercentageDiscount = 0 Then
                    SalesOrderDetail.Discount = ""
                Else
                    Ldecimal_DiscPercent = obj_SoHeader.Details(Lidx).PercentageDiscount / 100

                    SalesOrderDetail.Discount = Ldecimal_DiscPercent.ToString("p")
                End If
                ' The free quantity is set only when it is positive, so zero or negative values
                ' leave FOCQty as AddDetail set it.
                If obj_SoHeader.Details(Lidx).Foc > 0 Then
                    SalesOrderDetail.FOCQty = obj_SoHeader.Details(Lidx).Foc
                End If

                ' Each line goes to the log only, not to AddToList.
                Lstr_LogMsg = "Item Code:" & obj_SoHeader.Details(Lidx).ItemCode & _
                       ",UOM:" & obj_SoHeader.Details(Lidx).SalesUOM & _
                       ",Qty:" & obj_SoHeader.Details(Lidx).Qty & _
                        ",Unit Price:" & obj_SoHeader.Details(Lidx).Price & _
                        ",Tax Type:" & obj_SoHeader.Details(Lidx).TaxType
                Lobj_Logger.LogEntry("", Lstr_Method, Lstr_LogMsg, TraceEventType.Information)


            Next
            Item = Nothing

            ' The handlers are attached before Save, so credit-limit and overdue-limit violations
            ' raised while saving reach doc_ViolateCreditLimitEvent and
            ' doc_ViolateOverdueLimitEvent.
            AddHandler LobjSOMst.ViolateCreditLimitEvent, New BCE.AutoCount.Invoicing.Sales.ViolateCreditLimitEventHandler(AddressOf doc_ViolateCreditLimitEvent)
            AddHandler LobjSOMst.ViolateOverdueLimitEvent, New BCE.AutoCount.Invoicing.Sales.ViolateOverdueLimitEventHandler(AddressOf doc_ViolateOverdueLimitEvent)

            ' DocNo is read only after Save, for the notification, the log and the response.
            LobjSOMst.Save()
            AutoCountNotification("Generate New SO No: " + LobjSOMst.DocNo + "", "Generate New SO with " + obj_SoHeader.Details.Count.ToString + " SO Lines")
            Lstr_Method = "CreateSo"

            Lstr_LogMsg = "Result : OK, DocNo : " & LobjSOMst.DocNo
            Lobj_Logger.LogEntry("", Lstr_Method, Lstr_LogMsg, TraceEventType.Information)
            AddToList(Lstr_LogMsg)
            LFo_Return_Result.AutocountSoNo = LobjSOMst.DocNo
            ' An empty Message tells the caller the order was saved.
            LFo_Return_Result.Message = ""
            Return LFo_Return_Result

        Catch ex As Exception
            ' Failures here include license check errors, request data that cannot be converted,
            ' and errors from Save; each one comes back only as Message text.
            Lstr_LogMsg = ex.Message
            AddToList(Lstr_LogMsg)
            Lobj_Logger.LogEntry("", Lstr_Method, Lstr_LogMsg, TraceEventType.Error)
            Lobj_Logger.LogException("", Lstr_Method, ex)
            LFo_Return_Result.Message = Lstr_LogMsg
            Return LFo_Return_Result
        End Try

    End Function


#End Region


#End Region

End Class
