<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBSettings_Frm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SqlInstance_CBox = New System.Windows.Forms.ComboBox()
        Me.DBName_CBox = New System.Windows.Forms.ComboBox()
        Me.SearchSqlServer_Btn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UserName_TBox = New System.Windows.Forms.TextBox()
        Me.Password_TBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AcUserName_TBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.AcPassword_TBox = New System.Windows.Forms.TextBox()
        Me.Save_Btn = New System.Windows.Forms.Button()
        Me.Cancel_Btn = New System.Windows.Forms.Button()
        Me.TestConn_Btn = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DonglePort_NumUD = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LicenseCode_RadioButton = New System.Windows.Forms.RadioButton()
        Me.Dongle_RadioButton = New System.Windows.Forms.RadioButton()
        Me.DongleServerName_TBox = New System.Windows.Forms.TextBox()
        Me.DefaultSA_CheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.DonglePort_NumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Database Server"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 114)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Database Name"
        '
        'SqlInstance_CBox
        '
        Me.SqlInstance_CBox.FormattingEnabled = True
        Me.SqlInstance_CBox.Location = New System.Drawing.Point(121, 8)
        Me.SqlInstance_CBox.Margin = New System.Windows.Forms.Padding(2)
        Me.SqlInstance_CBox.Name = "SqlInstance_CBox"
        Me.SqlInstance_CBox.Size = New System.Drawing.Size(176, 21)
        Me.SqlInstance_CBox.TabIndex = 2
        Me.SqlInstance_CBox.Text = "(local)"
        '
        'DBName_CBox
        '
        Me.DBName_CBox.FormattingEnabled = True
        Me.DBName_CBox.Location = New System.Drawing.Point(121, 111)
        Me.DBName_CBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DBName_CBox.Name = "DBName_CBox"
        Me.DBName_CBox.Size = New System.Drawing.Size(176, 21)
        Me.DBName_CBox.TabIndex = 6
        '
        'SearchSqlServer_Btn
        '
        Me.SearchSqlServer_Btn.Location = New System.Drawing.Point(300, 8)
        Me.SearchSqlServer_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.SearchSqlServer_Btn.Name = "SearchSqlServer_Btn"
        Me.SearchSqlServer_Btn.Size = New System.Drawing.Size(22, 20)
        Me.SearchSqlServer_Btn.TabIndex = 3
        Me.SearchSqlServer_Btn.Text = "..."
        Me.SearchSqlServer_Btn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 63)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "User Name"
        '
        'UserName_TBox
        '
        Me.UserName_TBox.Location = New System.Drawing.Point(121, 63)
        Me.UserName_TBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UserName_TBox.Name = "UserName_TBox"
        Me.UserName_TBox.Size = New System.Drawing.Size(176, 20)
        Me.UserName_TBox.TabIndex = 4
        Me.UserName_TBox.Text = "sa"
        '
        'Password_TBox
        '
        Me.Password_TBox.Location = New System.Drawing.Point(121, 87)
        Me.Password_TBox.Margin = New System.Windows.Forms.Padding(2)
        Me.Password_TBox.Name = "Password_TBox"
        Me.Password_TBox.Size = New System.Drawing.Size(176, 20)
        Me.Password_TBox.TabIndex = 5
        Me.Password_TBox.UseSystemPasswordChar = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 90)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Password"
        '
        'AcUserName_TBox
        '
        Me.AcUserName_TBox.Location = New System.Drawing.Point(121, 136)
        Me.AcUserName_TBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AcUserName_TBox.Name = "AcUserName_TBox"
        Me.AcUserName_TBox.Size = New System.Drawing.Size(176, 20)
        Me.AcUserName_TBox.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 139)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "AutoCount User"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 166)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "AutoCount Password"
        '
        'AcPassword_TBox
        '
        Me.AcPassword_TBox.Location = New System.Drawing.Point(121, 163)
        Me.AcPassword_TBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AcPassword_TBox.Name = "AcPassword_TBox"
        Me.AcPassword_TBox.Size = New System.Drawing.Size(176, 20)
        Me.AcPassword_TBox.TabIndex = 8
        Me.AcPassword_TBox.UseSystemPasswordChar = True
        '
        'Save_Btn
        '
        Me.Save_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Save_Btn.Location = New System.Drawing.Point(185, 329)
        Me.Save_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Save_Btn.Name = "Save_Btn"
        Me.Save_Btn.Size = New System.Drawing.Size(74, 24)
        Me.Save_Btn.TabIndex = 11
        Me.Save_Btn.Text = "Save"
        Me.Save_Btn.UseVisualStyleBackColor = True
        '
        'Cancel_Btn
        '
        Me.Cancel_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Btn.Location = New System.Drawing.Point(264, 329)
        Me.Cancel_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Cancel_Btn.Name = "Cancel_Btn"
        Me.Cancel_Btn.Size = New System.Drawing.Size(74, 24)
        Me.Cancel_Btn.TabIndex = 10
        Me.Cancel_Btn.Text = "Cancel"
        Me.Cancel_Btn.UseVisualStyleBackColor = True
        '
        'TestConn_Btn
        '
        Me.TestConn_Btn.Location = New System.Drawing.Point(121, 286)
        Me.TestConn_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.TestConn_Btn.Name = "TestConn_Btn"
        Me.TestConn_Btn.Size = New System.Drawing.Size(127, 24)
        Me.TestConn_Btn.TabIndex = 9
        Me.TestConn_Btn.Text = "Test Connection"
        Me.TestConn_Btn.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 193)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "License Type"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 255)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Dongle Port"
        '
        'DonglePort_NumUD
        '
        Me.DonglePort_NumUD.Enabled = False
        Me.DonglePort_NumUD.Location = New System.Drawing.Point(121, 248)
        Me.DonglePort_NumUD.Margin = New System.Windows.Forms.Padding(2)
        Me.DonglePort_NumUD.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.DonglePort_NumUD.Name = "DonglePort_NumUD"
        Me.DonglePort_NumUD.Size = New System.Drawing.Size(176, 20)
        Me.DonglePort_NumUD.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 227)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Dongle Server Name"
        '
        'LicenseCode_RadioButton
        '
        Me.LicenseCode_RadioButton.AutoSize = True
        Me.LicenseCode_RadioButton.Location = New System.Drawing.Point(121, 189)
        Me.LicenseCode_RadioButton.Name = "LicenseCode_RadioButton"
        Me.LicenseCode_RadioButton.Size = New System.Drawing.Size(90, 17)
        Me.LicenseCode_RadioButton.TabIndex = 26
        Me.LicenseCode_RadioButton.TabStop = True
        Me.LicenseCode_RadioButton.Text = "License Code"
        Me.LicenseCode_RadioButton.UseVisualStyleBackColor = True
        '
        'Dongle_RadioButton
        '
        Me.Dongle_RadioButton.AutoSize = True
        Me.Dongle_RadioButton.Location = New System.Drawing.Point(238, 189)
        Me.Dongle_RadioButton.Name = "Dongle_RadioButton"
        Me.Dongle_RadioButton.Size = New System.Drawing.Size(59, 17)
        Me.Dongle_RadioButton.TabIndex = 27
        Me.Dongle_RadioButton.TabStop = True
        Me.Dongle_RadioButton.Text = "Dongle"
        Me.Dongle_RadioButton.UseVisualStyleBackColor = True
        '
        'DongleServerName_TBox
        '
        Me.DongleServerName_TBox.Enabled = False
        Me.DongleServerName_TBox.Location = New System.Drawing.Point(121, 224)
        Me.DongleServerName_TBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DongleServerName_TBox.Name = "DongleServerName_TBox"
        Me.DongleServerName_TBox.Size = New System.Drawing.Size(176, 20)
        Me.DongleServerName_TBox.TabIndex = 28
        '
        'DefaultSA_CheckBox
        '
        Me.DefaultSA_CheckBox.AutoSize = True
        Me.DefaultSA_CheckBox.Checked = True
        Me.DefaultSA_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DefaultSA_CheckBox.Location = New System.Drawing.Point(121, 37)
        Me.DefaultSA_CheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DefaultSA_CheckBox.Name = "DefaultSA_CheckBox"
        Me.DefaultSA_CheckBox.Size = New System.Drawing.Size(212, 17)
        Me.DefaultSA_CheckBox.TabIndex = 32
        Me.DefaultSA_CheckBox.Text = "Use Default SA Account and Password"
        Me.DefaultSA_CheckBox.UseVisualStyleBackColor = True
        '
        'DBSettings_Frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 364)
        Me.Controls.Add(Me.DefaultSA_CheckBox)
        Me.Controls.Add(Me.DongleServerName_TBox)
        Me.Controls.Add(Me.Dongle_RadioButton)
        Me.Controls.Add(Me.LicenseCode_RadioButton)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.DonglePort_NumUD)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TestConn_Btn)
        Me.Controls.Add(Me.Cancel_Btn)
        Me.Controls.Add(Me.Save_Btn)
        Me.Controls.Add(Me.AcPassword_TBox)
        Me.Controls.Add(Me.AcUserName_TBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Password_TBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.UserName_TBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SearchSqlServer_Btn)
        Me.Controls.Add(Me.DBName_CBox)
        Me.Controls.Add(Me.SqlInstance_CBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DBSettings_Frm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Settings"
        CType(Me.DonglePort_NumUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SqlInstance_CBox As System.Windows.Forms.ComboBox
    Friend WithEvents DBName_CBox As System.Windows.Forms.ComboBox
    Friend WithEvents SearchSqlServer_Btn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UserName_TBox As System.Windows.Forms.TextBox
    Friend WithEvents Password_TBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AcUserName_TBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents AcPassword_TBox As System.Windows.Forms.TextBox
    Friend WithEvents Save_Btn As System.Windows.Forms.Button
    Friend WithEvents Cancel_Btn As System.Windows.Forms.Button
    Friend WithEvents TestConn_Btn As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DonglePort_NumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LicenseCode_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Dongle_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DongleServerName_TBox As System.Windows.Forms.TextBox
    Friend WithEvents DefaultSA_CheckBox As System.Windows.Forms.CheckBox
End Class
