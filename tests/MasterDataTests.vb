Imports drabeLia

''' <summary>Master data the device downloads: items (2, 3, 12, 21, 23), customers (4, 5, 13, 17, 19, 22) and settings (16, 18, 25, 26).</summary>
Public Class MasterDataTests

    ''' <summary>Registers the device (GetLicense) and enables it as the License tab's save does.</summary>
    Private Shared Sub Enable(ByVal host As GatewayHost, ByVal client As FrameClient, ByVal device As String, Optional ByVal agent As String = "", Optional ByVal location As String = "")
        ' GetLicense comes first so the device has a Z_License row for the update to change. The
        ' update clears Disable and sets Agent and Location, which the customer agent filter and
        ' the item balance lookup read. An empty agent or location leaves that filter off.
        client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = device})
        host.Book.ExecuteNonQuery("update Z_License set Agent='" & agent & "', Location='" & location & "', Disable='false' where DeviceID='" & device & "'")
    End Sub

    ''' <summary>An unpaid invoice of the debtor dated the first of the month so many months ago.</summary>
    Private Shared Function Invoice(ByVal debtor As String, ByVal monthsAgo As Integer, ByVal outstanding As Integer) As String
        ' SQLite's modifiers give the first of the month, monthsAgo months back, in local time.
        ' For example, run on any day of June, monthsAgo 3 dates the invoice 1 March. Every
        ' invoice shares DocNo 'T'.
        Return "INSERT INTO IV (DocNo, DocDate, DebtorCode, Outstanding) VALUES ('T', datetime('now','localtime','start of month','-" & monthsAgo & " months'), '" & debtor & "', " & outstanding & ");"
    End Function

    Private Shared Function ItemList(ByVal client As FrameClient, ByVal device As String) As String()
        Dim reply = client.Request(Of GetItemListRsp)(Function_Enum.GetItemList, New GetItemListReq With {.DeviceID = device})
        ' A refused device still answers with a list, so an empty Message is checked before the
        ' codes are taken.
        Assert.Equal("", reply.Message)
        ' Sorting keeps the assertions independent of the order in which the gateway lists the
        ' codes.
        Return reply.ListDetails.Select(Function(d) d.ItemCodes).OrderBy(Function(c) c).ToArray()
    End Function

    Private Shared Function CustomerList(ByVal client As FrameClient, ByVal device As String) As String()
        Dim reply = client.Request(Of GetCustomerListRsp)(Function_Enum.GetCustomerList, New GetCustomerListReq With {.DeviceID = device})
        Assert.Equal("", reply.Message)
        Return reply.ListDetails.Select(Function(d) d.AccNo).OrderBy(Function(c) c).ToArray()
    End Function

    ''' <summary>
    ''' Gamma is active, Delta is inactive with no invoices and Old Owing is inactive; tests add
    ''' invoices to these. The 300- accounts in the assertions are already in the book built from
    ''' AccountBook.sql.
    ''' </summary>
    Private Const Debtors As String = GatewayHost.SettingRow &
        "INSERT INTO Debtor (AccNo, CompanyName, DebtorType, SalesAgent, IsActive, CurrencyCode, Address1, Address2, CreditLimit) VALUES " &
        "('400-C001', 'Gamma Store', 'RETAIL', 'ANN', 'T', 'USD', '9 Gamma Rd', 'Ipoh', 800), ('400-D001', 'Delta Shop', NULL, 'ANN', 'F', 'MYR', NULL, NULL, NULL)," &
        "('400-E001', 'Old Owing', 'RETAIL', 'BOB', 'F', 'MYR', NULL, NULL, NULL);"

    ' ------------------------------------------------------------------ items

    Private Const Tea As String = GatewayHost.SettingRow &
        "INSERT INTO Item VALUES ('TEA', 'Green Tea', 'Box of 20', 'DRINK', 'TRADING', 'BOX', 'SR', 'T'), ('OLD', 'Old Tea', NULL, 'DRINK', NULL, 'BOX', NULL, 'F');" &
        "INSERT INTO ItemUOM VALUES ('TEA', 'BOX', '111', 8.50, 8.00, 7.50, 9.00, 12), ('TEA', 'CTN', '222', 95, 90, 85, 100, 3);" &
        "INSERT INTO ItemBalQty VALUES ('TEA', 'BOX', 'BR', 7), ('TEA', 'BOX', 'HQ', 5);"

    <Fact>
    Public Sub GetItemListSendsActiveItemCodes()
        Using host As New GatewayHost(Tea), client As FrameClient = host.Connect()
            Enable(host, client, "D1")
            ' OLD is left out because IsActive is 'F'. BREAD, COKE and SERVICE are active items
            ' the book already holds.
            Assert.Equal({"BREAD", "COKE", "SERVICE", "TEA"}, ItemList(client, "D1"))
        End Using
    End Sub

    <Fact>
    Public Sub GetItemDetailsSendsItemWithEachUom()
        Using host As New GatewayHost(Tea), client As FrameClient = host.Connect()
            ' No device and no Enable: this function answers by item code alone.
            Dim reply = client.Request(Of GetItemDetailRsp)(Function_Enum.GetItemDetails, New GetItemDetailReq With {.ItemCode = "TEA"})
            Assert.Equal("", reply.Message)
            Assert.Equal({"TEA", "Green Tea", "Box of 20", "DRINK", "TRADING", "BOX", "SR"}, {reply.ItemCode, reply.Description, reply.Desc2, reply.ItemGroup, reply.ItemType, reply.SalesUOM, reply.TaxType})
            ' Each UOM row takes price, barcode and balance from ItemUOM (12 and 3), not from the
            ' per-location ItemBalQty rows. CTN's 95 formats as 95.00.
            Assert.Equal({"BOX 8.50 111 12", "CTN 95.00 222 3"}, reply.Details.Select(Function(d) d.SalesUOM & " " & d.Price.ToString("0.00") & " " & d.Barcode & " " & d.BalQty.ToString("0")).OrderBy(Function(s) s).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GetItemsSendsTheItemsFound()
        Using host As New GatewayHost(Tea), client As FrameClient = host.Connect()
            ' The request body is a bare list of codes. NOPE is dropped without an error entry.
            ' The inactive OLD still comes back, with its NULL columns as empty strings and no
            ' Details, since it has no ItemUOM rows.
            Dim reply = client.Request(Of List(Of GetItemDetailRsp))(Function_Enum.GetItems, New List(Of String) From {"OLD", "NOPE"})
            Dim old As GetItemDetailRsp = Assert.Single(reply)
            Assert.Equal({"OLD", "Old Tea", "", "DRINK", "", ""}, {old.ItemCode, old.Description, old.Desc2, old.ItemGroup, old.TaxType, old.Message})
            Assert.Empty(old.Details)
        End Using
    End Sub

    <Fact>
    Public Sub GetItemsWithDeviceIDTakesBalanceOfDeviceLocation()
        Using host As New GatewayHost(Tea), client As FrameClient = host.Connect()
            Enable(host, client, "D1", location:="BR")
            ' With location BR, BOX takes 7 from its BR balance row, while CTN has no BR row and
            ' gets 0. NOPE again yields no entry, and all four prices are sent per UOM.
            Dim tea As GetItemDetailRsp = Assert.Single(client.Request(Of List(Of GetItemDetailRsp))(Function_Enum.GetItemsWithDeviceID, New GetItemsWithDeviceIDReq With {.DeviceID = "D1", .ItemCodes = New List(Of String) From {"TEA", "NOPE"}}))
            Assert.Equal("Green Tea", tea.Description)
            Assert.Equal({"BOX 7 8.50 8.00 7.50 9.00", "CTN 0 95.00 90.00 85.00 100.00"}, tea.Details.Select(Function(d) d.SalesUOM & " " & d.BalQty.ToString("0") & " " & d.Price.ToString("0.00") & " " & d.Price2.ToString("0.00") & " " & d.MinSalePrice.ToString("0.00") & " " & d.MaxSalePrice.ToString("0.00")).OrderBy(Function(s) s).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GetItemDetailsWithDeviceIDTakesLocationBalanceOnlyWhenDeviceHasLocation()
        Using host As New GatewayHost(Tea), client As FrameClient = host.Connect()
            ' AT-HQ reads the HQ row (BOX 5, CTN 0). NOWHERE has no location and gets the ItemUOM
            ' quantities 12 and 3 instead.
            Enable(host, client, "AT-HQ", location:="HQ")
            Enable(host, client, "NOWHERE")
            Dim atHQ = client.Request(Of GetItemDetailRsp)(Function_Enum.GetItemDetailsWithDeviceID, New GetItemDetailWithDeviceIDReq With {.DeviceID = "AT-HQ", .ItemCode = "TEA"})
            Assert.Equal("Green Tea", atHQ.Description)
            Assert.Equal({"BOX 5 7.50", "CTN 0 85.00"}, atHQ.Details.Select(Function(d) d.SalesUOM & " " & d.BalQty.ToString("0") & " " & d.MinSalePrice.ToString("0.00")).OrderBy(Function(s) s).ToArray())
            Dim anywhere = client.Request(Of GetItemDetailRsp)(Function_Enum.GetItemDetailsWithDeviceID, New GetItemDetailWithDeviceIDReq With {.DeviceID = "NOWHERE", .ItemCode = "TEA"})
            Assert.Equal({12D, 3D}, anywhere.Details.OrderBy(Function(d) d.SalesUOM).Select(Function(d) d.BalQty).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ItemListFiltersByGroupOrTypeAndEmptryMeansBlank()
        ' The rows added are WATER (DRINK group, SERVICE type), CAKE (FOOD, no type), GONE
        ' (inactive) and ICE (empty group, TRADING type). They sit beside the book's BREAD, COKE
        ' and SERVICE.
        Using host As New GatewayHost(GatewayHost.SettingRow & "INSERT INTO Item (ItemCode, ItemGroup, ItemType, IsActive) VALUES ('WATER', 'DRINK', 'SERVICE', 'T'), ('CAKE', 'FOOD', NULL, 'T'), ('GONE', NULL, NULL, 'F'), ('ICE', '', 'TRADING', 'T');"), client As FrameClient = host.Connect()
            For Each device As String In {"DRINKS", "BLANKGROUP", "TRADING", "DRINK-OR-BLANKTYPE", "SETTING-OFF"}
                Enable(host, client, device)
                ' HasDownloadSetting 1 turns the group and type filters on. SETTING-OFF writes 0
                ' and so gets every active item.
                host.Book.ExecuteNonQuery("insert into Z_DownloadSetting (DeviceID,Outstanding,Aging,HasDownloadSetting)VALUES ('" & device & "','True', 'True'," & If(device = "SETTING-OFF", 0, 1) & " )")
            Next
            ' '(Emptry)' is the stored value that selects items whose group or type is blank, and
            ' it is used exactly as written.
            host.Book.ExecuteNonQuery("insert into Z_DownloadItemGroupSetting (DeviceID,ItemGroup) VALUES ('DRINKS',N'DRINK'), ('BLANKGROUP',N'(Emptry)'), ('DRINK-OR-BLANKTYPE',N'DRINK')")
            host.Book.ExecuteNonQuery("insert into Z_DownloadItemTypeSetting (DeviceID,ItemType) VALUES ('TRADING',N'TRADING'), ('DRINK-OR-BLANKTYPE',N'(Emptry)')")
            ' Group DRINK gives COKE and WATER.
            Assert.Equal({"COKE", "WATER"}, ItemList(client, "DRINKS"))
            ' The '(Emptry)' group matches ICE, whose group is an empty string, and SERVICE.
            Assert.Equal({"ICE", "SERVICE"}, ItemList(client, "BLANKGROUP"))
            ' Type TRADING gives BREAD, COKE and ICE.
            Assert.Equal({"BREAD", "COKE", "ICE"}, ItemList(client, "TRADING"))
            ' With both settings an item passes if it matches either one. COKE and WATER pass by
            ' group DRINK, and CAKE and SERVICE by blank type. ICE, typed TRADING in a blank
            ' group, matches neither.
            Assert.Equal({"CAKE", "COKE", "SERVICE", "WATER"}, ItemList(client, "DRINK-OR-BLANKTYPE"))
            ' With filters off, all six active items come back and the inactive GONE is still
            ' excluded.
            Assert.Equal({"BREAD", "CAKE", "COKE", "ICE", "SERVICE", "WATER"}, ItemList(client, "SETTING-OFF"))
        End Using
    End Sub

    ' ------------------------------------------------------------------ customers

    <Fact>
    Public Sub GetCustomerListSendsActiveOrOwingDebtors()
        ' 400-E001 is inactive but owes 30 from last month.
        Using host As New GatewayHost(Debtors & Invoice("400-E001", 1, 30)), client As FrameClient = host.Connect()
            Enable(host, client, "D1")
            ' 400-E001 is listed because it owes money, while 400-D001, inactive with nothing
            ' owed, is not.
            Assert.Equal({"300-A001", "300-B001", "400-C001", "400-E001"}, CustomerList(client, "D1"))
        End Using
    End Sub

    <Fact>
    Public Sub CustomerListFiltersByAgentAndCustomerType()
        Using host As New GatewayHost(Debtors & Invoice("400-E001", 1, 30)), client As FrameClient = host.Connect()
            ' ANN-ALL filters only by agent and gets no download setting row. RETAIL has no agent
            ' but filters by type. ANN-BLANK has both filters.
            Enable(host, client, "ANN-ALL", agent:="ANN")
            Enable(host, client, "RETAIL")
            Enable(host, client, "ANN-BLANK", agent:="ANN")
            Enable(host, client, "SETTING-OFF")
            ' Delta is made active so that the filters, not IsActive, decide whether it is listed.
            ' F001 is an active ANN debtor with an empty-string type.
            host.Book.ExecuteNonQuery("update Debtor set IsActive='T' where AccNo='400-D001'")
            host.Book.ExecuteNonQuery("INSERT INTO Debtor (AccNo, CompanyName, DebtorType, SalesAgent, IsActive) VALUES ('400-F001', 'Foxy', '', 'ANN', 'T')")
            For Each device As String In {"RETAIL", "ANN-BLANK", "SETTING-OFF"}
                host.Book.ExecuteNonQuery("insert into Z_DownloadSetting (DeviceID,Outstanding,Aging,HasDownloadSetting)VALUES ('" & device & "','True', 'True'," & If(device = "SETTING-OFF", 0, 1) & " )")
            Next
            host.Book.ExecuteNonQuery("insert into Z_DownloadCustomerTypeSetting (DeviceID,CustomerType) VALUES ('RETAIL',N'RETAIL'), ('ANN-BLANK',N'(Emptry)')")
            ' Every ANN debtor is listed: C001, the now active D001 and F001. E001 belongs to BOB
            ' and is left out.
            Assert.Equal({"400-C001", "400-D001", "400-F001"}, CustomerList(client, "ANN-ALL"))
            ' Type RETAIL gives 300-A001, Gamma, and the inactive but owing E001.
            Assert.Equal({"300-A001", "400-C001", "400-E001"}, CustomerList(client, "RETAIL"))
            ' Agent ANN with a blank type leaves D001, whose type is NULL, and F001, whose type is
            ' ''.
            Assert.Equal({"400-D001", "400-F001"}, CustomerList(client, "ANN-BLANK"))
            Assert.Equal({"300-A001", "300-B001", "400-C001", "400-D001", "400-E001", "400-F001"}, CustomerList(client, "SETTING-OFF"))
        End Using
    End Sub

    <Fact>
    Public Sub GetCustomerDetailsSendsDebtorWithOutstanding()
        ' There are two invoices this month, owing 70 and 0, so OutStanding and Aging0 are both
        ' 70.
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 0, 70) & Invoice("400-C001", 0, 0)), client As FrameClient = host.Connect()
            Dim reply = client.Request(Of GetCustomerDetailRsp)(Function_Enum.GetCustoerDetails, New GetCustomerDetailReq With {.AccNo = "400-C001"})
            Assert.Equal("", reply.Message)
            ' The expected BillingAddress joins the two address lines, and the address lines that
            ' are not filled leave trailing spaces.
            Assert.Equal({"400-C001", "Gamma Store", "RETAIL", "ANN", "T", "9 Gamma Rd Ipoh    "}, {reply.AccNo, reply.CompanyName, reply.CustomerType, reply.SalesAgent, reply.IsActive, reply.BillingAddress})
            Assert.Equal({800D, 70D, 70D}, {reply.CreditLimit, reply.OutStanding, reply.Aging0})
        End Using
    End Sub

    <Fact>
    Public Sub AgingPutsUnpaidInvoicesInMonthBuckets()
        ' The buckets work out as follows. Month 0 gives 1, month 1 gives 2, and month 2 gives 0
        ' since nothing is owed. Month 3 gives 4+8=12 and month 4 has none. Month 5 gives 16, and
        ' months 6 and 9 both land in the last bucket, 32+64=96. The total is 127.
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 0, 1) & Invoice("400-C001", 1, 2) & Invoice("400-C001", 3, 4) & Invoice("400-C001", 3, 8) &
                                      Invoice("400-C001", 5, 16) & Invoice("400-C001", 6, 32) & Invoice("400-C001", 9, 64) & Invoice("400-C001", 2, 0)), client As FrameClient = host.Connect()
            Dim reply = client.Request(Of GetCustomerDetailRsp)(Function_Enum.GetCustoerDetails, New GetCustomerDetailReq With {.AccNo = "400-C001"})
            Assert.Equal({1D, 2D, 0D, 12D, 0D, 16D, 96D}, {reply.Aging0, reply.Aging1, reply.Aging2, reply.Aging3, reply.Aging4, reply.Aging5, reply.Aging6})
            Assert.Equal(127D, reply.OutStanding)
        End Using
    End Sub

    <Fact>
    Public Sub GetCustomersSendsEachAccountInOrder()
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 2, 25)), client As FrameClient = host.Connect()
            ' Replies follow the order of the request, not account order. 300-B001 has no invoices
            ' and shows 0.
            Dim reply = client.Request(Of List(Of GetCustomerDetailRsp))(Function_Enum.GetCustomers, New List(Of String) From {"400-C001", "300-B001"})
            Assert.Equal({"400-C001", "300-B001"}, reply.Select(Function(c) c.AccNo).ToArray())
            Assert.Equal({25D, 25D, 0D}, {reply(0).OutStanding, reply(0).Aging2, reply(1).OutStanding})
            Assert.Equal("Beta Wholesale", reply(1).CompanyName)
        End Using
    End Sub

    <Fact>
    Public Sub GetCustomersWithDeviceIDSendsCurrencyAddressLinesAndAging()
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 1, 40)), client As FrameClient = host.Connect()
            Dim gamma As GetCustomerDetailRsp2 = Assert.Single(client.Request(Of List(Of GetCustomerDetailRsp2))(Function_Enum.GetCustomersWithDeviceID, New GetCustomersWithDeviceIDReq With {.DeviceID = "D1", .AccNo = New List(Of String) From {"400-C001"}}))
            Assert.Equal({"400-C001", "USD", "9 Gamma Rd", "Ipoh", ""}, {gamma.AccNo, gamma.CurrencyCode, gamma.BillingAddress1, gamma.BillingAddress2, gamma.Message})
            Assert.Equal({40D, 40D}, {gamma.OutStanding, gamma.Aging1})
        End Using
    End Sub

    <Fact>
    Public Sub DownloadSettingSwitchesOffOutstandingAndAging()
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 1, 40)), client As FrameClient = host.Connect()
            ' NONE turns both figures off, and AGING turns off only the outstanding total. Name
            ' and currency are sent either way.
            host.Book.ExecuteNonQuery("insert into Z_DownloadSetting (DeviceID,Outstanding,Aging,HasDownloadSetting)VALUES ('NONE','False', 'False',1 ), ('AGING','False', 'True',1 )")
            Dim request As Func(Of String, GetCustomerDetailRsp2) = Function(device) Assert.Single(client.Request(Of List(Of GetCustomerDetailRsp2))(Function_Enum.GetCustomersWithDeviceID, New GetCustomersWithDeviceIDReq With {.DeviceID = device, .AccNo = New List(Of String) From {"400-C001"}}))
            Dim none As GetCustomerDetailRsp2 = request("NONE")
            Assert.Equal({"Gamma Store", "USD"}, {none.CompanyName, none.CurrencyCode})
            Assert.Equal({0D, 0D}, {none.OutStanding, none.Aging1})
            Dim aging As GetCustomerDetailRsp2 = request("AGING")
            Assert.Equal({0D, 40D}, {aging.OutStanding, aging.Aging1})
        End Using
    End Sub

    <Fact>
    Public Sub GetCustomersWithCurrencyCodeSendsDebtorCurrency()
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 0, 9)), client As FrameClient = host.Connect()
            ' This takes a bare list of account codes, as GetCustomers does, and the reply
            ' includes the debtor's currency.
            Dim gamma As GetCustomersDetailRsp2 = Assert.Single(client.Request(Of List(Of GetCustomersDetailRsp2))(Function_Enum.GetCustomersWithCurrencyCode, New List(Of String) From {"400-C001"}))
            Assert.Equal({"400-C001", "Gamma Store", "USD", ""}, {gamma.AccNo, gamma.CompanyName, gamma.CurrencyCode, gamma.Message})
            Assert.Equal({9D, 9D}, {gamma.OutStanding, gamma.Aging0})
        End Using
    End Sub

    <Fact>
    Public Sub UnknownAccountEndsBatchWithOneErrorEntry()
        Using host As New GatewayHost(Debtors), client As FrameClient = host.Connect()
            ' NOPE sits in the middle of the list. Each of the three functions returns 400-C001,
            ' then one entry with an empty AccNo and a non-empty Message; 300-B001, after it, is
            ' not sent.
            Dim accounts As New List(Of String) From {"400-C001", "NOPE", "300-B001"}
            Dim replies As New List(Of List(Of GetCustomerDetailRsp2)) From {
                client.Request(Of List(Of GetCustomerDetailRsp2))(Function_Enum.GetCustomers, accounts), client.Request(Of List(Of GetCustomerDetailRsp2))(Function_Enum.GetCustomersWithCurrencyCode, accounts),
                client.Request(Of List(Of GetCustomerDetailRsp2))(Function_Enum.GetCustomersWithDeviceID, New GetCustomersWithDeviceIDReq With {.DeviceID = "D1", .AccNo = accounts})}
            For Each reply As List(Of GetCustomerDetailRsp2) In replies
                Assert.Equal({"400-C001", ""}, reply.Select(Function(c) c.AccNo).ToArray())
                Assert.Equal("", reply(0).Message)
                Assert.NotEqual("", reply(1).Message)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GetCustomerDetailWithPriceHistorySendsInvoiceAndCashSaleLines()
        ' The invoice is dated the first of this month and has a COKE line, while the cash sale
        ' has a fixed date and a BREAD line. Both kinds of document feed PriceHistory.
        Using host As New GatewayHost(Debtors & Invoice("400-C001", 0, 10) & "INSERT INTO IVDTL (DocKey, ItemCode, UOM, Qty, UnitPrice) VALUES ((SELECT MAX(DocKey) FROM IV), 'COKE', 'CAN', 12, 2.40);" &
                                      "INSERT INTO CS (DocDate, DebtorCode) VALUES ('2025-03-04 00:00:00', '400-C001'); INSERT INTO CSDTL (DocKey, ItemCode, UOM, Qty, UnitPrice) VALUES ((SELECT MAX(DocKey) FROM CS), 'BREAD', 'PCS', 3, 3.10);"),
              client As FrameClient = host.Connect()
            Dim reply = client.Request(Of GetCustomerDetailRsp2)(Function_Enum.GetCustomerDetailWithPriceHistory, New GetCustomerDetailReq2 With {.AccNo = "400-C001"})
            Assert.Equal({"400-C001", "USD", "Gamma Store", ""}, {reply.AccNo, reply.CurrencyCode, reply.CompanyName, reply.Message})
            Assert.Equal({10D, 10D}, {reply.OutStanding, reply.Aging0})
            ' The lines are compared in reply order, BREAD before COKE.
            Assert.Equal({"BREAD PCS 3 3.10 2025-03-04", "COKE CAN 12 2.40 " & Today.ToString("yyyy-MM-01")},
                         reply.PriceHistory.Select(Function(h) h.ItemCode & " " & h.Uom & " " & h.Qty.ToString("0") & " " & h.UnitPrice.ToString("0.00") & " " & h.DocDate.ToString("yyyy-MM-dd")).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PriceHistoryKeepsFiveLatestPricedLinesPerDebtorItemAndUom()
        ' Seven COKE CTN invoices fall on 1 to 7 January, priced 51 to 57; the day must stay one
        ' digit for the date text. Then on 1 February come a CTN line at 0 and a CAN line at 2.
        Dim sql As String = GatewayHost.SettingRow
        For day As Integer = 1 To 7
            sql &= "INSERT INTO IV (DocDate, DebtorCode) VALUES ('2025-01-0" & day & " 00:00:00', '300-B001'); INSERT INTO IVDTL (DocKey, ItemCode, UOM, Qty, UnitPrice) VALUES ((SELECT MAX(DocKey) FROM IV), 'COKE', 'CTN', 1, " & (50 + day) & ");"
        Next
        sql &= "INSERT INTO IV (DocDate, DebtorCode) VALUES ('2025-02-01 00:00:00', '300-B001'); INSERT INTO IVDTL (DocKey, ItemCode, UOM, Qty, UnitPrice) VALUES ((SELECT MAX(DocKey) FROM IV), 'COKE', 'CTN', 1, 0), ((SELECT MAX(DocKey) FROM IV), 'COKE', 'CAN', 1, 2);"
        Using host As New GatewayHost(sql), client As FrameClient = host.Connect()
            Dim reply = client.Request(Of GetCustomerDetailRsp2)(Function_Enum.GetCustomerDetailWithPriceHistory, New GetCustomerDetailReq2 With {.AccNo = "300-B001"})
            ' The zero-priced CTN line is dropped. CTN keeps its five latest priced lines, 57 down
            ' to 53, and loses 52 and 51. CAN is counted separately.
            Assert.Equal({"CAN 2", "CTN 57", "CTN 56", "CTN 55", "CTN 54", "CTN 53"}, reply.PriceHistory.Select(Function(h) h.Uom & " " & h.UnitPrice.ToString("0")).ToArray())
        End Using
    End Sub

    ' ------------------------------------------------------------------ settings

    Private Const Settings As String = GatewayHost.SettingRow &
        "UPDATE Profile SET CompanyName = 'Gamma Trading', RegisterNo = 'R-9', Address4 = NULL, Logo = X'0102'; UPDATE Registry SET RegValue = 'T' WHERE RegName = 'InclusiveSalesGST';" &
        "UPDATE SalesFooter SET Caption = 'Less', Enable = 0; INSERT INTO TaxType VALUES ('SV', 8, 'F', 'S'); INSERT INTO Terms VALUES ('7 Days', 'Net 7 Days');" &
        "INSERT INTO PaymentMethod VALUES ('CARD', NULL); INSERT INTO Currency VALUES ('USD', '$', 4.5);"

    ''' <summary>The settings every settings job sends, as Settings wrote them (the JSON of 16 has the same names).</summary>
    Private Shared Sub AssertSettings(ByVal reply As GetSettingListRsp2)
        Assert.Equal("", reply.Message)
        ' InclusiveSalesGST 'T' arrives as Inclusive "True", and Footer Enable 0 arrives as
        ' "False".
        Assert.Equal({"True", "True", "Less", "False"}, {reply.GstSetting.MyGSTEnabled, reply.GstSetting.Inclusive, reply.Footer.Caption, reply.Footer.Enable})
        ' Address4 NULL arrives as an empty string, and the Logo blob X'0102' arrives as the bytes
        ' 1, 2.
        Assert.Equal({"Gamma Trading", "", "R-9"}, {reply.CompanyProfile.CompanyName, reply.CompanyProfile.Address4, reply.CompanyProfile.RegisterNo})
        Assert.Equal(New Byte() {1, 2}, reply.CompanyProfile.Logo)
        ' SR 6 T and ZR 0 F come from the book, and SV 8 F from the Settings rows.
        Assert.Equal({"SR 6 T", "SV 8 F", "ZR 0 F"}, reply.Tax.Select(Function(t) t.TaxType & " " & t.Percentage.ToString("0") & " " & t.IsDefault).OrderBy(Function(s) s).ToArray())
        Assert.Contains("7 Days Net 7 Days", reply.Term.Select(Function(t) t.DisplayTerm & " " & t.Terms))
        ' PaymentBy NULL becomes an empty string, hence the trailing space after CARD.
        Assert.Contains("CARD ", reply.PaymentMethod.Select(Function(p) p.PaymentMethod & " " & p.PaymentBy))
        ' AllowCashSales is False because EnableWithoutCashSales sets it so for D1.
        Assert.Equal({"False", "True"}, {reply.Permission.AllowCashSales, reply.Permission.AllowCreditSales})
    End Sub

    Private Shared Sub EnableWithoutCashSales(ByVal host As GatewayHost, ByVal client As FrameClient)
        Enable(host, client, "D1")
        ' AllowCSNegativeQty is set here as well, and only the permission variant checks it.
        host.Book.ExecuteNonQuery("update Z_License set AllowCashSales='false', AllowCSNegativeQty='true' where DeviceID='D1'")
    End Sub

    <Fact>
    Public Sub GetSettingSendsGstFooterProfileListsAndPermissions()
        Using host As New GatewayHost(Settings), client As FrameClient = host.Connect()
            EnableWithoutCashSales(host, client)
            AssertSettings(client.Request(Of GetSettingListRsp2)(Function_Enum.GetSetting, New GetSettingListReq With {.DeviceID = "D1"}))
        End Using
    End Sub

    <Fact>
    Public Sub GetSettingWithCurrencySendsCurrencies()
        Using host As New GatewayHost(Settings), client As FrameClient = host.Connect()
            EnableWithoutCashSales(host, client)
            Dim reply = client.Request(Of GetSettingListRsp2)(Function_Enum.GetSettingWithCurrency, New GetSettingListReq2 With {.DeviceID = "D1"})
            AssertSettings(reply)
            ' The currencies are MYR RM from the book plus the USD $ row that Settings inserts.
            Assert.Equal({"MYR RM", "USD $"}, reply.Currency.Select(Function(c) c.CurrencyCode & " " & c.CurrencySymbol).OrderBy(Function(s) s).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GetSettingWithPrintingSendsPrintingCopies()
        Using host As New GatewayHost(Settings), client As FrameClient = host.Connect()
            EnableWithoutCashSales(host, client)
            ' The copy counts are stored as text and arrive as integers. The NULL payment receipt
            ' count arrives as 1.
            host.Book.ExecuteNonQuery("Update Z_PrintingSetting set NoOfCopyTaxInvoice='2', NoOfCopyStockReturn='3', NoOfCopyPaymentReceipt=NULL, NoOfCopySalesOrder='5'")
            Dim reply = client.Request(Of GetSettingListRsp2)(Function_Enum.GetSettingWithPrinting, New GetSettingListReq2 With {.DeviceID = "D1"})
            AssertSettings(reply)
            ' The printing variant carries the two currencies as well.
            Assert.Equal(2, reply.Currency.Count)
            Assert.Equal({2, 3, 1, 5}, {reply.Printing.NoOfCopyTaxInvoice, reply.Printing.NoOfCopyStockReturn, reply.Printing.NoOfCopyPaymentReceipt, reply.Printing.NoOfCopySalesOrder})
        End Using
    End Sub

    <Fact>
    Public Sub GetSettingWithPermissionSendsEditPermissionsAndDefaultUnitPrice()
        Using host As New GatewayHost(Settings), client As FrameClient = host.Connect()
            EnableWithoutCashSales(host, client)
            ' AllowEditSalesOrder NULL arrives as True and 'false' as False. The changed sales
            ' order copy count shows that printing is part of this reply too.
            host.Book.ExecuteNonQuery("update Z_PrintingSetting set NoOfCopySalesOrder=4; update Z_PermissionSetting set AllowEditCashSales='false', AllowEditSalesOrder=NULL")
            Dim reply = client.Request(Of GetSettingListRsp2)(Function_Enum.GetSettingWithPermission, New GetSettingListReq2 With {.DeviceID = "D1"})
            AssertSettings(reply)
            ' Selling Price is the DefaultUnitPrice written by GatewayHost.SettingRow.
            Assert.Equal({"True", "Selling Price"}, {reply.Permission.AllowCSNegativeQty, reply.DefaultItemUnitPrice})
            Assert.Equal(4, reply.Printing.NoOfCopySalesOrder)
            Assert.Equal({False, True}, {reply.PermissionSetting.AllowEditCashSales, reply.PermissionSetting.AllowEditSalesOrder})
        End Using
    End Sub

    ' ------------------------------------------------------------------ licence

    <Fact>
    Public Sub DisabledOrUnknownDeviceIsAnsweredLicenseDisable()
        ' The host uses the default SettingRow. NEW is registered but never enabled, and NOBODY
        ' has no licence row at all.
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = "NEW"})
            For Each device As String In {"NEW", "NOBODY"}
                Dim items = client.Request(Of GetItemListRsp)(Function_Enum.GetItemList, New GetItemListReq With {.DeviceID = device})
                Dim customers = client.Request(Of GetCustomerListRsp)(Function_Enum.GetCustomerList, New GetCustomerListReq With {.DeviceID = device})
                Assert.Empty(items.ListDetails)
                Assert.Empty(customers.ListDetails)
                ' The plain GetSetting reply is read in its own shape and brings an empty company
                ' name.
                Dim setting = client.Request(Of GetSettingListRsp)(Function_Enum.GetSetting, New GetSettingListReq With {.DeviceID = device})
                Assert.Equal("", setting.CompanyProfile.CompanyName)
                Dim messages As New List(Of String) From {items.Message, customers.Message, setting.Message}
                For Each func As Integer In {Function_Enum.GetSettingWithCurrency, Function_Enum.GetSettingWithPrinting, Function_Enum.GetSettingWithPermission}
                    Dim reply = client.Request(Of GetSettingListRsp2)(func, New GetSettingListReq2 With {.DeviceID = device})
                    Assert.Empty(reply.Tax)
                    messages.Add(reply.Message)
                Next
                ' Every reply, for both devices, carries the text License Disable.
                Assert.All(messages, Sub(m) Assert.Equal("License Disable", m))
            Next
        End Using
    End Sub

End Class
