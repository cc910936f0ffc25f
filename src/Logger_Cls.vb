Imports System.IO
Imports Microsoft.VisualBasic.Logging

''' <summary>
''' Writes tab-separated lines to a daily log file through one Log object shared by every instance.
''' </summary>
Public Class Logger_Cls
    ''' <summary>
    ''' Because the field is Shared, only the first New finds it Nothing and sets it up; later
    ''' instances reuse the same Log and its settings.
    ''' </summary>
    Private Shared Lobj_Logger    As Log
    Public Sub New()
        If Lobj_Logger Is Nothing Then Call SetLoggerParameters()
    End Sub
    Public ReadOnly Property Logger() As Log
        Get
            ' Returns the shared Log, so a change made through one instance affects all of them.
            Return Me.Lobj_Logger
        End Get
    End Property
    Private Sub SetLoggerParameters()
        Lobj_Logger = New Log("imSalesAssistPro.Gateway")
        ' Set log file fields separator
        Lobj_Logger.DefaultFileLogWriter.Delimiter = vbTab
        ' Create date-named log file every day
        Lobj_Logger.DefaultFileLogWriter.LogFileCreationSchedule = LogFileCreationScheduleOption.Daily
        Lobj_Logger.DefaultFileLogWriter.AutoFlush = True
        Lobj_Logger.DefaultFileLogWriter.BaseFileName = "imSalesAssistPro.Gateway"
        ' With a Custom location, the writer puts its files in CustomLocation, which
        ' GetAppDataDirectory supplies.
        Lobj_Logger.DefaultFileLogWriter.Location = LogFileLocation.Custom
        Lobj_Logger.DefaultFileLogWriter.CustomLocation = Me.GetAppDataDirectory
    End Sub
    Private Function GetAppDataDirectory() As String
        Dim strAppDataCommonDir As String
        Dim strDirRoot As String
        strAppDataCommonDir = "imSalesAssistPro Data"
        ' Takes the root of the drive holding the system directory, or the root of "/" when that
        ' path is empty, and appends a fixed folder name to it.
        strDirRoot = Directory.GetDirectoryRoot(If(Environment.SystemDirectory = "", "/", Environment.SystemDirectory))
        strAppDataCommonDir = strDirRoot & strAppDataCommonDir
        If Directory.Exists(strAppDataCommonDir) = False Then
            Try
                Directory.CreateDirectory(strAppDataCommonDir)
                Return strAppDataCommonDir
            Catch ex As Exception
                ' If the folder can't be created, the user sees a message box and the function
                ' falls through to return empty text.
                MessageBox.Show("Failed to create directory at '" & strAppDataCommonDir & "' due to " & ex.Message, "imSalesAssistPro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Return strAppDataCommonDir
        End If
        Return ""
    End Function
    Public Sub LogEntry(str_UserID As String, str_FuncName As String, str_Msg As String, Optional enm_LogLevel As TraceEventType = TraceEventType.Information)
        ' Each entry joins a millisecond timestamp, the user, the function name and the message
        ' with tabs. Flushing after the write puts it on disk at once.
        Lobj_Logger.WriteEntry(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss.fff") & vbTab & str_UserID & vbTab & str_FuncName & vbTab & str_Msg, enm_LogLevel)
        Lobj_Logger.DefaultFileLogWriter.Flush()
    End Sub
    ''' <summary>
    ''' Writes two Error entries, the message and then the stack trace, with an empty user field.
    ''' </summary>
    Public Sub LogException(str_FuncName As String, ex As Exception)
        Call LogEntry("", str_FuncName, ex.Message, TraceEventType.Error)
        Call LogEntry("", str_FuncName, ex.StackTrace, TraceEventType.Error)
    End Sub
    ''' <summary>
    ''' Writes the same two Error entries as the other overload, but tagged with the caller's user.
    ''' </summary>
    Public Sub LogException(str_UserID As String, str_FuncName As String, ex As Exception)
        Call LogEntry(str_UserID, str_FuncName, ex.Message, TraceEventType.Error)
        Call LogEntry(str_UserID, str_FuncName, ex.StackTrace, TraceEventType.Error)
    End Sub
End Class
