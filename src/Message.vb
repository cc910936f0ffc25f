Imports Newtonsoft.Json

#Region "SyncGateway Monitor"
Partial Public Class GatewayServer

    ''' <summary>
    ''' A wire message is a 4-character big-endian length, a 10-character header, then content. Each
    ''' character stands for one byte.
    ''' </summary>
    Public Class Message

        ''' <summary>
        ''' Shared by every Message, so sequence numbers increase across all clients in the process.
        ''' </summary>
        Private Shared Lint_MsgSeqNo As Integer = 0

        Private Lobj_Header As New Message.Header
        Private Lobj_Content As New Message.Content

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Parses the frame at the front of str_Msg and, through ByRef, leaves only what follows
        ''' it. ClientHandler relies on this to drain its buffer.
        ''' </summary>
        Public Sub New(ByRef str_Msg As String)

            Dim str_MsgLen As String = str_Msg.Substring(0, 4)
            Dim str_Header As String = str_Msg.Substring(4, Header.HeaderLength)

            ' Uses the same big-endian decoding as ClientHandler. The length counts header plus
            ' content, not the prefix.
            Dim int_MsgLen As Integer = Convert.ToByte(Asc(str_MsgLen(0))) * &H1000000 + Convert.ToByte(Asc(str_MsgLen(1))) * &H10000 + Convert.ToByte(Asc(str_MsgLen(2))) * &H100 + Convert.ToByte(Asc(str_MsgLen(3)))
            ' Content starts after 4 prefix and 10 header characters. With a length of 12 it is
            ' the 2 characters at positions 14 and 15, and 16 characters are then removed.
            Dim str_Content As String = str_Msg.Substring(14, int_MsgLen - Header.HeaderLength)
            str_Msg = str_Msg.Substring(4 + int_MsgLen)

            Lobj_Header = New Message.Header(str_Header)
            Lobj_Content = New Message.Content(str_Content)


        End Sub

        Property MsgHeader As Message.Header
            Get

                Return Lobj_Header

            End Get
            Set(value As Message.Header)

                Lobj_Header = value

            End Set
        End Property

        Property MsgContent As Message.Content
            Get

                Return Lobj_Content

            End Get
            Set(value As Message.Content)

                Lobj_Content = value

            End Set
        End Property

        Public Overrides Function ToString() As String

            Dim byt_MsgLen() As Byte
            Dim sb_Msg, sb_MsgAll As New System.Text.StringBuilder
            Try

                ' A zero sequence number is filled in here, which changes this object's header.
                If MsgHeader.SeqNo = 0 Then MsgHeader.SeqNo = GetNextSeqNo()

                sb_Msg.Append(MsgHeader.ToString)

                If MsgContent.ContentInText IsNot Nothing AndAlso MsgContent.ContentInText <> "" Then
                    ' Versions above 1 send content as UTF-16 little-endian bytes, one character
                    ' per byte, so "{}" becomes 7B,00,7D,00. Version 1 appends the text as it is.
                    If MsgHeader.Version > 1 Then
                        Dim byt_Content() As Byte = System.Text.Encoding.Unicode.GetBytes(MsgContent.ContentInText)
                        For I As Integer = 0 To byt_Content.Length - 1
                            sb_Msg.Append(Chr(byt_Content(I)))
                        Next
                    Else
                        sb_Msg.Append(MsgContent.ContentInText)
                    End If
                End If

                ' Counts header plus content characters. A 10-character header with 2 content
                ' characters gives prefix 0,0,0,12 and a 16-character frame.
                byt_MsgLen = GetMsgLenInBytes(sb_Msg.ToString.Length)
                sb_MsgAll.Append(Chr(byt_MsgLen(0)))
                sb_MsgAll.Append(Chr(byt_MsgLen(1)))
                sb_MsgAll.Append(Chr(byt_MsgLen(2)))
                sb_MsgAll.Append(Chr(byt_MsgLen(3)))
                sb_MsgAll.Append(sb_Msg.ToString)

                Return sb_MsgAll.ToString

            Catch ex As Exception

                Throw ex

            End Try

        End Function

        Public Shared Function GetNextSeqNo() As Integer

            Lint_MsgSeqNo += 1
            Return Lint_MsgSeqNo

        End Function

        ''' <summary>
        ''' A header-only frame, so it serialises to 14 characters with length prefix 0,0,0,10.
        ''' LinkTestRsp below has the same shape.
        ''' </summary>
        Friend Shared Function LinkTestReq() As Message
            Dim obj_Msg As New Message()
            obj_Msg.MsgHeader.SeqNo = GetNextSeqNo()
            obj_Msg.MsgHeader.Function = Header.Function_Enum.LinkTestReq
            obj_Msg.MsgHeader.Version = 1
            obj_Msg.MsgHeader.Reserved = ""
            Return obj_Msg
        End Function

        Friend Shared Function LinkTestRsp() As Message
            Dim obj_Msg As New Message()
            obj_Msg.MsgHeader.SeqNo = GetNextSeqNo()
            obj_Msg.MsgHeader.Function = Header.Function_Enum.LinkTestRsp
            obj_Msg.MsgHeader.Version = 1
            obj_Msg.MsgHeader.Reserved = ""
            Return obj_Msg
        End Function

#Region "Private Functions"

        Private Function GetMsgLenInBytes(ByVal int_MsgLen) As Byte()

            Dim byt_Data(3) As Byte

            ' Splits the value big-endian, so 300 gives 0,0,1,44.
            byt_Data(0) = CType(((int_MsgLen >> 24) And &HFF), Byte)
            byt_Data(1) = CType(((int_MsgLen >> 16) And &HFF), Byte)
            byt_Data(2) = CType(((int_MsgLen >> 8) And &HFF), Byte)
            byt_Data(3) = CType((int_MsgLen And &HFF), Byte)

            Return byt_Data

        End Function


#End Region

        Public Class Header

            ''' <summary>
            ''' Requests use 1 to 28 and each response adds 100. ClientHandler treats values below
            ''' 200 as data traffic and 254 and 255 as link tests.
            ''' </summary>
            Public Enum Function_Enum As Integer

                Invalid = 0
                ValidateUser = 1
                GetItemList = 2
                GetItemDetails = 3
                GetCustomerList = 4
                GetCustoerDetails = 5
                GetTax = 6
                GetLicense = 7
                CreateSalesOrder = 8
                CreateARPayment = 9
                GetPaymentMethod = 10
                TestConnection = 11
                GetItems = 12
                GetCustomers = 13
                GetTerms = 14
                CreateCashSales = 15
                GetSetting = 16
                GetCustomerDetailWithPriceHistory = 17
                GetSettingWithCurrency = 18
                GetCustomersWithCurrencyCode = 19
                GetGatewayVersion = 20
                GetItemsWithDeviceID = 21
                GetCustomersWithDeviceID = 22
                GetItemDetailsWithDeviceID = 23
                CreateCreditNote = 24
                GetSettingWithPrinting = 25
                GetSettingWithPermission = 26
                CreateNewCashSales = 27
                ResetPasswordToFalse = 28
                ValidateUserRsp = 101
                GetItemListRsp = 102
                GetItemDetailsRsp = 103
                GetCustomerListRsp = 104
                GetCustoerDetailsRsp = 105
                GetTaxRsp = 106
                GetLicenseRsp = 107
                CreateSalesOrderRsp = 108
                CreateARPaymentRsp = 109
                GetPaymentMethodRsp = 110
                TestConnectionRsp = 111
                GetItemsRsp = 112
                GetCustomerRsp = 113
                GetTermsRsp = 114
                CreateCashSalesRsp = 115
                GetSettingRsp = 116
                GetCustomerDetailWithPriceHistoryRsp = 117
                GetSettingWithCurrencyRsp = 118
                GetCustomersWithCurrencyCodeRsp = 119
                GetGatewayVersionRsp = 120
                GetItemsWithDeviceIDRsp = 121
                GetCustomersWithDeviceIDRsp = 122
                GetItemDetailsWithDeviceIDRsp = 123
                CreateCreditNoteRsp = 124
                GetSettingWithPrintingRsp = 125
                GetSettingWithPermissionRsp = 126
                CreateNewCashSalesRsp = 127
                ResetPasswordToFalseRsp = 128

                'Function of packet header
                '255 - Indicate it is Link Test Response
                '254 - Indicate it is Link Test Request
                LinkTestReq = 254
                LinkTestRsp = 255

            End Enum

            ''' <summary>
            ''' Fixed layout: 4 sequence characters, 1 function, 1 version, 4 reserved.
            ''' </summary>
            Public Const HeaderLength As Integer = 10
            Public SeqNo As Integer = 0
            Public [Function] As Function_Enum = Function_Enum.Invalid
            Public Version As Byte = 1
            Public Reserved As String = ""

            Public Sub New()
            End Sub

            Public Sub New(str_Header As String)

                ' Enforced because every field below is read at a fixed offset.
                If str_Header.Length <> HeaderLength Then Throw New Exception("Header <> 10 bytes [" & str_Header.Length & " bytes]")

                SeqNo = Convert.ToByte(Asc(str_Header(0))) * &H1000000 + Convert.ToByte(Asc(str_Header(1))) * &H10000 + Convert.ToByte(Asc(str_Header(2))) * &H100 + Convert.ToByte(Asc(str_Header(3)))
                ' Any byte value is cast, so a function code missing from the enum still produces
                ' a value.
                [Function] = CType(Asc(str_Header.Substring(4, 1)), Function_Enum)
                Version = Asc(str_Header.Substring(5, 1))
                ' Reserved characters are kept as received, but ToString writes four spaces
                ' instead of this field.
                Reserved = str_Header.Substring(6, 4)

            End Sub

            Public Overrides Function ToString() As String

                Dim byt_SeqNo() As Byte
                Dim sb_Header As New System.Text.StringBuilder(HeaderLength)

                Try

                    byt_SeqNo = GetSeqNoInBytes(SeqNo)
                    sb_Header.Append(Chr(byt_SeqNo(0)))
                    sb_Header.Append(Chr(byt_SeqNo(1)))
                    sb_Header.Append(Chr(byt_SeqNo(2)))
                    sb_Header.Append(Chr(byt_SeqNo(3)))
                    ' Function and version each become one character, and every listed function
                    ' value fits in 0 to 255.
                    sb_Header.Append(Chr(CType([Function], Integer)))
                    sb_Header.Append(Chr(Version))
                    sb_Header.Append(Space(4))

                    Return sb_Header.ToString

                Catch ex As Exception

                    Throw ex

                End Try

            End Function


            Friend Function GetSeqNoInBytes(ByVal int_SeqNo As Integer) As Byte()

                Dim byt_Data(3) As Byte
                ' Uses the same big-endian split as the length prefix.
                byt_Data(0) = CType(((int_SeqNo >> 24) And &HFF), Byte)
                byt_Data(1) = CType(((int_SeqNo >> 16) And &HFF), Byte)
                byt_Data(2) = CType(((int_SeqNo >> 8) And &HFF), Byte)
                byt_Data(3) = CType((int_SeqNo And &HFF), Byte)

                Return byt_Data

            End Function

        End Class

        Public Class Content

            Public ContentInText As String

