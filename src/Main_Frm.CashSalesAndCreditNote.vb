' Turns requests from mobile devices into saved cash sales and credit notes using the accounting
' library's document commands, and reports the new document number or an error text back to the
' caller. Both functions follow the same path: check the device against CheckDisable, build a new
' document, fill the header from the request and from the device's Z_License row, add one detail
' line per request line, save, then log and notify. An empty Message on the response means
' success. Any exception is caught and its message is returned instead of being rethrown.
Imports BCE.Data
Imports BCE.AutoCount.Invoicing.Sales.CashSale
Imports BCE.AutoCount.Invoicing.Sales.CreditNote
Imports BCE.AutoCount.RegistryID.Misc

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Create New CS"
    ''' <summary>
    ''' Builds and saves one cash sale from the request. On success it returns the saved DocNo in
    ''' AutocountCsNo with an empty Message. On failure the response carries the error text and no
    ''' document number. A disabled device gets "License Disable" and nothing is created.
    ''' </summary>
    Private Function CreateCashSales(ByVal obj_CSHeader As CreateCashSalesReq) As CreateCashSalesRsp
        Dim S_log As String = ""
        Dim S_FunctionName As String = ""
        Dim Lobj_RS As New CreateCashSalesRsp
        Try
            ' This check runs before logging or any document work, so a disabled device leaves no
            ' log entry and no draft document.
            If CheckDisable(obj_CSHeader.DeviceID) = True Then
                Lobj_RS = New CreateCashSalesRsp
                Lobj_RS.Message = "License Disable"
                Return Lobj_RS
            End If

            S_FunctionName = "CreateCashSales"

            S_log = "Create CS request "

            Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)

            AddToList(S_log)

            ' The new cash sale exists only in memory until Save is called near the end. An
            ' exception before that point leaves nothing stored.
            Dim obj_CS As CashSale = CashSaleCommand.Create(Lobj_DBSetting).AddNew
            S_log = "Debtor Code:" + obj_CSHeader.AccNo + ",Payment Method:" + obj_CSHeader.PaymentMethod + ",RefDocNo:" + obj_CSHeader.CSNo
            Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)

            With obj_CSHeader
                obj_CS.DebtorCode = .AccNo
                obj_CS.DocDate = .CSDate
                obj_CS.Attention = .Attention
                obj_CS.Remark1 = .Remark
                obj_CS.RefDocNo = .CSNo
                ' The note records the device identity and the mobile document number. CreateCN's
                ' duplicate check finds earlier notes by searching the Note text for the device
                ' ID, so the same layout is kept in both functions.
                obj_CS.Note = "Create From Mobile " + vbNewLine + _
                "Device ID:" + .DeviceID + vbNewLine + _
                "Platform:" + .Platform + vbNewLine + _
                "Model:" + .Model + vbNewLine + _
                "Version:" + .Version + vbNewLine + _
                "CSNo:" + .CSNo
                obj_CS.DisplayTerm = .Term
                obj_CS.Tax = .Taxable

                ' The agent comes from the device's Z_License row. It is applied only when a row
                ' exists and the value is neither null nor empty; otherwise the document keeps the
                ' default set by AddNew.
                Dim Ldt_Staff As DataTable = Lobj_DBSetting.GetDataTable("select Agent from Z_License where DeviceID='" & SQLString(obj_CSHeader.DeviceID) & "'", False)
                If Ldt_Staff.Rows.Count > 0 AndAlso Not IsDBNull(Ldt_Staff.Rows(0)("Agent")) AndAlso Ldt_Staff.Rows(0)("Agent") <> "" Then
                    obj_CS.Agent = Ldt_Staff.Rows(0)("Agent")
                End If

                ' A positive percentage goes to Footer1Param. Otherwise the parameter is cleared
                ' and the amount is stored negated, so an AmountDiscount of 5 gives Footer1Amt =
                ' -5. When both discounts are zero, Footer1Amt is set to 0.
                If .PercentageDiscount > 0 Then
                    obj_CS.Footer1Param = .PercentageDiscount
                Else
                    obj_CS.Footer1Param = Nothing
                    obj_CS.Footer1Amt = -.AmountDiscount
                End If

                ' Only the exact text "Cash" picks mode 1 and copies CashPayment. Any other value,
                ' including a different letter case, picks mode 4 and leaves CashPayment unset.
                If .PaymentMethod = "Cash" Then
                    obj_CS.PaymentMode = CShort(1)
                    obj_CS.CashPayment = .CashPayment
                Else
                    obj_CS.PaymentMode = CShort(4)
                End If

                ' The location is applied at header level as SalesLocation, using the same null
                ' and empty rules as the agent.
                Dim Ldt_Location As DataTable = Lobj_DBSetting.GetDataTable("select Location from Z_License where DeviceID='" & SQLString(obj_CSHeader.DeviceID) & "'", False)
                If Ldt_Location.Rows.Count > 0 AndAlso Not IsDBNull(Ldt_Location.Rows(0)("Location")) AndAlso Ldt_Location.Rows(0)("Location") <> "" Then
                    obj_CS.SalesLocation = Ldt_Location.Rows(0)("Location")
                End If


                ' The tax setting is read once per document and applies to every line in the loop.
                Dim obj_Reg As DBRegistry = DBRegistry.Create(Lobj_DBSetting)
                Dim LB_GstEnable As Boolean = obj_Reg.GetBoolean(New UseTaxType())

                S_log = "Gst Enable:" + LB_GstEnable.ToString
                Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)

                Dim obj_CSDT As CashSaleDetail = Nothing


                For i = 0 To .Details.Count - 1
                    obj_CSDT = obj_CS.AddDetail
                    obj_CSDT.ItemCode = .Details(i).ItemCode
                    obj_CSDT.Description = .Details(i).Description
                    obj_CSDT.Qty = .Details(i).Qty
                    obj_CSDT.UOM = .Details(i).SalesUOM
                    obj_CSDT.UnitPrice = .Details(i).Price

                    ' With tax enabled, a blank TaxType clears the type and rate but still copies
                    ' TaxAmount into TaxableAmt. With tax disabled, only the type and rate are
                    ' cleared, and TaxableAmt keeps whatever AddDetail gave it.
                    If LB_GstEnable Then
                        If String.IsNullOrWhiteSpace(.Details(i).TaxType) Then
                            obj_CSDT.TaxType = DBNull.Value
                            obj_CSDT.TaxRate = DBNull.Value
                            obj_CSDT.TaxableAmt = .Details(i).TaxAmount
                        Else
                            obj_CSDT.TaxType = .Details(i).TaxType
                            obj_CSDT.TaxRate = .Details(i).TaxRate
                            obj_CSDT.TaxableAmt = .Details(i).TaxAmount
                        End If
                    Else
                        obj_CSDT.TaxType = DBNull.Value
                        obj_CSDT.TaxRate = DBNull.Value
                    End If

                    ' A non-zero amount discount takes priority over a percentage. Only when both
                    ' are zero does the line get an empty discount. For example, amount 0 and
                    ' percentage 10 reaches the last branch.
                    If Not String.IsNullOrWhiteSpace(.Details(i).AmountDiscount) AndAlso Convert.ToDouble(.Details(i).AmountDiscount) <> "0" Then
                        obj_CSDT.Discount = .Details(i).AmountDiscount
                    ElseIf .Details(i).AmountDiscount = 0 AndAlso .Details(i).PercentageDiscount = 0 Then
                        obj_CSDT.Discount = ""
                    Else 'is percentage 
                        ' The percentage is divided by 100 because the "p" format multiplies by
                        ' 100. For example, 10 becomes 0.1, which formats to a string such as
                        ' "10.00 %"; the exact symbol placement depends on the current culture.
                        Dim LN_DiscPercent As Decimal = .Details(i).PercentageDiscount / 100
                        obj_CSDT.Discount = LN_DiscPercent.ToString("p")
                    End If

                    ' A free quantity is copied only when it is positive, so zero or negative
                    ' values leave FOCQty at its default.
                    If .Details(i).Foc > 0 Then
                        obj_CSDT.FOCQty = .Details(i).Foc
                    End If

                    S_log = "Item Code:" & .Details(i).ItemCode & ",Item Description:" & obj_CSDT.Description.ToString & ",UOM:" & .Details(i).SalesUOM & ",Qty:" & .Details(i).Qty & ",Unit Price:" & .Details(i).Price & ",Tax Type:" & .Details(i).TaxType
                    Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)
                Next
            End With

            ' Save is the point where the document number becomes available. Every later step
            ' reads obj_CS.DocNo, so they must stay after this call.
            obj_CS.Save()

            AutoCountNotification("Generate New CS No: " + obj_CS.DocNo + "", "Generate New CS with " + obj_CSHeader.Details.Count.ToString + " CS Lines")

            S_FunctionName = "CreateCashSales"
            S_log = "Result : OK, DocNo : " + obj_CS.DocNo
            Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)

            AddToList(S_log)

            Lobj_RS.AutocountCsNo = obj_CS.DocNo
            Lobj_RS.Message = ""
            Return Lobj_RS
        Catch ex As Exception
            Dim ls As String = ex.Message
            AddToList(ls)
            Lobj_Logger.LogEntry("", S_FunctionName, ls, TraceEventType.Error)
            Lobj_Logger.LogException("", S_FunctionName, ex)
            Lobj_RS.Message = ls

        End Try

        Return Lobj_RS
    End Function
#End Region

#Region "CreditNote"
    ''' <summary>
    ''' Builds and saves one credit note, following the same flow as CreateCashSales. Two
    ''' differences: it can first refuse a request whose reference number already exists for the
    ''' same debtor and device, and it applies the location to each line instead of the header.
    ''' </summary>
    Private Function CreateCN(ByVal obj_CNHeader As CreditNoteReq) As CreditNoteRsp
        Dim S_log As String = ""
        Dim S_FunctionName As String = ""
        Dim lob_rs As New CreditNoteRsp
        Try
            If CheckDisable(obj_CNHeader.DeviceID) = True Then
                lob_rs = New CreditNoteRsp
                lob_rs.Message = "License Disable"
                Return lob_rs
            End If


            S_FunctionName = "CreateCN"

            S_log = "Create CN request" + ",RefDocNo:" + obj_CNHeader.CNNo + ",Debtor Code:" + obj_CNHeader.AccNo
            Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)


            AddToList(S_log)

            Dim obj_CNCmd As CreditNoteCommand = CreditNoteCommand.Create(Lobj_DBSetting)
            Dim obj_CN As CreditNote = Nothing
            Dim obj_CNDT As CreditNoteDetail = Nothing
            ' AddNew runs before the duplicate check. If a duplicate is found, this document is
            ' simply never saved.
            obj_CN = obj_CNCmd.AddNew
            Dim dt As DataTable
            ' Only the first row of Z_GatewaySetting is read. Its CheckDuplicate flag turns the
            ' reference check on or off. If the table has no rows, no check is made.
            dt = Lobj_DBSetting.GetDataTable("select * from [Z_GatewaySetting] ", False)
            If dt.Rows.Count > 0 Then
                If dt.Rows(0).Item("CheckDuplicate") = True Then
                    ' A duplicate means a stored CN with the same RefDocNo and DebtorCode whose
                    ' Note contains the device ID. This relies on the Note layout written below.
                    Dim Ldt_CheckDuplicate As DataTable = Lobj_DBSetting.GetDataTable("select DocNo,RefDocNo from CN where RefDocNo='" & SQLString(obj_CNHeader.CNNo) & "' and DebtorCode='" & SQLString(obj_CNHeader.AccNo) & "'" & " and Note like '%" & SQLString(obj_CNHeader.DeviceID) & "%'", False)
                    If Ldt_CheckDuplicate.Rows.Count > 0 AndAlso Not IsDBNull(Ldt_CheckDuplicate.Rows(0)("RefDocNo")) AndAlso Ldt_CheckDuplicate.Rows(0)("RefDocNo") <> "" Then
                        ' A fresh response is returned here, so AutocountCNNo stays unset and the
                        ' Message explains which reference number already exists.
                        Dim Lobj_Rsp As New CreditNoteRsp
                        Lobj_Rsp.Message = "Ref Doc No:" & Ldt_CheckDuplicate.Rows(0)("RefDocNo") & " Exist.Please Check in autocount.you can by pass this Ref document No Checking in other Setting"
                        Lobj_Logger.LogEntry("", S_FunctionName, Lobj_Rsp.Message, TraceEventType.Information)
                        AddToList(Lobj_Rsp.Message)

                        Return Lobj_Rsp
                    End If

                End If
            End If


            With obj_CNHeader
                ' The header description is fixed for every note created here.
                obj_CN.Description = "Credit Note"
                obj_CN.DebtorCode = .AccNo
                obj_CN.DocDate = .CNDate
                obj_CN.Attention = .Attention
                obj_CN.Remark1 = .Remark
                obj_CN.RefDocNo = .CNNo
                obj_CN.Note = "Create From Mobile " + vbNewLine + _
                "Device ID:" + .DeviceID + vbNewLine + _
                "Platform:" + .Platform + vbNewLine + _
                "Model:" + .Model + vbNewLine + _
                "Version:" + .Version + vbNewLine + _
                "CNNo:" + .CNNo
                obj_CN.DisplayTerm = .Term
                obj_CN.Tax = .Taxable

                Dim Ldt_Staff As DataTable = Lobj_DBSetting.GetDataTable("select Agent from Z_License where DeviceID='" & SQLString(.DeviceID) & "'", False)
                If Ldt_Staff.Rows.Count > 0 AndAlso Not IsDBNull(Ldt_Staff.Rows(0)("Agent")) AndAlso Ldt_Staff.Rows(0)("Agent") <> "" Then
                    obj_CN.Agent = Ldt_Staff.Rows(0)("Agent")
                End If

                ' The footer discount follows the same rules as in CreateCashSales. An
                ' AmountDiscount of 5 with no percentage gives Footer1Amt = -5.
                If .PercentageDiscount > 0 Then
                    obj_CN.Footer1Param = .PercentageDiscount
                Else
                    obj_CN.Footer1Param = Nothing
                    obj_CN.Footer1Amt = -.AmountDiscount
                End If

                Dim obj_Reg As DBRegistry = DBRegistry.Create(Lobj_DBSetting)
                Dim LB_GstEnable As Boolean = obj_Reg.GetBoolean(New UseTaxType())

                ' The location is fetched once before the loop and reused on every line. No header
                ' SalesLocation is set for credit notes.
                Dim Ldt_Location As DataTable = Lobj_DBSetting.GetDataTable("select Location from Z_License where DeviceID='" & SQLString(obj_CNHeader.DeviceID) & "'", False)

                For i = 0 To .Details.Count - 1
                    obj_CNDT = obj_CN.AddDetail
                    obj_CNDT.ItemCode = .Details(i).ItemCode
                    obj_CNDT.Description = .Details(i).Description
                    obj_CNDT.Qty = .Details(i).Qty
                    obj_CNDT.UOM = .Details(i).SalesUOM
                    obj_CNDT.UnitPrice = .Details(i).Price
                    ' Tax handling matches CreateCashSales: a blank TaxType still copies TaxAmount
                    ' into TaxableAmt, and with tax disabled TaxableAmt is left as AddDetail set
                    ' it.
                    If LB_GstEnable Then
                        If String.IsNullOrWhiteSpace(.Details(i).TaxType) Then
                            obj_CNDT.TaxType = DBNull.Value
                            obj_CNDT.TaxRate = DBNull.Value
                            obj_CNDT.TaxableAmt = .Details(i).TaxAmount
                        Else
                            obj_CNDT.TaxType = .Details(i).TaxType
                            obj_CNDT.TaxRate = .Details(i).TaxRate
                            obj_CNDT.TaxableAmt = .Details(i).TaxAmount
                        End If
                    Else
                        obj_CNDT.TaxType = DBNull.Value
                        obj_CNDT.TaxRate = DBNull.Value
                    End If

                    ' Discount priority matches CreateCashSales: a non-zero amount first, then an
                    ' empty discount when both are zero, otherwise a percentage string. A
                    ' percentage of 10 becomes 0.1 before formatting.
                    If Not String.IsNullOrWhiteSpace(.Details(i).AmountDiscount) AndAlso Convert.ToDouble(.Details(i).AmountDiscount) <> "0" Then
                        obj_CNDT.Discount = .Details(i).AmountDiscount
                    ElseIf .Details(i).AmountDiscount = 0 AndAlso .Details(i).PercentageDiscount = 0 Then
                        obj_CNDT.Discount = ""
                    Else 'is percentage 
                        Dim LN_DiscPercent As Decimal = .Details(i).PercentageDiscount / 100
                        obj_CNDT.Discount = LN_DiscPercent.ToString("p")
                    End If

                    If .Details(i).Foc > 0 Then
                        obj_CNDT.FOCQty = .Details(i).Foc
                    End If

                    ' The line location is set only when the license row has a non-empty value;
                    ' otherwise each line keeps its default.
                    If Ldt_Location.Rows.Count > 0 AndAlso Not IsDBNull(Ldt_Location.Rows(0)("Location")) AndAlso Ldt_Location.Rows(0)("Location") <> "" Then
                        obj_CNDT.Location = Ldt_Location.Rows(0)("Location")
                    End If
                    S_log = "Item Code:" & .Details(i).ItemCode & ",UOM:" & .Details(i).SalesUOM & ",Qty:" & .Details(i).Qty & ",Unit Price:" & .Details(i).Price & ",Tax Type:" & .Details(i).TaxType
                    Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)
                Next

            End With

            ' After Save, obj_CN.DocNo holds the stored number that is used for notification,
            ' logging and the response.
            obj_CN.Save()

            AutoCountNotification("Generate New CN No: " + obj_CN.DocNo + "", "Genearte CN with " + obj_CNHeader.Details.Count.ToString + " CN Lines")


            S_FunctionName = "CreateCN"
            S_log = "Result : OK, DocNo : " + obj_CN.DocNo
            Lobj_Logger.LogEntry("", S_FunctionName, S_log, TraceEventType.Information)


            AddToList(S_log)

            lob_rs.AutocountCNNo = obj_CN.DocNo
            lob_rs.Message = ""
            Return lob_rs
        Catch ex As Exception
            Dim ls As String = ex.Message
            AddToList(ls)
            Lobj_Logger.LogEntry("", S_FunctionName, ls, TraceEventType.Error)
            Lobj_Logger.LogException("", S_FunctionName, ex)
            lob_rs.Message = ls
        End Try
        Return lob_rs
    End Function
#End Region

End Class
