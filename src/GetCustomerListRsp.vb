''' <summary>
''' Response payload: a message plus a list, initially empty, of account-number entries.
''' </summary>
Public Class GetCustomerListRsp
    Public Class GetCustomerListAccRsp

        Public AccNo As String

    End Class

    Public Message As String = ""
    Public ListDetails As List(Of GetCustomerListAccRsp) = New List(Of GetCustomerListAccRsp)
End Class
