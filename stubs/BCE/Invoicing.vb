' Stand-in for the accounting program's SDK (sales documents, footer, payments, credit control): not the real
' SDK. Documents are saved as header and detail rows into the SQLite book of BCE.Data.DBSetting.
Imports BCE.Data
Imports BCE.AutoCount.Invoicing.Sales

Namespace BCE.AutoCount.Invoicing
    Public Class InvoicingDetail
        Public ItemCode As String
        Public Description As String
        Public Location As String
        Public Qty As Decimal
        Public UOM As String
        Public UnitPrice As Decimal
        Public TaxType As Object = DBNull.Value
        Public TaxRate As Object = DBNull.Value
        Public TaxableAmt As Decimal
        Public Discount As String = ""
        Public FOCQty As Decimal

        ''' <summary>The discount amount: Discount is an amount ("5") or a percentage ("10.00 %").</summary>
        Public ReadOnly Property DiscountAmt As Decimal
            Get
                Dim text As String = If(Discount, "").Trim()
                If text = "" Then Return 0D
                If text.Contains("%") Then Return Math.Round(Qty * UnitPrice * CDec(text.Replace("%", "").Trim()) / 100D, 2)
                Return CDec(text)
            End Get
        End Property

        Public ReadOnly Property SubTotal As Decimal
            Get
                Return Qty * UnitPrice - DiscountAmt
            End Get
        End Property
    End Class

    Public MustInherit Class InvoicingDocument
        Protected ReadOnly Lobj_DBSetting As DBSetting
        Private ReadOnly Lstr_Table As String
        Private ReadOnly Lstr_Prefix As String
        Public DocKey As Long
        Public DocNo As String
        Public DocDate As Date = Today
        Public DebtorCode As String
        Public Description As String
        Public Attention As String
        Public Remark1 As String
        Public RefDocNo As String
        Public Note As String
        Public DisplayTerm As String
        Public Agent As String
        Public CurrencyCode As String
        Public Tax As Decimal
        Public Footer1Param As Decimal
        Public Footer1Amt As Decimal
        Protected ReadOnly Lobj_Details As New List(Of InvoicingDetail)
        Public Event ViolateCreditLimitEvent As ViolateCreditLimitEventHandler
        Public Event ViolateOverdueLimitEvent As ViolateOverdueLimitEventHandler

        Protected Sub New(ByVal dbSetting As DBSetting, ByVal table As String, ByVal prefix As String)
            Lobj_DBSetting = dbSetting
            Lstr_Table = table
            Lstr_Prefix = prefix
            DocKey = DocumentNumber.NextKey(dbSetting, table)
            Dim currency As DataTable = dbSetting.Query("SELECT CurrencyCode FROM Currency LIMIT 1")
            If currency.Rows.Count > 0 Then CurrencyCode = CStr(currency.Rows(0)(0))
        End Sub

        Public ReadOnly Property Total As Decimal
            Get
                Return Lobj_Details.Sum(Function(d) d.SubTotal)
            End Get
        End Property

        ''' <summary>The lines' sum with the footer discount: Footer1Param as a percentage, else Footer1Amt.</summary>
        Public ReadOnly Property FinalTotal As Decimal
            Get
                If Footer1Param > 0 Then Return Math.Round(Total * (1D - Footer1Param / 100D), 2)
                Return Total + Footer1Amt
            End Get
        End Property

        Protected Function NewDetail(Of T As {InvoicingDetail, New})() As T
            Dim detail As New T
            Lobj_Details.Add(detail)
            Return detail
        End Function

        Protected Overridable Sub SaveHeader()
            Lobj_DBSetting.Execute("INSERT INTO " & Lstr_Table & " (DocKey, DocNo, DocDate, DebtorCode, Description, Attention, Remark1, RefDocNo, Note, DisplayTerm, Agent, CurrencyCode, Tax, Footer1Param, Footer1Amt, Total, FinalTotal) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
                                   DocKey, DocNo, DocDate, DebtorCode, Description, Attention, Remark1, RefDocNo, Note, DisplayTerm, Agent, CurrencyCode, Tax, Footer1Param, Footer1Amt, Total, FinalTotal)
        End Sub

        ''' <summary>Checks the debtor's credit and overdue limits, then writes the header and one row per line
        ''' and gives the document its next number.</summary>
        Public Overridable Sub Save()
            CheckCredit()
            DocNo = DocumentNumber.NextDocNo(Lobj_DBSetting, Lstr_Table, Lstr_Prefix)
            Try
                SaveHeader()
                Dim seq As Integer = 0
                For Each d As InvoicingDetail In Lobj_Details
                    seq += 1
                    Lobj_DBSetting.Execute("INSERT INTO " & Lstr_Table & "DTL (DocKey, Seq, ItemCode, Description, Location, Qty, UOM, UnitPrice, Discount, DiscountAmt, FOCQty, TaxType, TaxRate, TaxableAmt, SubTotal) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
                                           DocKey, seq, d.ItemCode, d.Description, d.Location, d.Qty, d.UOM, d.UnitPrice, d.Discount, d.DiscountAmt, d.FOCQty, d.TaxType, d.TaxRate, d.TaxableAmt, d.SubTotal)
                Next
            Catch
                ' A document is saved whole or not at all.
                Lobj_DBSetting.Execute("DELETE FROM " & Lstr_Table & "DTL WHERE DocKey = ?", DocKey)
                Lobj_DBSetting.Execute("DELETE FROM " & Lstr_Table & " WHERE DocKey = ?", DocKey)
                DocNo = Nothing
                Throw
            End Try
        End Sub

        Private Sub CheckCredit()
            Dim debtor As DataTable = Lobj_DBSetting.Query("SELECT CreditLimit, OverdueLimit, (SELECT IFNULL(SUM(Outstanding), 0) FROM IV WHERE DebtorCode = AccNo), (SELECT IFNULL(SUM(Outstanding), 0) FROM IV WHERE DebtorCode = AccNo AND DueDate < ?) FROM Debtor WHERE AccNo = ?", Today, DebtorCode)
            If debtor.Rows.Count = 0 Then Return
            Dim row As DataRow = debtor.Rows(0)
            Dim creditLimit As Decimal = If(IsDBNull(row(0)), 0D, CDec(row(0)))
            Dim overdueLimit As Decimal = If(IsDBNull(row(1)), 0D, CDec(row(1)))
            Dim control As New CreditControl
            If creditLimit > 0 AndAlso CDec(row(2)) + FinalTotal > creditLimit Then control.CreditLimitExceed = CDec(row(2)) + FinalTotal - creditLimit
            If overdueLimit > 0 AndAlso CDec(row(3)) > overdueLimit Then control.OverdueLimitExceed = CDec(row(3)) - overdueLimit
            ' A VB event cannot return the handler's answer, so a violation always refuses the save.
            If control.CreditLimitExceed > 0 Then
                RaiseEvent ViolateCreditLimitEvent(control, Me)
                Throw New InvalidOperationException("Debtor " & DebtorCode & " exceeds its credit limit " & creditLimit.ToString("0.00") & " by " & control.CreditLimitExceed.ToString("0.00") & ".")
            End If
            If control.OverdueLimitExceed > 0 Then
                RaiseEvent ViolateOverdueLimitEvent(control, Me)
                Throw New InvalidOperationException("Debtor " & DebtorCode & " exceeds its overdue limit " & overdueLimit.ToString("0.00") & " by " & control.OverdueLimitExceed.ToString("0.00") & ".")
            End If
        End Sub
    End Class

    Public Class Footer
        Private ReadOnly Lobj_DBSetting As DBSetting
        Public Caption As String = ""
        Public Enable As Boolean

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function CreateFooter(ByVal dbSetting As DBSetting) As Footer
            Return New Footer(dbSetting)
        End Function

        Public Sub LoadSalesFooter(ByVal n As Integer)
            Dim dt As DataTable = Lobj_DBSetting.Query("SELECT Caption, Enable FROM SalesFooter WHERE FooterNo = ?", n)
            If dt.Rows.Count = 0 Then Return
            Caption = If(IsDBNull(dt.Rows(0)("Caption")), "", CStr(dt.Rows(0)("Caption")))
            Enable = Not IsDBNull(dt.Rows(0)("Enable")) AndAlso CBool(dt.Rows(0)("Enable"))
        End Sub
    End Class

    Public Class CommonFunction
        ''' <summary>The first payment method of the book that is paid by cash.</summary>
        Public Shared Function GetFirstCashAccount(ByVal dbSetting As DBSetting) As String
            Dim dt As DataTable = dbSetting.Query("SELECT PaymentMethod FROM PaymentMethod WHERE PaymentBy = 'Cash' ORDER BY PaymentMethod LIMIT 1")
            Return If(dt.Rows.Count = 0, Nothing, CStr(dt.Rows(0)(0)))
        End Function
    End Class
End Namespace

Namespace BCE.AutoCount.Invoicing.Sales
    Public Class CreditControl
        Public CreditLimitExceed As Decimal
        Public OverdueLimitExceed As Decimal
    End Class

    Public Delegate Sub ViolateCreditLimitEventHandler(ByVal creditControl As CreditControl, ByVal doc As InvoicingDocument)
    Public Delegate Sub ViolateOverdueLimitEventHandler(ByVal creditControl As CreditControl, ByVal doc As InvoicingDocument)

    ''' <summary>The AR payment of a document (a cash sale): saved with the document.</summary>
    Public Class SalesPayment
        Public ReadOnly ARPayment As New BCE.AutoCount.ARAP.ARPayment.ARPaymentEntity

        Public Shared Function Create(ByVal referPaymentDocKey As Long, ByVal docKey As Long, ByVal docType As String, ByVal dbSetting As DBSetting) As SalesPayment
            Dim payment As New SalesPayment
            payment.ARPayment.DocKey = If(referPaymentDocKey > 0, referPaymentDocKey, DocumentNumber.NextKey(dbSetting, "ARPayment"))
            Return payment
        End Function

        Public Property DocDate As Date
            Get
                Return ARPayment.DocDate
            End Get
            Set(ByVal value As Date)
                ARPayment.DocDate = value
            End Set
        End Property

        Public Property DebtorCode As String
            Get
                Return ARPayment.DebtorCode
            End Get
            Set(ByVal value As String)
                ARPayment.DebtorCode = value
            End Set
        End Property

        Public Property CurrencyCode As String
            Get
                Return ARPayment.CurrencyCode
            End Get
            Set(ByVal value As String)
                ARPayment.CurrencyCode = value
            End Set
        End Property

        Public ReadOnly Property DocKey As Long
            Get
                Return ARPayment.DocKey
            End Get
        End Property

        Public ReadOnly Property PaymentAmt As Decimal
            Get
                Return ARPayment.PaymentAmt
            End Get
        End Property
    End Class
