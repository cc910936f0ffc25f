Imports drabeLia.Std.Utilities.DataProtection
Imports BCE.AutoCount.Common
Imports BCE.AutoCount.CashSales
Imports BCE.AutoCount.Invoicing
Imports BCE.AutoCount.Invoicing.Sales.SalesOrder
Imports BCE.AutoCount.Invoicing.Sales.ARPayment
Imports BCE.AutoCount.ARAP
Imports BCE.AutoCount.ARAP.ARPayment

''' <summary>
''' Login request body. All three strings start as empty text, so a caller that sets only some of
''' them never leaves the others as Nothing.
''' </summary>
Public Class LoginReq
    Public UserId As String = ""
    Public Password As String = ""
    Public DeviceId As String = ""
End Class

''' <summary>
''' Login result. Valid starts False and Message has no initializer, so a result that is never
''' filled in reads as not valid, with a Nothing message.
''' </summary>
Public Class LoginRsp
    Public Valid As Boolean
    Public Message As String
End Class

''' <summary>
''' Request for the extended settings list. It has the same fields as GetSettingListReq and pairs
''' with GetSettingListRsp2 rather than GetSettingListRsp.
''' </summary>
Public Class GetSettingListReq2
    Public Filter As String = ""
    Public DeviceID As String = ""
End Class
''' <summary>
''' Extended settings response. Beside what GetSettingListRsp holds, it adds Currency, Printing,
''' PermissionSetting and DefaultItemUnitPrice, and its Permission block has one more flag. Every
''' member object and list is created along with the response, so whoever fills it can set fields or
''' add rows directly without checking for Nothing.
''' </summary>
Public Class GetSettingListRsp2
    Public Footer As New Footer_Cls2
    Public Term As New List(Of Term_Cls2)
    Public Tax As New List(Of Tax_Cls2)
    Public PaymentMethod As New List(Of PaymentMethod_Cls2)
    Public Currency As New List(Of Currency_Cls2)
    Public GstSetting As New GstSetting_Cls2
    Public CompanyProfile As New CompanyProfile_Cls2
    Public Permission As New Permission_Cls2
    Public Message As String = ""
    Public Printing As New Printing_Cls2
    Public PermissionSetting As New PermissionSetting_Cls2
    Public DefaultItemUnitPrice As String = ""

    ''' <summary>
    ''' Nested types are reached through their outer class, as
    ''' GetSettingListRsp2.CompanyProfile_Cls2, so they never clash with the same-shaped _Cls types
    ''' of GetSettingListRsp. Moving data between the two responses means copying field by field.
    ''' </summary>
    Public Class CompanyProfile_Cls2
        Public CompanyName As String = ""
        Public RegisterNo As String = ""
        Public Address1 As String = ""
        Public Address2 As String = ""
        Public Address3 As String = ""
        Public Address4 As String = ""
        Public Phone1 As String = ""
        Public Fax1 As String = ""
        Public TaxRegisterNo As String = ""
        ''' <summary>
        ''' Logo has no initializer and stays Nothing until a byte array is assigned, unlike the
        ''' empty-text fields beside it.
        ''' </summary>
        Public Logo As Byte()
    End Class
    Public Class Term_Cls2
        Public DisplayTerm As String = ""
        Public Terms As String = ""
    End Class
    Public Class PaymentMethod_Cls2
        Public PaymentMethod As String = ""
        Public PaymentBy As String = ""
    End Class
    Public Class Currency_Cls2
        Public CurrencyCode As String = ""
        Public CurrencySymbol As String = ""
    End Class
    ''' <summary>
    ''' Both flags are strings, not Booleans, so they hold whatever text the filler writes; nothing
    ''' here limits them to a fixed set of values.
    ''' </summary>
    Public Class GstSetting_Cls2
        Public MyGSTEnabled As String = ""
        Public Inclusive As String = ""
    End Class
    Public Class Footer_Cls2
        Public Caption As String = ""
        Public Enable As String = ""
    End Class
    Public Class Tax_Cls2
        Public TaxType As String = ""
        ''' <summary>
        ''' An unset tax row reads as a zero Percentage.
        ''' </summary>
        Public Percentage As Decimal = 0D
        Public IsDefault As String = ""
    End Class
    Public Class Permission_Cls2
        ''' <summary>
        ''' These permission flags are strings, while the flags in PermissionSetting_Cls2 are
        ''' Booleans.
        ''' </summary>
        Public AllowCashSales As String = ""
        Public AllowCreditSales As String = ""
        ''' <summary>
        ''' AllowCSNegativeQty exists only in this extended block; Permission_Cls of the older
        ''' response stops at the first two flags.
        ''' </summary>
        Public AllowCSNegativeQty As String = ""
    End Class
    ''' <summary>
    ''' Each copy count starts at 1, so a response that never sets them still reports one copy for
    ''' every document kind.
    ''' </summary>
    Public Class Printing_Cls2
        Public NoOfCopyTaxInvoice As Integer = 1
        Public NoOfCopyStockReturn As Integer = 1
        Public NoOfCopyPaymentReceipt As Integer = 1
        Public NoOfCopySalesOrder As Integer = 1
    End Class
    ''' <summary>
    ''' These are real Booleans that default to True, so editing stays allowed for each document
    ''' kind unless the filler sets a flag to False.
    ''' </summary>
    Public Class PermissionSetting_Cls2
        Public AllowEditCashSales As Boolean = True
        Public AllowEditStockReturn As Boolean = True
        Public AllowEditPaymentReceipt As Boolean = True
        Public AllowEditSalesOrder As Boolean = True
    End Class
