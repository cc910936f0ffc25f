''' <summary>
''' Request payload naming a filter string and one customer account number.
''' </summary>
Public Class GetCustomerDetailReq
    Public Filter As String = ""
    Public AccNo As String = ""
End Class
