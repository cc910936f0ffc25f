' Turns a DataSet of aging-report result tables into typed lists, one list per recognised table
' name. The Friend constructor walks every table and, for each row, builds the row class that
' matches the table's name and appends it to that table's list. The lists are public fields that
' callers read after construction. Rows keep their table order within each list, and tables with
' other names add nothing.
Imports System.Data.SqlClient
Imports BCE.Data
Imports BCE.AutoCount.Common
Imports drabeLia.BusinessLayer

Namespace DataLayer
Public Class DebtorAging_Cls

#Region "Constructor"
    ''' <summary>
    ''' Leaves all nineteen lists empty, because the field initializers create them and nothing
    ''' fills them.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills the lists from ds_Data, which must not be Nothing: reading its Tables property would
    ''' then throw NullReferenceException. Calling this twice on one instance is impossible, so each
    ''' list holds exactly the rows of one load.
    ''' </summary>
    Friend Sub New(ds_Data As DataSet)
        Dim i, k As Integer

        ' Visits tables by index, so a table's position in the DataSet does not matter, only its
        ' name.
        For i = 0 To ds_Data.Tables.Count - 1
            ' Skips empty tables, whose lists then stay empty rather than Nothing.
            If ds_Data.Tables(i).Rows.Count > 0 Then
                For k = 0 To ds_Data.Tables(i).Rows.Count - 1
                    ' The name is tested again for every row, not once per table. A table named,
                    ' say, "Summary" runs through its rows and matches no branch, so it is
                    ' silently dropped. A table with three rows named "Payment" adds three
                    ' Payment_Cls objects to lst_Payment.
                    If ds_Data.Tables(i).TableName = "Master" Then
                        ' Each row gets its own new wrapper object built from that DataRow, so one
                        ' wrapper stands for one source row.
                        lst_Master.Add(New Master_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "Detail" Then
                        lst_Detail.Add(New Detail_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "PaymentInFuture" Then
                        lst_PaymentInFuture.Add(New PaymentInFuture_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "Payment" Then
                        lst_Payment.Add(New Payment_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "PaymentReturn" Then
                        lst_PaymentReturn.Add(New PaymentReturn_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "CNInFuture" Then
                        lst_CNInFuture.Add(New CNInFuture_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "CN" Then
                        lst_CN.Add(New CN_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "RefundInFuture" Then
                        lst_RefundInFuture.Add(New RefundInFuture_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "Refund" Then
                        lst_Refund.Add(New Refund_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "RefundReturn" Then
                        lst_RefundReturn.Add(New RefundReturn_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "ContraInFuture" Then
                        lst_ContraInFuture.Add(New ContraInFuture_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "Contra" Then
                        lst_Contra.Add(New Contra_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "MTDPay" Then
                        lst_MTDPay.Add(New MTDPay_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "PDCheque" Then
                        lst_PDCheque.Add(New PDCheque_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "MTDSPA" Then
                        lst_MTDSPA.Add(New MTDSPA_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "YTDSPA" Then
                        lst_YTDSPA.Add(New YTDSPA_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "LastPayDate" Then
                        lst_LastPayDate.Add(New LastPayDate_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "LastPayAmount" Then
                        lst_LastPayAmount.Add(New LastPayAmount_Cls(ds_Data.Tables(i).Rows(k)))
                    ElseIf ds_Data.Tables(i).TableName = "PostDatedChequePayment" Then
                        lst_PostDatedChequePayment.Add(New PostDatedChequePayment_Cls(ds_Data.Tables(i).Rows(k)))
                    End If
                Next
            End If
        Next
    End Sub
#End Region

#Region "Class Properties"
    ''' <summary>
    ''' VB runs these field initializers before the constructor body, so every list already exists
    ''' when the Friend constructor calls Add. Being public fields, they can also be replaced or
    ''' changed by any caller afterwards.
    ''' </summary>
    Public lst_Master As List(Of Master_Cls) = New List(Of Master_Cls)
    Public lst_Detail As List(Of Detail_Cls) = New List(Of Detail_Cls)
    Public lst_PaymentInFuture As List(Of PaymentInFuture_Cls) = New List(Of PaymentInFuture_Cls)
    Public lst_Payment As List(Of Payment_Cls) = New List(Of Payment_Cls)
    Public lst_PaymentReturn As List(Of PaymentReturn_Cls) = New List(Of PaymentReturn_Cls)
    Public lst_CNInFuture As List(Of CNInFuture_Cls) = New List(Of CNInFuture_Cls)
    Public lst_CN As List(Of CN_Cls) = New List(Of CN_Cls)
    Public lst_RefundInFuture As List(Of RefundInFuture_Cls) = New List(Of RefundInFuture_Cls)
    Public lst_Refund As List(Of Refund_Cls) = New List(Of Refund_Cls)
    Public lst_RefundReturn As List(Of RefundReturn_Cls) = New List(Of RefundReturn_Cls)
    Public lst_ContraInFuture As List(Of ContraInFuture_Cls) = New List(Of ContraInFuture_Cls)
    Public lst_Contra As List(Of Contra_Cls) = New List(Of Contra_Cls)
    Public lst_MTDPay As List(Of MTDPay_Cls) = New List(Of MTDPay_Cls)
    Public lst_PDCheque As List(Of PDCheque_Cls) = New List(Of PDCheque_Cls)
    Public lst_MTDSPA As List(Of MTDSPA_Cls) = New List(Of MTDSPA_Cls)
    Public lst_YTDSPA As List(Of YTDSPA_Cls) = New List(Of YTDSPA_Cls)
    Public lst_LastPayDate As List(Of LastPayDate_Cls) = New List(Of LastPayDate_Cls)
    Public lst_LastPayAmount As List(Of LastPayAmount_Cls) = New List(Of LastPayAmount_Cls)
    ''' <summary>
    ''' Filled only from a table named "PostDatedChequePayment", which is separate from the
    ''' "PDCheque" table that feeds lst_PDCheque.
    ''' </summary>
    Public lst_PostDatedChequePayment As List(Of PostDatedChequePayment_Cls) = New List(Of PostDatedChequePayment_Cls)
#End Region


End Class
End Namespace