End Class

''' <summary>
''' Request for the older settings list, with the same two fields as GetSettingListReq2.
''' </summary>
Public Class GetSettingListReq
    Public Filter As String = ""
    Public DeviceID As String = ""
End Class
''' <summary>
''' Older settings response, with no currency, printing or edit-permission data. As in the extended
''' version, every nested object and list is created with the response.
''' </summary>
Public Class GetSettingListRsp
    Public Footer As New Footer_Cls
    Public Term As New List(Of Term_Cls)
    Public Tax As New List(Of Tax_Cls)
    Public PaymentMethod As New List(Of PaymentMethod_Cls)
    Public GstSetting As New GstSetting_Cls
    Public CompanyProfile As New CompanyProfile_Cls
    Public Permission As New Permission_Cls
    Public Message As String = ""
    Public Class CompanyProfile_Cls
        Public CompanyName As String = ""
        Public RegisterNo As String = ""
        Public Address1 As String = ""
        Public Address2 As String = ""
        Public Address3 As String = ""
        Public Address4 As String = ""
        Public Phone1 As String = ""
        Public Fax1 As String = ""
        Public TaxRegisterNo As String = ""
        Public Logo As Byte()
    End Class
    Public Class Term_Cls
        Public DisplayTerm As String = ""
        Public Terms As String = ""
    End Class
    Public Class PaymentMethod_Cls
        Public PaymentMethod As String = ""
        Public PaymentBy As String = ""
    End Class
    Public Class GstSetting_Cls
        Public MyGSTEnabled As String = ""
        Public Inclusive As String = ""
    End Class
    Public Class Footer_Cls
        Public Caption As String = ""
        Public Enable As String = ""
    End Class
    Public Class Tax_Cls
        Public TaxType As String = ""
        Public Percentage As Decimal = 0D
        Public IsDefault As String = ""
    End Class
    Public Class Permission_Cls
        Public AllowCashSales As String = ""
        Public AllowCreditSales As String = ""
    End Class
End Class

Public Class GetItemListReq
    Public Filter As String = ""
    Public DeviceID As String = ""
End Class
''' <summary>
''' ListDetails holds one GetItemListCodeRsp per entry. Each entry carries a single ItemCodes string
''' with no initializer, so an entry added without setting it holds Nothing.
''' </summary>
Public Class GetItemListRsp
    Public Message As String = ""
    Public ListDetails As New List(Of GetItemListCodeRsp)
    Public Class GetItemListCodeRsp
        Public ItemCodes As String
    End Class
End Class

Public Class GetItemDetailReq
    Public Filter As String = ""
    Public ItemCode As String = ""
End Class
''' <summary>
''' Single-item detail response. The header fields describe the item, and Details holds its rows,
''' each repeating the ItemCode.
''' </summary>
Public Class GetItemDetailRsp
    Public ItemCode As String = ""
    Public Description As String = ""
    Public Desc2 As String = ""
    Public ItemType As String = ""
    Public ItemGroup As String = ""
    Public BaseUOM As String = ""
    Public SalesUOM As String = ""
    Public TaxType As String = ""
    Public Message As String = ""
    Public Details As New List(Of ItemDetail_Cls)
    ''' <summary>
    ''' Only this detail row carries Price2 and the minimum and maximum sale prices; the rows of the
    ''' other item responses stop at BalQty. All prices start at 0D, so an unset bound reads as
    ''' zero.
    ''' </summary>
    Public Class ItemDetail_Cls
        Public ItemCode As String = ""
        Public Price As Decimal = 0D
        Public Barcode As String = ""
        Public SalesUOM As String = ""
        Public BalQty As Decimal = 0D
        Public Price2 As Decimal = 0D
        Public MinSalePrice As Decimal = 0D '' Min Sale Price
        Public MaxSalePrice As Decimal = 0D '' Max Sale Price
    End Class
