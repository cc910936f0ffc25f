' Maps rows of receivable query results into typed objects. Each class declares public fields and
' a Friend constructor that fills every field from a DataRow by column name through GetDBValue,
' passing a default of the field's type (0, 0D, an empty string or Date.MinValue). The public
' parameterless constructors let callers build empty instances and set the fields directly. Most
' classes describe one document (key, number, debtor, group debtor, date, type, currency, rates
' and outstanding), while the smaller ones pair a DebtorCode with one per-debtor figure. No class
' calls another or shares state; the only link between them is the column names the source query
' must supply.
Imports System.Data.SqlClient
Imports BCE.AutoCount
Imports BCE.AutoCount.ARAP
Imports BCE.AutoCount.Stock
Imports BCE.AutoCount.Invoicing.Sales
Imports BCE.AutoCount.CommonTaxClasses
Imports BCE.Data
Imports Newtonsoft.Json
Imports BCE.Utils

Namespace DataLayer
''' <summary>
''' Carries ten fields that match Refund_Cls one for one. Only the declaration order differs, and
''' that has no effect because every read is by column name.
''' </summary>
Public Class RefundInFuture_Cls
    Public DocKey As Long
    Public DocNo As String
    Public DebtorCode As String
    Public GroupDebtorCode As String
    Public DocDate As Date
    Public DocType As String
    Public CurrencyCode As String
    Public CurrencyRate As Decimal
    Public RevalueRate As Decimal
    Public Outstanding As Decimal
    ''' <summary>
    ''' Leaves every field at its type default: strings are Nothing, numbers are zero and dates are
    ''' Date.MinValue. These are not the empty-string defaults the DataRow constructor passes.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Friend, so only code in the same assembly can build one from a row. Reads go by name, so
    ''' renaming a column alias in the query means changing the matching string here too.
    ''' </summary>
    Friend Sub New(ByVal dr_Row As DataRow)
        DocKey = GetDBValue(dr_Row, "DocKey", 0)
        DocNo = GetDBValue(dr_Row, "DocNo", "")
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        GroupDebtorCode = GetDBValue(dr_Row, "GroupDebtorCode", "")

        ' Date.MinValue is the default handed to GetDBValue. Date is a value type and cannot hold
        ' Nothing, so that value is what marks a date that fell back to its default.
        DocDate = GetDBValue(dr_Row, "DocDate", Date.MinValue)
        DocType = GetDBValue(dr_Row, "DocType", "")
        CurrencyCode = GetDBValue(dr_Row, "CurrencyCode", "")
        CurrencyRate = GetDBValue(dr_Row, "CurrencyRate", 0D)
        RevalueRate = GetDBValue(dr_Row, "RevalueRate", 0D)
        Outstanding = GetDBValue(dr_Row, "Outstanding", 0D)
    End Sub
End Class
''' <summary>
''' Has the same ten columns and defaults as RefundInFuture_Cls, so a row that fills one also fills
''' the other.
''' </summary>
Public Class Refund_Cls
    Public DocKey As Long
    Public DocNo As String
    Public DebtorCode As String
    Public GroupDebtorCode As String
    Public DocDate As Date
    Public Outstanding As Decimal
    Public DocType As String
    Public CurrencyCode As String
    Public CurrencyRate As Decimal
    Public RevalueRate As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DocKey = GetDBValue(dr_Row, "DocKey", 0)
        DocNo = GetDBValue(dr_Row, "DocNo", "")
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        GroupDebtorCode = GetDBValue(dr_Row, "GroupDebtorCode", "")

        DocDate = GetDBValue(dr_Row, "DocDate", Date.MinValue)
        Outstanding = GetDBValue(dr_Row, "Outstanding", 0D)
        DocType = GetDBValue(dr_Row, "DocType", "")
        CurrencyCode = GetDBValue(dr_Row, "CurrencyCode", "")
        CurrencyRate = GetDBValue(dr_Row, "CurrencyRate", 0D)
        RevalueRate = GetDBValue(dr_Row, "RevalueRate", 0D)
    End Sub
End Class
''' <summary>
''' Adds RCHQDate to the ten refund fields, for eleven in all.
''' </summary>
Public Class RefundReturn_Cls
    Public DocKey As Long
    Public DocNo As String
    Public DebtorCode As String
    Public GroupDebtorCode As String
    Public DocDate As Date
    Public RCHQDate As Date
    Public DocType As String
    Public CurrencyCode As String
    Public CurrencyRate As Decimal
    Public RevalueRate As Decimal
    Public Outstanding As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DocKey = GetDBValue(dr_Row, "DocKey", 0)
        DocNo = GetDBValue(dr_Row, "DocNo", "")
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        GroupDebtorCode = GetDBValue(dr_Row, "GroupDebtorCode", "")

        DocDate = GetDBValue(dr_Row, "DocDate", Date.MinValue)
        ' RCHQDate uses the same Date.MinValue default as DocDate, so the two cannot be told apart
        ' from a default by type alone.
        RCHQDate = GetDBValue(dr_Row, "RCHQDate", Date.MinValue)
        DocType = GetDBValue(dr_Row, "DocType", "")
        CurrencyCode = GetDBValue(dr_Row, "CurrencyCode", "")
        CurrencyRate = GetDBValue(dr_Row, "CurrencyRate", 0D)
        RevalueRate = GetDBValue(dr_Row, "RevalueRate", 0D)
        Outstanding = GetDBValue(dr_Row, "Outstanding", 0D)
    End Sub
