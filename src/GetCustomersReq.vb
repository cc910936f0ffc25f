''' <summary>
''' Request payload carrying a filter string and one account number.
''' </summary>
Public Class GetCustomersReq
    Public Filter As String = ""
    Public AccNo As String = ""
End Class
