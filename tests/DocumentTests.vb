Imports drabeLia
Imports Newtonsoft.Json.Linq

''' <summary>Documents uploaded by a device and saved into the book: functions 8, 9, 15, 24, 27.</summary>
Public Class DocumentTests

    ''' <summary>Registers the device (function 7) and enables it as the License tab's save does.</summary>
    Private Shared Sub Enable(ByVal host As GatewayHost, ByVal client As FrameClient, ByVal device As String)
        ' Registration alone leaves a device disabled, as the disabled-device test shows. The
        ' update then sets the columns the License tab's save would, and later documents take
        ' their agent ADMIN and location HQ from these columns.
        client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = device})
        host.Book.ExecuteNonQuery("update Z_License set Disable='false', Agent='ADMIN', Location='HQ' where DeviceID='" & device & "'")
    End Sub

    ''' <summary>
    ''' Returns the first cell of the first row as Integer; every query passed here yields a single
    ''' count.
    ''' </summary>
    Private Shared Function Count(ByVal host As GatewayHost, ByVal sql As String) As Integer
        Return CInt(host.Book.GetDataTable(sql).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Every order uses device DEV-1, so callers must first run Enable for DEV-1. It has one
    ''' SERVICE line at the given price: 50 stays within the debtor's limits, while 20000 is over
    ''' the credit limit.
    ''' </summary>
    Private Shared Function Order(ByVal no As String, ByVal price As Decimal) As CreateSalesOrderReq
        Dim req As New CreateSalesOrderReq With {.DeviceID = "DEV-1", .SoNo = no, .SoDate = Today, .AccNo = "300-A001"}
        req.Details.Add(New CreateSalesOrderReq.SoLine_Cls With {.ItemCode = "SERVICE", .Qty = 1, .SalesUOM = "UNIT", .Price = price})
        Return req
    End Function

    ''' <summary>
    ''' 4 cans at 2.5 come to 10, and the 10% footer discount leaves 9, while a cash payment of 20
    ''' is sent.
    ''' </summary>
    Private Shared Function Sale(ByVal no As String, ByVal method As String) As CreateCashSalesReq
        Dim req As New CreateCashSalesReq With {.DeviceID = "DEV-1", .CSNo = no, .CSDate = Today, .AccNo = "300-B001", .PaymentMethod = method, .CashPayment = 20, .PercentageDiscount = 10}
        req.Details.Add(New CreateCashSalesReq.CashSalesLine_Cls With {.ItemCode = "COKE", .Qty = 4, .SalesUOM = "CAN", .Price = 2.5D})
        Return req
    End Function

    ''' <summary>
    ''' 5 at 3.2 is 16. The line's amount discount of 1 leaves 15, and the 10% footer discount
    ''' leaves a final total of 13.5.
    ''' </summary>
    Private Shared Function Note(ByVal no As String) As CreditNoteReq
        Dim req As New CreditNoteReq With {.DeviceID = "DEV-1", .CNNo = no, .CNDate = Today, .AccNo = "300-B001", .PercentageDiscount = 10}
        req.Details.Add(New CreditNoteReq.CNLine_Cls With {.ItemCode = "BREAD", .Qty = 5, .SalesUOM = "PCS", .Price = 3.2D, .AmountDiscount = 1})
        Return req
    End Function

    ''' <summary>
    ''' The cheque line of 50 plus the cash line of 20 make 70. Only the cheque line carries a date,
    ''' and that date is yesterday.
    ''' </summary>
    Private Shared Function Receipt(ByVal no As String) As CreateARPaymentReq
        Dim req As New CreateARPaymentReq With {.DeviceID = "DEV-1", .ReceiptNo = no, .ReceiptDate = Today, .AccNo = "300-A001", .Remark = "collected"}
        req.Details.Add(New CreateARPaymentReq.PaymentDetail_Cls With {.PaymentMethod = "CHEQUE", .ReceiptDate = Today.AddDays(-1), .ChequeNo = "pbb-101", .Cheque = 50})
        req.Details.Add(New CreateARPaymentReq.PaymentDetail_Cls With {.PaymentMethod = "CASH", .Cash = 20})
        Return req
    End Function

    <Fact>
    Public Sub SalesOrderIsSavedWithLineAndFooterDiscounts()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            Dim req As CreateSalesOrderReq = Order("M-SO-1", 50)
            req.AmountDiscount = 4.4D
            ' The expected totals work out as follows. COKE is 10 at 2.5, or 25, less the 5 amount
            ' discount, giving 20. BREAD is 16 less 10%, giving 14.4. SERVICE is 50. The total is
            ' 84.4, with the 1.2 tax not added.
            req.Details.Insert(0, New CreateSalesOrderReq.SoLine_Cls With {.ItemCode = "COKE", .Qty = 10, .SalesUOM = "CAN", .Price = 2.5D, .AmountDiscount = 5, .PercentageDiscount = 10, .Foc = 2, .TaxType = "SR", .TaxRate = 6, .TaxAmount = 1.2D})
            req.Details.Insert(1, New CreateSalesOrderReq.SoLine_Cls With {.ItemCode = "BREAD", .Qty = 5, .SalesUOM = "PCS", .Price = 3.2D, .PercentageDiscount = 10})
            Dim reply = client.Request(Of CreateSalesOrderRsp)(Function_Enum.CreateSalesOrder, req)
            Assert.Equal("", reply.Message)
            Assert.Equal("SO-000001", reply.AutocountSoNo)
            Dim so As DataRow = host.Book.GetDataTable("select * from SO").Rows(0)
            Assert.Equal({"SO-000001", "300-A001", "M-SO-1", "ADMIN"}, {so("DocNo"), so("DebtorCode"), so("RefDocNo"), so("Agent")})
            Assert.Contains("Device ID:DEV-1", CStr(so("Note")))
            ' The footer discount is stored as -4.4, so 84.4 minus 4.4 gives a final total of 80.
            Assert.Equal({-4.4D, 84.4D, 80D}, {CDec(so("Footer1Amt")), CDec(so("Total")), CDec(so("FinalTotal"))})
            Dim lines = host.Book.GetDataTable("select * from SODTL order by Seq").Rows
            ' COKE carries both a 5 amount discount and a 10% discount, but only 5 is recorded for
            ' that line. BREAD records 1.6, and SERVICE records 0.
            Assert.Equal({5D, 1.6D, 0D}, lines.Cast(Of DataRow).Select(Function(r) CDec(r("DiscountAmt"))))
            ' The percentage is formatted with "p" in the current culture, so the expectation is
            ' formatted the same way. A line with no percentage keeps an empty string.
            Assert.Equal((0.1D).ToString("p"), lines(1)("Discount"))
            Assert.Equal("", lines(2)("Discount"))
            ' Tax type, rate, tax amount and free quantity are all copied onto the first line.
            Assert.Equal({"SR", "6", "1.2", "2"}, {lines(0)("TaxType"), CStr(lines(0)("TaxRate")), CStr(lines(0)("TaxableAmt")), CStr(lines(0)("FOCQty"))})
        End Using
    End Sub

    <Fact>
    Public Sub CashSaleIsSavedWithDeviceLocation()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            Dim reply = client.Request(Of CreateCashSalesRsp)(Function_Enum.CreateCashSales, Sale("M-CS-1", "Cash"))
            Assert.Equal("", reply.Message)
            Assert.Equal("CS-000001", reply.AutocountCsNo)
            Dim cs As DataRow = host.Book.GetDataTable("select * from CS").Rows(0)
            ' CreateCashSales stores the cash payment of 20 as sent, next to a final total of 9,
            ' and takes the sales location from the device's Location.
            Assert.Equal({"M-CS-1", "ADMIN", "HQ", "1", "20", "9"}, {cs("RefDocNo"), cs("Agent"), cs("SalesLocation"), CStr(cs("PaymentMode")), CStr(cs("CashPayment")), CStr(cs("FinalTotal"))})
            Assert.Equal("COKE", host.Book.GetDataTable("select ItemCode from CSDTL where DocKey=" & CStr(cs("DocKey"))).Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub NewCashSalePaidInCashGetsItsPayment()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            ' CreateNewCashSales replaces the sent cash payment with the final total of 9 and
            ' writes a matching ARPayment.
            Dim reply = client.Request(Of CreateCashSalesRsp)(Function_Enum.CreateNewCashSales, Sale("M-CS-2", "Cash"))
            Assert.Equal("", reply.Message)
            Assert.Equal("CS-000001", reply.AutocountCsNo)
            Dim cs As DataRow = host.Book.GetDataTable("select * from CS").Rows(0)
            Assert.Equal({"1", "9", "1"}, {CStr(cs("PaymentMode")), CStr(cs("CashPayment")), CStr(host.Book.GetDataTable("select count(*) from CSDTL").Rows(0)(0))})
            Dim pay As DataRow = host.Book.GetDataTable("select * from ARPayment").Rows(0)
            ' The cash sale points to its payment through ReferPaymentDocKey.
            Assert.Equal(cs("ReferPaymentDocKey"), pay("DocKey"))
            Assert.Equal({"M-CS-2", "300-B001", "9"}, {pay("DocNo2"), pay("DebtorCode"), CStr(pay("PaymentAmt"))})
            Dim line As DataRow = host.Book.GetDataTable("select * from ARPaymentDTL").Rows(0)
            Assert.Equal({"CASH", "9"}, {line("PaymentMethod"), CStr(line("PaymentAmt"))})
        End Using
    End Sub

    <Fact>
    Public Sub CreditNoteIsSavedWithLocationPerLine()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            Dim reply = client.Request(Of CreditNoteRsp)(Function_Enum.CreateCreditNote, Note("M-CN-1"))
            Assert.Equal("", reply.Message)
            Assert.Equal("CN-000001", reply.AutocountCNNo)
            Dim cn As DataRow = host.Book.GetDataTable("select * from CN").Rows(0)
            ' Footer1Param holds the 10 percent, and FinalTotal is 15 less 10%, or 13.5.
            Assert.Equal({"M-CN-1", "ADMIN", "10", "13.5"}, {cn("RefDocNo"), cn("Agent"), CStr(cn("Footer1Param")), CStr(cn("FinalTotal"))})
            Dim line As DataRow = host.Book.GetDataTable("select * from CNDTL").Rows(0)
            ' The location comes from the device and is written on each detail line, and SubTotal
            ' is 16 less 1.
            Assert.Equal({"BREAD", "HQ", "15"}, {line("ItemCode"), line("Location"), CStr(line("SubTotal"))})
        End Using
    End Sub

    <Fact>
    Public Sub PaymentIsSavedWithChequeAndCashLines()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            Dim reply = client.Request(Of CreateARPaymentRsp)(Function_Enum.CreateARPayment, Receipt("M-OR-1"))
            Assert.Equal("", reply.Message)
            Assert.Equal("OR-000001", reply.AutocountReNo)
            Dim pay As DataRow = host.Book.GetDataTable("select * from ARPayment").Rows(0)
            Assert.Equal({"M-OR-1", "300-A001", "collected", "70"}, {pay("DocNo2"), pay("DebtorCode"), pay("Description"), CStr(pay("PaymentAmt"))})
            ' The payment's DocDate follows the cheque line's date, yesterday, rather than the
            ' request's ReceiptDate of today.
            Assert.Equal(Today.AddDays(-1), CDate(pay("DocDate")).Date)
            Dim lines = host.Book.GetDataTable("select PaymentMethod, ChequeNo, PaymentAmt from ARPaymentDTL order by DtlKey").Rows
            ' The cheque number comes back upper-cased.
            Assert.Equal({"CHEQUE", "PBB-101", "50"}, {lines(0)(0), lines(0)(1), CStr(lines(0)(2))})
            Assert.Equal({"CASH", "20"}, {lines(1)(0), CStr(lines(1)(2))})
            ' The cash line has no cheque number, so the column is NULL rather than an empty
            ' string.
            Assert.True(IsDBNull(lines(1)(1)))
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateCheckRefusesRepeatOnlyWhenOn()
        ' Replace changes the value that follows '1.0.0' in the seeded setting row to 1. Switching
        ' CheckDuplicate off later lets a repeat through, which shows this value turned that check
        ' on.
        Using host As New GatewayHost(GatewayHost.SettingRow.Replace("'1.0.0', 0", "'1.0.0', 1")), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            Dim requests As New Dictionary(Of Function_Enum, Object) From {{Function_Enum.CreateSalesOrder, Order("M-1", 50)}, {Function_Enum.CreateNewCashSales, Sale("M-2", "Cash")}, {Function_Enum.CreateCreditNote, Note("M-3")}, {Function_Enum.CreateARPayment, Receipt("M-4")}}
            ' Each document is sent twice. The first copy is accepted with an empty Message, and
            ' the repeat is refused. The replies are read as JObject because each function has its
            ' own reply type.
            For Each req In requests
                Assert.Equal("", client.Request(Of JObject)(req.Key, req.Value)("Message").ToString())
                Assert.Contains(" Exist.Please Check", client.Request(Of JObject)(req.Key, req.Value)("Message").ToString())
            Next
            ' ARPayment is filtered to M-4 because the new cash sale M-2 also writes a payment
            ' row.
            Assert.Equal({1, 1, 1, 1}, {Count(host, "select count(*) from SO"), Count(host, "select count(*) from CS"), Count(host, "select count(*) from CN"), Count(host, "select count(*) from ARPayment where DocNo2='M-4'")})
            host.Book.ExecuteNonQuery("update Z_GatewaySetting set CheckDuplicate='false'")
            ' With the check off, the same order is accepted again, and numbering continues to
            ' SO-000002.
            Assert.Equal("SO-000002", client.Request(Of CreateSalesOrderRsp)(Function_Enum.CreateSalesOrder, requests(Function_Enum.CreateSalesOrder)).AutocountSoNo)
        End Using
    End Sub

    <Fact>
    Public Sub DisabledDeviceIsRefusedAndNothingIsWritten()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            ' The device is only registered, never enabled, so it stays disabled.
            client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = "DEV-1"})
            ' All five upload functions are tried, including both kinds of cash sale.
            For Each req In New Dictionary(Of Function_Enum, Object) From {{Function_Enum.CreateSalesOrder, Order("M-1", 50)}, {Function_Enum.CreateCashSales, Sale("M-2", "Cash")}, {Function_Enum.CreateNewCashSales, Sale("M-3", "Cash")}, {Function_Enum.CreateCreditNote, Note("M-4")}, {Function_Enum.CreateARPayment, Receipt("M-5")}}
                Assert.Equal("License Disable", client.Request(Of JObject)(req.Key, req.Value)("Message").ToString())
            Next
            ' One query adds the four table counts, so a single zero proves no function wrote a
            ' row.
            Assert.Equal(0, Count(host, "select (select count(*) from SO) + (select count(*) from CS) + (select count(*) from CN) + (select count(*) from ARPayment)"))
        End Using
    End Sub

    <Fact>
    Public Sub DocumentOverCreditOrOverdueLimitIsRefused()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            Dim reply = client.Request(Of CreateSalesOrderRsp)(Function_Enum.CreateSalesOrder, Order("M-1", 20000))
            Assert.Equal("", reply.AutocountSoNo)
            ' The refused order gets an empty document number. The message carries the limit
            ' formatted "0.00" in the current culture.
            Assert.Contains("credit limit " & (10000D).ToString("0.00"), reply.Message)
            ' Sets the debtor's overdue limit to 100, after which even a 50 order is refused with
            ' an overdue-limit message.
            host.Book.ExecuteNonQuery("update Debtor set OverdueLimit=100 where AccNo='300-A001'")
            Assert.Contains("overdue limit " & (100D).ToString("0.00"), client.Request(Of CreateSalesOrderRsp)(Function_Enum.CreateSalesOrder, Order("M-2", 50)).Message)
            ' Neither refused order left a row in SO.
            Assert.Equal(0, Count(host, "select count(*) from SO"))
        End Using
    End Sub

    <Fact>
    Public Sub NotificationIsWrittenOnlyWhenOn()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Enable(host, client, "DEV-1")
            client.Request(Of CreateSalesOrderRsp)(Function_Enum.CreateSalesOrder, Order("M-1", 50))
            ' Notification starts off, so the first order writes nothing to Notif.
            Assert.Equal(0, Count(host, "select count(*) from Notif"))
            host.Book.ExecuteNonQuery("update Z_GatewaySetting set Notification='true'")
            ' The second order is numbered SO-000002, after the first order that raised no
            ' notification.
            Assert.Equal("SO-000002", client.Request(Of CreateSalesOrderRsp)(Function_Enum.CreateSalesOrder, Order("M-2", 50)).AutocountSoNo)
            ' The join finds the recipient row tied to the notification's NotifKey.
            Dim notif As DataRow = host.Book.GetDataTable("select Header, UserID from Notif n join NotifRecipient r on r.NotifKey = n.NotifKey").Rows(0)
            Assert.Equal({"Generate New SO No: SO-000002", "ADMIN"}, {notif(0), notif(1)})
        End Using
    End Sub

End Class
