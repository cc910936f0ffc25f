Partial Class Main_Frm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Frm))
        Me.Panel_Main = New System.Windows.Forms.Panel()
        Me.TabControl_imSalesAssist2 = New System.Windows.Forms.TabControl()
        Me.TabPage_Main = New System.Windows.Forms.TabPage()
        Me.Log_LBox = New System.Windows.Forms.ListBox()
        Me.Panel_Gateway = New System.Windows.Forms.Panel()
        Me.IpAddr_CBox = New System.Windows.Forms.ComboBox()
        Me.Label_Port = New System.Windows.Forms.Label()
        Me.Stop_Btn = New System.Windows.Forms.Button()
        Me.Start_Btn = New System.Windows.Forms.Button()
        Me.MaxConn_NumUD = New System.Windows.Forms.NumericUpDown()
        Me.Label_IpAddress = New System.Windows.Forms.Label()
        Me.Label_MaxConnection = New System.Windows.Forms.Label()
        Me.PortNo_NumUD = New System.Windows.Forms.NumericUpDown()
        Me.TabPage_License = New System.Windows.Forms.TabPage()
        Me.DataGridView_License = New System.Windows.Forms.DataGridView()
        Me.Panel_License = New System.Windows.Forms.Panel()
        Me.Btn_Save = New System.Windows.Forms.Button()
        Me.Refresh_Btn = New System.Windows.Forms.Button()
        Me.URL_Label = New System.Windows.Forms.Label()
        Me.URL_TextBox = New System.Windows.Forms.TextBox()
        Me.TabPage_Setting = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SellingPrice_RadioButton = New System.Windows.Forms.RadioButton()
        Me.LatestHistoryPrice_RadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Duplicate_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Notification_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDown_DelayProgram = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.AllowEditSalesOrder_CheckBox = New System.Windows.Forms.CheckBox()
        Me.AllowEditStockReturn_CheckBox = New System.Windows.Forms.CheckBox()
        Me.AllowEditCashSales_CheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.NoOfCopySalesOrder_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NoOfCopyPaymentReceipt_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NoOfCopyStockReturn_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.NoOfCopyTaxInvoice_NumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DBSettings_Btn = New System.Windows.Forms.Button()
        Me.Btn_SaveSetting = New System.Windows.Forms.Button()
        Me.TabPage_Notification = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Download_LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Note_Lbl = New System.Windows.Forms.Label()
        Me.CurrentVersion_Lbl = New System.Windows.Forms.Label()
        Me.Latestversion_Lbl = New System.Windows.Forms.Label()
        Me.CheckVersion_Btn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LatestVersionNotification_Lbl = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.SysStatus_TSLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SysTime_TSLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.System_Tmr = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenseCheck_Tmr = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_DelayProgram = New System.Windows.Forms.Timer(Me.components)
        Me.Panel_Main.SuspendLayout()
        Me.TabControl_imSalesAssist2.SuspendLayout()
        Me.TabPage_Main.SuspendLayout()
        Me.Panel_Gateway.SuspendLayout()
        CType(Me.MaxConn_NumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortNo_NumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_License.SuspendLayout()
        CType(Me.DataGridView_License, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_License.SuspendLayout()
        Me.TabPage_Setting.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown_DelayProgram, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.NoOfCopySalesOrder_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoOfCopyPaymentReceipt_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoOfCopyStockReturn_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoOfCopyTaxInvoice_NumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_Notification.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Main
        '
        Me.Panel_Main.Controls.Add(Me.TabControl_imSalesAssist2)
        Me.Panel_Main.Controls.Add(Me.Panel1)
        Me.Panel_Main.Controls.Add(Me.StatusStrip1)
        Me.Panel_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Main.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Main.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel_Main.Name = "Panel_Main"
        Me.Panel_Main.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel_Main.Size = New System.Drawing.Size(920, 599)
        Me.Panel_Main.TabIndex = 21
        '
        'TabControl_imSalesAssist2
        '
        Me.TabControl_imSalesAssist2.Controls.Add(Me.TabPage_Main)
        Me.TabControl_imSalesAssist2.Controls.Add(Me.TabPage_License)
        Me.TabControl_imSalesAssist2.Controls.Add(Me.TabPage_Setting)
        Me.TabControl_imSalesAssist2.Controls.Add(Me.TabPage_Notification)
        Me.TabControl_imSalesAssist2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl_imSalesAssist2.Location = New System.Drawing.Point(2, 2)
        Me.TabControl_imSalesAssist2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl_imSalesAssist2.Name = "TabControl_imSalesAssist2"
        Me.TabControl_imSalesAssist2.SelectedIndex = 0
        Me.TabControl_imSalesAssist2.Size = New System.Drawing.Size(916, 546)
        Me.TabControl_imSalesAssist2.TabIndex = 27
        '
        'TabPage_Main
        '
        Me.TabPage_Main.Controls.Add(Me.Log_LBox)
        Me.TabPage_Main.Controls.Add(Me.Panel_Gateway)
        Me.TabPage_Main.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Main.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage_Main.Name = "TabPage_Main"
        Me.TabPage_Main.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage_Main.Size = New System.Drawing.Size(908, 520)
        Me.TabPage_Main.TabIndex = 0
        Me.TabPage_Main.Text = "Main"
        Me.TabPage_Main.UseVisualStyleBackColor = True
        '
        'Log_LBox
        '
        Me.Log_LBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Log_LBox.FormattingEnabled = True
        Me.Log_LBox.HorizontalScrollbar = True
        Me.Log_LBox.Location = New System.Drawing.Point(2, 45)
        Me.Log_LBox.Margin = New System.Windows.Forms.Padding(2)
        Me.Log_LBox.Name = "Log_LBox"
        Me.Log_LBox.Size = New System.Drawing.Size(904, 473)
        Me.Log_LBox.TabIndex = 25
        '
        'Panel_Gateway
        '
        Me.Panel_Gateway.Controls.Add(Me.IpAddr_CBox)
        Me.Panel_Gateway.Controls.Add(Me.Label_Port)
        Me.Panel_Gateway.Controls.Add(Me.Stop_Btn)
        Me.Panel_Gateway.Controls.Add(Me.Start_Btn)
        Me.Panel_Gateway.Controls.Add(Me.MaxConn_NumUD)
        Me.Panel_Gateway.Controls.Add(Me.Label_IpAddress)
        Me.Panel_Gateway.Controls.Add(Me.Label_MaxConnection)
        Me.Panel_Gateway.Controls.Add(Me.PortNo_NumUD)
        Me.Panel_Gateway.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Gateway.Location = New System.Drawing.Point(2, 2)
        Me.Panel_Gateway.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel_Gateway.Name = "Panel_Gateway"
        Me.Panel_Gateway.Size = New System.Drawing.Size(904, 43)
        Me.Panel_Gateway.TabIndex = 22
        '
        'IpAddr_CBox
        '
        Me.IpAddr_CBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IpAddr_CBox.FormattingEnabled = True
        Me.IpAddr_CBox.Location = New System.Drawing.Point(76, 9)
        Me.IpAddr_CBox.Margin = New System.Windows.Forms.Padding(2)
        Me.IpAddr_CBox.Name = "IpAddr_CBox"
        Me.IpAddr_CBox.Size = New System.Drawing.Size(135, 21)
        Me.IpAddr_CBox.TabIndex = 28
        '
        'Label_Port
        '
        Me.Label_Port.AutoSize = True
        Me.Label_Port.Location = New System.Drawing.Point(221, 14)
        Me.Label_Port.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_Port.Name = "Label_Port"
        Me.Label_Port.Size = New System.Drawing.Size(26, 13)
        Me.Label_Port.TabIndex = 27
        Me.Label_Port.Text = "Port"
        '
        'Stop_Btn
        '
        Me.Stop_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Stop_Btn.Enabled = False
        Me.Stop_Btn.Location = New System.Drawing.Point(802, 9)
        Me.Stop_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Stop_Btn.Name = "Stop_Btn"
        Me.Stop_Btn.Size = New System.Drawing.Size(82, 24)
        Me.Stop_Btn.TabIndex = 26
        Me.Stop_Btn.Text = "Stop"
        Me.Stop_Btn.UseVisualStyleBackColor = True
        '
        'Start_Btn
        '
        Me.Start_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Start_Btn.Location = New System.Drawing.Point(715, 9)
        Me.Start_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Start_Btn.Name = "Start_Btn"
        Me.Start_Btn.Size = New System.Drawing.Size(82, 24)
        Me.Start_Btn.TabIndex = 23
        Me.Start_Btn.Text = "Start"
        Me.Start_Btn.UseVisualStyleBackColor = True
        '
        'MaxConn_NumUD
        '
        Me.MaxConn_NumUD.Location = New System.Drawing.Point(420, 11)
        Me.MaxConn_NumUD.Margin = New System.Windows.Forms.Padding(2)
        Me.MaxConn_NumUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MaxConn_NumUD.Name = "MaxConn_NumUD"
        Me.MaxConn_NumUD.Size = New System.Drawing.Size(66, 20)
        Me.MaxConn_NumUD.TabIndex = 25
        Me.MaxConn_NumUD.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.MaxConn_NumUD.Visible = False
        '
        'Label_IpAddress
        '
        Me.Label_IpAddress.AutoSize = True
        Me.Label_IpAddress.Location = New System.Drawing.Point(11, 14)
        Me.Label_IpAddress.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_IpAddress.Name = "Label_IpAddress"
        Me.Label_IpAddress.Size = New System.Drawing.Size(58, 13)
        Me.Label_IpAddress.TabIndex = 21
        Me.Label_IpAddress.Text = "IP Address"
        '
        'Label_MaxConnection
        '
        Me.Label_MaxConnection.AutoSize = True
        Me.Label_MaxConnection.Location = New System.Drawing.Point(332, 14)
        Me.Label_MaxConnection.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label_MaxConnection.Name = "Label_MaxConnection"
        Me.Label_MaxConnection.Size = New System.Drawing.Size(87, 13)
        Me.Label_MaxConnection.TabIndex = 24
        Me.Label_MaxConnection.Text = "Max. Connection"
        Me.Label_MaxConnection.Visible = False
        '
        'PortNo_NumUD
        '
        Me.PortNo_NumUD.Location = New System.Drawing.Point(251, 11)
        Me.PortNo_NumUD.Margin = New System.Windows.Forms.Padding(2)
        Me.PortNo_NumUD.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PortNo_NumUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PortNo_NumUD.Name = "PortNo_NumUD"
        Me.PortNo_NumUD.Size = New System.Drawing.Size(64, 20)
        Me.PortNo_NumUD.TabIndex = 23
        Me.PortNo_NumUD.Value = New Decimal(New Integer() {10088, 0, 0, 0})
        '
        'TabPage_License
        '
        Me.TabPage_License.Controls.Add(Me.DataGridView_License)
        Me.TabPage_License.Controls.Add(Me.Panel_License)
        Me.TabPage_License.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_License.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage_License.Name = "TabPage_License"
        Me.TabPage_License.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage_License.Size = New System.Drawing.Size(908, 520)
        Me.TabPage_License.TabIndex = 1
        Me.TabPage_License.Text = "License"
        Me.TabPage_License.UseVisualStyleBackColor = True
        '
        'DataGridView_License
        '
        Me.DataGridView_License.AllowUserToAddRows = False
        Me.DataGridView_License.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView_License.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DataGridView_License.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_License.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView_License.GridColor = System.Drawing.SystemColors.AppWorkspace
        Me.DataGridView_License.Location = New System.Drawing.Point(2, 43)
        Me.DataGridView_License.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridView_License.Name = "DataGridView_License"
        Me.DataGridView_License.RowTemplate.Height = 24
        Me.DataGridView_License.Size = New System.Drawing.Size(904, 475)
        Me.DataGridView_License.TabIndex = 27
        '
        'Panel_License
        '
        Me.Panel_License.Controls.Add(Me.Btn_Save)
        Me.Panel_License.Controls.Add(Me.Refresh_Btn)
        Me.Panel_License.Controls.Add(Me.URL_Label)
        Me.Panel_License.Controls.Add(Me.URL_TextBox)
        Me.Panel_License.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_License.Location = New System.Drawing.Point(2, 2)
        Me.Panel_License.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel_License.Name = "Panel_License"
        Me.Panel_License.Size = New System.Drawing.Size(904, 41)
        Me.Panel_License.TabIndex = 26
        '
        'Btn_Save
        '
        Me.Btn_Save.Location = New System.Drawing.Point(495, 6)
        Me.Btn_Save.Margin = New System.Windows.Forms.Padding(2)
        Me.Btn_Save.Name = "Btn_Save"
        Me.Btn_Save.Size = New System.Drawing.Size(74, 24)
        Me.Btn_Save.TabIndex = 32
        Me.Btn_Save.Text = "Save"
        Me.Btn_Save.UseVisualStyleBackColor = True
        '
        'Refresh_Btn
        '
        Me.Refresh_Btn.Location = New System.Drawing.Point(417, 6)
        Me.Refresh_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Refresh_Btn.Name = "Refresh_Btn"
        Me.Refresh_Btn.Size = New System.Drawing.Size(74, 24)
        Me.Refresh_Btn.TabIndex = 24
        Me.Refresh_Btn.Text = "Refresh"
        Me.Refresh_Btn.UseVisualStyleBackColor = True
        '
        'URL_Label
        '
        Me.URL_Label.AutoSize = True
        Me.URL_Label.Location = New System.Drawing.Point(10, 11)
        Me.URL_Label.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.URL_Label.Name = "URL_Label"
        Me.URL_Label.Size = New System.Drawing.Size(103, 13)
        Me.URL_Label.TabIndex = 22
        Me.URL_Label.Text = "License Server URL"
        '
        'URL_TextBox
        '
        Me.URL_TextBox.Location = New System.Drawing.Point(116, 9)
        Me.URL_TextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.URL_TextBox.Name = "URL_TextBox"
        Me.URL_TextBox.Size = New System.Drawing.Size(298, 20)
        Me.URL_TextBox.TabIndex = 23
        Me.URL_TextBox.Text = "keyhost.example:10088"
        '
        'TabPage_Setting
        '
        Me.TabPage_Setting.Controls.Add(Me.GroupBox2)
        Me.TabPage_Setting.Controls.Add(Me.GroupBox1)
        Me.TabPage_Setting.Controls.Add(Me.GroupBox8)
        Me.TabPage_Setting.Controls.Add(Me.GroupBox7)
        Me.TabPage_Setting.Controls.Add(Me.DBSettings_Btn)
        Me.TabPage_Setting.Controls.Add(Me.Btn_SaveSetting)
        Me.TabPage_Setting.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Setting.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage_Setting.Name = "TabPage_Setting"
        Me.TabPage_Setting.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage_Setting.Size = New System.Drawing.Size(908, 520)
        Me.TabPage_Setting.TabIndex = 2
        Me.TabPage_Setting.Text = "Other Settings"
        Me.TabPage_Setting.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SellingPrice_RadioButton)
        Me.GroupBox2.Controls.Add(Me.LatestHistoryPrice_RadioButton)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 304)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(894, 72)
        Me.GroupBox2.TabIndex = 42
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Default Item Unit Price"
        '
        'SellingPrice_RadioButton
        '
        Me.SellingPrice_RadioButton.AutoSize = True
        Me.SellingPrice_RadioButton.Location = New System.Drawing.Point(13, 47)
        Me.SellingPrice_RadioButton.Name = "SellingPrice_RadioButton"
        Me.SellingPrice_RadioButton.Size = New System.Drawing.Size(83, 17)
        Me.SellingPrice_RadioButton.TabIndex = 41
        Me.SellingPrice_RadioButton.Text = "Selling Price"
        Me.SellingPrice_RadioButton.UseVisualStyleBackColor = True
        '
        'LatestHistoryPrice_RadioButton
        '
        Me.LatestHistoryPrice_RadioButton.AutoSize = True
        Me.LatestHistoryPrice_RadioButton.Checked = True
        Me.LatestHistoryPrice_RadioButton.Location = New System.Drawing.Point(13, 24)
        Me.LatestHistoryPrice_RadioButton.Name = "LatestHistoryPrice_RadioButton"
        Me.LatestHistoryPrice_RadioButton.Size = New System.Drawing.Size(116, 17)
        Me.LatestHistoryPrice_RadioButton.TabIndex = 40
        Me.LatestHistoryPrice_RadioButton.TabStop = True
        Me.LatestHistoryPrice_RadioButton.Text = "Latest History Price"
        Me.LatestHistoryPrice_RadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Duplicate_CheckBox)
        Me.GroupBox1.Controls.Add(Me.Notification_CheckBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_DelayProgram)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 39)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(895, 73)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Other Setting"
        '
        'Duplicate_CheckBox
        '
        Me.Duplicate_CheckBox.AutoSize = True
        Me.Duplicate_CheckBox.Location = New System.Drawing.Point(460, 20)
        Me.Duplicate_CheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.Duplicate_CheckBox.Name = "Duplicate_CheckBox"
        Me.Duplicate_CheckBox.Size = New System.Drawing.Size(174, 17)
        Me.Duplicate_CheckBox.TabIndex = 39
        Me.Duplicate_CheckBox.Text = "Check Duplicate Document No"
        Me.Duplicate_CheckBox.UseVisualStyleBackColor = True
        '
        'Notification_CheckBox
        '
        Me.Notification_CheckBox.AutoSize = True
        Me.Notification_CheckBox.Checked = True
        Me.Notification_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Notification_CheckBox.Location = New System.Drawing.Point(14, 20)
        Me.Notification_CheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.Notification_CheckBox.Name = "Notification_CheckBox"
        Me.Notification_CheckBox.Size = New System.Drawing.Size(363, 17)
        Me.Notification_CheckBox.TabIndex = 0
        Me.Notification_CheckBox.Text = "Enable AutoCount notification when new SO/CS/ARPayment uploaded"
        Me.Notification_CheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 47)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Delay Program in"
        '
        'NumericUpDown_DelayProgram
        '
        Me.NumericUpDown_DelayProgram.Location = New System.Drawing.Point(102, 43)
        Me.NumericUpDown_DelayProgram.Margin = New System.Windows.Forms.Padding(2)
        Me.NumericUpDown_DelayProgram.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericUpDown_DelayProgram.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_DelayProgram.Name = "NumericUpDown_DelayProgram"
        Me.NumericUpDown_DelayProgram.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown_DelayProgram.TabIndex = 37
        Me.NumericUpDown_DelayProgram.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(170, 49)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Second"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.AllowEditSalesOrder_CheckBox)
        Me.GroupBox8.Controls.Add(Me.AllowEditStockReturn_CheckBox)
        Me.GroupBox8.Controls.Add(Me.AllowEditCashSales_CheckBox)
        Me.GroupBox8.Location = New System.Drawing.Point(7, 202)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(896, 98)
        Me.GroupBox8.TabIndex = 40
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Permission Setting "
        '
        'AllowEditSalesOrder_CheckBox
        '
        Me.AllowEditSalesOrder_CheckBox.AutoSize = True
        Me.AllowEditSalesOrder_CheckBox.Checked = True
        Me.AllowEditSalesOrder_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllowEditSalesOrder_CheckBox.Location = New System.Drawing.Point(5, 71)
        Me.AllowEditSalesOrder_CheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AllowEditSalesOrder_CheckBox.Name = "AllowEditSalesOrder_CheckBox"
        Me.AllowEditSalesOrder_CheckBox.Size = New System.Drawing.Size(179, 17)
        Me.AllowEditSalesOrder_CheckBox.TabIndex = 45
        Me.AllowEditSalesOrder_CheckBox.Text = "Allow Edit Sales Order After Print"
        Me.AllowEditSalesOrder_CheckBox.UseVisualStyleBackColor = True
        '
        'AllowEditStockReturn_CheckBox
        '
        Me.AllowEditStockReturn_CheckBox.AutoSize = True
        Me.AllowEditStockReturn_CheckBox.Checked = True
        Me.AllowEditStockReturn_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllowEditStockReturn_CheckBox.Location = New System.Drawing.Point(5, 50)
        Me.AllowEditStockReturn_CheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AllowEditStockReturn_CheckBox.Name = "AllowEditStockReturn_CheckBox"
        Me.AllowEditStockReturn_CheckBox.Size = New System.Drawing.Size(187, 17)
        Me.AllowEditStockReturn_CheckBox.TabIndex = 44
        Me.AllowEditStockReturn_CheckBox.Text = "Allow Edit Stock Return After Print"
        Me.AllowEditStockReturn_CheckBox.UseVisualStyleBackColor = True
        '
        'AllowEditCashSales_CheckBox
        '
        Me.AllowEditCashSales_CheckBox.AutoSize = True
        Me.AllowEditCashSales_CheckBox.Checked = True
        Me.AllowEditCashSales_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllowEditCashSales_CheckBox.Location = New System.Drawing.Point(5, 29)
        Me.AllowEditCashSales_CheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AllowEditCashSales_CheckBox.Name = "AllowEditCashSales_CheckBox"
        Me.AllowEditCashSales_CheckBox.Size = New System.Drawing.Size(177, 17)
        Me.AllowEditCashSales_CheckBox.TabIndex = 38
        Me.AllowEditCashSales_CheckBox.Text = "Allow Edit Cash Sales After Print"
        Me.AllowEditCashSales_CheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.NoOfCopySalesOrder_NumericUpDown)
        Me.GroupBox7.Controls.Add(Me.Label3)
        Me.GroupBox7.Controls.Add(Me.Label6)
        Me.GroupBox7.Controls.Add(Me.NoOfCopyPaymentReceipt_NumericUpDown)
        Me.GroupBox7.Controls.Add(Me.Label7)
        Me.GroupBox7.Controls.Add(Me.Label8)
        Me.GroupBox7.Controls.Add(Me.NoOfCopyStockReturn_NumericUpDown)
        Me.GroupBox7.Controls.Add(Me.NoOfCopyTaxInvoice_NumericUpDown)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 118)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(896, 78)
        Me.GroupBox7.TabIndex = 39
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Printing Setting "
        '
        'NoOfCopySalesOrder_NumericUpDown
        '
        Me.NoOfCopySalesOrder_NumericUpDown.Location = New System.Drawing.Point(498, 48)
        Me.NoOfCopySalesOrder_NumericUpDown.Margin = New System.Windows.Forms.Padding(2)
        Me.NoOfCopySalesOrder_NumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NoOfCopySalesOrder_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NoOfCopySalesOrder_NumericUpDown.Name = "NoOfCopySalesOrder_NumericUpDown"
        Me.NoOfCopySalesOrder_NumericUpDown.Size = New System.Drawing.Size(64, 20)
        Me.NoOfCopySalesOrder_NumericUpDown.TabIndex = 45
        Me.NoOfCopySalesOrder_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(327, 51)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 13)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "No Of Copy Sales Order :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(327, 25)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(152, 13)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "No Of Copy Payment Receipt :"
        '
        'NoOfCopyPaymentReceipt_NumericUpDown
        '
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Location = New System.Drawing.Point(498, 18)
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Margin = New System.Windows.Forms.Padding(2)
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Name = "NoOfCopyPaymentReceipt_NumericUpDown"
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Size = New System.Drawing.Size(64, 20)
        Me.NoOfCopyPaymentReceipt_NumericUpDown.TabIndex = 42
        Me.NoOfCopyPaymentReceipt_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 51)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(131, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "No Of Copy Stock Return:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 25)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "No Of Copy Cash Sales :"
        '
        'NoOfCopyStockReturn_NumericUpDown
        '
        Me.NoOfCopyStockReturn_NumericUpDown.Location = New System.Drawing.Point(170, 48)
        Me.NoOfCopyStockReturn_NumericUpDown.Margin = New System.Windows.Forms.Padding(2)
        Me.NoOfCopyStockReturn_NumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NoOfCopyStockReturn_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NoOfCopyStockReturn_NumericUpDown.Name = "NoOfCopyStockReturn_NumericUpDown"
        Me.NoOfCopyStockReturn_NumericUpDown.Size = New System.Drawing.Size(64, 20)
        Me.NoOfCopyStockReturn_NumericUpDown.TabIndex = 43
        Me.NoOfCopyStockReturn_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NoOfCopyTaxInvoice_NumericUpDown
        '
        Me.NoOfCopyTaxInvoice_NumericUpDown.Location = New System.Drawing.Point(170, 23)
        Me.NoOfCopyTaxInvoice_NumericUpDown.Margin = New System.Windows.Forms.Padding(2)
        Me.NoOfCopyTaxInvoice_NumericUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NoOfCopyTaxInvoice_NumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NoOfCopyTaxInvoice_NumericUpDown.Name = "NoOfCopyTaxInvoice_NumericUpDown"
        Me.NoOfCopyTaxInvoice_NumericUpDown.Size = New System.Drawing.Size(64, 20)
        Me.NoOfCopyTaxInvoice_NumericUpDown.TabIndex = 38
        Me.NoOfCopyTaxInvoice_NumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'DBSettings_Btn
        '
        Me.DBSettings_Btn.Location = New System.Drawing.Point(17, 10)
        Me.DBSettings_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.DBSettings_Btn.Name = "DBSettings_Btn"
        Me.DBSettings_Btn.Size = New System.Drawing.Size(118, 24)
        Me.DBSettings_Btn.TabIndex = 35
        Me.DBSettings_Btn.Text = "Database Settings"
        Me.DBSettings_Btn.UseVisualStyleBackColor = True
        '
        'Btn_SaveSetting
        '
        Me.Btn_SaveSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SaveSetting.Location = New System.Drawing.Point(815, 10)
        Me.Btn_SaveSetting.Margin = New System.Windows.Forms.Padding(2)
        Me.Btn_SaveSetting.Name = "Btn_SaveSetting"
        Me.Btn_SaveSetting.Size = New System.Drawing.Size(74, 24)
        Me.Btn_SaveSetting.TabIndex = 33
        Me.Btn_SaveSetting.Text = "Save"
        Me.Btn_SaveSetting.UseVisualStyleBackColor = True
        '
        'TabPage_Notification
        '
        Me.TabPage_Notification.BackColor = System.Drawing.Color.White
        Me.TabPage_Notification.Controls.Add(Me.Label9)
        Me.TabPage_Notification.Controls.Add(Me.Download_LinkLabel)
        Me.TabPage_Notification.Controls.Add(Me.Label4)
        Me.TabPage_Notification.Controls.Add(Me.Note_Lbl)
        Me.TabPage_Notification.Controls.Add(Me.CurrentVersion_Lbl)
        Me.TabPage_Notification.Controls.Add(Me.Latestversion_Lbl)
        Me.TabPage_Notification.Controls.Add(Me.CheckVersion_Btn)
        Me.TabPage_Notification.Controls.Add(Me.Label5)
        Me.TabPage_Notification.Controls.Add(Me.Label11)
        Me.TabPage_Notification.ForeColor = System.Drawing.Color.Black
        Me.TabPage_Notification.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Notification.Name = "TabPage_Notification"
        Me.TabPage_Notification.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Notification.Size = New System.Drawing.Size(908, 520)
        Me.TabPage_Notification.TabIndex = 3
        Me.TabPage_Notification.Text = "Notification"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(67, 91)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 13)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = "Installer Link:"
        '
        'Download_LinkLabel
        '
        Me.Download_LinkLabel.AutoSize = True
        Me.Download_LinkLabel.Location = New System.Drawing.Point(156, 91)
        Me.Download_LinkLabel.Name = "Download_LinkLabel"
        Me.Download_LinkLabel.Size = New System.Drawing.Size(343, 13)
        Me.Download_LinkLabel.TabIndex = 45
        Me.Download_LinkLabel.TabStop = True
        Me.Download_LinkLabel.Text = "http://keyhost.example:10088/Downloads/AutoCountGateway/"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 19)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Current Install Version :"
        '
        'Note_Lbl
        '
        Me.Note_Lbl.AutoSize = True
        Me.Note_Lbl.Location = New System.Drawing.Point(156, 69)
        Me.Note_Lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Note_Lbl.Name = "Note_Lbl"
        Me.Note_Lbl.Size = New System.Drawing.Size(0, 13)
        Me.Note_Lbl.TabIndex = 44
        '
        'CurrentVersion_Lbl
        '
        Me.CurrentVersion_Lbl.AutoSize = True
        Me.CurrentVersion_Lbl.Location = New System.Drawing.Point(156, 19)
        Me.CurrentVersion_Lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CurrentVersion_Lbl.Name = "CurrentVersion_Lbl"
        Me.CurrentVersion_Lbl.Size = New System.Drawing.Size(45, 13)
        Me.CurrentVersion_Lbl.TabIndex = 40
        Me.CurrentVersion_Lbl.Text = "Version "
        '
        'Latestversion_Lbl
        '
        Me.Latestversion_Lbl.AutoSize = True
        Me.Latestversion_Lbl.Location = New System.Drawing.Point(156, 45)
        Me.Latestversion_Lbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Latestversion_Lbl.Name = "Latestversion_Lbl"
        Me.Latestversion_Lbl.Size = New System.Drawing.Size(0, 13)
        Me.Latestversion_Lbl.TabIndex = 41
        '
        'CheckVersion_Btn
        '
        Me.CheckVersion_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckVersion_Btn.Location = New System.Drawing.Point(758, 467)
        Me.CheckVersion_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckVersion_Btn.Name = "CheckVersion_Btn"
        Me.CheckVersion_Btn.Size = New System.Drawing.Size(115, 24)
        Me.CheckVersion_Btn.TabIndex = 43
        Me.CheckVersion_Btn.Text = "Check Version"
        Me.CheckVersion_Btn.UseVisualStyleBackColor = True
        Me.CheckVersion_Btn.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(56, 45)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Latest Version:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(100, 69)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 13)
        Me.Label11.TabIndex = 42
        Me.Label11.Text = "Note:"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.LatestVersionNotification_Lbl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(2, 548)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(916, 24)
        Me.Panel1.TabIndex = 29
        '
        'LatestVersionNotification_Lbl
        '
        Me.LatestVersionNotification_Lbl.AutoSize = True
        Me.LatestVersionNotification_Lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LatestVersionNotification_Lbl.ForeColor = System.Drawing.Color.Black
        Me.LatestVersionNotification_Lbl.Location = New System.Drawing.Point(3, 2)
        Me.LatestVersionNotification_Lbl.Name = "LatestVersionNotification_Lbl"
        Me.LatestVersionNotification_Lbl.Size = New System.Drawing.Size(0, 16)
        Me.LatestVersionNotification_Lbl.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SysStatus_TSLabel, Me.SysTime_TSLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(2, 572)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(916, 25)
        Me.StatusStrip1.TabIndex = 28
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'SysStatus_TSLabel
        '
        Me.SysStatus_TSLabel.Name = "SysStatus_TSLabel"
        Me.SysStatus_TSLabel.Size = New System.Drawing.Size(705, 20)
        Me.SysStatus_TSLabel.Spring = True
        Me.SysStatus_TSLabel.Text = "System Status"
        Me.SysStatus_TSLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SysTime_TSLabel
        '
        Me.SysTime_TSLabel.AutoSize = False
        Me.SysTime_TSLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.SysTime_TSLabel.Name = "SysTime_TSLabel"
        Me.SysTime_TSLabel.Size = New System.Drawing.Size(200, 20)
        Me.SysTime_TSLabel.Text = "System Time"
        '
        'System_Tmr
        '
        Me.System_Tmr.Enabled = True
        Me.System_Tmr.Interval = 1000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "imSalesAssistPro Gateway"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.DownloadSettingToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(169, 48)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'DownloadSettingToolStripMenuItem
        '
        Me.DownloadSettingToolStripMenuItem.Name = "DownloadSettingToolStripMenuItem"
        Me.DownloadSettingToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.DownloadSettingToolStripMenuItem.Text = "Donwload Setting"
        '
        'LicenseCheck_Tmr
        '
        Me.LicenseCheck_Tmr.Enabled = True
        Me.LicenseCheck_Tmr.Interval = 300000
        '
        'Timer_DelayProgram
        '
        Me.Timer_DelayProgram.Interval = 1000
        '
        'Main_Frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 599)
        Me.Controls.Add(Me.Panel_Main)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Main_Frm"
        Me.Text = "imSalesAssistPro AutoCount Gateway"
        Me.Panel_Main.ResumeLayout(False)
        Me.Panel_Main.PerformLayout()
        Me.TabControl_imSalesAssist2.ResumeLayout(False)
        Me.TabPage_Main.ResumeLayout(False)
        Me.Panel_Gateway.ResumeLayout(False)
        Me.Panel_Gateway.PerformLayout()
        CType(Me.MaxConn_NumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortNo_NumUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_License.ResumeLayout(False)
        CType(Me.DataGridView_License, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_License.ResumeLayout(False)
        Me.Panel_License.PerformLayout()
        Me.TabPage_Setting.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown_DelayProgram, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.NoOfCopySalesOrder_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoOfCopyPaymentReceipt_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoOfCopyStockReturn_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoOfCopyTaxInvoice_NumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_Notification.ResumeLayout(False)
        Me.TabPage_Notification.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
