''' <summary>
''' Customer detail payload with the same fields as GetCustomersDetailRsp and no currency code:
''' account, company, addresses, contacts, credit term and limits, sales agent, status fields,
''' outstanding balance, seven aging amounts and a message. Text starts empty, amounts at zero.
''' </summary>
Public Class GetCustomersDetailWithDeviceIDRsp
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
    Public IsActive As String = ""
    Public OutStanding As Decimal = 0
    Public Aging0 As Decimal = 0
    Public Aging1 As Decimal = 0
    Public Aging2 As Decimal = 0
    Public Aging3 As Decimal = 0
    Public Aging4 As Decimal = 0
    Public Aging5 As Decimal = 0
    Public Aging6 As Decimal = 0
    Public Message As String = ""
End Class
