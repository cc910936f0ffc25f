''' <summary>
''' Request payload: filter, device identifier and an initially empty account-number list.
''' </summary>
Public Class GetCustomersWithDeviceIDReq
    Public Filter As String = ""
    Public DeviceID As String = ""
    Public AccNo As List(Of String) = New List(Of String)
End Class
