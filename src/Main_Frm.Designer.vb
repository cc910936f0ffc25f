<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Frm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel_Main As System.Windows.Forms.Panel
    Friend WithEvents System_Tmr As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents TabControl_imSalesAssist2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_License As System.Windows.Forms.TabPage
    Friend WithEvents Refresh_Btn As System.Windows.Forms.Button
    Friend WithEvents URL_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents URL_Label As System.Windows.Forms.Label
    Friend WithEvents Panel_License As System.Windows.Forms.Panel
    Friend WithEvents DataGridView_License As System.Windows.Forms.DataGridView
    Friend WithEvents Btn_Save As System.Windows.Forms.Button
    Friend WithEvents TabPage_Setting As System.Windows.Forms.TabPage
    Friend WithEvents Notification_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_SaveSetting As System.Windows.Forms.Button
    Friend WithEvents TabPage_Main As System.Windows.Forms.TabPage
    Friend WithEvents Panel_Gateway As System.Windows.Forms.Panel
    Friend WithEvents IpAddr_CBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Port As System.Windows.Forms.Label
    Friend WithEvents Stop_Btn As System.Windows.Forms.Button
    Friend WithEvents Start_Btn As System.Windows.Forms.Button
    Friend WithEvents MaxConn_NumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_IpAddress As System.Windows.Forms.Label
    Friend WithEvents Label_MaxConnection As System.Windows.Forms.Label
    Friend WithEvents PortNo_NumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Log_LBox As System.Windows.Forms.ListBox
    Friend WithEvents DBSettings_Btn As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SysStatus_TSLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SysTime_TSLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LicenseCheck_Tmr As System.Windows.Forms.Timer
    Friend WithEvents Timer_DelayProgram As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_DelayProgram As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DownloadSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents AllowEditStockReturn_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AllowEditCashSales_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents NoOfCopyPaymentReceipt_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NoOfCopyStockReturn_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NoOfCopyTaxInvoice_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NoOfCopySalesOrder_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AllowEditSalesOrder_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Duplicate_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SellingPrice_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LatestHistoryPrice_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage_Notification As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Latestversion_Lbl As System.Windows.Forms.Label
    Friend WithEvents CurrentVersion_Lbl As System.Windows.Forms.Label
    Friend WithEvents CheckVersion_Btn As System.Windows.Forms.Button
    Friend WithEvents Note_Lbl As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Download_LinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LatestVersionNotification_Lbl As System.Windows.Forms.Label
End Class
