''' <summary>
''' Data-only request carrying a version string, and a response carrying a message.
''' </summary>
Public Class TestConnectionReq
    Public Version As String = ""
End Class

Public Class TestConnectionRsp
    Public Message As String = ""
End Class
