Imports drabeLia

''' <summary>Start-up against a new book and the first requests: functions 1, 7, 11, 20, 28.</summary>
Public Class StartupTests

    <Fact>
    Public Sub StartupCreatesTablesAndViewsAndListens()
        Using host As New GatewayHost("")
            Using client As FrameClient = host.Connect()
                Assert.Equal("", client.Request(Of TestConnectionRsp)(Function_Enum.TestConnection, New TestConnectionReq With {.Version = "1"}).Message)
            End Using
            ' Reading sqlite_master lists both tables and views, so one name check covers the new
            ' tables and the Zv_ view alike.
            Dim names As List(Of String) = host.Book.GetDataTable("select name from sqlite_master").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
            For Each name As String In {"Z_License", "Z_GatewaySetting", "Z_LicenseNumber", "Z_DownloadCustomerTypeSetting", "Z_DownloadItemGroupSetting",
                                        "Z_DownloadItemTypeSetting", "Z_DownloadSetting", "Z_PrintingSetting", "Z_PermissionSetting",
                                        "Z_VlvSellingPriceHistory", "Z_VCSSellingPriceHistory", "Z_VUnionSellingriceHistory", "Zv_IVDtl_Top5"}
                Assert.Contains(name, names)
            Next
            ' Start-up must seed exactly one Z_PrintingSetting row, not leave the table empty.
            Assert.Equal(1, host.Book.GetDataTable("select count(*) from Z_PrintingSetting").Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub GatewayVersionIsTheProgramVersion()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            Dim reply = client.Request(Of GetGatewayVersionRsp)(Function_Enum.GetGatewayVersion, New GetGatewayVersionReq With {.AppVersion = "1"})
            ' The AppVersion of "1" sent in the request does not show up in the reply; the reply
            ' must carry the entry assembly's version.
            Assert.Equal(Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString(), reply.GatewayVersion)
        End Using
    End Sub

    <Fact>
    Public Sub ValidateUserNeedsLoginAndActiveSalesAgent()
        ' The encrypted form of "ADMIN" is both sent as the password and stored for CLERK, so both
        ' logins give the same matching password.
        Dim stored As String = BCE.Data.DBSession.EncryptPassword("ADMIN")
        ' CLERK gets a user row with flag 'T' and a SalesAgent row with flag 'F', so only the
        ' sales-agent check can reject it.
        Using host As New GatewayHost(GatewayHost.SettingRow & "INSERT INTO Users VALUES ('CLERK','Clerk','" & stored & "','T'); INSERT INTO SalesAgent VALUES ('CLERK','F');"),
              client As FrameClient = host.Connect()
            Dim ok = client.Request(Of LoginRsp)(Function_Enum.ValidateUser, New LoginReq With {.UserId = "ADMIN", .Password = stored, .DeviceId = "D1"})
            Assert.True(ok.Valid, ok.Message)
            ' A password that does not match the stored encrypted value must fail with the generic
            ' user-or-password message.
            Dim wrong = client.Request(Of LoginRsp)(Function_Enum.ValidateUser, New LoginReq With {.UserId = "ADMIN", .Password = "nope", .DeviceId = "D1"})
            Assert.False(wrong.Valid)
            Assert.Equal("Invalid User or Password.", wrong.Message)
            ' CLERK's password matches, so this rejection must come from its 'F' sales-agent row
            ' and carry the sales-agent message instead.
            Dim clerk = client.Request(Of LoginRsp)(Function_Enum.ValidateUser, New LoginReq With {.UserId = "CLERK", .Password = stored, .DeviceId = "D1"})
            Assert.False(clerk.Valid)
            Assert.Equal("This User NOT a Sales Agent!", clerk.Message)
        End Using
    End Sub

    <Fact>
    Public Sub GetLicenseRegistersDemoDisabledThenUpdatesVersions()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            ' The first request for an unknown DeviceID registers it as a disabled Demo licence
            ' that is valid ('T') and expires today.
            Dim first = client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = "DEV-1", .Platform = "Android", .Model = "M1", .DeviceVersion = "10", .SoftwareVersion = "2.0"})
            Assert.Equal("", first.Message)
            Assert.Equal("Demo", first.Digit)
            Assert.True(first.Disable)
            Assert.Equal("T", first.IsValid)
            Assert.Equal(Today, first.ExpiringDate.Date)
            ' A second request with the same DeviceID and new device and software versions must
            ' update the existing row. The count check below confirms that no second row was
            ' added.
            Dim second = client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = "DEV-1", .Platform = "Android", .Model = "M1", .DeviceVersion = "11", .SoftwareVersion = "2.1"})
            Assert.Equal("", second.Message)
            Dim row As DataRow = host.Book.GetDataTable("select * from Z_License where DeviceID='DEV-1'").Rows(0)
            Assert.Equal("11", row("DeviceVersion"))
            Assert.Equal("2.1", row("SoftwareVersion"))
            Assert.Equal(1, host.Book.GetDataTable("select count(*) from Z_License").Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub ResetPasswordClearsFlagOfKnownDeviceOnly()
        Using host As New GatewayHost(), client As FrameClient = host.Connect()
            ' A request carrying only the DeviceID is enough to create the Z_License row that the
            ' reset needs.
            client.Request(Of GetLicenseRsp)(Function_Enum.GetLicense, New GetLicenseReq With {.DeviceID = "DEV-R"})
            ' The flag is set straight in the book, so the reset below is the only thing that can
            ' clear it.
            host.Book.ExecuteNonQuery("update Z_License set ResetPassword='true' where DeviceID='DEV-R'")
            Assert.True(client.Request(Of ResetPasswordRsp)(Function_Enum.ResetPasswordToFalse, New ResetPasswordReq With {.DeviceID = "DEV-R"}).ResetPassowrdToFalseComplete)
            Assert.False(host.Book.GetDataTable("select ResetPassword from Z_License where DeviceID='DEV-R'").Rows(0)(0))
            ' A DeviceID with no licence row has nothing to update, so the reply must report that
            ' the reset did not complete.
            Assert.False(client.Request(Of ResetPasswordRsp)(Function_Enum.ResetPasswordToFalse, New ResetPasswordReq With {.DeviceID = "NOBODY"}).ResetPassowrdToFalseComplete)
        End Using
    End Sub

End Class
