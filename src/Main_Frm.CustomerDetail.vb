' Builds a customer summary for one account number from AutoCount debtor data and returns it as a
' GetCustomerDetailRsp. The debtor master row is loaded and narrowed to an exact account match,
' then a debtor aging inquiry dated at the moment of the call supplies seven aging buckets. The
' two results are merged into the response. Any exception is caught, logged and copied into the
' response's Message, so callers always get an object back and must check Message to tell success
' from failure.
Imports System.IO
Imports System.IO.File
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports BCE.AutoCount.Extensions
Imports Newtonsoft
Imports Newtonsoft.Json
Imports imTradePlusModel
Imports BCE.AutoCount.Common
Imports Newtonsoft.Json.Linq

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Str_AccNo is untyped, so it is bound late and compared and concatenated as whatever the
    ''' caller passes. An empty Message on return marks success.
    ''' </summary>
    Private Function GetCustomerDetail(ByVal Str_AccNo) As GetCustomerDetailRsp
        Dim Str_LogMsg As String = ""
        Dim Str_Source As String = ""
        Dim obj_GetCustomerDetailRsp As New GetCustomerDetailRsp
        ' The seven totals start at zero, so a debtor with no aging row reports zero in every
        ' bucket.
        Dim Total_Aging0 As Decimal = Decimal.Zero
        Dim Total_Aging1 As Decimal = Decimal.Zero
        Dim Total_Aging2 As Decimal = Decimal.Zero
        Dim Total_Aging3 As Decimal = Decimal.Zero
        Dim Total_Aging4 As Decimal = Decimal.Zero
        Dim Total_Aging5 As Decimal = Decimal.Zero
        Dim Total_Aging6 As Decimal = Decimal.Zero
        Try
            Str_Source = "GetCustomerDetail"
            Str_LogMsg = "Update Customer:" + Str_AccNo
            Lobj_Logger.LogEntry("", Str_Source, Str_LogMsg, TraceEventType.Information)

            AddToList(Str_LogMsg)

            Dim DebtorDataAccess As BCE.AutoCount.ARAP.Debtor.DebtorDataAccess = BCE.AutoCount.ARAP.Debtor.DebtorDataAccess.Create(Lobj_DBSetting)

            Dim DebtorCriteria As BCE.AutoCount.ARAP.Debtor.DebtorSearchCriteria = New BCE.AutoCount.ARAP.Debtor.DebtorSearchCriteria(Lobj_DBSetting)
            DebtorCriteria.AccNo = Str_AccNo
            ' The search criteria may return more than the exact account, so the table is filtered
            ' below before row 0 is read.
            Dim DebtorTable As DataTable = DebtorDataAccess.LoadDebtorData(New String() {"AccNo", "AccountGroup", "Outstanding", "CompanyName", "CreditLimit", "DebtorType", "DisplayTerm", "IsActive", "OverdueLimit", "RegisterNo", "SalesAgent", "TaxType", "Phone1", "Phone2", "Fax1", "Fax2", "Address1", "Address2", "Address3", "Address4", "DeliverAddr1", "DeliverAddr2", "DeliverAddr3", "DeliverAddr4", "Attention", "EmailAddress"}, DebtorCriteria)

            ' Walks backwards so that RemoveAt does not shift rows that are still to be checked.
            ' For example, with rows A, B, C and only C matching, index 1 and then index 0 are
            ' removed without skipping any row.
            For i As Integer = DebtorTable.Rows.Count - 1 To 0 Step -1
                If DebtorTable.Rows(i).Item("AccNo") <> Str_AccNo Then
                    DebtorTable.Rows.RemoveAt(i)
                End If
            Next
            ' Commits the removals so the table holds only the exact-match rows as unchanged rows.
            DebtorTable.AcceptChanges()

            Dim DebtorAgingCriteria As New BCE.AutoCount.ARAP.DebtorAging.DebtorAgingCriteria
            DebtorAgingCriteria.DebtorFilter.ByOne(Str_AccNo)
            ' Aging buckets are measured against the current date and time, so the same debtor can
            ' land in different buckets on different days.
            DebtorAgingCriteria.ReportDate = Date.Now

            Dim DebtorAging As BCE.AutoCount.ARAP.DebtorAging.DebtorAging = BCE.AutoCount.ARAP.DebtorAging.DebtorAging.Create(Lobj_DBSetting)

            Dim DebtorAgingTable As DataTable = DebtorAging.Inquire(DebtorAgingCriteria)
            ' Only the first aging row is read, since the filter targets one debtor.
            If DebtorAgingTable.Rows.Count > 0 Then
                Total_Aging0 = DebtorAgingTable.Rows(0).Item("Aging0")
                Total_Aging1 = DebtorAgingTable.Rows(0).Item("Aging1")
                Total_Aging2 = DebtorAgingTable.Rows(0).Item("Aging2")
                Total_Aging3 = DebtorAgingTable.Rows(0).Item("Aging3")
                Total_Aging4 = DebtorAgingTable.Rows(0).Item("Aging4")
                Total_Aging5 = DebtorAgingTable.Rows(0).Item("Aging5")
                ' The last source bucket covers aging 6 and over and is stored in Aging6.
                Total_Aging6 = DebtorAgingTable.Rows(0).Item("Aging6AndOver")
            Else
                Total_Aging0 = Decimal.Zero
                Total_Aging1 = Decimal.Zero
                Total_Aging2 = Decimal.Zero
                Total_Aging3 = Decimal.Zero
                Total_Aging4 = Decimal.Zero
                Total_Aging5 = Decimal.Zero
                Total_Aging6 = Decimal.Zero
            End If
            ' If no debtor row survived the filter, Rows(0) throws. The catch block then records
            ' the error and the aging fields stay unset.
            obj_GetCustomerDetailRsp.AccNo = DebtorTable.Rows(0).Item("AccNo")
            ' IIf evaluates both branches, which is harmless here because reading a DBNull item
            ' does not throw. Null text fields become an empty string and null amounts become 0.
            obj_GetCustomerDetailRsp.CompanyName = IIf(IsDBNull(DebtorTable.Rows(0).Item("CompanyName")), "", DebtorTable.Rows(0).Item("CompanyName"))
            obj_GetCustomerDetailRsp.CustomerType = IIf(IsDBNull(DebtorTable.Rows(0).Item("DebtorType")), "", DebtorTable.Rows(0).Item("DebtorType"))
            obj_GetCustomerDetailRsp.CreditTerm = IIf(IsDBNull(DebtorTable.Rows(0).Item("DisplayTerm")), "", DebtorTable.Rows(0).Item("DisplayTerm"))
            obj_GetCustomerDetailRsp.Attention = IIf(IsDBNull(DebtorTable.Rows(0).Item("Attention")), "", DebtorTable.Rows(0).Item("Attention"))
            obj_GetCustomerDetailRsp.CreditLimit = IIf(IsDBNull(DebtorTable.Rows(0).Item("CreditLimit")), 0, DebtorTable.Rows(0).Item("CreditLimit"))
            obj_GetCustomerDetailRsp.OverdueLimit = IIf(IsDBNull(DebtorTable.Rows(0).Item("OverdueLimit")), 0, DebtorTable.Rows(0).Item("OverdueLimit"))
            obj_GetCustomerDetailRsp.SalesAgent = IIf(IsDBNull(DebtorTable.Rows(0).Item("SalesAgent")), "", DebtorTable.Rows(0).Item("SalesAgent"))
            obj_GetCustomerDetailRsp.Phone1 = IIf(IsDBNull(DebtorTable.Rows(0).Item("Phone1")), "", DebtorTable.Rows(0).Item("Phone1"))
            obj_GetCustomerDetailRsp.Phone2 = IIf(IsDBNull(DebtorTable.Rows(0).Item("Phone2")), "", DebtorTable.Rows(0).Item("Phone2"))
            obj_GetCustomerDetailRsp.Fax1 = IIf(IsDBNull(DebtorTable.Rows(0).Item("Fax1")), "", DebtorTable.Rows(0).Item("Fax1"))
            obj_GetCustomerDetailRsp.Fax2 = IIf(IsDBNull(DebtorTable.Rows(0).Item("Fax2")), "", DebtorTable.Rows(0).Item("Fax2"))
            obj_GetCustomerDetailRsp.Email = IIf(IsDBNull(DebtorTable.Rows(0).Item("EmailAddress")), "", DebtorTable.Rows(0).Item("EmailAddress"))
            ' The four lines are joined with single spaces, but a null Address1 gives "" while a
            ' null Address2 to Address4 gives " ". So Address1 "A" with the other three null
            ' yields "A" followed by six spaces.
            obj_GetCustomerDetailRsp.BillingAddress = IIf(IsDBNull(DebtorTable.Rows(0).Item("Address1")), "", DebtorTable.Rows(0).Item("Address1")) + " " + IIf(IsDBNull(DebtorTable.Rows(0).Item("Address2")), " ", DebtorTable.Rows(0).Item("Address2")) + " " + IIf(IsDBNull(DebtorTable.Rows(0).Item("Address3")), " ", DebtorTable.Rows(0).Item("Address3")) + " " + IIf(IsDBNull(DebtorTable.Rows(0).Item("Address4")), " ", DebtorTable.Rows(0).Item("Address4"))
            ' Unlike the billing address, a null first delivery line also contributes a space.
            obj_GetCustomerDetailRsp.DeliveryAddress = IIf(IsDBNull(DebtorTable.Rows(0).Item("DeliverAddr1")), " ", DebtorTable.Rows(0).Item("DeliverAddr1")) + " " + IIf(IsDBNull(DebtorTable.Rows(0).Item("DeliverAddr2")), " ", DebtorTable.Rows(0).Item("DeliverAddr2")) + " " + IIf(IsDBNull(DebtorTable.Rows(0).Item("DeliverAddr3")), " ", DebtorTable.Rows(0).Item("DeliverAddr3")) + " " + IIf(IsDBNull(DebtorTable.Rows(0).Item("DeliverAddr4")), " ", DebtorTable.Rows(0).Item("DeliverAddr4"))
            obj_GetCustomerDetailRsp.IsActive = IIf(IsDBNull(DebtorTable.Rows(0).Item("IsActive")), "", DebtorTable.Rows(0).Item("IsActive"))
            ' Reads "OutStanding" although "Outstanding" was requested. DataTable column lookup
            ' ignores case here, so the same column is found.
            obj_GetCustomerDetailRsp.OutStanding = IIf(IsDBNull(DebtorTable.Rows(0).Item("OutStanding")), "", DebtorTable.Rows(0).Item("OutStanding"))


            obj_GetCustomerDetailRsp.Aging0 = Total_Aging0
            obj_GetCustomerDetailRsp.Aging1 = Total_Aging1
            obj_GetCustomerDetailRsp.Aging2 = Total_Aging2
            obj_GetCustomerDetailRsp.Aging3 = Total_Aging3
            obj_GetCustomerDetailRsp.Aging4 = Total_Aging4
            obj_GetCustomerDetailRsp.Aging5 = Total_Aging5
            obj_GetCustomerDetailRsp.Aging6 = Total_Aging6
            ' An empty message signals success to the caller.
            obj_GetCustomerDetailRsp.Message = ""
        Catch ex As Exception
            Str_LogMsg = ex.Message
            AddToList(Str_LogMsg)
            Lobj_Logger.LogEntry("", Str_Source, Str_LogMsg, TraceEventType.[Error])
            Lobj_Logger.LogException("", Str_Source, ex)
            ' The response keeps every field assigned before the failure, and Message carries the
            ' exception text.
            obj_GetCustomerDetailRsp.Message = Str_LogMsg
        End Try

        Return obj_GetCustomerDetailRsp
    End Function
End Class
