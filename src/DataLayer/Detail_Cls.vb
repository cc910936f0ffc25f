' This class holds one document row that carries both document details and a spread of the amount
' across aging columns. Its Friend constructor copies every value out of a DataRow by column name
' through DBCommonFunction_Cls.GetDBValue, and its parameterless constructor leaves the fields for
' the caller to set. The fields include everything in PaymentInFuture_Cls, plus Description, 24
' numbered aging amounts, 23 "and over" amounts and a Balance. The class itself does no
' arithmetic, so it neither computes nor checks any relation between Outstanding, the aging fields
' and Balance.
Namespace DataLayer
    ''' <summary>
    ''' The fields are public, not properties, so callers read and write them directly with no
    ''' validation.
    ''' </summary>
    Public Class Detail_Cls
        Public DocKey As Long
        Public DocNo As String
        Public DebtorCode As String
        Public GroupDebtorCode As String
        Public DocDate As Date
        Public DisplayTerm As String
        Public Description As String
        Public SalesAgent As String
        Public CurrencyCode As String
        Public CurrencyRate As Decimal
        Public RevalueRate As Decimal
        Public DocType As String
        Public Outstanding As Decimal
        Public DueDate As Date
        Public AgingDate As Date
        Public IsOverDue As String
        ''' <summary>
        ''' The numbered fields run from Aging0 to Aging23, giving 24 Decimal values that each map
        ''' to the column of the same name. Adding another one means adding both the field and a
        ''' matching lookup in the row constructor.
        ''' </summary>
        Public Aging0 As Decimal
        Public Aging1 As Decimal
        Public Aging2 As Decimal
        Public Aging3 As Decimal
        Public Aging4 As Decimal
        Public Aging5 As Decimal
        Public Aging6 As Decimal
        Public Aging7 As Decimal
        Public Aging8 As Decimal
        Public Aging9 As Decimal
        Public Aging10 As Decimal
        Public Aging11 As Decimal
        Public Aging12 As Decimal
        Public Aging13 As Decimal
        Public Aging14 As Decimal
        Public Aging15 As Decimal
        Public Aging16 As Decimal
        Public Aging17 As Decimal
        Public Aging18 As Decimal
        Public Aging19 As Decimal
        Public Aging20 As Decimal
        Public Aging21 As Decimal
        Public Aging22 As Decimal
        Public Aging23 As Decimal
        ''' <summary>
        ''' The cumulative series starts at Aging1AndOver, not at zero, and ends at Aging23AndOver,
        ''' giving 23 fields. There is no Aging0AndOver field, so code that loops over both series
        ''' must offset its index by one. For example, index 5 of a zero-based loop over this series
        ''' is Aging6AndOver.
        ''' </summary>
        Public Aging1AndOver As Decimal
        Public Aging2AndOver As Decimal
        Public Aging3AndOver As Decimal
        Public Aging4AndOver As Decimal
        Public Aging5AndOver As Decimal
        Public Aging6AndOver As Decimal
        Public Aging7AndOver As Decimal
        Public Aging8AndOver As Decimal
        Public Aging9AndOver As Decimal
        Public Aging10AndOver As Decimal
        Public Aging11AndOver As Decimal
        Public Aging12AndOver As Decimal
        Public Aging13AndOver As Decimal
        Public Aging14AndOver As Decimal
        Public Aging15AndOver As Decimal
        Public Aging16AndOver As Decimal
        Public Aging17AndOver As Decimal
        Public Aging18AndOver As Decimal
        Public Aging19AndOver As Decimal
        Public Aging20AndOver As Decimal
        Public Aging21AndOver As Decimal
        Public Aging22AndOver As Decimal
        Public Aging23AndOver As Decimal
        ''' <summary>
        ''' Balance is read from its own column and is not derived here from the other amounts.
        ''' </summary>
        Public Balance As Decimal

        ''' <summary>
        ''' As with the payment records, strings start as Nothing, numbers as zero and dates as the
        ''' zero Date value until the caller sets them.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Friend scope keeps DataRow construction inside this assembly. Every lookup uses a
        ''' literal column name that must match the row's schema exactly. Text fields pass an empty
        ''' string, amounts and rates pass 0D, and dates pass Date.MinValue as the second value.
        ''' </summary>
        Friend Sub New(ByVal dr_Row As DataRow)
            ' The Integer literal 0 is widened to Long when assigned to DocKey.
            Me.DocKey = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocKey", 0)
            Me.DocNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocNo", "")
            Me.DebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorCode", "")
            Me.GroupDebtorCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "GroupDebtorCode", "")
            Me.DocDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocDate", Date.MinValue)
            Me.DisplayTerm = DBCommonFunction_Cls.GetDBValue(dr_Row, "DisplayTerm", "")
            Me.Description = DBCommonFunction_Cls.GetDBValue(dr_Row, "Description", "")
            Me.SalesAgent = DBCommonFunction_Cls.GetDBValue(dr_Row, "SalesAgent", "")
            Me.CurrencyCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyCode", "")
            Me.CurrencyRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyRate", 0D)
            Me.RevalueRate = DBCommonFunction_Cls.GetDBValue(dr_Row, "RevalueRate", 0D)
            Me.DocType = DBCommonFunction_Cls.GetDBValue(dr_Row, "DocType", "")
            Me.Outstanding = DBCommonFunction_Cls.GetDBValue(dr_Row, "Outstanding", 0D)
            Me.DueDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "DueDate", Date.MinValue)
            Me.AgingDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingDate", Date.MinValue)
            Me.IsOverDue = DBCommonFunction_Cls.GetDBValue(dr_Row, "IsOverDue", "")
            ' The 24 numbered aging columns are read in index order. Each one is independent, so a
            ' missing or misspelled name affects only its own field.
            Me.Aging0 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging0", 0D)
            Me.Aging1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging1", 0D)
            Me.Aging2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging2", 0D)
            Me.Aging3 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging3", 0D)
            Me.Aging4 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging4", 0D)
            Me.Aging5 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging5", 0D)
            Me.Aging6 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging6", 0D)
            Me.Aging7 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging7", 0D)
            Me.Aging8 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging8", 0D)
            Me.Aging9 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging9", 0D)
            Me.Aging10 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging10", 0D)
            Me.Aging11 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging11", 0D)
            Me.Aging12 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging12", 0D)
            Me.Aging13 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging13", 0D)
            Me.Aging14 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging14", 0D)
            Me.Aging15 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging15", 0D)
            Me.Aging16 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging16", 0D)
            Me.Aging17 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging17", 0D)
            Me.Aging18 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging18", 0D)
            Me.Aging19 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging19", 0D)
            Me.Aging20 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging20", 0D)
            Me.Aging21 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging21", 0D)
            Me.Aging22 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging22", 0D)
            Me.Aging23 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging23", 0D)
            ' The cumulative columns begin at index 1, matching the field list above.
            Me.Aging1AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging1AndOver", 0D)
            Me.Aging2AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging2AndOver", 0D)
            Me.Aging3AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging3AndOver", 0D)
            Me.Aging4AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging4AndOver", 0D)
            Me.Aging5AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging5AndOver", 0D)
            Me.Aging6AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging6AndOver", 0D)
            Me.Aging7AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging7AndOver", 0D)
            Me.Aging8AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging8AndOver", 0D)
            Me.Aging9AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging9AndOver", 0D)
            Me.Aging10AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging10AndOver", 0D)
            Me.Aging11AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging11AndOver", 0D)
            Me.Aging12AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging12AndOver", 0D)
            Me.Aging13AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging13AndOver", 0D)
            Me.Aging14AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging14AndOver", 0D)
            Me.Aging15AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging15AndOver", 0D)
            Me.Aging16AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging16AndOver", 0D)
            Me.Aging17AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging17AndOver", 0D)
            Me.Aging18AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging18AndOver", 0D)
            Me.Aging19AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging19AndOver", 0D)
            Me.Aging20AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging20AndOver", 0D)
            Me.Aging21AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging21AndOver", 0D)
            Me.Aging22AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging22AndOver", 0D)
            Me.Aging23AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging23AndOver", 0D)
            ' Balance is read last, after all aging columns, though nothing here depends on that
            ' order.
            Me.Balance = DBCommonFunction_Cls.GetDBValue(dr_Row, "Balance", 0D)
        End Sub
    End Class

End Namespace
