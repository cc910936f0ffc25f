''' <summary>
''' Data-only request and response: a filter in; display term, terms and message out.
''' </summary>
Public Class GetTermReq
    Public Filter As String = ""
End Class

Public Class GetTermsRsp
    Public DisplayTerm As String = ""
    Public Terms As String = ""
    Public Message As String = ""
End Class
