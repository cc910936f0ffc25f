' Builds a customer detail response for one debtor account by reading the debtor record, its
' currency code, its aging buckets as of the current moment and its selling price history, then
' copying them into a GetCustomerDetailRsp2. All work runs inside one Try block that uses the
' form's Lobj_DBSetting connection and Lobj_Logger. Any exception is logged, shown through
' AddToList and written to the response's Message. The caller therefore always gets an object
' back, which may be only partly filled if a later step failed.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Json
Imports System.Net.Sockets
Imports System.ServiceModel
Imports System.ServiceModel.Description

Imports System.ServiceModel.Channels

Imports BCE.Application
Imports System.Drawing.Imaging

Imports System.Data.SqlClient

Imports BCE.AutoCount.MainEntry
Imports BCE.AutoCount


Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the response for str_AccNo; an empty Message means every step finished, otherwise it
    ''' holds the exception text.
    ''' </summary>
    Public Function GetCustomerDetailWithPriceHistory(str_AccNo As String) As GetCustomerDetailRsp2

        Dim GetCustomerDetailRsp As New GetCustomerDetailRsp2
        Dim ErrorMsg As String = ""
        Dim MethodName As String = ""

        ' Aging bucket totals start at zero and stay zero when the aging inquiry returns no row.
        Dim Total0 As Decimal = 0.0
        Dim Total1 As Decimal = 0.0
        Dim Total2 As Decimal = 0.0
        Dim Total3 As Decimal = 0.0
        Dim Total4 As Decimal = 0.0
        Dim Total5 As Decimal = 0.0
        'Total with Over 6 Month
        Dim Total6AndOver As Decimal = 0.0


        Try

            ' MethodName is set first so the Catch block logs under the same name as the entry
            ' log.
            MethodName = "GetCustomerDetail"
            ErrorMsg = "Update Customer:" & str_AccNo

            Lobj_Logger.LogEntry("", MethodName, ErrorMsg, TraceEventType.Information)
            AddToList(ErrorMsg)

            Dim dDebtor As BCE.AutoCount.ARAP.Debtor.DebtorDataAccess = BCE.AutoCount.ARAP.Debtor.DebtorDataAccess.Create(Lobj_DBSetting)
            Dim DebtorCriteria As New BCE.AutoCount.ARAP.Debtor.DebtorSearchCriteria(Lobj_DBSetting)
            DebtorCriteria.AccNo = str_AccNo

            ' Loads only the listed debtor columns; the later field mapping reads these names, so
            ' a column dropped here would fail at its Item lookup.
            Dim dtDebtor As DataTable = dDebtor.LoadDebtorData(New String() {"AccNo", "AccountGroup", "Outstanding", "CompanyName", "CreditLimit", "DebtorType", "DisplayTerm", "IsActive", "OverdueLimit", "RegisterNo", "SalesAgent", "TaxType", "Phone1", "Phone2", "Fax1", "Fax2", "Address1", "Address2", "Address3", "Address4", "DeliverAddr1", "DeliverAddr2", "DeliverAddr3", "DeliverAddr4", "Attention", "EmailAddress"}, DebtorCriteria)

            ' Keeps only rows whose AccNo equals str_AccNo exactly. It walks from the last index
            ' down so RemoveAt never shifts a row that has not been checked yet. For rows [X, A,
            ' Y] with A matching, it removes index 2 and then index 0, leaving [A].
            Dim j As Integer = dtDebtor.Rows.Count - 1
            While j >= 0
                If dtDebtor.Rows(j).Item("AccNo") <> str_AccNo Then
                    dtDebtor.Rows.RemoveAt(j)
                End If
                j -= 1
            End While

            ' Commits the table's pending changes after the removals.
            dtDebtor.AcceptChanges()

            Dim dtCurrency As DataTable = Lobj_DBSetting.GetDataTable("SELECT CurrencyCode,AccNo FROM [Debtor]where AccNo=N'" & SQLString((str_AccNo)) & "'", False)

            ' Aging is computed for this one debtor with today's date as the report date, and only
            ' the first returned row is used.
            Dim DebtorAgingCriteria As New BCE.AutoCount.ARAP.DebtorAging.DebtorAgingCriteria
            DebtorAgingCriteria.DebtorFilter.ByOne(str_AccNo)
            DebtorAgingCriteria.ReportDate = Date.Now
            Dim debtorAging As BCE.AutoCount.ARAP.DebtorAging.DebtorAging = BCE.AutoCount.ARAP.DebtorAging.DebtorAging.Create(Lobj_DBSetting)

            Dim dt_Aging As DataTable = debtorAging.Inquire(DebtorAgingCriteria)

            If dt_Aging.Rows.Count > 0 Then
                Total0 = CDec(dt_Aging.Rows(0).Item("Aging0"))
                Total1 = CDec(dt_Aging.Rows(0).Item("Aging1"))
                Total2 = CDec(dt_Aging.Rows(0).Item("Aging2"))
                Total3 = CDec(dt_Aging.Rows(0).Item("Aging3"))
                Total4 = CDec(dt_Aging.Rows(0).Item("Aging4"))
                Total5 = CDec(dt_Aging.Rows(0).Item("Aging5"))
                Total6AndOver = CDec(dt_Aging.Rows(0).Item("Aging6AndOver"))
            Else
                Total0 = 0.0
                Total1 = 0.0
                Total2 = 0.0
                Total3 = 0.0
                Total4 = 0.0
                Total5 = 0.0
                Total6AndOver = 0.0
            End If


            ' Reads row 0 with no count check; if the filter above left no rows, this throws and
            ' the Catch block returns a response carrying only the error message.
            GetCustomerDetailRsp.AccNo = dtDebtor.Rows(0).Item("AccNo")
            ' IIf evaluates both branches, so each column is read twice; DBNull becomes "" for
            ' text fields and 0 for numeric limits.
            GetCustomerDetailRsp.CompanyName = IIf(IsDBNull(dtDebtor.Rows(0).Item("CompanyName")) = True, "", dtDebtor.Rows(0).Item("CompanyName"))
            GetCustomerDetailRsp.CustomerType = IIf(IsDBNull(dtDebtor.Rows(0).Item("DebtorType")) = True, "", dtDebtor.Rows(0).Item("DebtorType"))
            GetCustomerDetailRsp.CreditTerm = IIf(IsDBNull(dtDebtor.Rows(0).Item("DisplayTerm")) = True, "", dtDebtor.Rows(0).Item("DisplayTerm"))
            GetCustomerDetailRsp.Attention = IIf(IsDBNull(dtDebtor.Rows(0).Item("Attention")) = True, "", dtDebtor.Rows(0).Item("Attention"))

            GetCustomerDetailRsp.CreditLimit = IIf(IsDBNull(dtDebtor.Rows(0).Item("CreditLimit")) = True, 0, dtDebtor.Rows(0).Item("CreditLimit"))
            GetCustomerDetailRsp.OverdueLimit = IIf(IsDBNull(dtDebtor.Rows(0).Item("OverdueLimit")) = True, 0, dtDebtor.Rows(0).Item("OverdueLimit"))
            GetCustomerDetailRsp.SalesAgent = IIf(IsDBNull(dtDebtor.Rows(0).Item("SalesAgent")) = True, "", dtDebtor.Rows(0).Item("SalesAgent"))


            GetCustomerDetailRsp.Phone1 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Phone1")) = True, "", dtDebtor.Rows(0).Item("Phone1"))
            GetCustomerDetailRsp.Phone2 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Phone2")) = True, "", dtDebtor.Rows(0).Item("Phone2"))
            GetCustomerDetailRsp.Fax1 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Fax1")) = True, "", dtDebtor.Rows(0).Item("Fax1"))
            GetCustomerDetailRsp.Fax2 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Fax2")) = True, "", dtDebtor.Rows(0).Item("Fax2"))
            GetCustomerDetailRsp.Email = IIf(IsDBNull(dtDebtor.Rows(0).Item("EmailAddress")) = True, "", dtDebtor.Rows(0).Item("EmailAddress"))

            GetCustomerDetailRsp.BillingAddress = IIf(IsDBNull(dtDebtor.Rows(0).Item("Address1")) = True, "", dtDebtor.Rows(0).Item("Address1")) & " " & _
                                                   IIf(IsDBNull(dtDebtor.Rows(0).Item("Address2")) = True, " ", dtDebtor.Rows(0).Item("Address2")) & " " & _
                                                   IIf(IsDBNull(dtDebtor.Rows(0).Item("Address3")) = True, " ", dtDebtor.Rows(0).Item("Address3")) & " " & _
                                                   IIf(IsDBNull(dtDebtor.Rows(0).Item("Address4")) = True, " ", dtDebtor.Rows(0).Item("Address4"))

            ' The separate billing lines map DBNull to "", unlike the joined address above.
            GetCustomerDetailRsp.BillingAddress1 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Address1")) = True, "", dtDebtor.Rows(0).Item("Address1"))
            GetCustomerDetailRsp.BillingAddress2 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Address2")) = True, "", dtDebtor.Rows(0).Item("Address2"))
            GetCustomerDetailRsp.BillingAddress3 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Address3")) = True, "", dtDebtor.Rows(0).Item("Address3"))
            GetCustomerDetailRsp.BillingAddress4 = IIf(IsDBNull(dtDebtor.Rows(0).Item("Address4")) = True, "", dtDebtor.Rows(0).Item("Address4"))


            ' Every null delivery line becomes " ", so a debtor with no delivery address gets
            ' seven spaces here.
            GetCustomerDetailRsp.DeliveryAddress = IIf(IsDBNull(dtDebtor.Rows(0).Item("DeliverAddr1")) = True, " ", dtDebtor.Rows(0).Item("DeliverAddr1")) & " " & _
                                                   IIf(IsDBNull(dtDebtor.Rows(0).Item("DeliverAddr2")) = True, " ", dtDebtor.Rows(0).Item("DeliverAddr2")) & " " & _
                                                   IIf(IsDBNull(dtDebtor.Rows(0).Item("DeliverAddr3")) = True, " ", dtDebtor.Rows(0).Item("DeliverAddr3")) & " " & _
                                                   IIf(IsDBNull(dtDebtor.Rows(0).Item("DeliverAddr4")) = True, " ", dtDebtor.Rows(0).Item("DeliverAddr4"))

            ' IsActive and Outstanding also fall back to "" on DBNull.
            GetCustomerDetailRsp.IsActive = IIf(IsDBNull(dtDebtor.Rows(0).Item("IsActive")) = True, "", dtDebtor.Rows(0).Item("IsActive"))
            GetCustomerDetailRsp.OutStanding = IIf(IsDBNull(dtDebtor.Rows(0).Item("OutStanding")) = True, "", dtDebtor.Rows(0).Item("OutStanding"))
            GetCustomerDetailRsp.Aging0 = Total0
            GetCustomerDetailRsp.Aging1 = Total1
            GetCustomerDetailRsp.Aging2 = Total2
            GetCustomerDetailRsp.Aging3 = Total3
            GetCustomerDetailRsp.Aging4 = Total4
            GetCustomerDetailRsp.Aging5 = Total5
            GetCustomerDetailRsp.Aging6 = Total6AndOver
            ' Cleared here on success; the Catch block overwrites it when any step throws.
            GetCustomerDetailRsp.Message = ""
            GetCustomerDetailRsp.CurrencyCode = IIf(IsDBNull(dtCurrency.Rows(0).Item("CurrencyCode")) = True, "", dtCurrency.Rows(0).Item("CurrencyCode"))

            ' Price history comes from the Zv_IVDtl_Top5 view for this debtor. It is sorted by
            ' item code, then UOM, then newest DocDate first, so each item and UOM group lists its
            ' latest sale first.
            Dim dtPriceHistory As DataTable = Lobj_DBSetting.GetDataTable("select * from Zv_IVDtl_Top5 where Debtorcode=N'" & SQLString(str_AccNo) & "' order by Debtorcode,itemcode,uom,DocDate desc", False)
            ' Each view row becomes one history entry, and DBNull fields fall back to "" or 0.
            For Each row As DataRow In dtPriceHistory.Rows
                Dim GetPriceHistoryRsp As New GetCustomerDetailRsp2.GetSellingPriceHistoryRsp

                GetPriceHistoryRsp.DocDate = IIf(IsDBNull(row("DocDate")) = True, "", row("DocDate"))

                GetPriceHistoryRsp.AccNo = IIf(IsDBNull(row("DebtorCode")) = True, "", row("DebtorCode"))

                GetPriceHistoryRsp.ItemCode = IIf(IsDBNull(row("ItemCode")) = True, "", row("ItemCode"))
                GetPriceHistoryRsp.UnitPrice = IIf(IsDBNull(row("UnitPrice")) = True, 0, row("UnitPrice"))
                GetPriceHistoryRsp.Uom = IIf(IsDBNull(row("UOM")) = True, "", row("UOM"))
                GetPriceHistoryRsp.Qty = IIf(IsDBNull(row("Qty")) = True, 0, row("Qty"))

                ' Entries are appended in query order, so the response keeps the grouping and date
                ' ordering from the SQL.
                GetCustomerDetailRsp.PriceHistory.Add(GetPriceHistoryRsp)
            Next


        Catch ex As Exception
            ' The exception message is both shown and logged, and the full exception is logged
            ' separately for its details.
            ErrorMsg = ex.Message
            AddToList(ErrorMsg)
            Lobj_Logger.LogEntry("", MethodName, ErrorMsg, TraceEventType.Error)
            Lobj_Logger.LogException("", MethodName, ex)

            GetCustomerDetailRsp.Message = ErrorMsg

        End Try

        ' Returned from outside the Try, so the caller gets the response whether or not an
        ' exception occurred.
        Return GetCustomerDetailRsp
    End Function


End Class