End Class
''' <summary>
''' The widest document row here. On top of the refund fields it carries the display term, sales
''' agent, due and aging dates, and an overdue marker.
''' </summary>
Public Class ContraInFuture_Cls
    Public DocKey As Long
    Public DocNo As String
    Public DebtorCode As String
    Public GroupDebtorCode As String
    Public DocDate As Date
    Public DisplayTerm As String
    Public SalesAgent As String
    Public DocType As String
    Public CurrencyCode As String
    Public CurrencyRate As Decimal
    Public RevalueRate As Decimal
    Public Outstanding As Decimal
    Public DueDate As Date
    Public AgingDate As Date
    Public IsOverDue As String

    Public Sub New()
    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DocKey = GetDBValue(dr_Row, "DocKey", 0)
        DocNo = GetDBValue(dr_Row, "DocNo", "")
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        GroupDebtorCode = GetDBValue(dr_Row, "GroupDebtorCode", "")

        DocDate = GetDBValue(dr_Row, "DocDate", Date.MinValue)
        DisplayTerm = GetDBValue(dr_Row, "DisplayTerm", "")
        SalesAgent = GetDBValue(dr_Row, "SalesAgent", "")
        DocType = GetDBValue(dr_Row, "DocType", "")
        CurrencyCode = GetDBValue(dr_Row, "CurrencyCode", "")
        CurrencyRate = GetDBValue(dr_Row, "CurrencyRate", 0D)
        RevalueRate = GetDBValue(dr_Row, "RevalueRate", 0D)
        Outstanding = GetDBValue(dr_Row, "Outstanding", 0D)
        ' If GetDBValue falls back to its default, DueDate and AgingDate become Date.MinValue,
        ' which sorts before every real date in any comparison.
        DueDate = GetDBValue(dr_Row, "DueDate", Date.MinValue)
        AgingDate = GetDBValue(dr_Row, "AgingDate", Date.MinValue)
        ' IsOverDue is text, not Boolean, and defaults to an empty string, so callers compare
        ' strings rather than test a flag.
        IsOverDue = GetDBValue(dr_Row, "IsOverDue", "")
    End Sub
