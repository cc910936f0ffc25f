Imports System.Threading
Imports drabeLia

''' <summary>The frame layer alone: a GatewayServer on 127.0.0.1 with its client handlers, and Message.</summary>
Public Class FrameTests

    ''' <summary>
    ''' Starts a server on the given loopback port with room for 10 connections and records each
    ''' message it raises. Each test passes its own port, 20901 to 20903.
    ''' </summary>
    Private Shared Function StartServer(ByVal port As Integer, ByVal received As List(Of GatewayServer.Message)) As GatewayServer
        Dim server As New GatewayServer With {.Logger = New Logger_Cls, .ListenIP = "127.0.0.1", .ListenPort = port, .MaxConnection = 10}
        AddHandler server.ClientMessageReceived, Sub(id, msg)
                                                      ' Adds happen under this lock because the test
                                                      ' thread reads the same list while it waits for the
                                                      ' count.
                                                      SyncLock received
                                                          received.Add(msg)
                                                      End SyncLock
                                                  End Sub
        server.Start()
        Return server
    End Function

    Private Shared Sub StopServer(ByVal server As GatewayServer)
        server.Stop()
        ' Stop, a short pause, then Dispose: GatewayHost.StopForm uses the same order on the
        ' form's server.
        Thread.Sleep(300)
        server.Dispose()
    End Sub

    <Fact>
    Public Sub RequestFrameArrivesWholeAlsoInTwoPieces()
        Dim received As New List(Of GatewayServer.Message)
        Dim server As GatewayServer = StartServer(20901, received)
        Try
            Using client As New FrameClient(20901)
                ' The version defaults to 1, so the JSON goes out as ASCII after the 4-byte length
                ' and the 10-byte header.
                Dim frame() As Byte = FrameClient.Encode(Function_Enum.TestConnection, "{""Version"":""1.2.3""}")
                client.Send(frame)
                Assert.True(WaitUntil(Function() received.Count = 1))
                ' The first 9 bytes are the whole length prefix plus 5 header bytes. The server
                ' has to keep them across the 1.5 s pause and join them with the rest into a
                ' single second message.
                client.Send(frame.Take(9).ToArray())
                Thread.Sleep(1500)
                client.Send(frame.Skip(9).ToArray())
                Assert.True(WaitUntil(Function() received.Count = 2))
            End Using
            ' The whole frame and the split frame must decode to the same function and the same
            ' content.
            For Each msg As GatewayServer.Message In received
                Assert.Equal(GatewayServer.Message.Header.Function_Enum.TestConnection, msg.MsgHeader.Function)
                Assert.Equal("1.2.3", CType(msg.MsgContent.GetContent(GetType(TestConnectionReq)), TestConnectionReq).Version)
            Next
        Finally
            StopServer(server)
        End Try
    End Sub

    <Fact>
    Public Sub LinkTestIsAnsweredAndInvalidLengthDisconnects()
        Dim server As GatewayServer = StartServer(20902, New List(Of GatewayServer.Message))
        Try
            Using client As New FrameClient(20902)
                client.Send(FrameClient.Encode(Function_Enum.LinkTestReq, ""))
                Assert.Equal(Function_Enum.LinkTestRsp, client.Receive().Function)
                ' This frame declares a length of 3, fewer than the 10 header bytes a frame
                ' carries, and then sends 3 bytes. The gateway closes the socket, and Receive
                ' reports that as IOException.
                client.Send(New Byte() {0, 0, 0, 3, 1, 2, 3})
                Assert.Throws(Of IO.IOException)(Sub() client.Receive())
            End Using
        Finally
            StopServer(server)
        End Try
    End Sub

    <Fact>
    Public Sub DisposeClosesListenerAndClients()
        Dim server As GatewayServer = StartServer(20903, New List(Of GatewayServer.Message))
        Using client As New FrameClient(20903)
            Assert.True(WaitUntil(Function() server.GetClient(1) IsNot Nothing))
            ' This is shorter than the 30 s timeout the constructor sets, so a close that never
            ' comes fails within 5 s. A timeout raises IOException with a different message, which
            ' fails the Equal below.
            client.Socket.ReceiveTimeout = 5000
            server.Dispose()
            ' Dispose has closed the listener, so a new connection on the same port is refused.
            Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.1", 20903).Close())
            Assert.Equal("the gateway closed the connection", Assert.Throws(Of IO.IOException)(Sub() client.Receive()).Message)
        End Using
    End Sub

    <Theory>
    <InlineData(1, "{""Message"":""plain""}")>
    <InlineData(2, "{""Message"":""Caf" & ChrW(233) & " " & ChrW(&H4E2D) & """}")>
    Public Sub MessageRoundTripsItsContent(ByVal version As Byte, ByVal json As String)
        ' Version 1 carries plain ASCII JSON and version 2 carries non-ASCII characters, so both
        ' content encodings pass through ToString and the parsing constructor.
        Dim msg As New GatewayServer.Message
        msg.MsgHeader.Function = GatewayServer.Message.Header.Function_Enum.GetSettingRsp
        msg.MsgHeader.Version = version
        msg.MsgContent.ContentInText = json
        Dim text As String = msg.ToString()
        Dim copy As New GatewayServer.Message(text)
        Assert.Equal(GatewayServer.Message.Header.Function_Enum.GetSettingRsp, copy.MsgHeader.Function)
        Assert.Equal(version, copy.MsgHeader.Version)
        Assert.Equal(json, copy.MsgContent.ContentInText)
        Assert.Equal("", text)
    End Sub

End Class
