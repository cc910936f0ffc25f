Imports System.IO
Imports System.Windows.Forms
Imports drabeLia

''' <summary>The administrator's screens, pressed on the form's thread as a person would.</summary>
Public Class AdminScreenTests

    Private Shared Function ConfigText() As String
        Return File.ReadAllText("/elvaDor Data/GatewayConfig.xml")
    End Function

    <Fact>
    Public Sub StopAndStartSaveTheListenerAndShowItsStatus()
        Using host As New GatewayHost()
            host.Connect().Dispose()
            host.OnUI(Sub() host.Form.Stop_Btn.PerformClick())
            Assert.True(host.OnUI(Function() host.Form.Start_Btn.Enabled AndAlso Not host.Form.Stop_Btn.Enabled))
            Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.1", host.Port).Close())
            host.OnUI(Sub() host.Form.PortNo_NumUD.Value = host.Port + 500)
            host.OnUI(Sub() host.Form.Start_Btn.PerformClick())
            Assert.Contains("<ListenIpPort>" & (host.Port + 500) & "</ListenIpPort>", ConfigText())
            Call New FrameClient(host.Port + 500).Dispose()
            Assert.True(WaitUntil(Function() host.OnUI(Function() host.Form.SysStatus_TSLabel.Text).Contains("port " & (host.Port + 500))))
            Assert.True(Math.Abs((CDate(host.OnUI(Function() host.Form.SysTime_TSLabel.Text)) - Now).TotalSeconds) < 5)
            Assert.True(host.OnUI(Function() host.Form.Log_LBox.Items.Cast(Of String).Any(Function(line) line.EndsWith("Listening at 127.0.0.1:" & (host.Port + 500)))))
        End Using
    End Sub

    ''' <summary>Opens a tab of the main window, as a control on a hidden tab cannot be pressed.</summary>
    Private Shared Sub ShowTab(ByVal host As GatewayHost, ByVal tab As TabPage)
        host.OnUI(Sub() host.Form.TabControl_imSalesAssist2.SelectedTab = tab)
    End Sub

    <Fact>
    Public Sub DatabaseSettingsDialogTestsSavesAndCancels()
        Using host As New GatewayHost()
            ShowTab(host, host.Form.TabPage_Setting)
            Press(host.Form, Sub() host.Form.DBSettings_Btn.PerformClick())
            Dim dialog As DBSettings_Frm = WaitForForm("DBSettings_Frm")
            Assert.Equal("ADMIN", OnUI(dialog, Function() dialog.AcPassword_TBox.Text))
            Assert.Equal(host.Folder, OnUI(dialog, Function() dialog.SqlInstance_CBox.Text))
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Equal("User Name is empty!", Answer())
            dialog.Invoke(Sub()
                              dialog.UserName_TBox.Text = "sa"
                              dialog.Password_TBox.Text = "sa"
                          End Sub)
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Equal("Test connection success!", Answer())
            dialog.Invoke(Sub() dialog.AcPassword_TBox.Text = "wrong")
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Matches("^Login to .* failed!$", Answer())
            dialog.Invoke(Sub() dialog.DBName_CBox.Text = "missing")
            Press(dialog, Sub() dialog.TestConn_Btn.PerformClick())
            Assert.Contains("missing", Answer())
            dialog.Invoke(Sub()
                              dialog.DBName_CBox.Text = "book"
                              dialog.AcPassword_TBox.Text = "ADMIN"
                              dialog.Dongle_RadioButton.Checked = True
                          End Sub)
            Press(dialog, Sub() dialog.Save_Btn.PerformClick())
            Assert.Equal("Dongle Server Name is empty!", Answer())
            dialog.Invoke(Sub() dialog.LicenseCode_RadioButton.Checked = True)
            Press(dialog, Sub() dialog.Save_Btn.PerformClick())
            Assert.StartsWith("Please restart", Answer())
            Assert.Contains("<DBUser>sa</DBUser>", ConfigText())
            Assert.Contains("<AcPassword>" & Std.Utilities.DataProtection.StringProtection_Cls.Encrypt("ADMIN") & "</AcPassword>", ConfigText())

            Press(host.Form, Sub() host.Form.DBSettings_Btn.PerformClick())
            dialog = WaitForForm("DBSettings_Frm")
            dialog.Invoke(Sub() dialog.UserName_TBox.Text = "changed")
            Press(dialog, Sub() dialog.Cancel_Btn.PerformClick())
            Assert.True(WaitUntil(Function() Not dialog.Visible))
            Assert.Contains("<DBUser>sa</DBUser>", ConfigText())
        End Using
    End Sub

End Class
