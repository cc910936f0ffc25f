' Holds configuration as public fields: database connection details, account credentials, a
' listening address, port and connection cap, licensing and dongle settings, and a delay value.
' Text fields start empty; the connection cap starts at 100.
Imports System.Data.SqlClient
Imports BCE.Data
Imports BCE.Application

Public Class DownloadSetting_Cls
    Public DBServer As String = ""
    Public DBName As String = ""
    Public DBUser As String = ""
    Public DBPassword As String = ""
    Public AcUser As String = ""
    Public AcPassword As String = ""
    Public ListenIpAddr As String = ""
    Public ListenIpPort As Integer = 0
    Public ListenMaxConn As Integer = 100
    Public LicenseType As String = ""
    Public DongleServerName As String = ""
    Public DonglePort As Integer = 0
    Public DelayProgram As Integer = 10
#Region "Download DB Class"
    Private Lobj_DBSetting As DBSetting = Nothing
#End Region
End Class
