Imports System.Net

Partial Public Class GatewayServer

#Region " Client Handler "

    ''' <summary>
    ''' Serves one accepted socket on its own thread. It rebuilds length-prefixed frames into
    ''' Message objects, raises events for them and answers link tests. It also sends link tests,
    ''' and drops the connection when a frame length is impossible or a link test goes unanswered.
    ''' </summary>
    Public Class ClientHandler

#Region " Private Member "

        Private Lint_ClientId As Integer
        Private Lsck_Client As Net.Sockets.Socket
        Private Lboo_Stop As Boolean = False
        ''' <summary>
        ''' Received bytes collect here, one character per byte, until a whole frame is present.
        ''' Constructing a Message removes that frame from the front.
        ''' </summary>
        Private Lstr_RxBuffer As String = ""
        ''' <summary>
        ''' Nothing leaves this at DateTime.MinValue, so the first pass after the one-second
        ''' start-up wait sends a link test at once.
        ''' </summary>
        Private Ldt_TimeOfNextLinkTest As DateTime = Nothing
        Private Lint_LinkTestInterval As Integer = 30 'Seconds
        ''' <summary>
        ''' MaxValue means no response is awaited. A pending link test moves it 10 seconds ahead.
        ''' </summary>
        Private Ldt_ExpLinkTestRsp As DateTime = DateTime.MaxValue
        Private Lstr_DeviceId As String = ""
        Private Lstr_UserId As String = ""
        Private Lstr_Pwd As String = ""
        Public Logger As Logger_Cls
        Public Event MessageReceived(ByVal int_ClientId As Integer, ByVal obj_Msg As Message)
        Public Event Connected(ByVal int_ClientId As Integer, ByVal str_Remote As String)
        Public Event Disconnected(ByVal int_ClientId As Integer)
        Public Event MessageSent(ByVal int_ClientId As Integer, ByVal obj_Msg As Message)

#End Region

#Region " Constructor "

        Public Sub New(ByVal int_ClientId As Integer, obj_Client As Net.Sockets.Socket)

            Lint_ClientId = int_ClientId
            Lsck_Client = obj_Client

            Dim th_MainLoop As New Threading.Thread(AddressOf MainLoop)
            th_MainLoop.Start()

        End Sub

#End Region

#Region " Public Properties "

        ReadOnly Property ClientId As Integer
            Get

                Return Lint_ClientId

            End Get
        End Property

        ReadOnly Property DeviceId As String
            Get
                Return Lstr_DeviceId
            End Get
        End Property

        ReadOnly Property UserId As String
            Get
                Return Lstr_UserId
            End Get
        End Property

        ReadOnly Property RemoteIP As String
            Get

                Dim obj_RemoteIPEndPoint As IPEndPoint = CType(Lsck_Client.RemoteEndPoint, IPEndPoint)
                Return obj_RemoteIPEndPoint.Address.ToString

            End Get
        End Property

#End Region

        ''' <summary>
        ''' Setting the flag ends MainLoop after its current pass. Setting the socket to Nothing
        ''' makes MainLoop and Send skip socket work. Close failures are ignored.
        ''' </summary>
        Public Sub [Stop]()

            Lboo_Stop = True
            Try
                Lsck_Client.Close()
                Lsck_Client = Nothing
            Catch ex As Exception
            End Try

        End Sub

        Public Sub Login(str_UserId As String, str_DeviceId As String)
            Me.Lstr_UserId = str_UserId
            Me.Lstr_DeviceId = str_DeviceId
        End Sub

