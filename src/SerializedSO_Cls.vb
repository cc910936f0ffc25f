''' <summary>
''' Sales order shape: a header with debtor, date, terms, agent, notes and footer values, plus a
''' list of detail lines with item, quantity, price, UOM, project, discount and free quantity.
''' DocDate takes the time of construction, and the header Discount is Decimal while a line's
''' Discount is text.
''' </summary>
Public Class SerializedSO_Cls
    'Deny Editing
    Sub New()
    End Sub

    Public DocNo As String = ""
    Public DocNoFormatName As String = "" 'I-01308,QO-00004
    Public DebtorCode As String = ""
    Public DocDate As Date = Date.Now
    Public Attention As String = ""
    Public Remark1 As String = ""
    Public Note As String = ""
    Public DisplayTerm As String = ""
    Public Agent As String = ""
    Public Discount As Decimal = 0
    Public Footer1Param As Decimal = 0
    Public Footer1Amt As Decimal = 0

    Public Details As New List(Of SODetail_Cls)

    Public Class SODetail_Cls
        'Deny Editing
        Public Sub New()
        End Sub
        Public ItemCode As String = ""
        Public Description As String = ""
        Public Qty As Decimal = 0
        Public UnitPrice As Decimal = 0
        Public UOM As String = ""
        Public ProjNo As String = ""
        Public Discount As String = ""
        Public FocQty As Decimal = 0
    End Class
End Class