#Region " a_obj_Content "

            Public a_obj_Content As Object = Nothing

#End Region

#Region " GetContent Function "

            ''' <summary>
            ''' Deserialises ContentInText with Newtonsoft.Json into the given type and keeps the
            ''' result in a_obj_Content. JSON errors are rethrown.
            ''' </summary>
            Public Function GetContent(ByVal typ_ObjTyp As Type) As Object

                a_obj_Content = Nothing

                Try
                    a_obj_Content = JsonConvert.DeserializeObject(ContentInText, typ_ObjTyp)
                Catch ex As Exception
                    Throw ex
                End Try

                Return a_obj_Content

            End Function

#End Region

#Region " SetContent Procedure "

            ''' <summary>
            ''' Keeps the object and its JSON text together, so ToString sends the JSON.
            ''' </summary>
            Public Sub SetContent(ByVal obj_Content As Object)
                a_obj_Content = obj_Content
                Try
                    ContentInText = JsonConvert.SerializeObject(obj_Content)
                Catch ex As Exception
                    Throw ex
                End Try
            End Sub

#End Region

            Public Sub New()
            End Sub

            Public Sub New(ByVal str_Content As String)

                ContentInText = ""

                ' Empty content leaves ContentInText as an empty string, which ToString then
                ' skips.
                If str_Content.Length > 0 Then

                    ' A NUL character marks content sent as UTF-16 by a version above 1. ASCII
                    ' text in that form has a zero after every character, so 7B,00,7D,00 decodes
                    ' back to "{}". Text without NUL is used as received.
                    If str_Content.IndexOf(Chr(0)) < 0 Then
                        ContentInText = str_Content
                    Else
                        Dim byt_Data(str_Content.Length - 1) As Byte
                        For I As Integer = 0 To str_Content.Length - 1
                            byt_Data(I) = CType(Asc(str_Content(I)), Byte)
                        Next

                        ContentInText = System.Text.Encoding.Unicode.GetString(byt_Data)
                    End If

                End If

            End Sub

        End Class

    End Class

End Class
#End Region
