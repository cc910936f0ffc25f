Imports System.Math
Imports BCE.Data
Imports BCE.AutoCount.SearchFilter
Imports BCE.AutoCount.Controls
Imports System.ServiceModel
Imports BCE.AutoCount
Imports BCE.AutoCount.Authentication
Imports BCE.AutoCount.DataFilter
Imports BCE.AutoCount.UserPreference
Imports BCE.AutoCount.XtraUtils
Imports Newtonsoft.Json


Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Gateway Server"
#End Region


#Region "Gateway Component"

    ''' <summary>
    ''' Handles every message a gateway client sends by branching on the header's Function code.
    ''' Each branch reads the payload as that function's request type, calls one worker method on
    ''' this form, and sends the result back to the same client id. The reply copies the request's
    ''' header Version and uses the matching response code. A Function code not listed here is only
    ''' shown and logged, and no reply is sent.
    ''' </summary>
    Private Sub Lobj_GatewayServer_ClientMessageReceived(int_ClientId As Integer, obj_Msg As GatewayServer.Message) Handles Lobj_GatewayServer.ClientMessageReceived

        ' The "G" format writes the enum member's name, or its number when the value has no
        ' defined name, so unknown codes still show up readably.
        AddToList("Client Message Received : " & int_ClientId & ", Function : " & obj_Msg.MsgHeader.Function.ToString("G"))
        ' Writes the same client id and function text to the log as the on-screen list shows, so
        ' the two can be matched up.
        Lobj_Logger.LogEntry("", "Lobj_GatewayServer_ClientMessageReceived", "Client Message Received : " & int_ClientId & ", Function : " & obj_Msg.MsgHeader.Function.ToString("G"), TraceEventType.Information)

        ' ValidateUser is the only branch that changes per-client state on the gateway, because a
        ' valid result is recorded on the client handler before the reply goes out.
        If obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.ValidateUser Then

            ' GetContent is given the expected type, so the client must send a payload shaped as a
            ' LoginReq for this function code.
            Dim obj_LoginReq As LoginReq = obj_Msg.MsgContent.GetContent(GetType(LoginReq))
            Dim str_Msg As String = ""
            ' Only the user id and device id are shown; the password is passed on to
            ' AutocountLogin and not displayed.
            AddToList("User Id : " & obj_LoginReq.UserId & ", Device Id : " & obj_LoginReq.DeviceId)
            ' AutocountLogin returns an empty string on success and a readable reason otherwise,
            ' so the result is checked by comparing it to "".
            str_Msg = AutocountLogin(obj_LoginReq.UserId, obj_LoginReq.Password)
            Dim obj_LoginResp As New LoginRsp
            ' Example: a wrong password makes AutocountLogin return "Invalid User or Password.",
            ' so Valid is False and that text is sent as Message; a good login sends Valid True
            ' with an empty Message.
            If str_Msg = "" Then
                obj_LoginResp.Valid = True
                obj_LoginResp.Message = ""
            Else
                obj_LoginResp.Valid = False
                obj_LoginResp.Message = str_Msg
            End If
            ' Every branch builds a new Message rather than reusing the request object, so the
            ' incoming message is never changed.
            Dim obj_Message = New GatewayServer.Message()
            ' Copying the request's Version means the reply declares the same message version the
            ' client used.
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.ValidateUserRsp
            obj_Message.MsgContent.SetContent(obj_LoginResp)
            ' The handler is looked up once here and used twice below, for Login and Send.
            Dim obj_GWClient As GatewayServer.ClientHandler = Lobj_GatewayServer.GetClient(int_ClientId)
            ' Login runs only for a valid result and before Send, so by the time the client
            ' receives Valid = True the handler has already recorded the user and device ids. A
            ' failed login still gets a reply, but Login is not called.
            If obj_LoginResp.Valid Then
                obj_GWClient.Login(obj_LoginReq.UserId, obj_LoginReq.DeviceId)
            End If
            obj_GWClient.Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemList Then
            ' Only the request's DeviceID is passed on, so the item list returned depends on the
            ' requesting device and not on the connection.
            Dim obj_GetItemList As GetItemListReq = obj_Msg.MsgContent.GetContent(GetType(GetItemListReq))
            Dim obj_GetItemListRsp As GetItemListRsp = GetItemList(obj_GetItemList.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemListRsp
            obj_Message.MsgContent.SetContent(obj_GetItemListRsp)
            ' Later branches look the client up again with GetClient at the moment of sending
            ' instead of keeping a handler variable.
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemDetails Then
            ' Looks up one item by ItemCode alone; no device id is taken from this request type.
            Dim obj_GetItemDetail As GetItemDetailReq = obj_Msg.MsgContent.GetContent(GetType(GetItemDetailReq))
            Dim obj_GetItemDetailRsp As GetItemDetailRsp = GetItemDetail(obj_GetItemDetail.ItemCode)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemDetailsRsp
            obj_Message.MsgContent.SetContent(obj_GetItemDetailRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemDetailsWithDeviceID Then
            ' Shares the GetItemDetailRsp reply type with GetItemDetails, but calls the
            ' device-aware method and replies with its own response code, so clients can tell the
            ' two replies apart.
            Dim obj_GetItemDetail As GetItemDetailWithDeviceIDReq = obj_Msg.MsgContent.GetContent(GetType(GetItemDetailWithDeviceIDReq))
            Dim obj_GetItemDetailRsp As GetItemDetailRsp = GetItemDetailWithDeviceID(obj_GetItemDetail.ItemCode, obj_GetItemDetail.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemDetailsWithDeviceIDRsp
            obj_Message.MsgContent.SetContent(obj_GetItemDetailRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItems Then

            ' The payload for GetItems is a bare list of strings rather than a request object, so
            ' it has no device id, and the whole list goes to GetItems in one call.
            Dim obj_GetItemList As List(Of String) = obj_Msg.MsgContent.GetContent(GetType(List(Of String)))
            Dim obj_GetItems As List(Of GetItemDetailRsp) = GetItems(obj_GetItemList)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemsRsp
            obj_Message.MsgContent.SetContent(obj_GetItems)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemsWithDeviceID Then

            ' The argument order is DeviceID first and then ItemCodes, the reverse of the order
            ' used for GetCustomersWithDeviceID below.
            Dim obj_GetItem As GetItemsWithDeviceIDReq = obj_Msg.MsgContent.GetContent(GetType(GetItemsWithDeviceIDReq))
            Dim obj_GetItems As List(Of GetItemDetailRsp) = GetItemsWithDeviceID(obj_GetItem.DeviceID, obj_GetItem.ItemCodes)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetItemsWithDeviceIDRsp
            obj_Message.MsgContent.SetContent(obj_GetItems)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomerList Then
            ' The customer list is chosen by the request's DeviceID only.
            Dim obj_GetCustomerList As GetCustomerListReq = obj_Msg.MsgContent.GetContent(GetType(GetCustomerListReq))
            Dim obj_GetCustomerListRsp As GetCustomerListRsp = GetCustomerList(obj_GetCustomerList.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomerListRsp
            obj_Message.MsgContent.SetContent(obj_GetCustomerListRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustoerDetails Then
            ' The enum members GetCustoerDetails and GetCustoerDetailsRsp are used with their
            ' names exactly as they are declared.
            Dim obj_GetCustomerDetailList As GetCustomerDetailReq = obj_Msg.MsgContent.GetContent(GetType(GetCustomerDetailReq))
            Dim obj_GetCustomerDetailListRsp As GetCustomerDetailRsp = GetCustomerDetail(obj_GetCustomerDetailList.AccNo)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustoerDetailsRsp
            obj_Message.MsgContent.SetContent(obj_GetCustomerDetailListRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomers Then

            ' Like GetItems, this reads a bare list of strings, and the reply code is
            ' GetCustomerRsp rather than a name ending in "sRsp".
            Dim obj_GetCustomerList As List(Of String) = obj_Msg.MsgContent.GetContent(GetType(List(Of String)))
            Dim obj_GetCustomers As List(Of GetCustomerDetailRsp) = GetCustomers(obj_GetCustomerList)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomerRsp
            obj_Message.MsgContent.SetContent(obj_GetCustomers)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomersWithDeviceID Then

            ' Here AccNo comes before DeviceID, and the reply is a list of GetCustomerDetailRsp2,
            ' not of GetCustomerDetailRsp.
            Dim obj_GetCustomers As GetCustomersWithDeviceIDReq = obj_Msg.MsgContent.GetContent(GetType(GetCustomersWithDeviceIDReq))
            Dim obj_GetCustomersRsp As List(Of GetCustomerDetailRsp2) = GetCustomersWithDeviceID(obj_GetCustomers.AccNo, obj_GetCustomers.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomersWithDeviceIDRsp
            obj_Message.MsgContent.SetContent(obj_GetCustomersRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSetting Then
            ' Uses the first-generation setting types, GetSettingListReq and GetSettingListRsp.
            ' The currency, printing and permission variants below use the "2" types instead.
            Dim obj_GetSetting As GetSettingListReq = obj_Msg.MsgContent.GetContent(GetType(GetSettingListReq))
            Dim obj_GetSettingRsp As GetSettingListRsp = GetSetting(obj_GetSetting.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingRsp
            obj_Message.MsgContent.SetContent(obj_GetSettingRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateSalesOrder Then
            ' The whole request object is handed to CreateSo, so every field the client sends
            ' reaches the sales-order code without any change here.
            Dim obj_SO As CreateSalesOrderReq = obj_Msg.MsgContent.GetContent(GetType(CreateSalesOrderReq))
            Dim obj_SORsp As CreateSalesOrderRsp = CreateSo(obj_SO)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateSalesOrderRsp
            obj_Message.MsgContent.SetContent(obj_SORsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateCashSales Then

            ' The whole CreateCashSalesReq is passed through to CreateCashSales.
            Dim obj_CS As CreateCashSalesReq = obj_Msg.MsgContent.GetContent(GetType(CreateCashSalesReq))
            Dim obj_CSRsp As CreateCashSalesRsp = CreateCashSales(obj_CS)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateCashSalesRsp
            obj_Message.MsgContent.SetContent(obj_CSRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateNewCashSales Then

            ' Uses the same request and response types as CreateCashSales but a different worker
            ' and reply code. Keep the two branches separate, because a client tells the replies
            ' apart only by Function.
            Dim obj_CS As CreateCashSalesReq = obj_Msg.MsgContent.GetContent(GetType(CreateCashSalesReq))
            Dim obj_CSRsp As CreateCashSalesRsp = CreateNewCashSales(obj_CS)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateNewCashSalesRsp
            obj_Message.MsgContent.SetContent(obj_CSRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateARPayment Then
            ' An AR payment request is handled by CreatePaymentReceipt and answered with
            ' CreateARPaymentRsp.
            Dim obj_ARPayReq As CreateARPaymentReq = obj_Msg.MsgContent.GetContent(GetType(CreateARPaymentReq))
            Dim obj_ARPayRsp As CreateARPaymentRsp = CreatePaymentReceipt(obj_ARPayReq)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateARPaymentRsp
            obj_Message.MsgContent.SetContent(obj_ARPayRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateCreditNote Then

            ' The credit-note request is passed whole to CreateCN.
            Dim obj_CNReq As CreditNoteReq = obj_Msg.MsgContent.GetContent(GetType(CreditNoteReq))
            Dim obj_CNRsp As CreditNoteRsp = CreateCN(obj_CNReq)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.CreateCreditNoteRsp
            obj_Message.MsgContent.SetContent(obj_CNRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetLicense Then

            ' GetLicense receives the full request object rather than a single field taken from
            ' it.
            Dim obj_GetLicense As GetLicenseReq = obj_Msg.MsgContent.GetContent(GetType(GetLicenseReq))
            Dim obj_GetLicenseRsp As GetLicenseRsp = GetLicense(obj_GetLicense)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetLicenseRsp
            obj_Message.MsgContent.SetContent(obj_GetLicenseRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.TestConnection Then

            ' Unlike the other branches, the response object is created here and only its Message
            ' is filled from the worker's string result.
            Dim obj_TestConnectionReq As TestConnectionReq = obj_Msg.MsgContent.GetContent(GetType(TestConnectionReq))
            Dim obj_TestConnectionRsp As New TestConnectionRsp
            ' The Version passed here is a field of the request payload and is separate from
            ' MsgHeader.Version, which is echoed into the reply header.
            obj_TestConnectionRsp.Message = TestConnection(obj_TestConnectionReq.Version)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.TestConnectionRsp
            obj_Message.MsgContent.SetContent(obj_TestConnectionRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomerDetailWithPriceHistory Then
            ' The price-history variant uses the "2" request and response types, and only AccNo is
            ' taken from the request.
            Dim obj_GetCustomerDetailList As GetCustomerDetailReq2 = obj_Msg.MsgContent.GetContent(GetType(GetCustomerDetailReq2))
            Dim obj_GetCustomerDetailListRsp As GetCustomerDetailRsp2 = GetCustomerDetailWithPriceHistory(obj_GetCustomerDetailList.AccNo)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomerDetailWithPriceHistoryRsp
            obj_Message.MsgContent.SetContent(obj_GetCustomerDetailListRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingWithCurrency Then
            ' GetSettingWithCurrency, GetSettingWithPrinting and GetSettingWithPermission all read
            ' GetSettingListReq2 and return GetSettingListRsp2. They differ only in the worker
            ' called and the reply code.
            Dim obj_GetSetting As GetSettingListReq2 = obj_Msg.MsgContent.GetContent(GetType(GetSettingListReq2))
            Dim obj_GetSettingRsp As GetSettingListRsp2 = GetSettingWithCurrency(obj_GetSetting.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingWithCurrencyRsp
            obj_Message.MsgContent.SetContent(obj_GetSettingRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomersWithCurrencyCode Then

            ' Another bare string list. Note the reply element type is GetCustomersDetailRsp2,
            ' with a plural "Customers", which is a different type from GetCustomerDetailRsp2.
            Dim obj_GetCustomerList As List(Of String) = obj_Msg.MsgContent.GetContent(GetType(List(Of String)))
            Dim obj_GetCustomers As List(Of GetCustomersDetailRsp2) = GetCustomersWithCurrencyCode(obj_GetCustomerList)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetCustomersWithCurrencyCodeRsp
            obj_Message.MsgContent.SetContent(obj_GetCustomers)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetGatewayVersion Then

            ' The client's AppVersion is the only input to GetGatewayVersion.
            Dim obj_GetGatewayVersion As GetGatewayVersionReq = obj_Msg.MsgContent.GetContent(GetType(GetGatewayVersionReq))
            Dim obj_GetGatewayVersionRsp As GetGatewayVersionRsp = GetGatewayVersion(obj_GetGatewayVersion.AppVersion)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetGatewayVersionRsp
            obj_Message.MsgContent.SetContent(obj_GetGatewayVersionRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingWithPrinting Then
            ' Same request and response types as the currency variant, answered with
            ' GetSettingWithPrintingRsp.
            Dim obj_GetSetting As GetSettingListReq2 = obj_Msg.MsgContent.GetContent(GetType(GetSettingListReq2))
            Dim obj_GetSettingRsp As GetSettingListRsp2 = GetSettingWithPrinting(obj_GetSetting.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingWithPrintingRsp
            obj_Message.MsgContent.SetContent(obj_GetSettingRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingWithPermission Then
            ' Same types again, answered with GetSettingWithPermissionRsp.
            Dim obj_GetSetting As GetSettingListReq2 = obj_Msg.MsgContent.GetContent(GetType(GetSettingListReq2))
            Dim obj_GetSettingRsp As GetSettingListRsp2 = GetSettingWithPermission(obj_GetSetting.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingWithPermissionRsp
            obj_Message.MsgContent.SetContent(obj_GetSettingRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        ElseIf obj_Msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.ResetPasswordToFalse Then

            ' Only the DeviceID from ResetPasswordReq is passed to UpdateResetPasswordToFalse.
            Dim obj_ResetPassword As ResetPasswordReq = obj_Msg.MsgContent.GetContent(GetType(ResetPasswordReq))
            Dim obj_ResetPasswordRsp As ResetPasswordRsp = UpdateResetPasswordToFalse(obj_ResetPassword.DeviceID)
            Dim obj_Message = New GatewayServer.Message()
            obj_Message.MsgHeader.Version = obj_Msg.MsgHeader.Version
            obj_Message.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.ResetPasswordToFalseRsp
            obj_Message.MsgContent.SetContent(obj_ResetPasswordRsp)
            Lobj_GatewayServer.GetClient(int_ClientId).Send(obj_Message)

        End If

    End Sub

    ''' <summary>
    ''' Raised by the gateway after a message goes out to a client, so it pairs each reply with its
    ''' request in the list and the log.
    ''' </summary>
    Private Sub Lobj_GatewayServer_ClientMessageSent(int_ClientId As Integer, obj_Msg As GatewayServer.Message) Handles Lobj_GatewayServer.ClientMessageSent

        AddToList("Client Message Sent : " & int_ClientId & ", Function : " & obj_Msg.MsgHeader.Function.ToString("G"))
        Lobj_Logger.LogEntry("", "Lobj_GatewayServer_ClientMessageSent", "Client Message Sent : " & int_ClientId & ", Function : " & obj_Msg.MsgHeader.Function.ToString("G"), TraceEventType.Information)


    End Sub

    ''' <summary>
    ''' Shows and logs the text the gateway passes when it starts listening. The text comes from the
    ''' server and is not built here.
    ''' </summary>
    Private Sub Lobj_GatewayServer_StartListening(str_Msg As String) Handles Lobj_GatewayServer.StartListening
        AddToList(str_Msg)
        Lobj_Logger.LogEntry("", "Lobj_GatewayServer_ClientMessageSent", str_Msg, TraceEventType.Information)

    End Sub


#End Region

#Region "Autocount Login Function"

    ''' <summary>
    ''' Checks a user against the database and returns "" when login is allowed, or a message that
    ''' says why not. The user must pass Authenticate and must also be an active sales agent whose
    ''' code equals the user id. Any exception is caught, and its message becomes the result.
    ''' </summary>
    Public Function AutocountLogin(ByVal str_UserID As String, ByVal str_Password As String) As String
        ' Stays empty unless a failure branch or the exception handler sets it, so falling through
        ' every check means success.
        Dim str_Result As String = ""
        Dim str_Desp As String = "AutocountLogin"
        ' The log text starts with the user id only and gets ", Result = ..." appended as the
        ' checks finish. Example: a user "U1" with no active agent row ends as "Parameters,User ID
        ' : U1, Result = This User NOT a Sales Agent!".
        Dim str_Log As String = "Parameters,User ID : " & str_UserID
        Try
            Lobj_Logger.LogEntry(str_UserID, str_Desp, str_Log, System.Diagnostics.TraceEventType.Information)
            AddToList("AutocountLogin")

            ' A new DBSession is built from the shared Lobj_DBSetting on every call, so no session
            ' state carries over between logins.
            Dim obj_DBSess As DBSession = DBSession.Create(Lobj_DBSetting)
            ' The flag is set before Authenticate is called so that it applies to the check below.
            obj_DBSess.UseEncryptedPassword = True
            Lobj_Logger.LogEntry(str_UserID, str_Desp, str_Log, System.Diagnostics.TraceEventType.Information)

            ' The agent lookup runs only after authentication succeeds, so a bad password never
            ' reaches the SalesAgent query.
            If obj_DBSess.Authenticate(str_UserID, str_Password) = True Then
                ' The user id fills the "?" parameter, and only rows with IsActive = 'T' count, so
                ' an inactive agent is treated the same as a missing one.
                Dim dt2 As DataTable = Lobj_DBSetting.GetDataTable("select SalesAgent from SalesAgent where IsActive='T' and SalesAgent=?", False, str_UserID)
                ' Zero rows means the user is authenticated but not an active sales agent, and
                ' login is refused with its own message.
                If dt2.Rows.Count <= 0 Then
                    str_Result = "This User NOT a Sales Agent!"
                    str_Log = str_Log & ", Result = " & str_Result
                Else
                    str_Log = str_Log & ", Result = OK"
                End If

            Else
                ' Authenticate returning False gives one combined message and does not say whether
                ' the user id or the password was wrong.
                str_Result = "Invalid User or Password."
                str_Log = str_Log & ", Result = " & str_Result
            End If


        Catch ex As Exception
            ' On an exception, the exception's message is both added to the log text and returned,
            ' so the caller treats it as a failed login.
            str_Log &= ", Result = Error, Exception : " & ex.Message
            str_Result = ex.Message
            Lobj_Logger.LogException(str_UserID, str_Desp, ex)
        End Try
        ' Sits outside the Try, so the final result is logged and displayed on success, on refusal
        ' and after an exception alike.
        Lobj_Logger.LogEntry(str_UserID, str_Desp, str_Log, System.Diagnostics.TraceEventType.Information)
        AddToList(str_Log)
        ' ValidateUser copies this string into the reply's Message when it is not empty.
        Return str_Result
    End Function


#End Region
End Class
