''' <summary>
''' Data-only request and response: a filter in; tax type, percentage and message out.
''' </summary>
Public Class GetTaxListReq
    Public Filter As String = ""
End Class

Public Class GetTaxListRsp
    Public TaxType As String = ""
    Public Percentage As Decimal = Nothing
    Public Message As String = ""
End Class