End Class

''' <summary>
''' ItemCodes here is one string, not a list, so how several codes are packed into it is up to the
''' code that writes and reads it.
''' </summary>
Public Class GetItemsReq
    Public Filter As String = ""
    Public ItemCodes As String = ""
End Class
Public Class GetItemsDetailRsp
    Public ItemCode As String = ""
    Public Description As String = ""
    Public Desc2 As String = ""
    Public ItemType As String = ""
    Public ItemGroup As String = ""
    Public BaseUOM As String = ""
    Public SalesUOM As String = ""
    Public TaxType As String = ""
    Public Message As String = ""
    Public Details As New List(Of ItemsDetail_Cls)
    Public Class ItemsDetail_Cls
        Public ItemCode As String = ""
        Public Price As Decimal = 0D
        Public Barcode As String = ""
        Public SalesUOM As String = ""
        Public BalQty As Decimal = 0D
    End Class
End Class

''' <summary>
''' Unlike GetItemsReq, ItemCodes is a List(Of String) created empty with the request, so codes can
''' be added straight away.
''' </summary>
Public Class GetItemsWithDeviceIDReq
    Public Filter As String = ""
    Public DeviceID As String = ""
    Public ItemCodes As New List(Of String)
End Class
''' <summary>
''' Holds the header of a single item plus its detail rows; it has no field for more than one item.
''' </summary>
Public Class GetItemsWithDeviceIDRsp
    Public ItemCode As String = ""
    Public Description As String = ""
    Public Desc2 As String = ""
    Public ItemType As String = ""
    Public ItemGroup As String = ""
    Public BaseUOM As String = ""
    Public SalesUOM As String = ""
    Public TaxType As String = ""
    Public Message As String = ""
    Public Details As New List(Of ItemDetail_Cls)
    Public Class ItemDetail_Cls
        Public ItemCode As String = ""
        Public Price As Decimal = 0D
        Public Barcode As String = ""
        Public SalesUOM As String = ""
        Public BalQty As Decimal = 0D
    End Class
End Class

''' <summary>
''' Same fields as GetItemDetailReq, plus DeviceID.
''' </summary>
Public Class GetItemDetailWithDeviceIDReq
    Public Filter As String = ""
    Public ItemCode As String = ""
    Public DeviceID As String = ""
