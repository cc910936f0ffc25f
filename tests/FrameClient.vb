Imports System.Net.Sockets
Imports System.Text
Imports Newtonsoft.Json

''' <summary>A reply frame: function, version and JSON content.</summary>
Public Class Frame
    Public [Function] As Integer
    Public Version As Byte
    Public Content As String
End Class

''' <summary>
''' A small mobile-side client: 4-byte big-endian length, 10-byte header (sequence, function, version,
''' 4 reserved), JSON content (UTF-16LE when version > 1). It answers the gateway's link test (254) with 255.
''' </summary>
Public Class FrameClient
    Implements IDisposable

    Public ReadOnly Socket As TcpClient
    Private Lint_Seq As Integer = 0

    Public Sub New(ByVal port As Integer)
        Dim until As Date = Now.AddSeconds(30)
        Do
            Try
                Socket = New TcpClient("127.0.0.1", port)
                Exit Do
            Catch ex As SocketException When Now < until
                Threading.Thread.Sleep(200)
            End Try
        Loop
        Socket.ReceiveTimeout = 30000
    End Sub

    Public Shared Function Encode(ByVal func As Integer, ByVal json As String, Optional ByVal version As Byte = 1) As Byte()
        Dim body() As Byte = If(version > 1, Encoding.Unicode.GetBytes(json), Encoding.ASCII.GetBytes(json))
        Dim frame As New List(Of Byte)(BitConverter.GetBytes(CInt(10 + body.Length)).Reverse())
        frame.AddRange(New Byte() {0, 0, 0, 1, CByte(func), version, 32, 32, 32, 32})
        frame.AddRange(body)
        Return frame.ToArray()
    End Function

    Public Sub Send(ByVal bytes() As Byte)
        Socket.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>The next frame that is not a link-test request; link tests are answered on the way.</summary>
    Public Function Receive() As Frame
        Do
            Dim length As Integer = BitConverter.ToInt32(ReadBytes(4).Reverse().ToArray(), 0)
            Dim data() As Byte = ReadBytes(length)
            Dim frame As New Frame With {.Function = data(4), .Version = data(5)}
            frame.Content = If(frame.Version > 1, Encoding.Unicode.GetString(data, 10, length - 10), Encoding.GetEncoding(1252).GetString(data, 10, length - 10))
            If frame.Function <> Function_Enum.LinkTestReq Then Return frame
            Send(Encode(Function_Enum.LinkTestRsp, ""))
        Loop
    End Function

    Private Function ReadBytes(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = Socket.GetStream().Read(buffer, done, count - done)
            If n = 0 Then Throw New IO.IOException("the gateway closed the connection")
            done += n
        End While
        Return buffer
    End Function

    ''' <summary>Sends a request and returns its reply, which must be the matching ...Rsp function.</summary>
    Public Function Request(Of T)(ByVal func As Integer, ByVal content As Object, Optional ByVal version As Byte = 1) As T
        Send(Encode(func, JsonConvert.SerializeObject(content), version))
        Dim reply As Frame = Receive()
        Assert.Equal(func + 100, reply.Function)
        Return JsonConvert.DeserializeObject(Of T)(reply.Content)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Socket.Close()
    End Sub
End Class