End Namespace

Namespace BCE.AutoCount.Invoicing.Sales.SalesOrder
    Public Class SalesOrderDetail
        Inherits InvoicingDetail
    End Class

    Public Class SalesOrder
        Inherits InvoicingDocument

        Friend Sub New(ByVal dbSetting As DBSetting)
            MyBase.New(dbSetting, "SO", "SO")
        End Sub

        Public Function AddDetail() As SalesOrderDetail
            Return NewDetail(Of SalesOrderDetail)()
        End Function
    End Class

    Public Class SalesOrderCommand
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As SalesOrderCommand
            Return New SalesOrderCommand(dbSetting)
        End Function

        Public Function AddNew() As SalesOrder
            Return New SalesOrder(Lobj_DBSetting)
        End Function
    End Class
End Namespace

Namespace BCE.AutoCount.Invoicing.Sales.CashSale
    Public Class CashSaleDetail
        Inherits InvoicingDetail
    End Class

    Public Class CashSale
        Inherits InvoicingDocument
        Public SalesLocation As String
        Public PaymentMode As Short
        Public CashPayment As Decimal
        Public CCApprovalCode As Object = DBNull.Value
        Public ReferPaymentDocKey As Long
        Public CashSalePayment As New SalesPayment

        Friend Sub New(ByVal dbSetting As DBSetting)
            MyBase.New(dbSetting, "CS", "CS")
        End Sub

        Public Function AddDetail() As CashSaleDetail
            Return NewDetail(Of CashSaleDetail)()
        End Function

        ''' <summary>Saves the sale; an attached payment with an amount is saved with it.</summary>
        Public Overrides Sub Save()
            For Each d As InvoicingDetail In Lobj_Details
                d.Location = SalesLocation
            Next
            MyBase.Save()
            If CashSalePayment.PaymentAmt > 0 AndAlso ReferPaymentDocKey = CashSalePayment.DocKey Then CashSalePayment.ARPayment.Save(Lobj_DBSetting)
        End Sub

        Protected Overrides Sub SaveHeader()
            MyBase.SaveHeader()
            Lobj_DBSetting.Execute("UPDATE CS SET SalesLocation = ?, PaymentMode = ?, CashPayment = ?, ReferPaymentDocKey = ? WHERE DocKey = ?", SalesLocation, PaymentMode, CashPayment, If(ReferPaymentDocKey = 0, DBNull.Value, CObj(ReferPaymentDocKey)), DocKey)
        End Sub
    End Class

    Public Class CashSaleCommand
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As CashSaleCommand
            Return New CashSaleCommand(dbSetting)
        End Function

        Public Function AddNew() As CashSale
            Return New CashSale(Lobj_DBSetting)
        End Function

        ''' <summary>Removes a cash sale and its lines.</summary>
        Public Sub Delete(ByVal docNo As String)
            Lobj_DBSetting.Execute("DELETE FROM CSDTL WHERE DocKey IN (SELECT DocKey FROM CS WHERE DocNo = ?)", docNo)
            Lobj_DBSetting.Execute("DELETE FROM CS WHERE DocNo = ?", docNo)
        End Sub
    End Class
End Namespace

Namespace BCE.AutoCount.Invoicing.Sales.CreditNote
    Public Class CreditNoteDetail
        Inherits InvoicingDetail
    End Class

    Public Class CreditNote
        Inherits InvoicingDocument

        Friend Sub New(ByVal dbSetting As DBSetting)
            MyBase.New(dbSetting, "CN", "CN")
        End Sub

        Public Function AddDetail() As CreditNoteDetail
            Return NewDetail(Of CreditNoteDetail)()
        End Function
    End Class

    Public Class CreditNoteCommand
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As CreditNoteCommand
            Return New CreditNoteCommand(dbSetting)
        End Function

        Public Function AddNew() As CreditNote
            Return New CreditNote(Lobj_DBSetting)
        End Function
    End Class
End Namespace