End Class
''' <summary>
''' Same shape as GetItemsWithDeviceIDRsp, but its nested ItemDetail_Cls is a separate type, so rows
''' can't be passed between the two without copying.
''' </summary>
Public Class GetItemDetailWithDeviceIDRsp
    Public ItemCode As String = ""
    Public Description As String = ""
    Public Desc2 As String = ""
    Public ItemType As String = ""
    Public ItemGroup As String = ""
    Public BaseUOM As String = ""
    Public SalesUOM As String = ""
    Public TaxType As String = ""
    Public Message As String = ""
    Public Details As New List(Of ItemDetail_Cls)
    Public Class ItemDetail_Cls
        Public ItemCode As String = ""
        Public Price As Decimal = 0D
        Public Barcode As String = ""
        Public SalesUOM As String = ""
        Public BalQty As Decimal = 0D
    End Class
End Class

''' <summary>
''' Sales order sent from a device. It carries device facts, the order header and the line items in
''' Details. Totals, discounts and Taxable are kept exactly as the sender fills them; nothing in
''' this class works them out or checks them against the lines.
''' </summary>
Public Class CreateSalesOrderReq
    Public DeviceID As String = ""
    Public Platform As String = ""
    Public Model As String = ""
    Public Version As String = ""
    Public LoginUser As String = ""
    Public Agent As String = ""
    Public SoNo As String = ""
    ''' <summary>
    ''' SoDate has no initializer, so an unset date holds the Date type's default value. That
    ''' differs from CreateARPaymentReq, whose dates default to the construction time.
    ''' </summary>
    Public SoDate As Date
    Public AccNo As String = ""
    Public Customer As String = ""
    Public Term As String = ""
    Public Total As Decimal = 0D
    Public TotalItem As Decimal = 0D
    Public SubTotal As Decimal = 0D
    Public AmountDiscount As Decimal = 0D
    Public PercentageDiscount As Decimal = 0D
    Public TotalValueDiscountPercentage As Decimal = 0D
    Public Taxable As Decimal = 0D
    Public Attention As String = ""
    Public Remark As String = ""
    Public Status As String = ""
    Public Details As New List(Of SoLine_Cls)
    ''' <summary>
    ''' One order line. Every numeric field starts at 0D, and each line carries its own discount,
    ''' tax and total figures apart from the header's.
    ''' </summary>
    Public Class SoLine_Cls
        Public ItemCode As String = ""
        Public Description As String = ""
        Public Price As Decimal = 0D
        Public Qty As Decimal = 0D
        Public Foc As Decimal = 0D
        Public BaseUOM As String = ""
        Public SalesUOM As String = ""
        Public AmountDiscount As Decimal = 0D
        Public SubTotal As Decimal = 0D
        Public TaxType As String = ""
        Public TaxRate As Decimal = 0D
        Public TaxAmount As Decimal = 0D
        Public PercentageDiscount As Decimal = 0D
        Public TotalValueDiscountPercentage As Decimal = 0D
        Public Total As Decimal = 0D
    End Class
End Class
''' <summary>
''' AutocountSoNo starts as empty text while Message has no initializer, so an unfilled result has
''' an empty number and a Nothing message.
''' </summary>
Public Class CreateSalesOrderRsp
    Public Valid As Boolean
    Public AutocountSoNo As String = ""
    Public Message As String
End Class

Public Class PaymentMethodReq
    Public Filter As String = ""
End Class
''' <summary>
''' Message has no initializer and stays Nothing unless set, unlike the two payment fields.
''' </summary>
Public Class PaymentMethodRsp
    Public PaymentMethod As String = ""
    Public PaymentBy As String = ""
    Public Message As String
End Class

''' <summary>
''' Receipt upload. ReceiptDate is set from Date.Now each time a request object is constructed, so
''' an unset date is the moment of construction, not the moment the receipt is handled.
''' </summary>
Public Class CreateARPaymentReq
    Public DeviceID As String = ""
    Public Platform As String = ""
    Public Model As String = ""
    Public Version As String = ""
    Public ReceiptNo As String = ""
    Public ReceiptDate As Date = Date.Now
    Public AccNo As String = ""
    Public CompanyName As String = ""
    Public Details As New List(Of PaymentDetail_Cls)
    Public Remark As String = ""
    ''' <summary>
    ''' One payment line. Its ReceiptDate and ChequeDate also take Date.Now at construction. Cheque
    ''' and Cash sit beside Total, and nothing here checks that they add up to it.
    ''' </summary>
    Public Class PaymentDetail_Cls
        Public PaymentMethod As String = ""
        Public ReceiptDate As Date = Date.Now
        Public ChequeDate As Date = Date.Now
        Public ChequeNo As String = ""
        Public Cheque As Decimal = 0D
        Public Cash As Decimal = 0D
        Public Total As Decimal = 0D
        Public Status As String = ""
        Public Remark As String = ""
    End Class
