' Request and response shapes for customer lookups. A list query by filter and device returns only
' account numbers. A detail query by filter and account returns the full profile: credit settings,
' contact fields, outstanding balance split into seven aging amounts, billing address lines and
' selling price history. The classes carry data only; nothing here fills or checks a field.
Imports drabeLia.DataLayer
Public Class GetCustomerListReq2
    Public Filter As String = ""
    Public DeviceID As String = ""
End Class

Public Class GetCustomerListRsp2
    Public Message As String = ""
    ''' <summary>
    ''' Created empty, so a response with no matches serialises as an empty list rather than null.
    ''' </summary>
    Public ListDetails As New List(Of GetCustomerListAccRsp2)

    Public Class GetCustomerListAccRsp2
        Public AccNo As String
    End Class
End Class

Public Class GetCustomerDetailReq2
    Public Filter As String = ""
    Public AccNo As String = ""
End Class

Public Class GetCustomerDetailRsp2
    Public AccNo As String = ""
    Public CompanyName As String = ""
    Public BillingAddress As String = ""
    Public DeliveryAddress As String = ""

    Public CustomerType As String = ""
    Public Attention As String = ""
    Public CreditTerm As String = ""
    Public CreditLimit As Decimal = 0
    Public OverdueLimit As Decimal = 0

    Public SalesAgent As String = ""
    Public Phone1 As String = ""
    Public Phone2 As String = ""
    Public Fax1 As String = ""
    Public Fax2 As String = ""
    Public Email As String = ""
    Public UDFStatus1 As String = ""
    ''' <summary>
    ''' IsActive is text, not Boolean, and defaults to an empty string.
    ''' </summary>
    Public IsActive As String = "" 'BCE_sync

    Public OutStanding As Decimal = 0
    Public Aging0 As Decimal = 0
    Public Aging1 As Decimal = 0
    Public Aging2 As Decimal = 0
    Public Aging3 As Decimal = 0
    Public Aging4 As Decimal = 0
    Public Aging5 As Decimal = 0
    Public Aging6 As Decimal = 0
    Public Message As String = ""
    Public CurrencyCode As String = ""
    Public BillingAddress1 As String = ""
    Public BillingAddress2 As String = ""
    Public BillingAddress3 As String = ""
    Public BillingAddress4 As String = ""

    ''' <summary>
    ''' Starts as an empty list, so a customer with no history still yields a list that callers can
    ''' iterate without a null check.
    ''' </summary>
    Public PriceHistory As New List(Of GetSellingPriceHistoryRsp)

    Public Class GetSellingPriceHistoryRsp
        Public DocDate As Date
        Public AccNo As String = ""
        Public ItemCode As String = ""
        Public Uom As String = ""
        Public UnitPrice As Decimal = 0
        Public Qty As Decimal = 0

    End Class
End Class

''' <summary>
''' Has the same two fields and defaults as GetCustomerDetailReq2.
''' </summary>
Public Class GetCustomersReq2
    Public Filter As String = ""
    Public AccNo As String = ""
End Class
