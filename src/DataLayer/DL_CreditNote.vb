Namespace DataLayer
    ''' <summary>
    ''' Same fields and column names as PaymentInFuture_Cls.
    ''' </summary>
    Public Class CNInFuture_Cls
        ''' <summary>
        ''' Public fields, each named after the column the row constructor reads into it; adding a
        ''' column means adding both a field here and a matching GetDBValue line below.
        ''' </summary>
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
        ''' <summary>
        ''' Held as text, not Boolean; the row constructor falls back to "" while the parameterless
        ''' constructor leaves Nothing, so a check for an unset value must handle both.
        ''' </summary>
        Public IsOverDue As String

        ''' <summary>
        ''' Leaves strings as Nothing and dates at Date.MinValue, unlike the "" text fallbacks the
        ''' row constructor passes.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Friend, so only code in this assembly builds it from a DataRow.
        ''' </summary>
        Friend Sub New(ByVal dr_Row As DataRow)
            ' Each column is read by name with its own fallback: 0 for the key, "" for text,
            ' Date.MinValue for dates and 0D for amounts and rates.
            Me.DocKey = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocKey", 0)
            Me.DocNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocNo", "")
            Me.DebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorCode", "")
            Me.GroupDebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "GroupDebtorCode", "")
            ' Date.MinValue sorts before every real date, so code comparing DocDate, DueDate or
            ' AgingDate against another date should test for it first.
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
    ''' Same fields as Payment_Cls, with no due or aging dates.
    ''' </summary>
    Public Class CN_Cls
        ''' <summary>
        ''' The row constructor reads ten of the column names CNInFuture_Cls reads, so a row
        ''' carrying those columns can fill either class.
        ''' </summary>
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

        ''' <summary>
        ''' Leaves strings as Nothing, dates at Date.MinValue and numbers at zero, so callers
        ''' filling it by hand set each field they need.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Friend like the CNInFuture_Cls row constructor and with the same fallbacks, so an unset
        ''' DocNo is "" here but Nothing from the parameterless constructor.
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
            ' With zero fallback rates, any Decimal division by them throws DivideByZeroException.
            Me.CurrencyRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyRate", 0D)
            Me.RevalueRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "RevalueRate", 0D)
        End Sub
    End Class

End Namespace
