' Each class here is a plain record of public fields that holds one debtor document row. Its
' Friend constructor fills the fields from a DataRow, and its parameterless constructor leaves
' them for the caller to set. Every field is filled by one DBCommonFunction_Cls.GetDBValue call,
' which is given the column whose name matches the field and a value of the field's kind: an empty
' string, 0D or Date.MinValue. The three classes share the document key, number, debtor codes,
' date, amount and currency fields. They differ only in the extra columns each one reads.
Namespace DataLayer
    ''' <summary>
    ''' Compared with Payment_Cls, this class also holds DisplayTerm, SalesAgent, DueDate, AgingDate
    ''' and IsOverDue. IsOverDue is kept as a String, so callers compare its text rather than test a
    ''' Boolean.
    ''' </summary>
    Public Class PaymentInFuture_Cls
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

        ''' <summary>
        ''' Fields keep their Visual Basic defaults here: Nothing for every String, zero for Long
        ''' and Decimal, and the zero Date value for dates. Code outside this assembly can only
        ''' build an instance this way and then set the fields itself.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Friend scope limits building from a DataRow to this assembly. The row must carry columns
        ''' spelled exactly like the quoted names, because each lookup is by name. Column order in
        ''' the row does not matter.
        ''' </summary>
        Friend Sub New(ByVal dr_Row As DataRow)
            ' The fallback here is the Integer literal 0. Visual Basic widens it, or the value
            ' returned, to Long on assignment to DocKey.
            Me.DocKey = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocKey", 0)
            Me.DocNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocNo", "")
            Me.DebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorCode", "")
            Me.GroupDebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "GroupDebtorCode", "")
            Me.DocDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocDate", Date.MinValue)
            Me.DisplayTerm = DBCommonFunction_Cls.GetDBValue(dr_Row, "DisplayTerm", "")
            Me.SalesAgent = DBCommonFunction_Cls.GetDBValue(dr_Row, "SalesAgent", "")
            Me.DocType = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocType", "")
            Me.CurrencyCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyCode", "")
            Me.CurrencyRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyRate", 0D)
            Me.RevalueRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "RevalueRate", 0D)
            Me.Outstanding = DBCommonFunction_Cls.GetDBValue(dr_Row, "Outstanding", 0D)
            Me.DueDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "DueDate", Date.MinValue)
            Me.AgingDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingDate", Date.MinValue)
            Me.IsOverDue = DBCommonFunction_Cls.GetDBValue(dr_Row, "IsOverDue", "")
        End Sub
    End Class

    ''' <summary>
    ''' This class holds the shared core of the payment records: key, number, debtor codes, date,
    ''' outstanding amount, type and currency fields. It has no term, agent, due or aging data.
    ''' </summary>
    Public Class Payment_Cls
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

        ''' <summary>
        ''' This constructor reads the ten columns named below. Any other columns in the row are
        ''' ignored.
        ''' </summary>
        Friend Sub New(ByVal dr_Row As DataRow)
            Me.DocKey = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocKey", 0)
            Me.DocNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocNo", "")
            Me.DebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorCode", "")
            Me.GroupDebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "GroupDebtorCode", "")
            Me.DocDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocDate", Date.MinValue)
            Me.Outstanding = DBCommonFunction_Cls.GetDBValue(dr_Row, "Outstanding", 0D)
            Me.DocType = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocType", "")
            Me.CurrencyCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyCode", "")
            Me.CurrencyRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyRate", 0D)
            Me.RevalueRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "RevalueRate", 0D)
        End Sub
    End Class

    ''' <summary>
    ''' This class holds the same fields as Payment_Cls plus one extra date, RCHQDate, which is read
    ''' from the column of that name.
    ''' </summary>
    Public Class PaymentReturn_Cls
        Public DocKey As Long
        Public DocNo As String
        Public DebtorCode As String
        Public GroupDebtorCode As String
        Public DocDate As Date
        Public RCHQDate As Date
        Public Outstanding As Decimal
        Public DocType As String
        Public CurrencyCode As String
        Public CurrencyRate As Decimal
        Public RevalueRate As Decimal

        Public Sub New()

        End Sub

        ''' <summary>
        ''' This constructor works like the Payment_Cls row constructor, with one extra date lookup
        ''' for RCHQDate.
        ''' </summary>
        Friend Sub New(ByVal dr_Row As DataRow)
            Me.DocKey = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocKey", 0)
            Me.DocNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocNo", "")
            Me.DebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorCode", "")
            Me.GroupDebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "GroupDebtorCode", "")
            Me.DocDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocDate", Date.MinValue)
            Me.RCHQDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "RCHQDate", Date.MinValue)
            Me.Outstanding = DBCommonFunction_Cls.GetDBValue(dr_Row, "Outstanding", 0D)
            Me.DocType = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocType", "")
            Me.CurrencyCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyCode", "")
            Me.CurrencyRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyRate", 0D)
            Me.RevalueRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "RevalueRate", 0D)
        End Sub
    End Class

End Namespace