#Region " Send Message "

        Public Sub Send(obj_Msg As Message)

            ' Serialising before the connection check means ToString assigns a sequence number
            ' even when nothing is sent.
            Dim str_Msg As String = obj_Msg.ToString
            Dim byt_Msg() As Byte

            Try

                If Lsck_Client Is Nothing OrElse Lsck_Client.Connected = False Then Exit Sub

                ' Each character becomes one byte, mirroring how Message.ToString builds its frame
                ' from Chr values. A code that does not fit a byte throws and is logged by the
                ' outer handler.
                ReDim byt_Msg(str_Msg.Length - 1)
                For I As Integer = 0 To str_Msg.Length - 1
                    byt_Msg(I) = CType(Asc(str_Msg(I)), Byte)
                Next

                If byt_Msg Is Nothing OrElse byt_Msg.Length <= 0 Then Exit Sub

                Try

                    Dim int_Start As Integer = 0
                    Dim int_BytesLeft As Integer = byt_Msg.Length
                    ' Blocking mode makes each Socket.Send wait until its slice is accepted.
                    Lsck_Client.Blocking = True
                    Do While int_BytesLeft > 0
                        ' Sends slices of up to 8192 bytes with a 5 ms pause between them. A
                        ' 20000-byte frame goes out as 8192, 8192 and 3616 bytes.
                        Lsck_Client.Send(byt_Msg, int_Start, Math.Min(int_BytesLeft, 8192), Net.Sockets.SocketFlags.None)
                        int_Start += 8192
                        int_BytesLeft -= 8192
                        If int_BytesLeft > 0 Then
                            System.Threading.Thread.Sleep(5)
                        End If
                    Loop

                    Try
                        ' Kept in its own Try so a failing MessageSent handler is logged rather
                        ' than treated as a send failure.
                        RaiseEvent MessageSent(ClientId, obj_Msg)
                    Catch ex As Exception
                        Logger.LogException(Me.GetType.Name & ".Send()", ex)
                    End Try

                Catch ex As Exception

                    Logger.LogException(Me.GetType.Name & ".Send()", ex)

                End Try

            Catch ex As Exception

                Logger.LogException(Me.GetType.Name & ".Send()", ex)

            End Try

        End Sub

#End Region

