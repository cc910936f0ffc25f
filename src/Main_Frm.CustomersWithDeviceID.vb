' Compiled only when the AccountEdition symbol is defined, this part of Main_Frm turns a list of
' debtor account numbers into customer detail records for one device. A per-device row in
' Z_DownloadSetting decides whether each account is loaded through the AutoCount debtor data
' access plus an aging inquiry, or read straight from the Debtor table with aging left at zero.
' The same settings row then decides whether the outstanding balance is copied or zeroed. Any
' exception ends the loop, and the records built so far come back with one extra record carrying
' the error message.
#If AccountEdition Then
Imports BCE.AutoCount.Invoicing
Imports BCE.AutoCount.Invoicing.Sales.Invoice
Imports BCE.AutoCount.Invoicing.Sales.CreditNote
Imports BCE.AutoCount.Stock.StockItem
Imports BCE.AutoCount.Stock.StockGroup
Imports BCE.AutoCount.Stock.StockUOM
Imports BCE.AutoCount
Imports BCE.Data
Imports BCE.Utils
Imports System.IO
Imports System.IO.File
Imports Newtonsoft.Json

Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Xml.Serialization
Imports System.ServiceModel.Web
Imports System.Web
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns one GetCustomerDetailRsp2 per account number, in input order, when all succeed. On
    ''' failure, the caller must check Message: a non-empty Message marks the final entry as the
    ''' error record rather than a customer.
    ''' </summary>
    Private Function GetCustomersWithDeviceID(ByVal AccNo As List(Of String), ByVal str_DeviceID As String) As List(Of GetCustomerDetailRsp2)
        Dim str_ErrMsg As String = ""
        Dim str_ErrSource As String = ""
        Dim listCustomerDetail As New List(Of GetCustomerDetailRsp2)
        ' Aging buckets are declared outside the loop. When aging is skipped they are never
        ' assigned, so every record keeps 0 in all seven buckets.
        Dim dec_Aging0 As Decimal = 0.0
        Dim dec_Aging1 As Decimal = 0.0
        Dim dec_Aging2 As Decimal = 0.0
        Dim dec_Aging3 As Decimal = 0.0
        Dim dec_Aging4 As Decimal = 0.0
        Dim dec_Aging5 As Decimal = 0.0
        Dim dec_Aging6 As Decimal = 0.0

        ' Aging is skipped only when the device has a settings row with HasDownloadSetting on and
        ' both Aging and Outstanding off. A device with no settings row gets the full path.
        Dim bol_SkipAging As Boolean = False
        Dim dt_Temp As New DataTable

        str_ErrSource = "GetCustomersWithDeviceID"
        str_ErrMsg = "Download Customers"
        Lobj_Logger.LogEntry("", str_ErrSource, str_ErrMsg, System.Diagnostics.TraceEventType.Information)
        AddToList(str_ErrMsg)

        Try


            ' Only the first settings row is ever consulted; extra rows for the same device are
            ' ignored.
            Dim dt_settings As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_DownloadSetting where DeviceId='" & SQLString(str_DeviceID) & "'")
            If dt_settings.Rows.Count > 0 Then
                If dt_settings.Rows(0).Item("HasDownloadSetting") = True AndAlso dt_settings.Rows(0).Item("Aging") = False AndAlso dt_settings.Rows(0).Item("Outstanding") = False Then
                    bol_SkipAging = True
                End If
            End If

            ' If an account yields no row on either path, Rows(0) throws. The catch then returns
            ' the earlier records plus an error entry, and later accounts are not processed.
            For Each custAccountNo As String In AccNo
                dt_Temp = Nothing
                ' On the full path, a new data access object and a new aging manager are created
                ' for every account.
                If bol_SkipAging = False Then
                    Dim loca_DebtorDataAccess As BCE.AutoCount.ARAP.Debtor.DebtorDataAccess
                    loca_DebtorDataAccess = BCE.AutoCount.ARAP.Debtor.DebtorDataAccess.Create(Lobj_DBSetting)

                    Dim DebtorSearchCriteria As New BCE.AutoCount.ARAP.Debtor.DebtorSearchCriteria(Lobj_DBSetting)
                    DebtorSearchCriteria.AccNo = custAccountNo
                    ' The column list must include every column read into the record below; a
                    ' column left out here makes the later Item lookup throw.
                    dt_Temp = loca_DebtorDataAccess.LoadDebtorData({"AccNo", "Outstanding", "CompanyName", "CreditLimit", _
                                                                    "DebtorType", "DisplayTerm", "IsActive", "OverdueLimit", "SalesAgent", _
                                                                    "Phone1", "Phone2", "Fax1", "Fax2", "Address1", "Address2", "Address3", "Address4", _
                                                                    "DeliverAddr1", "DeliverAddr2", "DeliverAddr3", "DeliverAddr4", "Attention", "EmailAddress", "CurrencyCode"}, DebtorSearchCriteria)


                    ' Keeps only rows whose AccNo equals the requested one exactly. Walking
                    ' backwards keeps the remaining indexes valid while rows are removed.
                    For i As Integer = dt_Temp.Rows.Count - 1 To 0 Step -1
                        If dt_Temp.Rows(i).Item("AccNo") <> custAccountNo Then
                            dt_Temp.Rows.RemoveAt(i)
                        End If
                    Next
                    ' Commits the removals so the table holds only the kept rows before Rows(0) is
                    ' read.
                    dt_Temp.AcceptChanges()

                    Dim criteria As New BCE.AutoCount.ARAP.DebtorAging.DebtorAgingCriteria
                    criteria.DebtorFilter.ByOne(custAccountNo)
                    ' Buckets are computed as of the moment of the call, so two downloads on
                    ' different days can report different aging for the same invoices.
                    criteria.ReportDate = Now

                    Dim agingMgr As BCE.AutoCount.ARAP.DebtorAging.DebtorAging = BCE.AutoCount.ARAP.DebtorAging.DebtorAging.Create(Lobj_DBSetting)
                    Dim dt As DataTable = agingMgr.Inquire(criteria)
                    ' Only the first aging row is used, and Aging6AndOver fills the seventh
                    ' bucket. With no aging rows, all buckets are reset to 0 so a previous
                    ' account's values cannot carry over.
                    If dt.Rows.Count > 0 Then
                        dec_Aging0 = CDec(dt.Rows(0)("Aging0"))
                        dec_Aging1 = CDec(dt.Rows(0)("Aging1"))
                        dec_Aging2 = CDec(dt.Rows(0)("Aging2"))
                        dec_Aging3 = CDec(dt.Rows(0)("Aging3"))
                        dec_Aging4 = CDec(dt.Rows(0)("Aging4"))
                        dec_Aging5 = CDec(dt.Rows(0)("Aging5"))
                        dec_Aging6 = CDec(dt.Rows(0)("Aging6AndOver"))
                    Else
                        dec_Aging0 = 0.0
                        dec_Aging1 = 0.0
                        dec_Aging2 = 0.0
                        dec_Aging3 = 0.0
                        dec_Aging4 = 0.0
                        dec_Aging5 = 0.0
                        dec_Aging6 = 0.0
                    End If
                Else
                    ' The raw Debtor row is used here instead of LoadDebtorData; the fields read
                    ' below must exist under the same names in both sources.
                    dt_Temp = Lobj_DBSetting.GetDataTable("select * from Debtor where AccNo=N'" & SQLString(custAccountNo) & "'")
                End If


                Dim custDetailData As New GetCustomerDetailRsp2
                ' AccNo is copied without a null check, unlike the other fields, which fall back
                ' to "" or 0 when DBNull.
                custDetailData.AccNo = dt_Temp.Rows(0).Item("AccNo")
                custDetailData.CompanyName = IIf(IsDBNull(dt_Temp.Rows(0).Item("CompanyName")), "", dt_Temp.Rows(0).Item("CompanyName"))
                custDetailData.CustomerType = IIf(IsDBNull(dt_Temp.Rows(0).Item("DebtorType")), "", dt_Temp.Rows(0).Item("DebtorType"))
                custDetailData.CreditTerm = IIf(IsDBNull(dt_Temp.Rows(0).Item("DisplayTerm")), "", dt_Temp.Rows(0).Item("DisplayTerm"))
                custDetailData.Attention = IIf(IsDBNull(dt_Temp.Rows(0).Item("Attention")), "", dt_Temp.Rows(0).Item("Attention"))
                custDetailData.CreditLimit = IIf(IsDBNull(dt_Temp.Rows(0).Item("CreditLimit")), 0, dt_Temp.Rows(0).Item("CreditLimit"))
                custDetailData.OverdueLimit = IIf(IsDBNull(dt_Temp.Rows(0).Item("OverdueLimit")), 0, dt_Temp.Rows(0).Item("OverdueLimit"))
                custDetailData.SalesAgent = IIf(IsDBNull(dt_Temp.Rows(0).Item("SalesAgent")), "", dt_Temp.Rows(0).Item("SalesAgent"))
                custDetailData.Phone1 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Phone1")), "", dt_Temp.Rows(0).Item("Phone1"))
                custDetailData.Phone2 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Phone2")), "", dt_Temp.Rows(0).Item("Phone2"))
                custDetailData.Fax1 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Fax1")), "", dt_Temp.Rows(0).Item("Fax1"))
                custDetailData.Fax2 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Fax2")), "", dt_Temp.Rows(0).Item("Fax2"))
                custDetailData.Email = IIf(IsDBNull(dt_Temp.Rows(0).Item("EmailAddress")), "", dt_Temp.Rows(0).Item("EmailAddress"))
                ' A null Address1 becomes "", while null Address2 to 4 become a single space, and
                ' the parts are joined with spaces. For example, "A", null, "C", "D" gives "A   C
                ' D": the null part adds one extra space between its two separators.
                custDetailData.BillingAddress = IIf(IsDBNull(dt_Temp.Rows(0).Item("Address1")), "", dt_Temp.Rows(0).Item("Address1")) + " " + _
                                            IIf(IsDBNull(dt_Temp.Rows(0).Item("Address2")), " ", dt_Temp.Rows(0).Item("Address2")) + " " + _
                                            IIf(IsDBNull(dt_Temp.Rows(0).Item("Address3")), " ", dt_Temp.Rows(0).Item("Address3")) + " " + _
                                            IIf(IsDBNull(dt_Temp.Rows(0).Item("Address4")), " ", dt_Temp.Rows(0).Item("Address4"))
                custDetailData.BillingAddress1 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Address1")), "", dt_Temp.Rows(0).Item("Address1"))
                custDetailData.BillingAddress2 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Address2")), "", dt_Temp.Rows(0).Item("Address2"))
                custDetailData.BillingAddress3 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Address3")), "", dt_Temp.Rows(0).Item("Address3"))
                custDetailData.BillingAddress4 = IIf(IsDBNull(dt_Temp.Rows(0).Item("Address4")), "", dt_Temp.Rows(0).Item("Address4"))

                ' Every null delivery line becomes a space, so all four lines null gives seven
                ' spaces.
                custDetailData.DeliveryAddress = IIf(IsDBNull(dt_Temp.Rows(0).Item("DeliverAddr1")), " ", dt_Temp.Rows(0).Item("DeliverAddr1")) + " " + _
                                            IIf(IsDBNull(dt_Temp.Rows(0).Item("DeliverAddr2")), " ", dt_Temp.Rows(0).Item("DeliverAddr2")) + " " + _
                                            IIf(IsDBNull(dt_Temp.Rows(0).Item("DeliverAddr3")), " ", dt_Temp.Rows(0).Item("DeliverAddr3")) + " " + _
                                            IIf(IsDBNull(dt_Temp.Rows(0).Item("DeliverAddr4")), " ", dt_Temp.Rows(0).Item("DeliverAddr4"))
                custDetailData.IsActive = IIf(IsDBNull(dt_Temp.Rows(0).Item("IsActive")), "", dt_Temp.Rows(0).Item("IsActive"))
                ' With a settings row, Outstanding is copied only when HasDownloadSetting and
                ' Outstanding are both on, otherwise it is 0. With no settings row, it is always
                ' copied. The skip path always lands on 0 here, because skipping requires
                ' Outstanding off.
                If dt_settings.Rows.Count > 0 Then
                    If dt_settings.Rows(0).Item("HasDownloadSetting") = True AndAlso dt_settings.Rows(0).Item("OutStanding") = True Then
                        custDetailData.OutStanding = IIf(IsDBNull(dt_Temp.Rows(0).Item("OutStanding")), 0, dt_Temp.Rows(0).Item("OutStanding"))
                    Else
                        custDetailData.OutStanding = 0
                    End If
                Else
                    custDetailData.OutStanding = IIf(IsDBNull(dt_Temp.Rows(0).Item("OutStanding")), 0, dt_Temp.Rows(0).Item("OutStanding"))
                End If
                custDetailData.Aging0 = dec_Aging0
                custDetailData.Aging1 = dec_Aging1
                custDetailData.Aging2 = dec_Aging2
                custDetailData.Aging3 = dec_Aging3
                custDetailData.Aging4 = dec_Aging4
                custDetailData.Aging5 = dec_Aging5
                custDetailData.Aging6 = dec_Aging6
                ' An empty Message marks a normal customer record, as opposed to the error record
                ' built in the catch block.
                custDetailData.Message = ""
                custDetailData.CurrencyCode = IIf(IsDBNull(dt_Temp.Rows(0).Item("CurrencyCode")), "", dt_Temp.Rows(0).Item("CurrencyCode"))

                listCustomerDetail.Add(custDetailData)
            Next

            Return listCustomerDetail

        Catch ex As Exception
            ' The error record has only Message set; every other field keeps its default.
            Dim rtrn As New GetCustomerDetailRsp2
            str_ErrMsg = ex.Message
            AddToList(str_ErrMsg)
            Lobj_Logger.LogEntry("", str_ErrSource, str_ErrMsg, System.Diagnostics.TraceEventType.Error)
            Lobj_Logger.LogException("", str_ErrSource, ex)
            rtrn.Message = str_ErrMsg
            listCustomerDetail.Add(rtrn)
            ' The list still contains the records finished before the failure, with the error
            ' record appended last.
            Return listCustomerDetail
        End Try

    End Function

End Class
#End If
