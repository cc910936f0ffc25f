' Stand-in for the accounting program's SDK (debtors, debtor aging, AR payments): not the real SDK.
' Everything is read from, or written into, the SQLite book of BCE.Data.DBSetting.
Imports BCE.Data
Imports BCE.AutoCount.SearchFilter

Namespace BCE.AutoCount.ARAP.Debtor
    Public Class DebtorSearchCriteria
        Inherits SearchCriteria
        Public AccNo As String

        Public Sub New(ByVal dbSetting As DBSetting)
        End Sub

        Public Overrides Function Matches(ByVal row As DataRow) As Boolean
            Return MyBase.Matches(row) AndAlso (String.IsNullOrEmpty(AccNo) OrElse CStr(row("AccNo")).StartsWith(AccNo, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class DebtorDataAccess
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As DebtorDataAccess
            Return New DebtorDataAccess(dbSetting)
        End Function

        ''' <summary>The requested Debtor columns; Outstanding is the debtor's unpaid invoice balance.</summary>
        Public Function LoadDebtorData(ByVal columns As String(), ByVal criteria As SearchCriteria) As DataTable
            Dim stored As List(Of String) = columns.Where(Function(c) c <> "Outstanding").ToList()
            If Not stored.Contains("AccNo") Then stored.Add("AccNo")
            Dim dt As DataTable = Lobj_DBSetting.Query("SELECT " & String.Join(",", stored) & " FROM Debtor ORDER BY AccNo")
            If columns.Contains("Outstanding") Then
                dt.Columns.Add("Outstanding", GetType(Decimal))
                Dim balances As DataTable = Lobj_DBSetting.Query("SELECT DebtorCode, SUM(Outstanding) AS Balance FROM IV GROUP BY DebtorCode")
                For Each row As DataRow In dt.Rows
                    Dim found() As DataRow = balances.Select("DebtorCode = '" & CStr(row("AccNo")).Replace("'", "''") & "'")
                    row("Outstanding") = If(found.Length > 0 AndAlso Not IsDBNull(found(0)("Balance")), CDec(found(0)("Balance")), 0D)
                Next
            End If
            For Each row As DataRow In dt.Select()
                If criteria IsNot Nothing AndAlso Not criteria.Matches(row) Then row.Delete()
            Next
            dt.AcceptChanges()
            Return dt
        End Function
    End Class
End Namespace

Namespace BCE.AutoCount.ARAP.DebtorAging
    Public Class DebtorAgingCriteria
        Public ReadOnly DebtorFilter As New DebtorFilter
        Public ReportDate As Date = Today
    End Class

    Public Class DebtorAging
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As DebtorAging
            Return New DebtorAging(dbSetting)
        End Function

        ''' <summary>One row per selected debtor with unpaid invoices: the unpaid amounts in buckets by whole
        ''' months between invoice date and report date (Aging0 this month ... Aging6AndOver).</summary>
        Public Function Inquire(ByVal criteria As DebtorAgingCriteria) As DataTable
            Dim result As New DataTable
            result.Columns.Add("DebtorCode", GetType(String))
            For Each name As String In {"Aging0", "Aging1", "Aging2", "Aging3", "Aging4", "Aging5", "Aging6AndOver"}
                result.Columns.Add(name, GetType(Decimal)).DefaultValue = 0D
            Next
            Dim invoices As DataTable = Lobj_DBSetting.Query("SELECT DebtorCode, DocDate, Outstanding FROM IV WHERE Outstanding > 0 AND DocDate <= ? ORDER BY DebtorCode", criteria.ReportDate.Date.AddDays(1).AddSeconds(-1))
            For Each invoice As DataRow In invoices.Rows
                Dim code As String = CStr(invoice("DebtorCode"))
                If criteria.DebtorFilter.Codes.Count > 0 AndAlso Not criteria.DebtorFilter.Codes.Contains(code) Then Continue For
                Dim row As DataRow = result.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) CStr(r("DebtorCode")) = code)
                If row Is Nothing Then
                    row = result.NewRow()
                    row("DebtorCode") = code
                    result.Rows.Add(row)
                End If
                Dim docDate As Date = CDate(invoice("DocDate"))
                Dim months As Integer = (criteria.ReportDate.Year - docDate.Year) * 12 + criteria.ReportDate.Month - docDate.Month
                Dim column As Integer = 1 + Math.Min(Math.Max(months, 0), 6)
                row(column) = CDec(row(column)) + CDec(invoice("Outstanding"))
            Next
            Return result
        End Function
    End Class
End Namespace

Namespace BCE.AutoCount.ARAP.ARPayment
    Public Class ARPaymentDTLEntity
        Public PaymentMethod As String
        Public ChequeNo As String
        Public PaymentAmt As Decimal
    End Class

    Public Class ARPaymentEntity
        Public DocKey As Long
        Public DocNo As String
        Public DocNo2 As String
        Public DocDate As Date = Today
        Public DebtorCode As String
        Public CurrencyCode As String
        Public Description As String
        Public Note As String
        Public ReadOnly Details As New List(Of ARPaymentDTLEntity)

        Public Function NewDetail() As ARPaymentDTLEntity
            Dim detail As New ARPaymentDTLEntity
            Details.Add(detail)
            Return detail
        End Function

        Public Sub ClearDetails()
            Details.Clear()
        End Sub

        Public ReadOnly Property PaymentAmt As Decimal
            Get
                Return Details.Sum(Function(d) d.PaymentAmt)
            End Get
        End Property

        ''' <summary>Writes the payment and its details into the book, with the next OR- number.</summary>
        Friend Sub Save(ByVal dbSetting As DBSetting)
            If DocKey = 0 Then DocKey = DocumentNumber.NextKey(dbSetting, "ARPayment")
            DocNo = DocumentNumber.NextDocNo(dbSetting, "ARPayment", "OR")
            dbSetting.Execute("INSERT INTO ARPayment (DocKey, DocNo, DocNo2, DocDate, DebtorCode, CurrencyCode, Description, Note, PaymentAmt) VALUES (?,?,?,?,?,?,?,?,?)",
                              DocKey, DocNo, DocNo2, DocDate, DebtorCode, CurrencyCode, Description, Note, PaymentAmt)
            For Each detail As ARPaymentDTLEntity In Details
                dbSetting.Execute("INSERT INTO ARPaymentDTL (DocKey, PaymentMethod, ChequeNo, PaymentAmt) VALUES (?,?,?,?)", DocKey, detail.PaymentMethod, detail.ChequeNo, detail.PaymentAmt)
            Next
        End Sub
    End Class

    Public Class ARPaymentDataAccess
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As ARPaymentDataAccess
            Return New ARPaymentDataAccess(dbSetting)
        End Function

        Public Function NewARPayment() As ARPaymentEntity
            Return New ARPaymentEntity
        End Function

        Public Sub SaveARPayment(ByVal payment As ARPaymentEntity, ByVal userID As String)
            payment.Save(Lobj_DBSetting)
        End Sub
    End Class
End Namespace

Namespace BCE.Data
    ''' <summary>Keys and running document numbers of the book's documents (PREFIX-000001, per table).</summary>
    Friend Module DocumentNumber
        Function NextKey(ByVal dbSetting As DBSetting, ByVal table As String) As Long
            Return CLng(dbSetting.Query("SELECT IFNULL(MAX(DocKey), 0) + 1 FROM " & table).Rows(0)(0))
        End Function

        Function NextDocNo(ByVal dbSetting As DBSetting, ByVal table As String, ByVal prefix As String) As String
            Dim dt As DataTable = dbSetting.Query("SELECT DocNo FROM " & table & " WHERE DocNo LIKE ? ORDER BY DocNo DESC LIMIT 1", prefix & "-%")
            Dim last As Integer = If(dt.Rows.Count = 0, 0, CInt(Val(CStr(dt.Rows(0)(0)).Substring(prefix.Length + 1))))
            Return prefix & "-" & (last + 1).ToString("000000")
        End Function
    End Module
End Namespace
