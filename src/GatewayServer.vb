Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Provides functionalities for handling connections from client apps
''' </summary>
Partial Public Class GatewayServer
    Implements IDisposable

    Public ErrorMessage As String = ""

#Region " Private Members "

    Private Lsck_Listen As Socket
    Private Lboo_Stop As Boolean = False
    ''' <summary>
    ''' Keyed by ClientId. Entries are added by the accept loop and removed when a handler reports
    ''' Disconnected or the server is disabled.
    ''' </summary>
    Private Ldic_Clients As New Dictionary(Of Integer, ClientHandler)
    ''' <summary>
    ''' Incremented before each new handler, so ids start at 1 and are not reused within one server
    ''' instance.
    ''' </summary>
    Private Lint_ClientIdx As Integer = 0
    ''' <summary>
    ''' Started by the constructor, so polling begins before Start is called.
    ''' </summary>
    Private Lth_MainLoop As New Thread(AddressOf MainLoop)
    Public Logger As Logger_Cls

#End Region

#Region " Listener Settings "

    Private Lstr_ListenIP As String = "127.0.0.1"
    Private Lint_ListenPort As Integer = 10088
    Private Lstr_ConnStatus As String = ""
    ''' <summary>
    ''' Checked only before accepting, so lowering it does not close existing clients.
    ''' </summary>
    Private Lint_MaxConn As Integer = 5

#End Region

#Region " Public Properties "

    Public Property ListenIP As String
        Get

            Return Lstr_ListenIP

        End Get
        Set(value As String)

            ' Parse throws for text that is not an IP address, so a bad value is rejected before
            ' anything changes.
            IPAddress.Parse(value)
            If value <> Lstr_ListenIP Then
                Lstr_ListenIP = value
                ' Closing the listener lets MainLoop bind the new address on its next enabled
                ' pass. Connected clients stay open.
                StopListen()
            End If

        End Set
    End Property

    Public Property ListenPort As Integer
        Get

            Return Lint_ListenPort

        End Get
        Set(value As Integer)

            If value <> Lint_ListenPort Then
                Lint_ListenPort = value
                ' As with ListenIP, the new port is bound on the next enabled pass.
                StopListen()
            End If

        End Set
    End Property

    Public ReadOnly Property ConnectionStatus As String
        Get

            Return Lstr_ConnStatus

        End Get
    End Property

    Public Property MaxConnection As Integer
        Get

            Return Lint_MaxConn

        End Get
        Set(value As Integer)

            Lint_MaxConn = value

        End Set
    End Property

#End Region

#Region " Public Events "
    Public Event StartListening(ByVal str_Msg As String)
    Public Event ClientConnected(ByVal int_ClientId As Integer, ByVal str_Remote As String)
    Public Event ClientDisconnected(ByVal int_ClientId As Integer)
    Public Event ClientMessageReceived(ByVal int_ClientId As Integer, ByVal obj_Msg As Message)
    Public Event ClientMessageSent(ByVal int_ClientId As Integer, ByVal obj_Msg As Message)
#End Region

#Region " Listener "

    Private Sub StopListen()

        Try

            If Lsck_Listen IsNot Nothing Then

                ' Shutdown on a listening socket can throw, so each step is guarded separately and
                ' Close still runs.
                Try : Lstr_ConnStatus = "Listener shutdown" : Lsck_Listen.Shutdown(SocketShutdown.Both) : Catch ex As Exception : End Try
                Try : Lsck_Listen.Close() : Catch ex As Exception : End Try
                Lsck_Listen = Nothing

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub StartListen()

        Dim obj_ListenEndPoint As IPEndPoint

        Try

            ' An existing listener is kept, which makes this call cheap on every pass of MainLoop.
            If Lsck_Listen Is Nothing Then

                obj_ListenEndPoint = New IPEndPoint(IPAddress.Parse(ListenIP), ListenPort)
                Lstr_ConnStatus = "Listening to connection at address '" & obj_ListenEndPoint.Address.ToString & "', port " & obj_ListenEndPoint.Port.ToString
                Lsck_Listen = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                Lsck_Listen.Bind(obj_ListenEndPoint)
                ' Allows a backlog of one pending connection.
                Lsck_Listen.Listen(1)
                RaiseEvent StartListening("Listening at " & ListenIP & ":" & ListenPort)

            End If

        Catch ex As Exception

            ' Clears a half-created socket so the next attempt starts from scratch.
            StopListen()

            Lstr_ConnStatus = "Error trying to listen on IP '" & ListenIP & "', port " & ListenPort.ToString & "." & ex.Message
            Logger.LogEntry("", Me.GetType.Name & ".StartListen()", Lstr_ConnStatus, System.Diagnostics.TraceEventType.Error)

            Logger.LogException("", Me.GetType.Name & ".StartListen()", ex)
            ' Blocks the accept thread for 15 seconds, so bind failures such as a port already in
            ' use are retried at that pace.
            Thread.Sleep(15000)

        End Try

    End Sub

    Private Sub MainLoop()

        Dim obj_Client As Socket
        Dim obj_Handler As ClientHandler

        Do Until Lboo_Stop

            Try

                ' Runs on every pass while disabled. After the first pass it only repeats on an
                ' empty dictionary.
                If Lboo_Enabled = False Then

                    StopListen()

                    ' Handlers are stopped without Disconnected events, so ClientDisconnected is
                    ' not raised for them.
                    For Each obj_Handler In Ldic_Clients.Values
                        obj_Handler.Stop()
                    Next

                    Ldic_Clients.Clear()

                Else

                    StartListen()

                    ' At the limit no Accept happens. The loop polls until a handler disconnects
                    ' and its entry is removed.
                    If Lsck_Listen IsNot Nothing AndAlso Ldic_Clients.Count < Lint_MaxConn Then

                        Try

                            ' Blocks until a client connects or the listener is closed by Stop or
                            ' a setting change. That close throws here and is logged only while
                            ' the server is still enabled.
                            obj_Client = Lsck_Listen.Accept
                            Lint_ClientIdx += 1
                            obj_Handler = New ClientHandler(Lint_ClientIdx, obj_Client)
                            obj_Handler.Logger = Me.Logger
                            Ldic_Clients.Add(obj_Handler.ClientId, obj_Handler)
                            Logger.LogEntry("", Me.GetType.Name & ".MainLoop()", "New client (" & obj_Handler.ClientId & "," & obj_Client.RemoteEndPoint.ToString & ") connected", System.Diagnostics.TraceEventType.Information)
                            ' Raised directly with the full remote endpoint, both address and
                            ' port.
                            OnClientConnected(obj_Handler.ClientId, obj_Client.RemoteEndPoint.ToString)

                            ' Handler events pass through the On methods below, which drop events
                            ' for ids no longer in the dictionary.
                            AddHandler obj_Handler.Connected, AddressOf OnClientConnected
                            AddHandler obj_Handler.Disconnected, AddressOf OnClientDisconnected
                            AddHandler obj_Handler.MessageReceived, AddressOf OnMessageReceived
                            AddHandler obj_Handler.MessageSent, AddressOf OnMessageSent

                        Catch ex As Exception
                            If Lboo_Enabled = True Then
                                Logger.LogException(Me.GetType.Name & ".MainLoop()", ex)
                            End If
                        End Try

                    End If

                End If

            Catch ex As Exception

                Logger.LogException(Me.GetType.Name & ".MainLoop()", ex)

            Finally
                ' Paces the loop at about 5 ms per pass whenever Accept is not blocking.
                Delay(5, 1)

            End Try

        Loop

    End Sub

    Private Sub Delay(int_Miliseconds As Integer, Optional int_Interval As Integer = 100)

        Dim dt_Start As Date = Now()

        'Do nothing. Just to add some delay
        Do Until Now.Subtract(dt_Start).TotalMilliseconds >= int_Miliseconds
            Thread.Sleep(int_Interval)
        Loop

    End Sub

    ''' <summary>
    ''' Matches on IP address only, ignoring the port, so any client from the same host counts.
    ''' </summary>
    Private Function IsClientExist(obj_RemoteEndPoint As EndPoint) As Boolean

        Dim obj_ClientHandler As ClientHandler
        Dim obj_RemoteIPEndPoint As IPEndPoint = CType(obj_RemoteEndPoint, IPEndPoint)
        Dim str_RemoteIP = obj_RemoteIPEndPoint.Address.ToString

        For Each obj_ClientHandler In Ldic_Clients.Values
            If obj_ClientHandler.RemoteIP = str_RemoteIP Then Return True
        Next

        Return False

    End Function

    Private Sub OnClientConnected(ByVal int_ClientId As Integer, ByVal str_Remote As String)
        RaiseEvent ClientConnected(int_ClientId, str_Remote)
    End Sub

    Private Sub OnClientDisconnected(ByVal int_ClientId As Integer)

        ' Raised before removal so ClientDisconnected handlers can still fetch the client with
        ' GetClient. A second report for the same id is ignored.
        If Ldic_Clients.ContainsKey(int_ClientId) Then
            RaiseEvent ClientDisconnected(int_ClientId)
            Ldic_Clients.Remove(int_ClientId)
        End If

    End Sub

    Private Sub OnMessageReceived(ByVal int_ClientId As Integer, ByVal obj_Msg As Message)
        ' Events from handlers already removed, for example after the server was disabled, are
        ' dropped.
        If Ldic_Clients.ContainsKey(int_ClientId) Then
            RaiseEvent ClientMessageReceived(int_ClientId, obj_Msg)
        End If
    End Sub

    Private Sub OnMessageSent(ByVal int_ClientId As Integer, ByVal obj_Msg As Message)
        If Ldic_Clients.ContainsKey(int_ClientId) Then
            RaiseEvent ClientMessageSent(int_ClientId, obj_Msg)
        End If
    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Starts False, so the running loop does not listen until Start is called.
    ''' </summary>
    Private Lboo_Enabled As Boolean = False

    Public Sub Start()
        ' Only sets the flag, and the loop binds on its next pass. Logger should be set first,
        ' because the enabled branch logs through it.
        Lboo_Enabled = True
    End Sub

    Public Sub [Stop]()
        Lboo_Enabled = False
        ' Closing the listener breaks a blocked Accept, so the loop reaches the disabled branch,
        ' which stops and forgets every client.
        StopListen()
    End Sub

    Public Function GetClient(ByVal int_ClientId As Integer) As ClientHandler

        If Ldic_Clients.ContainsKey(int_ClientId) Then
            ' Returns Nothing for unknown or removed ids.
            Return Ldic_Clients.Item(int_ClientId)
        Else
            Return Nothing
        End If

    End Function


#End Region

#Region "Constructor/Destructor"

    Public Sub New()
        ' The loop keeps polling from here on, and only Dispose ends the thread.
        Lth_MainLoop.Start()
    End Sub

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not Me.disposedValue Then

            If disposing Then
                ' Closing the listener ends a blocked Accept, so the main loop can see Lboo_Stop.
                [Stop]()
                ' ToArray copies the values so the dictionary may change while handlers are
                ' stopped.
                For Each obj_Handler As ClientHandler In Ldic_Clients.Values.ToArray
                    obj_Handler.Stop()
                Next
            End If

            ' Set even when disposing is False, so MainLoop exits after its current pass.
            Lboo_Stop = True

        End If

        ' Set unconditionally, so repeated Dispose calls do nothing.
        Me.disposedValue = True

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class
