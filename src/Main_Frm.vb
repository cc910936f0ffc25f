Imports BCE.Data
Imports BCE.AutoCount.Authentication
Imports System.ServiceModel.Description
Imports BCE.Localization
Imports System.Data.Common
Imports BCE.AutoCount.SearchFilter
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports BCE.AutoCount.Invoicing.Sales.Invoice
Imports BCE.Utils
Imports System.Xml.Serialization
Imports drabeLia.BCRO
Imports imSalesAssistPro.Gateway.AutoCount.AccountingSoftwareApi
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Partial Public Class Main_Frm

    ''' <summary>
    ''' The setting and session both start as Nothing, so code must check they are assigned before
    ''' using them.
    ''' </summary>
    Private Lobj_DBSetting As BCE.Data.DBSetting = Nothing
    Private Lobj_DBSession As DBSession = Nothing
    Private Lboo_Connected As Boolean = False

    ''' <summary>
    ''' Initializers using New run during construction, before InitializeComponent in the
    ''' constructor body, so these objects exist before any control does.
    ''' </summary>
    Private Lobj_Logger As New Logger_Cls
    Private Lboo_DebugMode As Boolean = False
    Private Lboo_DBConnected As Boolean = False
    Private Lboo_GatewayStarted As Boolean = False
    Private Lobj_DatabaseConfig As New ServerConfig_Cls
    Private Lobj_DownloadSettingConfig As New DownloadSetting_Cls
    Private Lstr_LastConnStatus As String = ""

    ''' <summary>
    ''' This is public and a separate instance from Lobj_DatabaseConfig despite the shared type, so
    ''' changes to one are not seen through the other.
    ''' </summary>
    Public Lobj_DBConfig As New ServerConfig_Cls
    Public StartProgramInTime As Integer

    ''' <summary>
    ''' InitializeComponent must run before any code touches the designer controls; until then every
    ''' control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
