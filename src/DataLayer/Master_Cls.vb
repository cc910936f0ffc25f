' Defines a plain data holder for one customer account record: contact and address details, credit
' and tax settings, payment figures, and many aging and monthly amounts, all as public fields.
' There are two ways to create it. The parameterless constructor leaves every field at its type
' default. The Friend constructor copies each field from a DataRow through
' DBCommonFunction_Cls.GetDBValue, looking each column up by a name identical to the field name.
' No field is computed from another, so the class checks no totals and does no validation.
Namespace DataLayer
''' <summary>
''' Every member is a public field rather than a property, so callers can read and overwrite any
''' value directly. Nothing keeps the aging, balance and overdue figures consistent with one another
''' after construction.
''' </summary>
Public Class Master_Cls
    ''' <summary>
    ''' Every text column from AccNo onward is held as String exactly as read. No trimming, case
    ''' change or format check is done here.
    ''' </summary>
    Public AccNo As String
    Public CompanyName As String
    Public Desc2 As String
    Public Phone1 As String
    Public Phone2 As String
    Public RegisterNo As String
    Public DebtorType As String
    Public NatureOfBusiness As String
    Public WebURL As String
    Public EmailAddress As String
    Public AreaCode As String
    Public DisplayTerm As String
    Public SalesAgent As String
    ''' <summary>
    ''' Both limits are Decimal and fall back to Decimal.Zero when loaded from a row. A zero here
    ''' can mean a stored zero or the fallback; this class does not record which.
    ''' </summary>
    Public CreditLimit As Decimal
    Public OverdueLimit As Decimal
    Public CurrencyCode As String
    Public CurrencySymbol As String
    ''' <summary>
    ''' Held as String rather than Boolean, so callers must compare against whatever text the data
    ''' source stores. The row constructor passes an empty string as its fallback.
    ''' </summary>
    Public IsGroupCompany As String
    Public AgingOn As String
    Public Attention As String
    Public ContactInfo As String
    Public Address1 As String
    Public Address2 As String
    Public Address3 As String
    Public Address4 As String
    Public DeliverAddr1 As String
    Public DeliverAddr2 As String
    Public DeliverAddr3 As String
    Public DeliverAddr4 As String
    Public Fax1 As String
    Public Fax2 As String
    Public TaxType As String
    Public ExemptNo As String
    ''' <summary>
    ''' When built from a row, the fallback is Date.MinValue. That is also the default a Date field
    ''' gets from the parameterless constructor, so both paths give the same value when no date is
    ''' supplied.
    ''' </summary>
    Public ExpiryDate As Date
    Public PriceCategory As String
    Public StatementType As String
    Public AreaDesc As String
    Public SalesAgentDesc As String
    Public DebtorTypeDesc As String
    ''' <summary>
    ''' The four UDF_ fields are plain String copies of same-named columns. Like the rest, the row
    ''' constructor reads them with an empty-string fallback.
    ''' </summary>
    Public UDF_Status1 As String
    Public UDF_DriverID As String
    Public UDF_Temp1 As String
    Public UDF_Temp2 As String
    Public ControlAccount As String
    Public ControlAccountDesc As String
    ''' <summary>
    ''' MTDPay, MTDSPA and YTDSPA are Decimal, but PDCheque between them is String. A caller doing
    ''' arithmetic must convert PDCheque itself.
    ''' </summary>
    Public MTDPay As Decimal
    Public PDCheque As String
    Public MTDSPA As Decimal
    Public YTDSPA As Decimal
    ''' <summary>
    ''' LastPayAmount and LastPayLocalAmount are stored side by side as separate columns. No
    ''' conversion between them happens in this class.
    ''' </summary>
    Public LastPayDate As Date
    Public LastPayAmount As Decimal
    Public LastPayLocalAmount As Decimal
    Public TotalGainLoss As Decimal
    ''' <summary>
    ''' These are 24 fields, Aging0 through Aging23. Each is filled independently from its own
    ''' column, and none is derived from the others.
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
    ''' These are 23 fields, starting at Aging1AndOver; there is no Aging0AndOver. Each is read from
    ''' its own column, not summed from the single-bucket fields above. For example, Aging2AndOver
    ''' holds only what the "Aging2AndOver" column holds, even if it differs from Aging2 + Aging3 +
    ''' and so on.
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
    ''' Balance, TotalOverDue and LocalTotalOverDue are each copied from their own column. They are
    ''' not recomputed from the aging fields.
    ''' </summary>
    Public Balance As Decimal
    Public TotalOverDue As Decimal
    Public LocalTotalOverDue As Decimal
    ''' <summary>
    ''' These are twelve fields, one per calendar month name. Like the other amounts, each falls
    ''' back to Decimal.Zero when loaded from a row.
    ''' </summary>
    Public AgingJan As Decimal
    Public AgingFeb As Decimal
    Public AgingMar As Decimal
    Public AgingApr As Decimal
    Public AgingMay As Decimal
    Public AgingJun As Decimal
    Public AgingJul As Decimal
    Public AgingAug As Decimal
    Public AgingSep As Decimal
    Public AgingOct As Decimal
    Public AgingNov As Decimal
    Public AgingDec As Decimal

    ''' <summary>
    ''' Leaves every String field as Nothing, every Decimal as 0 and every Date as Date.MinValue.
    ''' Code that checks for an empty string will therefore treat an object made here differently
    ''' from one built from a row.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Friend limits row-based construction to this assembly. Each field is looked up by a column
    ''' name spelled exactly as the field, so renaming either side breaks the match. The assignments
    ''' do not depend on each other, so their order can change freely.
    ''' </summary>
    Friend Sub New(ByVal dr_Row As DataRow)
        ' String fields pass "" as the fallback, so an object built here starts with empty strings
        ' where the parameterless constructor would leave Nothing.
        AccNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "AccNo", "")
        CompanyName = DBCommonFunction_Cls.GetDBValue(dr_Row, "CompanyName", "")
        Desc2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Desc2", "")
        Phone1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Phone1", "")
        Phone2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Phone2", "")
        RegisterNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "RegisterNo", "")
        DebtorType = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorType", "")
        NatureOfBusiness = DBCommonFunction_Cls.GetDBValue(dr_Row, "NatureOfBusiness", "")
        WebURL = DBCommonFunction_Cls.GetDBValue(dr_Row, "WebURL", "")
        EmailAddress = DBCommonFunction_Cls.GetDBValue(dr_Row, "EmailAddress", "")
        AreaCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "AreaCode", "")
        DisplayTerm = DBCommonFunction_Cls.GetDBValue(dr_Row, "DisplayTerm", "")
        SalesAgent = DBCommonFunction_Cls.GetDBValue(dr_Row, "SalesAgent", "")
        ' Decimal.Zero is passed as the fallback so the call returns a value that fits the Decimal
        ' field. Every Decimal field below follows the same pattern.
        CreditLimit = DBCommonFunction_Cls.GetDBValue(dr_Row, "CreditLimit", Decimal.Zero)
        OverdueLimit = DBCommonFunction_Cls.GetDBValue(dr_Row, "OverdueLimit", Decimal.Zero)
        CurrencyCode = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencyCode", "")
        CurrencySymbol = DBCommonFunction_Cls.GetDBValue(dr_Row, "CurrencySymbol", "")
        IsGroupCompany = DBCommonFunction_Cls.GetDBValue(dr_Row, "IsGroupCompany", "")
        AgingOn = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingOn", "")
        Attention = DBCommonFunction_Cls.GetDBValue(dr_Row, "Attention", "")
        ContactInfo = DBCommonFunction_Cls.GetDBValue(dr_Row, "ContactInfo", "")
        Address1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Address1", "")
        Address2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Address2", "")
        Address3 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Address3", "")
        Address4 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Address4", "")
        DeliverAddr1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "DeliverAddr1", "")
        DeliverAddr2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "DeliverAddr2", "")
        DeliverAddr3 = DBCommonFunction_Cls.GetDBValue(dr_Row, "DeliverAddr3", "")
        DeliverAddr4 = DBCommonFunction_Cls.GetDBValue(dr_Row, "DeliverAddr4", "")
        Fax1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Fax1", "")
        Fax2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Fax2", "")
        TaxType = DBCommonFunction_Cls.GetDBValue(dr_Row, "TaxType", "")
        ExemptNo = DBCommonFunction_Cls.GetDBValue(dr_Row, "ExemptNo", "")
        ' Date.MinValue is the fallback, matching what an unset Date field would hold.
        ExpiryDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "ExpiryDate", Date.MinValue)
        PriceCategory = DBCommonFunction_Cls.GetDBValue(dr_Row, "PriceCategory", "")
        StatementType = DBCommonFunction_Cls.GetDBValue(dr_Row, "StatementType", "")
        AreaDesc = DBCommonFunction_Cls.GetDBValue(dr_Row, "AreaDesc", "")
        SalesAgentDesc = DBCommonFunction_Cls.GetDBValue(dr_Row, "SalesAgentDesc", "")
        DebtorTypeDesc = DBCommonFunction_Cls.GetDBValue(dr_Row, "DebtorTypeDesc", "")
        UDF_Status1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "UDF_Status1", "")
        UDF_DriverID = DBCommonFunction_Cls.GetDBValue(dr_Row, "UDF_DriverID", "")
        UDF_Temp1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "UDF_Temp1", "")
        UDF_Temp2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "UDF_Temp2", "")
        ControlAccount = DBCommonFunction_Cls.GetDBValue(dr_Row, "ControlAccount", "")
        ControlAccountDesc = DBCommonFunction_Cls.GetDBValue(dr_Row, "ControlAccountDesc", "")
        MTDPay = DBCommonFunction_Cls.GetDBValue(dr_Row, "MTDPay", Decimal.Zero)
        ' PDCheque is read with a String fallback even though it sits among Decimal amounts. This
        ' matches its String declaration.
        PDCheque = DBCommonFunction_Cls.GetDBValue(dr_Row, "PDCheque", "")
        MTDSPA = DBCommonFunction_Cls.GetDBValue(dr_Row, "MTDSPA", Decimal.Zero)
        YTDSPA = DBCommonFunction_Cls.GetDBValue(dr_Row, "YTDSPA", Decimal.Zero)
        ' LastPayDate uses the same Date.MinValue fallback as ExpiryDate. Callers wanting "no
        ' payment yet" can compare against Date.MinValue.
        LastPayDate = DBCommonFunction_Cls.GetDBValue(dr_Row, "LastPayDate", Date.MinValue)
        LastPayAmount = DBCommonFunction_Cls.GetDBValue(dr_Row, "LastPayAmount", Decimal.Zero)
        LastPayLocalAmount = DBCommonFunction_Cls.GetDBValue(dr_Row, "LastPayLocalAmount", Decimal.Zero)
        TotalGainLoss = DBCommonFunction_Cls.GetDBValue(dr_Row, "TotalGainLoss", Decimal.Zero)
        ' The reads for Aging0 through Aging23 must each name a column that exists with exactly
        ' this spelling. Adding a bucket means adding a field above and a matching line here.
        Aging0 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging0", Decimal.Zero)
        Aging1 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging1", Decimal.Zero)
        Aging2 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging2", Decimal.Zero)
        Aging3 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging3", Decimal.Zero)
        Aging4 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging4", Decimal.Zero)
        Aging5 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging5", Decimal.Zero)
        Aging6 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging6", Decimal.Zero)
        Aging7 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging7", Decimal.Zero)
        Aging8 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging8", Decimal.Zero)
        Aging9 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging9", Decimal.Zero)
        Aging10 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging10", Decimal.Zero)
        Aging11 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging11", Decimal.Zero)
        Aging12 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging12", Decimal.Zero)
        Aging13 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging13", Decimal.Zero)
        Aging14 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging14", Decimal.Zero)
        Aging15 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging15", Decimal.Zero)
        Aging16 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging16", Decimal.Zero)
        Aging17 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging17", Decimal.Zero)
        Aging18 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging18", Decimal.Zero)
        Aging19 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging19", Decimal.Zero)
        Aging20 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging20", Decimal.Zero)
        Aging21 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging21", Decimal.Zero)
        Aging22 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging22", Decimal.Zero)
        Aging23 = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging23", Decimal.Zero)
        ' The AndOver reads mirror the field list, from Aging1AndOver to Aging23AndOver. No read
        ' exists for Aging0AndOver because no such field is declared.
        Aging1AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging1AndOver", Decimal.Zero)
        Aging2AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging2AndOver", Decimal.Zero)
        Aging3AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging3AndOver", Decimal.Zero)
        Aging4AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging4AndOver", Decimal.Zero)
        Aging5AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging5AndOver", Decimal.Zero)
        Aging6AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging6AndOver", Decimal.Zero)
        Aging7AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging7AndOver", Decimal.Zero)
        Aging8AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging8AndOver", Decimal.Zero)
        Aging9AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging9AndOver", Decimal.Zero)
        Aging10AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging10AndOver", Decimal.Zero)
        Aging11AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging11AndOver", Decimal.Zero)
        Aging12AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging12AndOver", Decimal.Zero)
        Aging13AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging13AndOver", Decimal.Zero)
        Aging14AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging14AndOver", Decimal.Zero)
        Aging15AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging15AndOver", Decimal.Zero)
        Aging16AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging16AndOver", Decimal.Zero)
        Aging17AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging17AndOver", Decimal.Zero)
        Aging18AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging18AndOver", Decimal.Zero)
        Aging19AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging19AndOver", Decimal.Zero)
        Aging20AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging20AndOver", Decimal.Zero)
        Aging21AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging21AndOver", Decimal.Zero)
        Aging22AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging22AndOver", Decimal.Zero)
        Aging23AndOver = DBCommonFunction_Cls.GetDBValue(dr_Row, "Aging23AndOver", Decimal.Zero)
        ' Balance and both overdue totals are taken as stored. Nothing here checks them against
        ' the aging figures read just above.
        Balance = DBCommonFunction_Cls.GetDBValue(dr_Row, "Balance", Decimal.Zero)
        TotalOverDue = DBCommonFunction_Cls.GetDBValue(dr_Row, "TotalOverDue", Decimal.Zero)
        LocalTotalOverDue = DBCommonFunction_Cls.GetDBValue(dr_Row, "LocalTotalOverDue", Decimal.Zero)
        ' The month columns are read in calendar order, but the order has no effect because each
        ' assignment stands alone.
        AgingJan = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingJan", Decimal.Zero)
        AgingFeb = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingFeb", Decimal.Zero)
        AgingMar = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingMar", Decimal.Zero)
        AgingApr = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingApr", Decimal.Zero)
        AgingMay = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingMay", Decimal.Zero)
        AgingJun = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingJun", Decimal.Zero)
        AgingJul = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingJul", Decimal.Zero)
        AgingAug = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingAug", Decimal.Zero)
        AgingSep = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingSep", Decimal.Zero)
        AgingOct = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingOct", Decimal.Zero)
        AgingNov = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingNov", Decimal.Zero)
        ' This is the last column read. Any field added to the class also needs its own GetDBValue
        ' line here, or it stays at its type default when built from a row.
        AgingDec = DBCommonFunction_Cls.GetDBValue(dr_Row, "AgingDec", Decimal.Zero)
    End Sub
End Class
End Namespace
