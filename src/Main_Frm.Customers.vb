' Builds customer detail records for a list of account numbers by reading each debtor's master
' fields and aging buckets through the AutoCount debtor APIs, using the form's shared
' Lobj_DBSetting. Each account goes through the same steps: load its debtor rows, keep only the
' exact account match, run an aging inquiry dated now, then copy the fields into a
' GetCustomerDetailRsp with DBNull replaced by empty text or zero. Progress and errors go both to
' Lobj_Logger and to AddToList. Because one Try surrounds the whole loop, the first failure ends
' processing and adds a single record that holds only the error message.
Imports System.Data.SqlClient
Imports BCE.AutoCount.Authentication
Imports BCE.AutoCount.CommonReport
Imports imSalesAssistPro.Gateway.AutoCount
Imports System.ServiceModel
Imports System.Threading.Thread
Imports imSalesAssistPro.Gateway.AutoCount.coreSetting
Imports BCE.AutoCount.XtraReport
Imports BCE.Jasper
Imports System.IO
Imports System.IO.StringWriter


Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

    Private Function GetCustomers(AccNo As List(Of String)) As List(Of GetCustomerDetailRsp)
        Dim LstrMessage As String = ""
        Dim LstrModule As String = ""
        Dim Lobj_Return As New List(Of GetCustomerDetailRsp)

        ' These seven locals are declared outside the loop, but both branches of the aging check
        ' assign all of them, so no bucket value carries over from one account to the next.
        Dim LDecimal_Aging0 As Decimal = Nothing
        Dim LDecimal_Aging1 As Decimal = Nothing
        Dim LDecimal_Aging2 As Decimal = Nothing
        Dim LDecimal_Aging3 As Decimal = Nothing
        Dim LDecimal_Aging4 As Decimal = Nothing
        Dim LDecimal_Aging5 As Decimal = Nothing
        Dim LDecimal_Aging6 As Decimal = Nothing


        LstrModule = "GetCustomers"
        LstrMessage = "Download Customers"
        Lobj_Logger.LogEntry("", LstrModule, LstrMessage, TraceEventType.Information)

        AddToList(LstrMessage)

        Try
            For Each Lstr_AccNo As String In AccNo


                Dim Lobj_DTCustomer As DataTable
                ' A new data access object and search criteria are created for each account, with
                ' the criteria narrowed to the current AccNo.
                Dim Lobj_CustomerDataAccess As BCE.AutoCount.ARAP.Debtor.DebtorDataAccess = BCE.AutoCount.ARAP.Debtor.DebtorDataAccess.Create(Lobj_DBSetting)
                Dim Lobj_DebtorSearchCriteria As New BCE.AutoCount.ARAP.Debtor.DebtorSearchCriteria(Lobj_DBSetting)
                Lobj_DebtorSearchCriteria.AccNo = Lstr_AccNo
                ' Only these columns are loaded, and the copying code below reads each of them by
                ' name, so a column dropped from this list makes that later read throw and ends
                ' the whole loop through the Catch.
                Lobj_DTCustomer = Lobj_CustomerDataAccess.LoadDebtorData( _
                                    New String() {"AccNo", "Outstanding", "CompanyName", _
                                                    "CreditLimit", "DebtorType", "DisplayTerm", _
                                                    "IsActive", "OverdueLimit", "SalesAgent", _
                                                    "Phone1", "Phone2", "Fax1", "Fax2", _
                                                    "Address1", "Address2", "Address3", "Address4", _
                                                    "DeliverAddr1", "DeliverAddr2", "DeliverAddr3", "DeliverAddr4", "Attention", "EmailAddress"}, Lobj_DebtorSearchCriteria)

                'Bug when sql return multiple records...
                For LintI_loop As Integer = Lobj_DTCustomer.Rows.Count - 1 To 0 Step -1
                    ' The loop runs from the last index down because RemoveAt shifts later rows
                    ' up; with 3 rows it visits indices 2, 1 and 0 and skips none. If no row
                    ' matches, Rows(0) below throws, and the Catch handles it.
                    If Lobj_DTCustomer.Rows(LintI_loop).Item("AccNo") <> Lstr_AccNo Then
                        Lobj_DTCustomer.Rows.RemoveAt(LintI_loop)
                    End If
                Next
                ' Commits the removals so the remaining rows are left in the Unchanged state.
                Lobj_DTCustomer.AcceptChanges()

                Dim Lobj_DebtorAgingCriteria As New BCE.AutoCount.ARAP.DebtorAging.DebtorAgingCriteria()
                Dim Lobj_DebtorAging As BCE.AutoCount.ARAP.DebtorAging.DebtorAging
                Dim Lobj_AgingTable As DataTable

                ' The aging inquiry is limited to this one debtor and dated at the current moment,
                ' so the bucket values depend on when the method runs.
                Lobj_DebtorAgingCriteria.DebtorFilter.ByOne(Lstr_AccNo)
                Lobj_DebtorAgingCriteria.ReportDate = DateTime.Now
                Lobj_DebtorAging = BCE.AutoCount.ARAP.DebtorAging.DebtorAging.Create(Lobj_DBSetting)
                Lobj_AgingTable = Lobj_DebtorAging.Inquire(Lobj_DebtorAgingCriteria)

                ' Only the first row of the aging result is used; an empty result sets every
                ' bucket to zero.
                If Lobj_AgingTable.Rows.Count > 0 Then
                    LDecimal_Aging0 = Lobj_AgingTable.Rows(0)("Aging0")
                    LDecimal_Aging1 = Lobj_AgingTable.Rows(0)("Aging1")
                    LDecimal_Aging2 = Lobj_AgingTable.Rows(0)("Aging2")
                    LDecimal_Aging3 = Lobj_AgingTable.Rows(0)("Aging3")
                    LDecimal_Aging4 = Lobj_AgingTable.Rows(0)("Aging4")
                    LDecimal_Aging5 = Lobj_AgingTable.Rows(0)("Aging5")
                    ' The last bucket comes from the combined "Aging6AndOver" column.
                    LDecimal_Aging6 = Lobj_AgingTable.Rows(0)("Aging6AndOver")
                Else
                    LDecimal_Aging0 = 0
                    LDecimal_Aging1 = 0
                    LDecimal_Aging2 = 0
                    LDecimal_Aging3 = 0
                    LDecimal_Aging4 = 0
                    LDecimal_Aging5 = 0
                    LDecimal_Aging6 = 0
                End If


                Dim LObj_Return_Customer As New GetCustomerDetailRsp
                ' AccNo is read without a DBNull check; the other text fields fall back to "", and
                ' the numeric limits fall back to 0.
                LObj_Return_Customer.AccNo = Lobj_DTCustomer.Rows(0)("AccNo")
                LObj_Return_Customer.CompanyName = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("CompanyName")), "", Lobj_DTCustomer.Rows(0)("CompanyName"))

                LObj_Return_Customer.CustomerType = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("DebtorType")), "", Lobj_DTCustomer.Rows(0)("DebtorType"))
                LObj_Return_Customer.CreditTerm = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("DisplayTerm")), "", Lobj_DTCustomer.Rows(0)("DisplayTerm"))
                LObj_Return_Customer.Attention = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Attention")), "", Lobj_DTCustomer.Rows(0)("Attention"))

                LObj_Return_Customer.CreditLimit = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("CreditLimit")), 0, Lobj_DTCustomer.Rows(0)("CreditLimit"))
                LObj_Return_Customer.OverdueLimit = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("OverdueLimit")), 0, Lobj_DTCustomer.Rows(0)("OverdueLimit"))

                LObj_Return_Customer.SalesAgent = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("SalesAgent")), "", Lobj_DTCustomer.Rows(0)("SalesAgent"))
                LObj_Return_Customer.Phone1 = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Phone1")), "", Lobj_DTCustomer.Rows(0)("Phone1"))
                LObj_Return_Customer.Phone2 = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Phone2")), "", Lobj_DTCustomer.Rows(0)("Phone2"))
                LObj_Return_Customer.Fax1 = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Fax1")), "", Lobj_DTCustomer.Rows(0)("Fax1"))
                LObj_Return_Customer.Fax2 = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Fax2")), "", Lobj_DTCustomer.Rows(0)("Fax2"))
                LObj_Return_Customer.Email = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("EmailAddress")), "", Lobj_DTCustomer.Rows(0)("EmailAddress"))

                ' A null Address1 becomes "" but null Address2 to Address4 become " ", and the
                ' parts are joined with spaces. For example, Address1 "A" with the rest null gives
                ' "A" followed by six spaces.
                LObj_Return_Customer.BillingAddress = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Address1")), "", Lobj_DTCustomer.Rows(0)("Address1")) + " " + _
                                                        IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Address2")), " ", Lobj_DTCustomer.Rows(0)("Address2")) + " " + _
                                                        IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Address3")), " ", Lobj_DTCustomer.Rows(0)("Address3")) + " " + _
                                                        IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("Address4")), " ", Lobj_DTCustomer.Rows(0)("Address4"))
                ' Here a null DeliverAddr1 also becomes " ", so a delivery address with all four
                ' parts null is seven spaces.
                LObj_Return_Customer.DeliveryAddress = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("DeliverAddr1")), " ", Lobj_DTCustomer.Rows(0)("DeliverAddr1")) + " " + _
                                                        IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("DeliverAddr2")), " ", Lobj_DTCustomer.Rows(0)("DeliverAddr2")) + " " + _
                                                        IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("DeliverAddr3")), " ", Lobj_DTCustomer.Rows(0)("DeliverAddr3")) + " " + _
                                                        IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("DeliverAddr4")), " ", Lobj_DTCustomer.Rows(0)("DeliverAddr4"))

                LObj_Return_Customer.IsActive = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("IsActive")), "", Lobj_DTCustomer.Rows(0)("IsActive"))
                ' The key "OutStanding" differs only in case from the requested "Outstanding"
                ' column, and DataTable name lookup falls back to a case-insensitive match.
                LObj_Return_Customer.OutStanding = IIf(IsDBNull(Lobj_DTCustomer.Rows(0)("OutStanding")), 0, Lobj_DTCustomer.Rows(0)("OutStanding"))


                LObj_Return_Customer.Aging0 = LDecimal_Aging0
                LObj_Return_Customer.Aging1 = LDecimal_Aging1
                LObj_Return_Customer.Aging2 = LDecimal_Aging2
                LObj_Return_Customer.Aging3 = LDecimal_Aging3
                LObj_Return_Customer.Aging4 = LDecimal_Aging4
                LObj_Return_Customer.Aging5 = LDecimal_Aging5
                LObj_Return_Customer.Aging6 = LDecimal_Aging6

                ' An empty Message marks a successful record, which lets callers tell it apart
                ' from the error record built in the Catch.
                LObj_Return_Customer.Message = ""

                Lobj_Return.Add(LObj_Return_Customer)

            Next


        Catch ex As Exception
            ' Records added before the failure stay in the list. This record, with only Message
            ' set, is appended after them, and any accounts not yet processed are left out.
            Dim LObj_Return_Customer As New GetCustomerDetailRsp
            LstrMessage = ex.Message
            AddToList(LstrMessage)
            Lobj_Logger.LogEntry("", LstrModule, LstrMessage, TraceEventType.Error)
            Lobj_Logger.LogException("", LstrModule, ex)

            LObj_Return_Customer.Message = LstrMessage
            Lobj_Return.Add(LObj_Return_Customer)

        End Try

        ' An empty AccNo list skips the loop and returns an empty list, after the start has still
        ' been logged.
        Return Lobj_Return

    End Function


End Class
