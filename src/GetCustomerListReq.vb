''' <summary>
''' Request payload carrying a filter string and a device identifier.
''' </summary>
Public Class GetCustomerListReq
    Public Filter As String = ""
    Public DeviceID As String = ""
End Class