#Region " Main Loop And Functions "

        Private Sub MainLoop()

            ' Set once and never moved, so socket work only begins one second after the thread
            ' starts.
            Dim dt_NextCheck As Date = Now.AddSeconds(1)
            Dim byt_Data() As Byte
            Dim int_I As Integer
            Dim obj_Msg As Message

            Do Until Lboo_Stop

                Try

                    ' Continue Do still runs the Finally, so the start-up wait advances in 5 ms
                    ' Delay steps.
                    If Now < dt_NextCheck Then Continue Do

                    If Lsck_Client IsNot Nothing AndAlso Lsck_Client.Available > 0 Then

                        'We detect some read data at the socket.
                        ReDim byt_Data(Lsck_Client.Available - 1)
                        Lsck_Client.Receive(byt_Data)
                        For int_I = 0 To byt_Data.Length - 1
                            Lstr_RxBuffer = Lstr_RxBuffer & Chr(byt_Data(int_I))
                        Next

                        ' Each Message constructor cuts its frame off the buffer, so this drains
                        ' every complete frame from one read. A trailing partial frame waits for
                        ' later reads.
                        Do While Lstr_RxBuffer.Length > 0 AndAlso IsCompleteMsgFrame(Lstr_RxBuffer)
                            Logger.LogEntry("", Me.GetType.Name & ".MainLoop()", "Msg received. Client (" & ClientId & ")", System.Diagnostics.TraceEventType.Information)
                            obj_Msg = New Message(Lstr_RxBuffer)
                            ' Functions below 200 are data requests and responses and postpone the
                            ' next link test by 30 seconds. Link test frames (254, 255) do not.
                            If obj_Msg.MsgHeader.Function < 200 Then Ldt_TimeOfNextLinkTest = Now.AddSeconds(Lint_LinkTestInterval)

                            RaiseEvent MessageReceived(ClientId, obj_Msg)

                            If obj_Msg.MsgHeader.Function = Message.Header.Function_Enum.LinkTestReq Then
                                Send(Message.LinkTestRsp)
                            ElseIf obj_Msg.MsgHeader.Function = Message.Header.Function_Enum.LinkTestRsp Then
                                Ldt_ExpLinkTestRsp = DateTime.MaxValue
                            End If
                        Loop

                        ' IsCompleteMsgFrame also returns False for a bad length, so the loop
                        ' above stops on such a frame. This check separates it from a merely
                        ' incomplete one and drops the client.
                        If Lstr_RxBuffer.Length >= 4 AndAlso Not IsValidMsgFrameLength(GetMsgFrameLength(Lstr_RxBuffer)) Then
                            [Stop]()
                            Lstr_RxBuffer = ""
                            Logger.LogEntry("", Me.GetType.Name & ".MainLoop()", "Client (" & ClientId & ") disconnected due to invalid message length", System.Diagnostics.TraceEventType.Information)
                            RaiseEvent Disconnected(ClientId)
                            Continue Do
                        End If

                    End If

                    ' Example: a data frame at second 0 schedules a test for second 30. With no
                    ' traffic by then, a request is sent and its response is due by second 40.
                    If Now > Ldt_TimeOfNextLinkTest Then
                        Send(Message.LinkTestReq)
                        Ldt_ExpLinkTestRsp = Now.AddSeconds(10)
                        Ldt_TimeOfNextLinkTest = Now.AddSeconds(Lint_LinkTestInterval)
                    End If

                    ' Stop sets the flag, so this pass is the last one and Disconnected is raised
                    ' once for the expiry.
                    If Now > Ldt_ExpLinkTestRsp Then
                        [Stop]()
                        Logger.LogEntry("", Me.GetType.Name & ".MainLoop()", "Client (" & ClientId & ") disconnected due to link test expired", System.Diagnostics.TraceEventType.Information)
                        RaiseEvent Disconnected(ClientId)
                    End If

                Catch ex As Exception

                    Logger.LogException("", Me.GetType.Name & ".MainLoop()", ex)

                Finally
                    ' Sleeps 1 ms at a time until 5 ms have passed, pacing the polling loop.
                    Delay(5, 1)

                End Try

            Loop

        End Sub

        ''' <summary>
        ''' A frame is complete when the buffer holds the 4-character length prefix plus that many
        ''' more characters. A prefix of 0,0,0,12 needs 16 characters.
        ''' </summary>
        Private Function IsCompleteMsgFrame(str_Rx As String) As Boolean

            If str_Rx.Length < 4 Then Return False

            Dim lng_MsgLen As Long = GetMsgFrameLength(str_Rx)
            If Not IsValidMsgFrameLength(lng_MsgLen) Then Return False
            If str_Rx.Length >= lng_MsgLen + 4 Then Return True

            Return False

        End Function

        Private Function GetMsgFrameLength(str_Rx As String) As Long
            ' Reads the first four characters as a big-endian length, so characters 0,0,1,2 give
            ' 258.
            Return CLng(Convert.ToByte(Asc(str_Rx(0)))) * &H1000000L + CLng(Convert.ToByte(Asc(str_Rx(1)))) * &H10000L + CLng(Convert.ToByte(Asc(str_Rx(2)))) * &H100L + CLng(Convert.ToByte(Asc(str_Rx(3))))
        End Function

        Private Function IsValidMsgFrameLength(lng_MsgLen As Long) As Boolean
            ' The minimum is a bare 10-character header. The maximum keeps the length plus the
            ' 4-character prefix within Integer, which Message uses for the same arithmetic.
            Return lng_MsgLen >= Message.Header.HeaderLength AndAlso lng_MsgLen <= CLng(Integer.MaxValue) - 4
        End Function

        ''' <summary>
        ''' Polls the clock every int_Interval ms, so the real wait can exceed int_Miliseconds by up
        ''' to one interval.
        ''' </summary>
        Private Sub Delay(int_Miliseconds As Integer, Optional int_Interval As Integer = 100)

            Dim dt_Start As Date = Now()

            'Do nothing. Just to add some delay
            Do Until Now.Subtract(dt_Start).TotalMilliseconds >= int_Miliseconds
                Threading.Thread.Sleep(int_Interval)
            Loop

        End Sub

#End Region

#Region " Common Tools "

        ''' <summary>
        ''' Renders each character as a bracketed two-digit hex code, so "AB" becomes "[41][42]".
        ''' </summary>
        Private Function LogString(str_String As String) As String
            Dim str_Temp As String = ""
            For int_X = 0 To str_String.Length - 1
                str_Temp = str_Temp & "[" & Asc(str_String(int_X)).ToString("x2") & "]"
            Next
            Return str_Temp
        End Function
#End Region

    End Class

#End Region

End Class
