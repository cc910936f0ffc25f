<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadSettings_Frm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Save_Btn = New System.Windows.Forms.Button()
        Me.Cancel_Btn = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ItemGroup_CheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ItemType_CheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.CustomerType_CheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Aging_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Outstanding_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Device_Label = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ItemTypeSelectAll_Button = New System.Windows.Forms.Button()
        Me.ItemTypeUnselectAll_Button = New System.Windows.Forms.Button()
        Me.ItemGroupSelectAll_Button = New System.Windows.Forms.Button()
        Me.ItemGroupUnselectAll_Button = New System.Windows.Forms.Button()
        Me.CustomerTypeSelectAll_Button = New System.Windows.Forms.Button()
        Me.CustomerTypeUnselectAll_Button = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Save_Btn
        '
        Me.Save_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Save_Btn.Location = New System.Drawing.Point(223, 2)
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
        Me.Cancel_Btn.Location = New System.Drawing.Point(301, 2)
        Me.Cancel_Btn.Margin = New System.Windows.Forms.Padding(2)
        Me.Cancel_Btn.Name = "Cancel_Btn"
        Me.Cancel_Btn.Size = New System.Drawing.Size(74, 24)
        Me.Cancel_Btn.TabIndex = 10
        Me.Cancel_Btn.Text = "Cancel"
        Me.Cancel_Btn.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(45, 13)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Item Type"
        '
        'ItemGroup_CheckedListBox
        '
        Me.ItemGroup_CheckedListBox.CheckOnClick = True
        Me.ItemGroup_CheckedListBox.FormattingEnabled = True
        Me.ItemGroup_CheckedListBox.Location = New System.Drawing.Point(190, 32)
        Me.ItemGroup_CheckedListBox.Name = "ItemGroup_CheckedListBox"
        Me.ItemGroup_CheckedListBox.Size = New System.Drawing.Size(171, 274)
        Me.ItemGroup_CheckedListBox.TabIndex = 30
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 28)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(384, 390)
        Me.TabControl1.TabIndex = 30
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.ItemGroupUnselectAll_Button)
        Me.TabPage1.Controls.Add(Me.ItemGroupSelectAll_Button)
        Me.TabPage1.Controls.Add(Me.ItemTypeUnselectAll_Button)
        Me.TabPage1.Controls.Add(Me.ItemTypeSelectAll_Button)
        Me.TabPage1.Controls.Add(Me.ItemType_CheckedListBox)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.ItemGroup_CheckedListBox)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(376, 364)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Item"
        '
        'ItemType_CheckedListBox
        '
        Me.ItemType_CheckedListBox.CheckOnClick = True
        Me.ItemType_CheckedListBox.FormattingEnabled = True
        Me.ItemType_CheckedListBox.Location = New System.Drawing.Point(8, 32)
        Me.ItemType_CheckedListBox.Name = "ItemType_CheckedListBox"
        Me.ItemType_CheckedListBox.Size = New System.Drawing.Size(164, 274)
        Me.ItemType_CheckedListBox.TabIndex = 32
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(225, 14)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 13)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Item Group"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.CustomerTypeUnselectAll_Button)
        Me.TabPage2.Controls.Add(Me.CustomerTypeSelectAll_Button)
        Me.TabPage2.Controls.Add(Me.CustomerType_CheckedListBox)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Aging_CheckBox)
        Me.TabPage2.Controls.Add(Me.Outstanding_CheckBox)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(376, 364)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Customer"
        '
        'CustomerType_CheckedListBox
        '
        Me.CustomerType_CheckedListBox.CheckOnClick = True
        Me.CustomerType_CheckedListBox.FormattingEnabled = True
        Me.CustomerType_CheckedListBox.Location = New System.Drawing.Point(8, 35)
        Me.CustomerType_CheckedListBox.Name = "CustomerType_CheckedListBox"
        Me.CustomerType_CheckedListBox.Size = New System.Drawing.Size(164, 274)
        Me.CustomerType_CheckedListBox.TabIndex = 31
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(40, 15)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Customer Type"
        '
        'Aging_CheckBox
        '
        Me.Aging_CheckBox.AutoSize = True
        Me.Aging_CheckBox.Location = New System.Drawing.Point(191, 69)
        Me.Aging_CheckBox.Name = "Aging_CheckBox"
        Me.Aging_CheckBox.Size = New System.Drawing.Size(53, 17)
        Me.Aging_CheckBox.TabIndex = 16
        Me.Aging_CheckBox.Text = "Aging"
        Me.Aging_CheckBox.UseVisualStyleBackColor = True
        '
        'Outstanding_CheckBox
        '
        Me.Outstanding_CheckBox.AutoSize = True
        Me.Outstanding_CheckBox.Location = New System.Drawing.Point(191, 41)
        Me.Outstanding_CheckBox.Name = "Outstanding_CheckBox"
        Me.Outstanding_CheckBox.Size = New System.Drawing.Size(83, 17)
        Me.Outstanding_CheckBox.TabIndex = 15
        Me.Outstanding_CheckBox.Text = "Outstanding"
        Me.Outstanding_CheckBox.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Device_Label)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(384, 28)
        Me.Panel1.TabIndex = 31
        '
        'Device_Label
        '
        Me.Device_Label.AutoSize = True
        Me.Device_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Device_Label.Location = New System.Drawing.Point(65, 9)
        Me.Device_Label.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Device_Label.Name = "Device_Label"
        Me.Device_Label.Size = New System.Drawing.Size(47, 13)
        Me.Device_Label.TabIndex = 19
        Me.Device_Label.Text = "Device I"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Device ID:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Save_Btn)
        Me.Panel2.Controls.Add(Me.Cancel_Btn)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 390)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(384, 28)
        Me.Panel2.TabIndex = 32
        '
        'ItemTypeSelectAll_Button
        '
        Me.ItemTypeSelectAll_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemTypeSelectAll_Button.Location = New System.Drawing.Point(9, 309)
        Me.ItemTypeSelectAll_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.ItemTypeSelectAll_Button.Name = "ItemTypeSelectAll_Button"
        Me.ItemTypeSelectAll_Button.Size = New System.Drawing.Size(74, 24)
        Me.ItemTypeSelectAll_Button.TabIndex = 33
        Me.ItemTypeSelectAll_Button.Text = "Select All"
        Me.ItemTypeSelectAll_Button.UseVisualStyleBackColor = True
        '
        'ItemTypeUnselectAll_Button
        '
        Me.ItemTypeUnselectAll_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemTypeUnselectAll_Button.Location = New System.Drawing.Point(87, 309)
        Me.ItemTypeUnselectAll_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.ItemTypeUnselectAll_Button.Name = "ItemTypeUnselectAll_Button"
        Me.ItemTypeUnselectAll_Button.Size = New System.Drawing.Size(74, 24)
        Me.ItemTypeUnselectAll_Button.TabIndex = 36
        Me.ItemTypeUnselectAll_Button.Text = "Unselect All"
        Me.ItemTypeUnselectAll_Button.UseVisualStyleBackColor = True
        '
        'ItemGroupSelectAll_Button
        '
        Me.ItemGroupSelectAll_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemGroupSelectAll_Button.Location = New System.Drawing.Point(192, 310)
        Me.ItemGroupSelectAll_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.ItemGroupSelectAll_Button.Name = "ItemGroupSelectAll_Button"
        Me.ItemGroupSelectAll_Button.Size = New System.Drawing.Size(74, 24)
        Me.ItemGroupSelectAll_Button.TabIndex = 37
        Me.ItemGroupSelectAll_Button.Text = "Select All"
        Me.ItemGroupSelectAll_Button.UseVisualStyleBackColor = True
        '
        'ItemGroupUnselectAll_Button
        '
        Me.ItemGroupUnselectAll_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemGroupUnselectAll_Button.Location = New System.Drawing.Point(269, 310)
        Me.ItemGroupUnselectAll_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.ItemGroupUnselectAll_Button.Name = "ItemGroupUnselectAll_Button"
        Me.ItemGroupUnselectAll_Button.Size = New System.Drawing.Size(74, 24)
        Me.ItemGroupUnselectAll_Button.TabIndex = 38
        Me.ItemGroupUnselectAll_Button.Text = "Unselect All"
        Me.ItemGroupUnselectAll_Button.UseVisualStyleBackColor = True
        '
        'CustomerTypeSelectAll_Button
        '
        Me.CustomerTypeSelectAll_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CustomerTypeSelectAll_Button.Location = New System.Drawing.Point(15, 310)
        Me.CustomerTypeSelectAll_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.CustomerTypeSelectAll_Button.Name = "CustomerTypeSelectAll_Button"
        Me.CustomerTypeSelectAll_Button.Size = New System.Drawing.Size(74, 24)
        Me.CustomerTypeSelectAll_Button.TabIndex = 34
        Me.CustomerTypeSelectAll_Button.Text = "Select All"
        Me.CustomerTypeSelectAll_Button.UseVisualStyleBackColor = True
        '
        'CustomerTypeUnselectAll_Button
        '
        Me.CustomerTypeUnselectAll_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CustomerTypeUnselectAll_Button.Location = New System.Drawing.Point(92, 310)
        Me.CustomerTypeUnselectAll_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.CustomerTypeUnselectAll_Button.Name = "CustomerTypeUnselectAll_Button"
        Me.CustomerTypeUnselectAll_Button.Size = New System.Drawing.Size(74, 24)
        Me.CustomerTypeUnselectAll_Button.TabIndex = 35
        Me.CustomerTypeUnselectAll_Button.Text = "Unselect All"
        Me.CustomerTypeUnselectAll_Button.UseVisualStyleBackColor = True
        '
        'DownloadSettings_Frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 418)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadSettings_Frm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Save_Btn As System.Windows.Forms.Button
    Friend WithEvents Cancel_Btn As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ItemGroup_CheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ItemType_CheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CustomerType_CheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Aging_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Outstanding_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Device_Label As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ItemGroupUnselectAll_Button As System.Windows.Forms.Button
    Friend WithEvents ItemGroupSelectAll_Button As System.Windows.Forms.Button
    Friend WithEvents ItemTypeUnselectAll_Button As System.Windows.Forms.Button
    Friend WithEvents ItemTypeSelectAll_Button As System.Windows.Forms.Button
    Friend WithEvents CustomerTypeUnselectAll_Button As System.Windows.Forms.Button
    Friend WithEvents CustomerTypeSelectAll_Button As System.Windows.Forms.Button
End Class
