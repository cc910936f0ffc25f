' Turns requests from mobile devices into AutoCount documents: an AR payment receipt or a cash
' sale. Both functions follow the same path. They check the device license with CheckDisable, log
' the request, and may reject a resend when the CheckDuplicate flag in Z_GatewaySetting is on.
' Then they build and save the document, raise AutoCountNotification, and return the new document
' number with an empty Message. They share the form's Lobj_DBSetting, Lobj_Logger and AddToList.
' Any exception is caught and returned as the response Message. The cash sale path also tries to
' delete a sale that was already saved.
Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Sales Module"

#Region "Service Connect True Link"

    ''' <summary>
    ''' Create New AR Payment in AutoCount
    ''' </summary>
    Private Function CreatePaymentReceipt(obj_PaymentHeader As CreateARPaymentReq) As CreateARPaymentRsp

        ' Reused for every log line, and in the Catch it holds the exception text that becomes the
        ' returned Message.
        Dim Ls_KeyString As String = ""
        ' Stays empty until after the license check, so an exception thrown by CheckDisable is
        ' logged with an empty process name.
        Dim Ls_ProcessName As String = ""

        ' On success AutocountReNo carries the saved DocNo and Message is empty; on failure only
        ' Message is filled.
        Dim Lobj_Return As New CreateARPaymentRsp

        Try


            ' The license check runs before anything is logged or read, so a disabled device gets
            ' "License Disable" with no document number.
            Dim Lb_Disable = CheckDisable(obj_PaymentHeader.DeviceID)
            If Lb_Disable = True Then
                Return New CreateARPaymentRsp With {.Message = "License Disable"}
            End If

            Ls_KeyString = "Create ARPayment request,RefDocNo:" + obj_PaymentHeader.ReceiptNo + ",Debtor Code:" + obj_PaymentHeader.AccNo
            Ls_ProcessName = "CreatePaymentReceipt"
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)
            AddToList(Ls_KeyString)


            Dim Lobj_Cmd = BCE.AutoCount.ARAP.ARPayment.ARPaymentDataAccess.Create(Lobj_DBSetting)


            Dim Lobj_ARPayment As BCE.AutoCount.ARAP.ARPayment.ARPaymentEntity = Lobj_Cmd.NewARPayment
            Dim Lobj_ARPaymentDetail As BCE.AutoCount.ARAP.ARPayment.ARPaymentEntity = Lobj_Cmd.NewARPayment

            ' Only the first row of Z_GatewaySetting is read; if the table has no rows, the
            ' duplicate check is skipped.
            Dim Ldt_Setting As DataTable = Lobj_DBSetting.GetDataTable("select * from [Z_GatewaySetting] ", False)

            If Ldt_Setting.Rows.Count > 0 Then
                If Ldt_Setting.Rows(0)("CheckDuplicate") = True Then
                    ' A payment counts as a duplicate when DocNo2 equals the mobile ReceiptNo, the
                    ' debtor matches, and Note contains the DeviceID, which the Note built below
                    ' embeds. A resend of receipt R1 from device D1 is rejected, but the same R1
                    ' from device D2 is allowed.
                    Dim Ldt_Check As DataTable = Lobj_DBSetting.GetDataTable("select DocNo,DocNo2 from ARPayment where DocNo2='" + SQLString(obj_PaymentHeader.ReceiptNo) + "' and DebtorCode='" + SQLString(obj_PaymentHeader.AccNo) + "' and Note like '%" + SQLString(obj_PaymentHeader.DeviceID) + "%'", False)
                    If Ldt_Check.Rows.Count > 0 Then
                        ' Rejection needs the stored DocNo2 to be non-null and non-empty, so a
                        ' request with an empty ReceiptNo is never rejected here.
                        If IsDBNull(Ldt_Check.Rows(0)("DocNo2")) = False Then
                            If Ldt_Check.Rows(0)("DocNo2") <> "" Then
                                Dim Lobj_Return1 As New CreateARPaymentRsp
                                Lobj_Return1.Message = "2nd Receipt No:" & Ldt_Check.Rows(0)("DocNo2") & " Exist.Please Check in autocount.You can by pass this document No Checking in other Setting"
                                Lobj_Logger.LogEntry("", Ls_ProcessName, Lobj_Return1.Message, TraceEventType.Information)
                                AddToList(Lobj_Return1.Message)
                                Return Lobj_Return1
                            End If
                        End If

                    End If

                End If

            End If

            With obj_PaymentHeader

                Lobj_ARPayment.DebtorCode = .AccNo
                Lobj_ARPayment.DocDate = .ReceiptDate
                ' The "Device ID:" line in Note is the text the duplicate check searches with
                ' LIKE, so changing this layout changes what counts as a duplicate.
                Lobj_ARPayment.Note = "Create From Mobile " & vbNewLine & _
                                      "Device ID:" & .DeviceID & vbNewLine & _
                                      "Platform:" & .Platform & vbNewLine & _
                                      "Model:" & .Model & vbNewLine & _
                                      "Version:" & .Version & vbNewLine & _
                                      "Receipt No:" & .ReceiptNo
                Lobj_ARPayment.Description = .Remark
                ' DocNo2 keeps the mobile receipt number, which is the column the duplicate check
                ' compares.
                Lobj_ARPayment.DocNo2 = .ReceiptNo
                For Li_IN As Integer = 0 To .Details.Count - 1
                    Dim Lobj_Detail = Lobj_ARPayment.NewDetail


                    ' A line with a cheque number takes its amount from Cheque, and any other line
                    ' takes it from Cash. Each cheque line also overwrites the header DocDate, so
                    ' the last cheque line's ReceiptDate wins.
                    If .Details(Li_IN).ChequeNo.Length > 0 Then
                        Lobj_ARPayment.DocDate = .Details(Li_IN).ReceiptDate
                        Lobj_Detail.PaymentMethod = .Details(Li_IN).PaymentMethod
                        Lobj_Detail.ChequeNo = .Details(Li_IN).ChequeNo.ToUpper
                        Lobj_Detail.PaymentAmt = .Details(Li_IN).Cheque
                    Else
                        Lobj_Detail.PaymentMethod = .Details(Li_IN).PaymentMethod
                        Lobj_Detail.PaymentAmt = .Details(Li_IN).Cash
                    End If
                    Ls_KeyString = "Payment Method:" + Lobj_Detail.PaymentMethod + ",Amount:" + Lobj_Detail.PaymentAmt.ToString
                    Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)
                Next

            End With

            Dim Ls_NewReceiptNo As String = ""
            ' SaveARPayment assigns DocNo, so the number is read only after the save.
            Lobj_Cmd.SaveARPayment(Lobj_ARPayment, Lobj_DatabaseConfig.AcUser)
            Ls_NewReceiptNo = Lobj_ARPayment.DocNo
            ' The notification is raised only after a successful save and reports how many payment
            ' lines were sent.
            AutoCountNotification("Generate New ARPayment No: " & Ls_NewReceiptNo & "", "Generate New ARPayment with " & obj_PaymentHeader.Details.Count.ToString & " Payment Method")

            Ls_ProcessName = "CreatePaymentReceipt"
            Ls_KeyString = "Result : OK, DocNo : " & Ls_NewReceiptNo
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)
            AddToList(Ls_KeyString)

            Lobj_Return.AutocountReNo = Ls_NewReceiptNo
            Lobj_Return.Message = ""


        Catch ex As Exception
            ' Any failure, including in the license check, the lookups or the save, ends here. The
            ' exception text becomes the Message and AutocountReNo stays unset.
            Ls_KeyString = ex.Message
            AddToList(Ls_KeyString)
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Error)
            Lobj_Logger.LogException("", Ls_ProcessName, ex)

            Lobj_Return.Message = Ls_KeyString
            Return Lobj_Return


        End Try

        Return Lobj_Return

    End Function

    ''' <summary>
    ''' Create New CS in AutoCount
    ''' </summary>
    Private Function CreateNewCashSales(obj_CSHeader As CreateCashSalesReq) As CreateCashSalesRsp

        Dim Ls_KeyString As String = ""
        Dim Ls_ProcessName As String = ""

        Dim Lobj_Return As New CreateCashSalesRsp
        ' Declared outside the Try so the Catch can see it. It stays empty until Save succeeds,
        ' which lets the cleanup below find only a sale that was really saved.
        Dim Ls_NewCSNo As String = ""
        Try

            ' Same license gate as the payment path, checked before any logging or document work.
            Dim Lb_Disable = CheckDisable(obj_CSHeader.DeviceID)
            If Lb_Disable = True Then
                Return New CreateCashSalesRsp With {.Message = "License Disable"}
            End If

            Ls_ProcessName = "CreateNewCashSales"
            Ls_KeyString = "Create CS request,RefDocNo:" + obj_CSHeader.CSNo + ",Debtor Code:" + obj_CSHeader.AccNo
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)
            AddToList(Ls_KeyString)


            Dim Lobj_Cmd = BCE.AutoCount.Invoicing.Sales.CashSale.CashSaleCommand.Create(Lobj_DBSetting)

            ' AddNew gives an unsaved cash sale that is filled in below and written only by Save.
            Dim Lobj_CS As BCE.AutoCount.Invoicing.Sales.CashSale.CashSale = Lobj_Cmd.AddNew

            Ls_KeyString = "Payment Method:" + obj_CSHeader.PaymentMethod + ",cash Payment Method:" + obj_CSHeader.CashPaymentMethodSetting
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)

            Dim Ldt_Setting As DataTable = Lobj_DBSetting.GetDataTable("select * from [Z_GatewaySetting] ", False)

            If Ldt_Setting.Rows.Count > 0 Then
                If Ldt_Setting.Rows(0)("CheckDuplicate") = True Then
                    ' A cash sale is a duplicate when RefDocNo equals the mobile CSNo, the debtor
                    ' matches, and Note contains the DeviceID. A non-empty stored RefDocNo is
                    ' needed to reject it.
                    Dim Ldt_Check As DataTable = Lobj_DBSetting.GetDataTable("select DocNo,RefDocNo from CS where RefDocNo='" + SQLString(obj_CSHeader.CSNo) + "' and DebtorCode='" + SQLString(obj_CSHeader.AccNo) + "' and Note like '%" + SQLString(obj_CSHeader.DeviceID) + "%'", False)
                    If Ldt_Check.Rows.Count > 0 Then
                        If IsDBNull(Ldt_Check.Rows(0)("RefDocNo")) = False Then
                            If Ldt_Check.Rows(0)("RefDocNo") <> "" Then
                                Dim Lobj_Return1 As New CreateCashSalesRsp
                                Lobj_Return1.Message = "Ref Doc No:" & Ldt_Check.Rows(0)("RefDocNo") & " Exist.Please Check in autocount.you can by pass this Ref document No Checking in other Setting"
                                Lobj_Logger.LogEntry("", Ls_ProcessName, Lobj_Return1.Message, TraceEventType.Information)
                                AddToList(Lobj_Return1.Message)
                                Return Lobj_Return1
                            End If
                        End If

                    End If

                End If

            End If


            With obj_CSHeader

                Lobj_CS.DebtorCode = .AccNo
                Lobj_CS.DocDate = .CSDate
                Lobj_CS.Attention = .Attention
                Lobj_CS.Remark1 = .Remark
                Lobj_CS.RefDocNo = .CSNo
                Lobj_CS.Note = "Create From Mobile " & vbNewLine & _
                               "Device ID:" & .DeviceID & vbNewLine & _
                               "Platform:" & .Platform & vbNewLine & _
                               "Model:" & .Model & vbNewLine & _
                               "Version:" & .Version & vbNewLine & _
                               "CSNo:" & .CSNo
                Lobj_CS.DisplayTerm = .Term
                Lobj_CS.Tax = .Taxable
                ' The Agent comes from this device's Z_License row and is set only when it is
                ' non-null and non-empty; otherwise the sale keeps its default agent.
                Dim Ldt_Agent As DataTable = Lobj_DBSetting.GetDataTable("select Agent from Z_License where DeviceID='" & SQLString(obj_CSHeader.DeviceID) & "'", False)
                If Ldt_Agent.Rows.Count > 0 Then
                    If IsDBNull(Ldt_Agent.Rows(0)("Agent")) = False Then
                        If Ldt_Agent.Rows(0)("Agent") <> "" Then
                            Dim Ls_Agent As String = Ldt_Agent.Rows(0)("Agent")
                            Lobj_CS.Agent = Ls_Agent
                        End If
                    End If

                End If

                ' A positive percentage goes into Footer1Param. Otherwise the parameter is cleared
                ' and the amount is stored negated, so AmountDiscount 5 gives Footer1Amt -5.
                If .PercentageDiscount > 0 Then
                    Lobj_CS.Footer1Param = .PercentageDiscount
                Else
                    Lobj_CS.Footer1Param = Nothing
                    Lobj_CS.Footer1Amt = -.AmountDiscount
                End If

                ' Only the exact string "Cash" selects mode 1 and copies the request's
                ' CashPayment; any other value sets mode 4. For cash, both are set again after the
                ' lines are added.
                If .PaymentMethod = "Cash" Then
                    Lobj_CS.PaymentMode = 1
                    Lobj_CS.CashPayment = .CashPayment
                Else
                    Lobj_CS.PaymentMode = 4
                End If

                ' The sales location comes from the same Z_License row and is applied only when
                ' non-null and non-empty.
                Dim Ldt_Loc As DataTable = Lobj_DBSetting.GetDataTable("select Location from Z_License where DeviceID='" & SQLString(obj_CSHeader.DeviceID) & "'", False)
                If Ldt_Loc.Rows.Count > 0 Then
                    If IsDBNull(Ldt_Loc.Rows(0)("Location")) = False Then
                        If Ldt_Loc.Rows(0)("Location") <> "" Then
                            Dim Ls_Loc As String = Ldt_Loc.Rows(0)("Location")
                            Lobj_CS.SalesLocation = Ls_Loc
                        End If
                    End If

                End If

            End With


            ' The UseTaxType registry flag decides whether tax type and rate from the request are
            ' copied to each line.
            Dim Lobj_Reg As BCE.Data.DBRegistry = BCE.Data.DBRegistry.Create(Lobj_DBSetting)
            Dim Lrid_UseTaxType As BCE.Data.BaseRegistryID = New BCE.AutoCount.RegistryID.Misc.UseTaxType
            Dim LB_UseTax As Boolean = Lobj_Reg.GetBoolean(Lrid_UseTaxType)

            Ls_KeyString = "Gst Enable:" + LB_UseTax.ToString
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)
            Dim Lobj_Detail As BCE.AutoCount.Invoicing.Sales.CashSale.CashSaleDetail = Nothing

            For Li_IN As Integer = 0 To obj_CSHeader.Details.Count - 1

                Lobj_Detail = Lobj_CS.AddDetail


                With obj_CSHeader.Details(Li_IN)
                    Lobj_Detail.ItemCode = .ItemCode
                    Lobj_Detail.Description = .Description

                    Lobj_Detail.Qty = .Qty
                    Lobj_Detail.UOM = .SalesUOM
                    Lobj_Detail.UnitPrice = .Price

                    ' With tax enabled, a blank TaxType clears type and rate but still copies
                    ' TaxAmount into TaxableAmt. With tax disabled, type and rate are cleared and
                    ' TaxableAmt is left untouched.
                    If LB_UseTax = True Then

                        If String.IsNullOrWhiteSpace(obj_CSHeader.Details(Li_IN).TaxType) = True Then
                            Lobj_Detail.TaxType = DBNull.Value
                            Lobj_Detail.TaxRate = DBNull.Value
                            Lobj_Detail.TaxableAmt = obj_CSHeader.Details(Li_IN).TaxAmount

                        Else

                            Lobj_Detail.TaxType = obj_CSHeader.Details(Li_IN).TaxType
                            Lobj_Detail.TaxRate = obj_CSHeader.Details(Li_IN).TaxRate
                            Lobj_Detail.TaxableAmt = obj_CSHeader.Details(Li_IN).TaxAmount
                        End If

                    Else
                        Lobj_Detail.TaxType = DBNull.Value
                        Lobj_Detail.TaxRate = DBNull.Value


                    End If


                    ' The line discount is a string. A non-blank, non-zero AmountDiscount is used
                    ' as is. When both discounts are zero the string is empty. Otherwise the
                    ' percentage is divided by 100 and formatted with "p", so 10 becomes 0.1 and
                    ' then a percent string such as 10.00% in the current culture.
                    If String.IsNullOrWhiteSpace(obj_CSHeader.Details(Li_IN).AmountDiscount) = False AndAlso Convert.ToDouble(obj_CSHeader.Details(Li_IN).AmountDiscount) <> "0" Then
                        Lobj_Detail.Discount = obj_CSHeader.Details(Li_IN).AmountDiscount
                    Else
                        If obj_CSHeader.Details(Li_IN).AmountDiscount = 0 AndAlso obj_CSHeader.Details(Li_IN).PercentageDiscount = 0 Then
                            Lobj_Detail.Discount = ""
                        Else
                            Dim Ld_Discount As Decimal = obj_CSHeader.Details(Li_IN).PercentageDiscount / 100
                            Lobj_Detail.Discount = Ld_Discount.ToString("p")

                        End If
                    End If

                    ' FOCQty is set only for a positive Foc value, so zero or negative values
                    ' leave the line's default.
                    If .Foc > 0 Then
                        Lobj_Detail.FOCQty = .Foc
                    End If

                End With

                Ls_KeyString = "Item Code:" & obj_CSHeader.Details(Li_IN).ItemCode & ",UOM:" & obj_CSHeader.Details(Li_IN).SalesUOM & ",Qty:" & obj_CSHeader.Details(Li_IN).Qty & ",Unit Price:" & obj_CSHeader.Details(Li_IN).Price & ",Tax Type:" & obj_CSHeader.Details(Li_IN).TaxType
                Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)

            Next

            ' The cash payment is built after all lines are added, so FinalTotal already includes
            ' every line and the footer discount.
            If obj_CSHeader.PaymentMethod = "Cash" Then

                Ls_KeyString = "Start MakeCashPayment"
                Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)

                Lobj_CS.PaymentMode = 1
                ' CashPayment is replaced by FinalTotal, which overrides the CashPayment value
                ' copied from the request earlier.
                Lobj_CS.CashPayment = Lobj_CS.FinalTotal
                Lobj_CS.CCApprovalCode = DBNull.Value

                ' The existing payment details are cleared before a new SalesPayment replaces the
                ' CashSalePayment object.
                Lobj_CS.CashSalePayment.ARPayment.ClearDetails()

                ' The new payment is created from the sale's ReferPaymentDocKey and DocKey with
                ' the "CS" type, then takes the sale's date, debtor and currency.
                Lobj_CS.CashSalePayment = BCE.AutoCount.Invoicing.Sales.SalesPayment.Create(Lobj_CS.ReferPaymentDocKey, Lobj_CS.DocKey, "CS", Lobj_DBSetting)
                Lobj_CS.CashSalePayment.DocDate = Lobj_CS.DocDate
                Lobj_CS.CashSalePayment.DebtorCode = Lobj_CS.DebtorCode
                Lobj_CS.CashSalePayment.CurrencyCode = Lobj_CS.CurrencyCode

                With Lobj_CS.CashSalePayment.ARPayment
                    ' DocNo2 and Note mirror the standalone payment path, so payments made through
                    ' cash sales carry the same device text and mobile number.
                    .DocNo2 = obj_CSHeader.CSNo
                    .Note = "Create From Mobile " & vbNewLine & _
                             "Device ID:" & obj_CSHeader.DeviceID & vbNewLine & _
                             "Platform:" & obj_CSHeader.Platform & vbNewLine & _
                             "Model:" & obj_CSHeader.Model & vbNewLine & _
                             "Version:" & obj_CSHeader.Version & vbNewLine & _
                             "Receipt No:" & obj_CSHeader.CSNo
                    Dim Lobj_ARPayment As BCE.AutoCount.ARAP.ARPayment.ARPaymentDTLEntity

                    Lobj_ARPayment = Lobj_CS.CashSalePayment.ARPayment.NewDetail
                    ' The payment line uses the first cash account that AutoCount returns, not the
                    ' request's PaymentMethod, and pays exactly FinalTotal.
                    Lobj_ARPayment.PaymentMethod = BCE.AutoCount.Invoicing.CommonFunction.GetFirstCashAccount(Lobj_DBSetting)
                    Lobj_ARPayment.PaymentAmt = Lobj_CS.FinalTotal

                End With

                ' The sale is linked to its payment only when the payment amount is positive, so a
                ' zero-total sale gets no payment reference.
                If Lobj_CS.CashSalePayment.PaymentAmt > 0 Then
                    Lobj_CS.ReferPaymentDocKey = Lobj_CS.CashSalePayment.DocKey
                End If

                Ls_KeyString = "Complete MakeCashPayment "
                Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)

            End If

            ' The handlers are attached before Save, so credit-limit and overdue-limit events
            ' raised during the save reach this form.
            AddHandler Lobj_CS.ViolateCreditLimitEvent, AddressOf doc_ViolateCreditLimitEvent
            AddHandler Lobj_CS.ViolateOverdueLimitEvent, AddressOf doc_ViolateOverdueLimitEvent
            Lobj_CS.Save()

            ' DocNo exists only after Save. From here Ls_NewCSNo is non-empty, so a later failure
            ' lets the Catch delete this sale.
            Ls_NewCSNo = Lobj_CS.DocNo.ToString
            AutoCountNotification("Generate New CS No: " & Lobj_CS.DocNo.ToString & "", "Generate New CS with " & obj_CSHeader.Details.Count.ToString & " CS Lines")

            Ls_ProcessName = "CreateNewCashSales"
            Ls_KeyString = "Result : OK, DocNo : " & Lobj_CS.DocNo.ToString
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Information)
            AddToList(Ls_KeyString)


            Lobj_Return.AutocountCsNo = Lobj_CS.DocNo.ToString
            Lobj_Return.Message = ""


        Catch ex As Exception
            Ls_KeyString = ex.Message

            AddToList(Ls_KeyString)
            Lobj_Logger.LogEntry("", Ls_ProcessName, Ls_KeyString, TraceEventType.Error)
            Lobj_Logger.LogException("", Ls_ProcessName, ex)

            Lobj_Return.Message = Ls_KeyString

            ' Cleanup looks up the sale by Ls_NewCSNo and deletes it only when a row is found, so
            ' a failure before Save deletes nothing. Errors during cleanup are logged and
            ' swallowed, and the first error's Message is still returned.
            Try
                Dim LobjCL As BCE.AutoCount.Invoicing.Sales.CashSale.CashSaleCommand = BCE.AutoCount.Invoicing.Sales.CashSale.CashSaleCommand.Create(Lobj_DBSetting)

                Dim Ldt_CashSale As DataTable = Lobj_DBSetting.GetDataTable("select * from CS where DocNo='" + SQLString(Ls_NewCSNo) + "'", False)
                If Ldt_CashSale.Rows.Count > 0 Then
                    LobjCL.Delete(Ls_NewCSNo)
                    Lobj_Logger.LogEntry("", "Delete Cash Sales", "Delete Cash Sales " + Ls_NewCSNo, TraceEventType.Information)

                End If
            Catch ex1 As Exception
                Lobj_Logger.LogEntry("", "Delete Cash Sales", ex1.ToString, TraceEventType.Error)
                Lobj_Logger.LogException("", Ls_ProcessName, ex1)

            End Try


            ' After a failure, the response carries only the error Message and no cash sale
            ' number, whether or not the cleanup deleted anything.
            Return Lobj_Return


        End Try

        Return Lobj_Return

    End Function


#End Region

#End Region

End Class
