Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports drabeLia

''' <summary>
''' Starts the real Main_Frm the way the program does: a fresh book made from AccountBook.sql plus the test's
''' own rows, the config file written first, then the form on an STA thread with its message loop.
''' </summary>
Public Class GatewayHost
    Implements IDisposable

    Private Shared Lint_NextPort As Integer = 21000
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "gw-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer = Interlocked.Increment(Lint_NextPort)
    Public ReadOnly Book As BCE.Data.DBSetting
    Public Form As Main_Frm

    ''' <summary>The gateway's own settings row, with a loopback licence URL, unless the test starts bare.</summary>
    Public Const SettingRow As String = "CREATE TABLE Z_GatewaySetting (Url nvarchar, Notification bit, DBVersion nvarchar(10), CheckDuplicate bit, DefaultUnitPrice nvarchar(100));" &
        "INSERT INTO Z_GatewaySetting VALUES ('127.0.0.1:9', 0, '1.0.0', 0, 'Selling Price');"

    Public Sub New(Optional ByVal extraSql As String = SettingRow, Optional ByVal delay As Integer = 1)
        Book = NewBook(Folder, extraSql)
        WriteConfig(New ServerConfig_Cls With {.DBServer = Folder, .DBName = "book", .AcUser = "ADMIN",
            .AcPassword = Std.Utilities.DataProtection.StringProtection_Cls.Encrypt("ADMIN"),
            .ListenIpAddr = "127.0.0.1", .ListenIpPort = Port, .DelayProgram = delay})
        ShowForm()
    End Sub

    ''' <summary>A fresh book "book" in the folder, made from AccountBook.sql plus the test's own rows.</summary>
    Public Shared Function NewBook(ByVal folder As String, ByVal extraSql As String) As BCE.Data.DBSetting
        Directory.CreateDirectory(folder)
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(folder, "book.db")), cmd As New Mono.Data.Sqlite.SqliteCommand(File.ReadAllText(RepoFile("stubs/BCE/AccountBook.sql")) & extraSql, conn)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Return New BCE.Data.DBSetting(BCE.Data.DBServerType.SQL2000, folder, "", "", "book")
    End Function

    ''' <summary>The config file where the program reads it: GatewayConfig.xml in "elvaDor Data" at the root.</summary>
    Public Shared Sub WriteConfig(ByVal config As ServerConfig_Cls)
        Directory.CreateDirectory("/elvaDor Data")
        Std.Utilities.Serializer.MySerializer_Cls.SerializeIntoFile("/elvaDor Data\GatewayConfig.xml", config)
    End Sub

    ''' <summary>All forms live on one STA thread with a message loop: Mono's X11 driver shares one display
    ''' connection, and a second UI thread can swallow the first one's window events.</summary>
    Private Shared Lobj_UI As Control

    Public Sub ShowForm()
        If Lobj_UI Is Nothing Then
            Dim ready As New ManualResetEventSlim
            Dim ui As New Thread(Sub()
                                     ' The program's start (My.Application, as its Main makes it) comes before the first control.
                                     Dim start As Object = Global.drabeLia.My.MyProject.Application
                                     Lobj_UI = New Control
                                     Lobj_UI.CreateControl()
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            ready.Wait()
        End If
        Lobj_UI.Invoke(Sub()
                           Form = New Main_Frm
                           Form.Show()
                       End Sub)
        ' The form is ready once its delayed start has connected to the book and the listener runs.
        Call New FrameClient(Port).Dispose()
    End Sub

    ''' <summary>Runs an action on the form's thread and returns its result.</summary>
    Public Function OnUI(Of T)(ByVal action As Func(Of T)) As T
        Return CType(Form.Invoke(action), T)
    End Function

    Public Sub OnUI(ByVal action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Connect() As FrameClient
        Return New FrameClient(Port)
    End Function

    Public Shared Function RepoFile(ByVal relative As String) As String
        Dim dir As String = Path.GetDirectoryName(GetType(GatewayHost).Assembly.Location)
        Do Until File.Exists(Path.Combine(dir, relative))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return Path.Combine(dir, relative)
    End Function

    ''' <summary>Stops the listener and ends the server's thread, so that a form can start again or the run end.</summary>
    Public Sub StopForm()
        Dim server As GatewayServer = GetType(Main_Frm).GetProperty("Lobj_GatewayServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form)
        If server IsNot Nothing Then
            server.Stop()
            Thread.Sleep(300)
            server.Dispose()
        End If
        OnUI(Sub()
                 Form.NotifyIcon1.Visible = False
                 Form.Hide()
             End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopForm()
    End Sub
End Class
