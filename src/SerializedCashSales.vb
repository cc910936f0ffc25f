''' <summary>
''' Request and response shapes for creating a cash sale. The request carries device and user
''' identification, a header of totals, discounts, tax and payment figures, and a list of line
''' items, each with its own pricing, discount and tax values. The response reports validity, the
''' resulting cash sale number and a message. The classes compute nothing, so header totals are not
''' checked against the lines here.
''' </summary>
Public Class CreateCashSalesReq
    Public DeviceID As String = ""
    Public Platform As String = "" 'Device Platform
    Public Model As String = "" 'Device Model
    Public Version As String = "" 'Device imSalesAssist version
    Public LoginUser As String = ""
    Public Agent As String = ""

    Public CSNo As String = ""
    ''' <summary>
    ''' CSDate has no initializer, so it stays Date.MinValue until set, unlike the string and
    ''' Decimal fields, which start empty or at zero.
    ''' </summary>
    Public CSDate As Date
    Public AccNo As String = ""
    Public Customer As String = ""
    Public Term As String = ""
    Public Total As Decimal = 0
    Public TotalItem As Decimal = 0
    Public SubTotal As Decimal = 0
    Public AmountDiscount As Decimal = 0
    Public PercentageDiscount As Decimal = 0
    Public TotalValueDiscountPercentage As Decimal = 0
    Public Taxable As Decimal = 0
    Public Attention As String = ""
    Public Remark As String = ""
    Public Status As String = ""
    Public PaymentMethod As String = ""
    Public CashPayment As Decimal = 0
    Public Change As Decimal = 0


    Public CashPaymentMethodSetting As String = ""

    Public Details As New List(Of CashSalesLine_Cls)
    Public Class CashSalesLine_Cls
        Public ItemCode As String = ""
        Public Description As String = ""
        Public Price As Decimal = 0
        Public Qty As Decimal = 0
        Public Foc As Decimal = 0
        Public BaseUOM As String = ""
        Public SalesUOM As String = ""
        Public AmountDiscount As Decimal = 0
        Public SubTotal As Decimal = 0
        Public TaxType As String = ""
        Public TaxRate As Decimal = 0
        Public TaxAmount As Decimal = 0
        Public PercentageDiscount As Decimal = 0
        Public TotalValueDiscountPercentage As Decimal = 0
        Public Total As Decimal = 0
    End Class
End Class

Public Class CreateCashSalesRsp
    Public Valid As Boolean
    Public AutocountCsNo As String = ""
    ''' <summary>
    ''' Message has no initializer and is Nothing on a new instance, while AutocountCsNo starts
    ''' empty and Valid starts False.
    ''' </summary>
    Public Message As String
End Class
