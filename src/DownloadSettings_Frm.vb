Imports BCE.Data

''' <summary>
''' Edits the download filter kept for one device: two flags plus checked lists of item types, item
''' groups and debtor types. The values are read from and written back to the Z_Download tables,
''' keyed by DeviceID.
''' </summary>
Public Class DownloadSettings_Frm
    ''' <summary>
    ''' Must be assigned before the form is shown, since Load and Save use it without a null check
    ''' to run every query.
    ''' </summary>
    Public Lobj_DBSetting As DBSetting = Nothing
    ''' <summary>
    ''' Key for every row this form reads, deletes and inserts. It is passed through SQLString
    ''' before being placed inside quotes, and is shown in Device_Label on load.
    ''' </summary>
    Public str_DeviceId As String = ""
    Public Lobj_DBConfig As New DownloadSetting_Cls
    Dim Lstr_Action As String = ""
    Dim int_DelayProgram As Integer = 0


    ''' <summary>
    ''' When Lstr_Action is empty, the public config object is set to Nothing, so code that reads
    ''' Lobj_DBConfig after the form closes sees no result. Cancel_Btn_Click clears it too before
    ''' closing.
    ''' </summary>
    Private Sub DBSettings_Frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Lstr_Action = "" Then
            Lobj_DBConfig = Nothing
        End If

    End Sub
    Private Sub DBSettings_Frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Device_Label.Text = str_DeviceId
            ' The three lookup tables supply every choice the lists offer. Stored selections are
            ' later matched against these entries by text, so a saved value no longer present here
            ' cannot be shown as checked.
            Dim Ldt_ItemType As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select ItemType FROM ItemType", False)
            Dim Ldt_ItemGroup As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select ItemGroup FROM ItemGroup", False)
            Dim Ldt_dtDebtorType As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select DebtorType from DebtorType", False)
            Dim bln_HasDownloadSetting As Boolean = False

            For Each row As DataRow In Ldt_ItemType.Rows
                ItemType_CheckedListBox.Items.Add(row("ItemType"))
            Next
            ' The extra entry is appended after the lookup values, so it is the last item, and it
            ' is checked and saved like any other entry.
            ItemType_CheckedListBox.Items.Add("(Emptry)")

            For Each row As DataRow In Ldt_ItemGroup.Rows
                ItemGroup_CheckedListBox.Items.Add(row("ItemGroup"))
            Next
            ItemGroup_CheckedListBox.Items.Add("(Emptry)")

            For Each row As DataRow In Ldt_dtDebtorType.Rows
                CustomerType_CheckedListBox.Items.Add(row("DebtorType"))
            Next
            CustomerType_CheckedListBox.Items.Add("(Emptry)")

            'dtDownloadSetting
            Dim Ldt_dtDownloadSetting As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select * from Z_DownloadSetting where DeviceID='" & SQLString(str_DeviceId) & "'", False)
            ' A stored row supplies the two flags and whether per-list selections exist, and a
            ' NULL column counts as True. For example, a row with Outstanding NULL and Aging 0
            ' leaves Outstanding checked and Aging unchecked.
            If Ldt_dtDownloadSetting.Rows.Count > 0 Then

                Outstanding_CheckBox.Checked = IIf(IsDBNull(Ldt_dtDownloadSetting.Rows(0).Item("OutStanding")) = True, True, Ldt_dtDownloadSetting.Rows(0).Item("OutStanding"))
                Aging_CheckBox.Checked = IIf(IsDBNull(Ldt_dtDownloadSetting.Rows(0).Item("Aging")) = True, True, Ldt_dtDownloadSetting.Rows(0).Item("Aging"))
                bln_HasDownloadSetting = IIf(IsDBNull(Ldt_dtDownloadSetting.Rows(0).Item("HasDownloadSetting")) = True, True, Ldt_dtDownloadSetting.Rows(0).Item("HasDownloadSetting"))
            Else
                ' With no stored row for the device, both flags default to checked and the lists
                ' fall through to the check-everything branch below.
                Outstanding_CheckBox.Checked = True
                Aging_CheckBox.Checked = True
                bln_HasDownloadSetting = False
            End If
            If bln_HasDownloadSetting Then
                Dim Ldt_dtDownloadItemType As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select * from Z_DownloadItemTypeSetting where DeviceID='" & SQLString(str_DeviceId) & "'", False)
                Dim Ldt_dtDownloadItemGroup As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select * from Z_DownloadItemGroupSetting where DeviceID='" & SQLString(str_DeviceId) & "'", False)
                Dim Ldt_dtDownloadCustomerType As System.Data.DataTable = Lobj_DBSetting.GetDataTable("Select * from Z_DownloadCustomerTypeSetting where DeviceID='" & SQLString(str_DeviceId) & "'", False)

                ' Each stored value checks the first list entry whose text equals it, then stops
                ' the inner search. For example, stored ItemType rows A and C against items A, B,
                ' C, (Emptry) check indexes 0 and 2 and leave the rest unchecked. If the table has
                ' no rows for the device, nothing in this list is checked.
                If Ldt_dtDownloadItemType.Rows.Count > 0 Then
                    For Each row As DataRow In Ldt_dtDownloadItemType.Rows
                        For i As Integer = 0 To ItemType_CheckedListBox.Items.Count - 1
                            If ItemType_CheckedListBox.Items.Item(i).ToString = row("ItemType").ToString Then
                                ItemType_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
                                Exit For
                            End If
                        Next
                    Next
                End If
                If Ldt_dtDownloadItemGroup.Rows.Count > 0 Then
                    For Each row As DataRow In Ldt_dtDownloadItemGroup.Rows
                        For i As Integer = 0 To ItemGroup_CheckedListBox.Items.Count - 1
                            If ItemGroup_CheckedListBox.Items.Item(i).ToString = row("ItemGroup").ToString Then
                                ItemGroup_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
                                Exit For
                            End If
                        Next
                    Next
                End If
                If Ldt_dtDownloadCustomerType.Rows.Count > 0 Then
                    For Each row As DataRow In Ldt_dtDownloadCustomerType.Rows
                        For i As Integer = 0 To CustomerType_CheckedListBox.Items.Count - 1
                            ' The column read here is CustomerType although the list is filled
                            ' from DebtorType; it matches the column Save_Btn_Click writes.
                            If CustomerType_CheckedListBox.Items.Item(i).ToString = row("CustomerType").ToString Then
                                CustomerType_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
                                Exit For
                            End If
                        Next
                    Next
                End If

            Else
                ' Without saved per-list selections, every entry starts checked, including the
                ' appended one.
                For i As Integer = 0 To ItemType_CheckedListBox.Items.Count - 1
                    ItemType_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
                Next
                For i As Integer = 0 To ItemGroup_CheckedListBox.Items.Count - 1
                    ItemGroup_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
                Next
                For i As Integer = 0 To CustomerType_CheckedListBox.Items.Count - 1
                    CustomerType_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
                Next
            End If
        Catch ex As Exception
            ' Saving what was only partly loaded would overwrite the stored setting.
            Save_Btn.Enabled = False
            MessageBox.Show("Fail To load setting" & vbCrLf & ex.Message, "Message")
        End Try
    End Sub
    ''' <summary>
    ''' Closing here also raises FormClosing, which clears the object again when Lstr_Action is
    ''' empty.
    ''' </summary>
    Private Sub Cancel_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Btn.Click
        Lobj_DBConfig = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each table is emptied for this device before its rows are reinserted, so the stored setting
    ''' reflects only the current checks. HasDownloadSetting is written as 1, so the next load reads
    ''' the lists instead of checking everything.
    ''' </summary>
    Private Sub Save_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save_Btn.Click
        Lobj_DBSetting.ExecuteNonQuery("Delete from Z_DownloadSetting where DeviceId='" & SQLString(str_DeviceId) & "'")
        ' The Boolean flags are concatenated as their text True or False inside quotes. The
        ' affected-row count of this insert seeds int_Result.
        Dim int_Result As Integer = Lobj_DBSetting.ExecuteNonQuery("insert into Z_DownloadSetting (DeviceID,Outstanding,Aging,HasDownloadSetting)VALUES ('" & SQLString(str_DeviceId) & "','" & Outstanding_CheckBox.Checked & "', '" & Aging_CheckBox.Checked & "',1 )")
        Lobj_DBSetting.ExecuteNonQuery("Delete from Z_DownloadItemTypeSetting where DeviceId='" & SQLString(str_DeviceId) & "'")
        For Each Ltmp_ItemTypeReturn In ItemType_CheckedListBox.CheckedItems
            ' Math.Min keeps the smallest affected-row count seen, so one insert returning 0 turns
            ' the whole save into the failure message; for example, counts 1, 1, 0, 1 leave
            ' int_Result at 0. The N prefix marks the value as a Unicode literal.
            int_Result = Math.Min(int_Result, Lobj_DBSetting.ExecuteNonQuery("insert into Z_DownloadItemTypeSetting (DeviceID,ItemType)VALUES('" & SQLString(str_DeviceId) & "', N'" & SQLString(Ltmp_ItemTypeReturn.ToString) & "' )"))
        Next
        Lobj_DBSetting.ExecuteNonQuery("Delete from Z_DownloadItemGroupSetting where DeviceId='" & SQLString(str_DeviceId) & "'")
        For Each Ltmp_ItemGroupReturn In ItemGroup_CheckedListBox.CheckedItems
            int_Result = Math.Min(int_Result, Lobj_DBSetting.ExecuteNonQuery("insert into Z_DownloadItemGroupSetting (DeviceID,ItemGroup)VALUES('" & SQLString(str_DeviceId) & "',N'" & SQLString(Ltmp_ItemGroupReturn.ToString) & "' )"))
        Next
        ' Delete counts are not folded into int_Result, so deleting zero rows for a device with no
        ' earlier setting does not count as a failure.
        Lobj_DBSetting.ExecuteNonQuery("Delete from Z_DownloadCustomerTypeSetting where DeviceId='" & SQLString(str_DeviceId) & "'")
        For Each Ltmp_CustomerTypeReturn In CustomerType_CheckedListBox.CheckedItems
            int_Result = Math.Min(int_Result, Lobj_DBSetting.ExecuteNonQuery("insert into Z_DownloadCustomerTypeSetting (DeviceID,CustomerType)VALUES('" & SQLString(str_DeviceId) & "',N'" & SQLString(Ltmp_CustomerTypeReturn.ToString) & "' )"))
        Next
        ' With nothing checked in any list, the result depends only on the main settings insert.
        If int_Result > 0 Then
            MessageBox.Show("Successfully save setting", "Message")
        Else
            MessageBox.Show("Fail To save setting", "Message")
        End If
    End Sub

    ''' <summary>
    ''' The select and unselect handlers set every entry of one list, including the appended entry,
    ''' to a single state. They only change the form; nothing is stored until Save.
    ''' </summary>
    Private Sub ItemTypeSelectAll_Button_Click(sender As System.Object, e As System.EventArgs) Handles ItemTypeSelectAll_Button.Click
        For i As Integer = 0 To ItemType_CheckedListBox.Items.Count - 1
            ItemType_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    Private Sub ItemTypeUnselectAll_Button_Click(sender As System.Object, e As System.EventArgs) Handles ItemTypeUnselectAll_Button.Click
        For i As Integer = 0 To ItemType_CheckedListBox.Items.Count - 1
            ItemType_CheckedListBox.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

    Private Sub ItemGroupSelectAll_Button_Click(sender As System.Object, e As System.EventArgs) Handles ItemGroupSelectAll_Button.Click
        For i As Integer = 0 To ItemGroup_CheckedListBox.Items.Count - 1
            ItemGroup_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    Private Sub ItemGroupUnselectAll_Button_Click(sender As System.Object, e As System.EventArgs) Handles ItemGroupUnselectAll_Button.Click
        For i As Integer = 0 To ItemGroup_CheckedListBox.Items.Count - 1
            ItemGroup_CheckedListBox.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

    Private Sub CustomerTypeSelectAll_Button_Click(sender As System.Object, e As System.EventArgs) Handles CustomerTypeSelectAll_Button.Click
        For i As Integer = 0 To CustomerType_CheckedListBox.Items.Count - 1
            CustomerType_CheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    ''' <summary>
    ''' Unchecking everything here makes Save write no customer type rows. Because
    ''' HasDownloadSetting is then 1, a later load shows this list as all unchecked.
    ''' </summary>
    Private Sub CustomerTypeUnselectAll_Button_Click(sender As System.Object, e As System.EventArgs) Handles CustomerTypeUnselectAll_Button.Click
        For i As Integer = 0 To CustomerType_CheckedListBox.Items.Count - 1
            CustomerType_CheckedListBox.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays within the surrounding quoted literal; for
    ''' example, it's becomes it''s.
    ''' </summary>
    Public Shared Function SQLString(ByVal str_SQL As String) As String
        Return Replace(str_SQL, "'", "''")
    End Function
End Class
