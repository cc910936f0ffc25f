''' <summary>
''' Credit note request and response shapes. The request mirrors the cash sale request's device,
''' header and line fields but has no payment method, cash payment, change or payment setting. The
''' response returns validity, the created credit note number and a message. No field is validated
''' or derived here.
''' </summary>
Public Class CreditNoteReq
    Public DeviceID As String = ""
    Public Platform As String = "" 'Device Platform
    Public Model As String = "" 'Device Model
    Public Version As String = "" 'Device imSalesAssist version
    Public LoginUser As String = ""
    Public Agent As String = ""

    Public CNNo As String = ""
    ''' <summary>
    ''' CNDate has no initializer, so it is Date.MinValue until assigned, while the other header
    ''' fields start empty or at zero.
    ''' </summary>
    Public CNDate As Date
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
    Public Details As New List(Of CNLine_Cls)

    Public Class CNLine_Cls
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

Public Class CreditNoteRsp
    Public Valid As Boolean
    Public AutocountCNNo As String = ""
    ''' <summary>
    ''' Message is Nothing on a fresh instance, unlike AutocountCNNo, which starts as an empty
    ''' string.
    ''' </summary>
    Public Message As String
End Class
