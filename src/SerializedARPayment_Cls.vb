''' <summary>
''' Payment header for a debtor, holding document number, date and note, plus a list of detail lines
''' that each give method, cheque number, payer, amount, remark and collector. DocDate takes the
''' time of construction, and Details starts as an empty list rather than Nothing.
''' </summary>
Public Class SerializedARPayment_Cls
    'Deny Editing
    Sub New()
    End Sub

    Public DocNo As String = ""
    Public DebtorCode As String = ""
    Public DocDate As Date = Date.Now
    Public Note As String = ""

    Public Details As New List(Of PaymentDetail_Cls)

    Public Class PaymentDetail_Cls
        'Deny Editing
        Public Sub New()
        End Sub

        Public PaymentMethod As String = ""
        Public ChequeNo As String = ""
        Public PaymentBy As String = ""
        Public PaymentAmt As Decimal = 0
        Public RCRemark As String = ""
        Public Collector As String = ""
    End Class
End Class