End Class
''' <summary>
''' Has an identical field set, defaults and declaration order to Refund_Cls.
''' </summary>
Public Class Contra_Cls
    Public DocKey As Long
    Public DocNo As String
    Public DebtorCode As String
    Public GroupDebtorCode As String
    Public DocDate As Date
    Public Outstanding As Decimal
    Public DocType As String
    Public CurrencyCode As String
    Public CurrencyRate As Decimal
    Public RevalueRate As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DocKey = GetDBValue(dr_Row, "DocKey", 0)
        DocNo = GetDBValue(dr_Row, "DocNo", "")
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        GroupDebtorCode = GetDBValue(dr_Row, "GroupDebtorCode", "")

        DocDate = GetDBValue(dr_Row, "DocDate", Date.MinValue)
        Outstanding = GetDBValue(dr_Row, "Outstanding", 0D)
        DocType = GetDBValue(dr_Row, "DocType", "")
        CurrencyCode = GetDBValue(dr_Row, "CurrencyCode", "")
        CurrencyRate = GetDBValue(dr_Row, "CurrencyRate", 0D)
        RevalueRate = GetDBValue(dr_Row, "RevalueRate", 0D)
    End Sub
End Class
''' <summary>
''' Holds one amount against a DebtorCode and has no document key, so it can only be matched to
''' other rows through DebtorCode. MTDSPA_Cls and YTDSPA_Cls follow the same pattern.
''' </summary>
Public Class MTDPay_Cls
    Public DebtorCode As String
    Public MTDPay As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        MTDPay = GetDBValue(dr_Row, "MTDPay", 0D)
    End Sub
End Class
Public Class PDCheque_Cls
    Public DebtorCode As String
    ''' <summary>
    ''' PDCheque is held as a string with an empty-string default, unlike the Decimal figures in the
    ''' neighbouring per-debtor classes.
    ''' </summary>
    Public PDCheque As String
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        PDCheque = GetDBValue(dr_Row, "PDCheque", "")
    End Sub
End Class
Public Class MTDSPA_Cls
    Public DebtorCode As String
    Public MTDSPA As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        MTDSPA = GetDBValue(dr_Row, "MTDSPA", 0D)
    End Sub
End Class
Public Class YTDSPA_Cls
    Public DebtorCode As String
    Public YTDSPA As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        YTDSPA = GetDBValue(dr_Row, "YTDSPA", 0D)
    End Sub
End Class
''' <summary>
''' LastPayDate defaults to Date.MinValue, the same marker the document classes use for their dates.
''' </summary>
Public Class LastPayDate_Cls
    Public DebtorCode As String
    Public LastPayDate As Date
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        LastPayDate = GetDBValue(dr_Row, "LastPayDate", Date.MinValue)

    End Sub
End Class
''' <summary>
''' Holds the last payment twice, as LastPayAmount and LastPayLocalAmount, each read from its own
''' column. Nothing here converts one into the other, so the query must supply both.
''' </summary>
Public Class LastPayAmount_Cls
    Public DebtorCode As String
    Public LastPayAmount As Decimal
    Public LastPayLocalAmount As Decimal
    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        LastPayAmount = GetDBValue(dr_Row, "LastPayAmount", 0D)
        LastPayLocalAmount = GetDBValue(dr_Row, "LastPayLocalAmount", 0D)
    End Sub
End Class
''' <summary>
''' A cheque payment row. Unlike the document classes it has no CurrencyRate or RevalueRate, but it
''' does carry CurrencySymbol, ChequeNo, KnockOffDocNo and Balance.
''' </summary>
Public Class PostDatedChequePayment_Cls
    Public DocKey As Long
    Public DocNo As String
    Public DebtorCode As String
    Public DocDate As Date
    Public PaymentAmt As Decimal
    Public ChequeNo As String
    Public SalesAgent As String
    Public GroupDebtorCode As String
    Public CurrencySymbol As String
    Public CurrencyCode As String
    Public DocType As String
    Public KnockOffDocNo As String
    Public Balance As Decimal

    Public Sub New()

    End Sub

    Friend Sub New(ByVal dr_Row As DataRow)
        DocKey = GetDBValue(dr_Row, "DocKey", 0)
        DocNo = GetDBValue(dr_Row, "DocNo", "")
        DebtorCode = GetDBValue(dr_Row, "DebtorCode", "")
        DocDate = GetDBValue(dr_Row, "DocDate", Date.MinValue)
        PaymentAmt = GetDBValue(dr_Row, "PaymentAmt", 0D)
        ChequeNo = GetDBValue(dr_Row, "ChequeNo", "")
        SalesAgent = GetDBValue(dr_Row, "SalesAgent", "")
        GroupDebtorCode = GetDBValue(dr_Row, "GroupDebtorCode", "")
        CurrencySymbol = GetDBValue(dr_Row, "CurrencySymbol", "")

        CurrencyCode = GetDBValue(dr_Row, "CurrencyCode", "")
        DocType = GetDBValue(dr_Row, "DocType", "")
        KnockOffDocNo = GetDBValue(dr_Row, "KnockOffDocNo", "")
        ' Balance is read straight from the row beside PaymentAmt; neither value is derived from
        ' the other here.
        Balance = GetDBValue(dr_Row, "Balance", 0D)
    End Sub
End Class

End Namespace