End Class
''' <summary>
''' AutocountReNo starts as empty text; Message has no initializer and stays Nothing unless set.
''' </summary>
Public Class CreateARPaymentRsp
    Public Valid As Boolean
    Public AutocountReNo As String = ""
    Public Message As String
End Class

Public Class ResetPasswordReq
    Public DeviceID As String = ""
End Class
''' <summary>
''' ResetPassowrdToFalseComplete starts False and reads True only when the filler sets it.
''' </summary>
Public Class ResetPasswordRsp
    Public ResetPassowrdToFalseComplete As Boolean = False
    Public Message As String = ""
End Class

''' <summary>
''' Licence request carrying the same device and software fields as License_Cls, plus a Message
''' field.
''' </summary>
Public Class GetLicenseReq
    Public DeviceID As String = ""
    Public Platform As String = ""
    Public Model As String = ""
    Public DeviceVersion As String = ""
    Public SoftwareVersion As String = ""
    Public Message As String = ""
End Class
''' <summary>
''' IsValid is a string while Disable is a Boolean. ExpiringDate and LastRenew have no initializer
''' and hold the Date default until set, and ResetPassword starts False.
''' </summary>
Public Class GetLicenseRsp
    Public ExpiringDate As Date
    Public LastRenew As Date
    Public Encrypt As String = ""
    Public IsValid As String = ""
    Public Digit As String = ""
    Public Disable As Boolean
    Public Message As String = ""
    Public ResetPassword As Boolean = False
End Class

''' <summary>
''' Licence record holding the device fields of GetLicenseReq together with the ExpiringDate,
''' LastRenew, Encrypt and Digit fields of GetLicenseRsp, so one object can keep what was sent and
''' what came back.
''' </summary>
Public Class License_Cls
    Public DeviceID As String = ""
    Public Platform As String = ""
    Public Model As String = ""
    Public DeviceVersion As String = ""
    Public SoftwareVersion As String = ""
    Public ExpiringDate As Date
    Public LastRenew As Date
    Public Encrypt As String = ""
    Public Digit As String = ""
End Class

Public Class GetGatewayVersionReq
    Public AppVersion As String = ""
End Class

Public Class GetGatewayVersionRsp
    Public GatewayVersion As String = ""
    Public Message As String = ""
End Class

''' <summary>
''' The next number is carried as a string, with Message alongside for the caller to read.
''' </summary>
Public Class NextNumber_Cls
    Public NextNumber As String = ""
    Public Message As String = ""
End Class

''' <summary>
''' Server settings for the database link, the application login, the listener and the licence
''' source. Numeric fields start at 0 except ListenMaxConn at 100 and DelayProgram at 30, and
''' DefaultSA starts False.
''' </summary>
Public Class ServerConfig_Cls
    Public DBServer As String = "" '' Database server name
    Public DBName As String = ""  '' Database name
    Public DBUser As String = "" '' Database login name for login
    Public DBPassword As String = "" '' Database login password for login
    Public AcUser As String = ""    '' AutoCount user name
    Public AcPassword As String = ""    '' AutoCount user password
    ''' <summary>
    ''' ListenIpAddr starts empty and ListenIpPort at 0; nothing in this class checks them before
    ''' use.
    ''' </summary>
    Public ListenIpAddr As String = ""
    Public ListenIpPort As Integer = 0
    Public ListenMaxConn As Integer = 100
    Public LicenseType As String = ""
    Public DongleServerName As String = ""
    Public DonglePort As Integer = 0
    Public DelayProgram As Integer = 30
    Public DefaultSA As Boolean = False

End Class
