Imports System.IO
Imports System.Windows.Forms
Imports drabeLia

''' <summary>The administrator's screens, pressed on the form's thread as a person would.</summary>
Public Class AdminScreenTests

    ''' <summary>
    ''' Reads the configuration file again on every call, so each assertion sees what the last save
    ''' wrote.
    ''' </summary>
    Private Shared Function ConfigText() As String
        Return File.ReadAllText("/elvaDor Data/GatewayConfig.xml")
    End Function

    ''' <summary>
    ''' Stop and Start are clicked through host.OnUI, which waits for the click to finish, because
    ''' neither button raises a message box here. The new port is the host's port plus 500, so it
    ''' differs from the listener that was just stopped.
    ''' </summary>
    <Fact>
    Public Sub StopAndStartSaveTheListenerAndShowItsStatus()
        Using host As New GatewayHost()
            host.OnUI(Sub() host.Form.Stop_Btn.PerformClick())
            Assert.True(host.OnUI(Function() host.Form.Start_Btn.Enabled AndAlso Not host.Form.Stop_Btn.Enabled))
            ' A refused connection on the old port shows that the listener is really closed, not
            ' only that the buttons swapped their enabled states.
            Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.1", host.Port).Close())
            ' The port box is changed before Start is pressed so that Start both listens on the
            ' new port and writes it to ListenIpPort in the configuration file.
            host.OnUI(Sub() host.Form.PortNo_NumUD.Value = host.Port + 500)
            host.OnUI(Sub() host.Form.Start_Btn.PerformClick())
            Assert.Contains("<ListenIpPort>" & (host.Port + 500) & "</ListenIpPort>", ConfigText())
            ' One connect and disconnect on the new port proves the listener accepts there before
            ' the status bar and log are checked.
            Call New FrameClient(host.Port + 500).Dispose()
            Assert.True(WaitUntil(Function() host.OnUI(Function() host.Form.SysStatus_TSLabel.Text).Contains("port " & (host.Port + 500))))
            ' The time label must parse as a date within 5 seconds of the test machine's clock.
            ' For example, a label two seconds behind Now passes, and one six seconds behind
            ' fails.
            Assert.True(Math.Abs((CDate(host.OnUI(Function() host.Form.SysTime_TSLabel.Text)) - Now).TotalSeconds) < 5)
            ' Only the end of each log line is compared, so whatever the log puts before
            ' "Listening at" does not matter.
            Assert.True(host.OnUI(Function() host.Form.Log_LBox.Items.Cast(Of String).Any(Function(line) line.EndsWith("Listening at 127.0.0.1:" & (host.Port + 500)))))
        End Using
    End Sub

    ''' <summary>Opens a tab of the main window, as a control on a hidden tab cannot be pressed.</summary>
    Private Shared Sub ShowTab(ByVal host As GatewayHost, ByVal tab As TabPage)
        ' SelectedTab is set through host.OnUI so the change runs on the thread that owns the main
        ' form.
        host.OnUI(Sub() host.Form.TabControl_imSalesAssist2.SelectedTab = tab)
    End Sub

    ''' <summary>
    ''' Every button that can show a message box is clicked with Press, which returns at once.
    ''' Answer then reads that box and closes it. Clicking through Invoke would block the test
    ''' thread until the modal box closed, and nothing would be left to close it.
    ''' </summary>
    <Fact>
    Public Sub DatabaseSettingsDialogTestsSavesAndCancels()
        Using host As New GatewayHost()
            ShowTab(host, host.Form.TabPage_Setting)
            Press(host.Form, Sub() host.Form.DBSettings_Btn.PerformClick())
            Dim dialog As DBSettings_Frm = WaitForForm("DBSettings_Frm")
            ' The dialog opens with ADMIN as the account password and with the host's folder as
            ' the SQL instance text.
            Assert.Equal("ADMIN", OnUI(dialog, Function() dialog.AcPassword_TBox.Text))
            Assert.Equal(host.Folder, OnUI(dialog, Function() dialog.SqlInstance_CBox.Text))
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            ' With the user name still empty, Test Connection stops at that check before trying to
            ' connect.
            Assert.Equal("User Name is empty!", Answer())
            dialog.Invoke(Sub()
                              dialog.UserName_TBox.Text = "sa"
                              dialog.Password_TBox.Text = "sa"
                          End Sub)
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Equal("Test connection success!", Answer())
            ' Only the account password is wrong now. The pattern accepts the failure message
            ' whatever the dialog names between "Login to" and "failed!".
            dialog.Invoke(Sub() dialog.AcPassword_TBox.Text = "wrong")
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Matches("^Login to .* failed!$", Answer())
            ' An unknown database name is reported with that name in the message.
            dialog.Invoke(Sub() dialog.DBName_CBox.Text = "missing")
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Contains("missing", Answer())
            ' The good database name and password are restored, so the only fault left for Save is
            ' the empty dongle server name that the dongle option requires.
            dialog.Invoke(Sub()
                              dialog.DBName_CBox.Text = "book"
                              dialog.AcPassword_TBox.Text = "ADMIN"
                              dialog.Dongle_RadioButton.Checked = True
                          End Sub)
            Press(dialog, Sub() dialog.Save_Btn.PerformClick())
            Assert.Equal("Dongle Server Name is empty!", Answer())
            ' Choosing the licence-code option removes the dongle server check, so this save
            ' succeeds and asks for a restart.
            dialog.Invoke(Sub() dialog.LicenseCode_RadioButton.Checked = True)
            Press(dialog, Sub() dialog.Save_Btn.PerformClick())
            Assert.StartsWith("Please restart", Answer())
            Assert.Contains("<DBUser>sa</DBUser>", ConfigText())
            ' The expected text comes from calling the same Encrypt, so this passes only while
            ' Encrypt returns the same output for the same input.
            Assert.Contains("<AcPassword>" & Std.Utilities.DataProtection.StringProtection_Cls.Encrypt("ADMIN") & "</AcPassword>", ConfigText())

            ' The dialog is opened a second time. WaitForForm returns the first visible
            ' DBSettings_Frm, so this second half works on whichever such dialog is showing.
            Press(host.Form, Sub() host.Form.DBSettings_Btn.PerformClick())
            dialog = WaitForForm("DBSettings_Frm")
            dialog.Invoke(Sub() dialog.UserName_TBox.Text = "changed")
            Press(dialog, Sub() dialog.Cancel_Btn.PerformClick())
            ' Cancel must hide the dialog and leave DBUser as the earlier save wrote it, even
            ' though the user name box was edited.
            Assert.True(WaitUntil(Function() Not dialog.Visible))
            Assert.Contains("<DBUser>sa</DBUser>", ConfigText())
        End Using
    End Sub


    ''' <summary>
    ''' All devices register over one connection, each through GetLicense with the same platform
    ''' details. The Z_License rows this creates are what the License tab lists.
    ''' </summary>
    Private Shared Sub Register(ByVal host As GatewayHost, ByVal ParamArray devices() As String)
        Using client As FrameClient = host.Connect()
            For Each device As String In devices
                client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = device, .Platform = "Android", .Model = "M", .DeviceVersion = "1", .SoftwareVersion = "1"})
            Next
        End Using
    End Sub

    ' The License tab with the stand-in's address in the URL box, refreshed, first row selected.
    Private Shared Sub ShowLicenses(ByVal host As GatewayHost, ByVal license As LicenseStandIn)
        ' Tab, URL, Refresh and row selection run in one UI call, so Refresh uses the address just
        ' typed. Rows(0) needs at least one registered device, or the selection throws.
        ShowTab(host, host.Form.TabPage_License)
        host.OnUI(Sub()
                      host.Form.URL_TextBox.Text = "127.0.0.1:" & license.Port
                      host.Form.Refresh_Btn.PerformClick()
                      host.Form.DataGridView_License.Rows(0).Selected = True
                  End Sub)
    End Sub

    ''' <summary>
    ''' Two devices are registered, the tab is refreshed against the licence service process, and
    ''' edits to both grid rows are saved back into Z_License.
    ''' </summary>
    <Fact>
    Public Sub LicenseTabRefreshesThroughTheRefusingServiceAndSavesEachRow()
        Using host As New GatewayHost(), license As New LicenseStandIn(host.Port + 1000)
            Register(host, "DEV-A", "DEV-B")
            ' Snapshot of every Z_License column, one comma-joined string per row and rows joined
            ' by "|", ordered by DeviceID so the later comparison is exact.
            Dim before As String = String.Join("|", host.Book.GetDataTable("select * from Z_License order by DeviceID").Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))
            ShowLicenses(host, license)
            Assert.True(WaitUntil(Function() license.Printed("RefreshCompanyLicense")))
            ' After the service has printed that it handled RefreshCompanyLicense, the local
            ' licence table must be exactly as it was before.
            Assert.Equal(before, String.Join("|", host.Book.GetDataTable("select * from Z_License order by DeviceID").Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray))))
            Dim grid As DataGridView = host.Form.DataGridView_License
            ' The grid's data source still lists both locally registered devices in DeviceID
            ' order.
            Assert.Equal({"DEV-A", "DEV-B"}, host.OnUI(Function() CType(grid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()))
            host.OnUI(Sub() host.Form.Refresh_Btn.PerformClick())
            ' Refresh is pressed a second time, and then 15 columns are expected. The cell indexes
            ' 8 to 14 below rely on this count.
            Assert.Equal(15, host.OnUI(Function() grid.Columns.Count))
            ' The row assertions below map the cells as follows: 8 is Agent, 9 is Location, 10 is
            ' Disable, 11 is AllowCashSales and 14 is ResetPassword. Untouched cells keep their
            ' registration values, so DEV-B stays disabled with an empty agent, and DEV-A keeps
            ' AllowCashSales true.
            host.OnUI(Sub()
                          grid.Rows(0).Cells(8).Value = "ADMIN"
                          grid.Rows(0).Cells(9).Value = "HQ"
                          grid.Rows(0).Cells(10).Value = False
                          grid.Rows(1).Cells(11).Value = False
                          grid.Rows(1).Cells(14).Value = True
                      End Sub)
            Press(host.Form, Sub() host.Form.Btn_Save.PerformClick())
            Assert.Equal("Successfully save data", Answer())
            Dim rows As DataTable = host.Book.GetDataTable("select DeviceID, Agent, Location, Disable, AllowCashSales, ResetPassword from Z_License order by DeviceID")
            Assert.Equal({"DEV-A", "ADMIN", "HQ", False, True, False}, rows.Rows(0).ItemArray)
            Assert.Equal({"DEV-B", "", "", True, False, True}, rows.Rows(1).ItemArray)
            ' Save also stores the URL box text as the gateway's licence URL.
            Assert.Equal("127.0.0.1:" & license.Port, host.Book.GetDataTable("select Url from Z_GatewaySetting").Rows(0)(0))
        End Using
    End Sub

    ''' <summary>
    ''' The delete menu is pressed with Press because it opens a confirmation box, and the service's
    ''' refusal opens a second box.
    ''' </summary>
    <Fact>
    Public Sub DeleteIsRefusedByTheServiceAndTheDeviceStays()
        Using host As New GatewayHost(), license As New LicenseStandIn(host.Port + 1000)
            Register(host, "DEV-D")
            ShowLicenses(host, license)
            Press(host.Form, Sub() host.Form.DeleteToolStripMenuItem.PerformClick())
            ' The question is answered past the 15 s a kept connection once sat idle before the stand-in dropped it.
            Threading.Thread.Sleep(15500)
            ' Yes answers the confirmation. The refusal then shows the failure box that the next
            ' Answer closes.
            Assert.Equal("Are You sure want to delete Device ID:DEV-D?", Answer(DialogResult.Yes))
            Assert.Equal("Fail To Delete Device ID:DEV-D", Answer())
            Assert.True(WaitUntil(Function() license.Printed("DeleteInServer")))
            ' IsDeleted still false shows the local row was kept after the service refused.
            Assert.False(host.Book.GetDataTable("select IsDeleted from Z_License where DeviceID='DEV-D'").Rows(0)(0))
        End Using
    End Sub

    ''' <summary>
    ''' The Download Setting dialog is opened for one registered device, three choices are changed,
    ''' the settings are saved, and the dialog is reopened to check it loads them back.
    ''' </summary>
    <Fact>
    Public Sub DownloadSettingStartsAllTickedAndRoundTripsEmptryGroup()
        Using host As New GatewayHost(), license As New LicenseStandIn(host.Port + 1000)
            Register(host, "DEV-S")
            ShowLicenses(host, license)
            Press(host.Form, Sub() host.Form.DownloadSettingToolStripMenuItem.PerformClick())
            Dim dialog As DownloadSettings_Frm = WaitForForm("DownloadSettings_Frm")
            Dim groups As CheckedListBox = dialog.ItemGroup_CheckedListBox
            ' The dialog must open with every item group and every customer type ticked, and with
            ' more than one group, so unticking one still leaves some ticked.
            Assert.True(OnUI(dialog, Function() groups.Items.Count > 1 AndAlso groups.CheckedItems.Count = groups.Items.Count AndAlso dialog.CustomerType_CheckedListBox.CheckedItems.Count = dialog.CustomerType_CheckedListBox.Items.Count))
            ' TabPage2 is selected before Unselect All is pressed, because a control on a hidden
            ' tab cannot be pressed. Then exactly one customer type is ticked again and
            ' Outstanding is cleared.
            dialog.Invoke(Sub()
                              groups.SetItemChecked(0, False)
                              dialog.TabControl1.SelectedTab = dialog.TabPage2
                              dialog.CustomerTypeUnselectAll_Button.PerformClick()
                              dialog.CustomerType_CheckedListBox.SetItemChecked(0, True)
                              dialog.Outstanding_CheckBox.Checked = False
                          End Sub)
            ' The ticked groups are read back from the dialog rather than worked out here, so
            ' every later check compares against what the untick actually left.
            Dim kept() As String = OnUI(dialog, Function() groups.CheckedItems.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
            ' "(Emptry)" is spelled as the dialog lists it. This group must survive both the save
            ' and the reload.
            Assert.Contains("(Emptry)", kept)
            Press(dialog, Sub() dialog.Save_Btn.PerformClick())
            Assert.Equal("Successfully save setting", Answer())
            dialog.Invoke(Sub() dialog.Close())
            ' The saved rows are expected in the same order as the ticked list, although the query
            ' has no order by.
            Assert.Equal(kept, host.Book.GetDataTable("select ItemGroup from Z_DownloadItemGroupSetting where DeviceID='DEV-S'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
            Assert.Equal(1, host.Book.GetDataTable("select count(*) from Z_DownloadCustomerTypeSetting where DeviceID='DEV-S'").Rows(0)(0))
            Assert.False(host.Book.GetDataTable("select Outstanding from Z_DownloadSetting where DeviceID='DEV-S'").Rows(0)(0))

            ' Reopening the dialog checks that it loads the saved groups and the cleared
            ' Outstanding box rather than its all-ticked defaults.
            Press(host.Form, Sub() host.Form.DownloadSettingToolStripMenuItem.PerformClick())
            dialog = WaitForForm("DownloadSettings_Frm")
            Assert.Equal(kept, OnUI(dialog, Function() dialog.ItemGroup_CheckedListBox.CheckedItems.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()))
            Assert.False(OnUI(dialog, Function() dialog.Outstanding_CheckBox.Checked))
            dialog.Invoke(Sub() dialog.Close())
        End Using
    End Sub

    ''' <summary>
    ''' Every field on the Setting tab is changed, saved, and then read back from a newly built main
    ''' form.
    ''' </summary>
    <Fact>
    Public Sub SettingTabSavesAndShowsItAgainAfterRestart()
        Using host As New GatewayHost()
            ShowTab(host, host.Form.TabPage_Setting)
            Dim f As Main_Frm = host.Form
            host.OnUI(Sub()
                          f.NumericUpDown_DelayProgram.Value = 2
                          f.Notification_CheckBox.Checked = True
                          f.Duplicate_CheckBox.Checked = True
                          f.LatestHistoryPrice_RadioButton.Checked = True
                          f.NoOfCopyTaxInvoice_NumericUpDown.Value = 2
                          f.NoOfCopyStockReturn_NumericUpDown.Value = 3
                          f.NoOfCopyPaymentReceipt_NumericUpDown.Value = 4
                          f.NoOfCopySalesOrder_NumericUpDown.Value = 5
                          f.AllowEditCashSales_CheckBox.Checked = True
                          f.AllowEditStockReturn_CheckBox.Checked = False
                          f.AllowEditSalesOrder_CheckBox.Checked = True
                      End Sub)
            Press(f, Sub() f.Btn_SaveSetting.PerformClick())
            Assert.Equal("Successfully save data", Answer())
            ' DelayProgram is saved to the configuration file, while the other settings are saved
            ' to Z_GatewaySetting and Z_PrintingSetting.
            Assert.Contains("<DelayProgram>2</DelayProgram>", ConfigText())
            Assert.Equal({True, True, "Latest History Price"}, host.Book.GetDataTable("select Notification, CheckDuplicate, DefaultUnitPrice from Z_GatewaySetting").Rows(0).ItemArray)
            ' Z_PrintingSetting's columns in order are the tax invoice, stock return, payment
            ' receipt and sales order copy counts, matching the values 2, 3, 4 and 5 set above.
            Assert.Equal({2, 3, 4, 5}, host.Book.GetDataTable("select * from Z_PrintingSetting").Rows(0).ItemArray)

            ' StopForm followed by ShowForm builds a new main form, so f is fetched again, and
            ' every value must come back from what was saved.
            host.StopForm()
            host.ShowForm()
            f = host.Form
            ' The expected values are Decimal literals because NumericUpDown.Value is Decimal, and
            ' Assert.Equal compares the element values of the arrays.
            Assert.Equal({2D, 2D, 3D, 4D, 5D}, host.OnUI(Function() New Decimal() {f.NumericUpDown_DelayProgram.Value, f.NoOfCopyTaxInvoice_NumericUpDown.Value, f.NoOfCopyStockReturn_NumericUpDown.Value, f.NoOfCopyPaymentReceipt_NumericUpDown.Value, f.NoOfCopySalesOrder_NumericUpDown.Value}))
            Assert.Equal({True, True, True, True, False, True}, host.OnUI(Function() New Boolean() {f.Notification_CheckBox.Checked, f.Duplicate_CheckBox.Checked, f.LatestHistoryPrice_RadioButton.Checked, f.AllowEditCashSales_CheckBox.Checked, f.AllowEditStockReturn_CheckBox.Checked, f.AllowEditSalesOrder_CheckBox.Checked}))
        End Using
    End Sub

    <Fact>
    Public Sub TimerRefreshesDemoDevicesThenChecksTheVersion()
        Using host As New GatewayHost(), license As New LicenseStandIn(host.Port + 1000)
            Register(host, "DEV-T")
            host.OnUI(Sub()
                          host.Form.URL_TextBox.Text = "127.0.0.1:" & license.Port
                          ' A 200 ms interval makes the licence timer tick soon with the new URL
                          ' instead of waiting for its normal period.
                          host.Form.LicenseCheck_Tmr.Interval = 200
                      End Sub)
            Assert.True(WaitUntil(Function() license.Printed("GetLatestGatewayVersion")))
            ' Once the version check has been seen, the interval is set to 300000 ms so the timer
            ' does not keep hitting the service every 200 ms while the test waits for the refresh.
            host.OnUI(Sub() host.Form.LicenseCheck_Tmr.Interval = 300000)
            Assert.True(WaitUntil(Function() license.Printed("RefreshCompanyLicense")))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWhileRunningHidesToTheTrayAndDoubleClickShows()
        Using host As New GatewayHost()
            ' Closing while the listener runs must only hide the form. The form is not disposed,
            ' so Visible can still be read afterwards.
            host.OnUI(Sub() host.Form.Close())
            Assert.True(WaitUntil(Function() Not host.OnUI(Function() host.Form.Visible)))
            ' The tray icon's double-click handler is private, so it is called through reflection
            ' with both the sender and the event arguments set to Nothing.
            host.OnUI(Sub() GetType(Main_Frm).GetMethod("NotifyIcon1_MouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(host.Form, {Nothing, Nothing}))
            Assert.True(host.OnUI(Function() host.Form.Visible))
            ' A successful connection shows that hiding and showing the form left the listener
            ' running.
            host.Connect().Dispose()
        End Using
    End Sub

End Class
