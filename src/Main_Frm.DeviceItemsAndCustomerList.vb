' Builds item and customer data for a requesting device from the accounting database, as part of
' the main form. The item functions read Item rows and their ItemUOM rows. For each unit, the
' balance quantity comes from the itemBalQty row at the device's Z_License location, or from the
' ItemUOM row itself when the device has no location. The customer function loads debtor data
' through the AutoCount debtor data access and narrows it in memory by the device's agent and its
' allowed customer types. Each method logs through Lobj_Logger and posts status text via
' AddToList, and on an exception it returns a response whose Message holds the error text instead
' of throwing.
Imports drabeLia.imSalesAssist2DataContract
Imports drabeLia.imSalesAssist2ServiceContract
Imports System.ServiceModel.Description
Imports System.Security.Cryptography.X509Certificates
Imports BCE.AutoCount.SearchFilter
Imports BCE.AutoCount
Imports BCE.AutoCount.ARAP
Imports BCE
Imports BCE.AutoCount.Invoicing
Imports BCE.AutoCount.Invoicing.Sales

Imports System.ServiceModel
Imports Newtonsoft.Json
Imports System.IO
Imports System.Windows
Imports Microsoft.Win32



Imports System.ServiceModel.Web
Imports System.Net.Mail


Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form


#Region "Item"

    ''' <summary>
    ''' Returns one item with one detail entry per ItemUOM row. Message is "" on success and the
    ''' exception text on failure. If no Item row matches, reading Rows(0) throws, so the caller
    ''' gets a response with no details whose Message holds that exception text.
    ''' </summary>
    Private Function GetItemDetailWithDeviceID(ByVal Str_ItemCode As String, ByVal Str_DeviceID As String) As GetItemDetailRsp
        Dim Str_ErrMsg As String = ""
        Dim str_ItemGroup As String = ""
        Dim str_Method As String = ""
        Dim Obj_ItemDetailRsp As GetItemDetailRsp = New GetItemDetailRsp
        Dim Str_Sql As String
        Try
            str_Method = "GetItemDetailWithDeviceID"
            Str_ErrMsg = "Update Item:" & Str_ItemCode
            Lobj_Logger.LogEntry("", str_Method, Str_ErrMsg, TraceEventType.Information)
            AddToList(Str_ErrMsg)

            ' The N prefix makes the literal a Unicode string, so item codes with non-ASCII
            ' characters still match.
            Str_Sql = "select * from Item where ItemCode=N'" & SQLString(Str_ItemCode) & "'"
            Dim dt_Item As DataTable = Lobj_DBSetting.GetDataTable(Str_Sql)
            ' Each nullable column is turned into "" rather than left as DBNull. IIf evaluates
            ' both branches, which is harmless here because both are plain column reads.
            Obj_ItemDetailRsp.ItemCode = IIf(IsDBNull(dt_Item.Rows(0)("ItemCode")), "", dt_Item.Rows(0)("ItemCode"))
            Obj_ItemDetailRsp.Description = IIf(IsDBNull(dt_Item.Rows(0)("Description")), "", dt_Item.Rows(0)("Description"))
            Obj_ItemDetailRsp.Desc2 = IIf(IsDBNull(dt_Item.Rows(0)("Desc2")), "", dt_Item.Rows(0)("Desc2"))
            Obj_ItemDetailRsp.ItemGroup = IIf(IsDBNull(dt_Item.Rows(0)("ItemGroup")), "", dt_Item.Rows(0)("ItemGroup"))
            Obj_ItemDetailRsp.ItemType = IIf(IsDBNull(dt_Item.Rows(0)("ItemType")), "", dt_Item.Rows(0)("ItemType"))
            Obj_ItemDetailRsp.SalesUOM = IIf(IsDBNull(dt_Item.Rows(0)("SalesUOM")), "", dt_Item.Rows(0)("SalesUOM"))
            Obj_ItemDetailRsp.TaxType = IIf(IsDBNull(dt_Item.Rows(0)("TaxType")), "", dt_Item.Rows(0)("TaxType"))
            Obj_ItemDetailRsp.Message = ""

            ' Despite its name, str_ItemGroup holds the item code, and the UOM and balance queries
            ' below are keyed on it.
            str_ItemGroup = Str_ItemCode
            ' Every unit of measure for the item becomes one detail entry, so an item with no
            ' ItemUOM rows comes back with an empty Details list.
            Dim dt_ItemUOM As DataTable = Lobj_DBSetting.GetDataTable("select * from ItemUOM where ItemCode=N'" & SQLString(str_ItemGroup) & "' ")
            For Each dr As DataRow In dt_ItemUOM.Rows
                Dim Obj_ItemDetailCls As GetItemDetailRsp.ItemDetail_Cls = New GetItemDetailRsp.ItemDetail_Cls
                Obj_ItemDetailCls.ItemCode = IIf(IsDBNull(dr("ItemCode")), 0, dr("ItemCode"))
                Obj_ItemDetailCls.Barcode = IIf(IsDBNull(dr("BarCode")), "", dr("BarCode"))
                Obj_ItemDetailCls.Price = IIf(IsDBNull(dr("Price")), 0, dr("Price"))
                Obj_ItemDetailCls.SalesUOM = IIf(IsDBNull(dr("UOM")), 0, dr("UOM"))
                Obj_ItemDetailCls.Price2 = IIf(IsDBNull(dr("Price2")), 0, dr("Price2"))
                Obj_ItemDetailCls.MinSalePrice = IIf(IsDBNull(dr("MinSalePrice")), 0, dr("MinSalePrice"))
                Obj_ItemDetailCls.MaxSalePrice = IIf(IsDBNull(dr("MaxSalePrice")), 0, dr("MaxSalePrice"))

                ' The device's location is looked up again for every unit row, because this query
                ' sits inside the loop.
                Dim dt_LocationDevice As DataTable = Lobj_DBSetting.GetDataTable("select Location from Z_License where DeviceID='" & SQLString(Str_DeviceID) & "'")
                ' AndAlso short-circuits, so the DBNull test runs before the text comparison. A
                ' location is used only when a license row exists and its Location is neither null
                ' nor "".
                If dt_LocationDevice.Rows.Count > 0 AndAlso IsDBNull(dt_LocationDevice.Rows(0)("Location")) = False AndAlso dt_LocationDevice.Rows(0)("Location") <> "" Then
                    Dim str_Location As String = dt_LocationDevice.Rows(0)("Location")
                    ' The balance is matched on item code, unit and location together. A null UOM
                    ' is sent as "", which matches only rows whose uom is empty.
                    Dim str_Sql2 As String = "SELECT BalQty FROM itemBalQty where Itemcode='" & SQLString(str_ItemGroup) & "' and uom ='" & SQLString(IIf(IsDBNull(dr("UOM")), "", dr("UOM"))) & "' and Location='" & SQLString(str_Location) & "'"
                    Dim dt_ItemBalQTY As DataTable = Lobj_DBSetting.GetDataTable(str_Sql2)
                    ' With a device location, a missing itemBalQty row means 0 on hand for that
                    ' unit; there is no fallback to the ItemUOM figure.
                    If dt_ItemBalQTY.Rows.Count > 0 Then
                        Obj_ItemDetailCls.BalQty = dt_ItemBalQTY.Rows(0)("BalQty")
                    Else
                        Obj_ItemDetailCls.BalQty = 0
                    End If
                Else
                    ' With no device location, the BalQty stored on the ItemUOM row is used, or 0
                    ' when it is null.
                    Obj_ItemDetailCls.BalQty = IIf(IsDBNull(dr("BalQty")), 0, dr("BalQty"))
                End If
                Obj_ItemDetailRsp.Details.Add(Obj_ItemDetailCls)
            Next
        Catch ex As Exception
            Str_ErrMsg = ex.Message
            AddToList(Str_ErrMsg)
            Lobj_Logger.LogEntry("", str_Method, Str_ErrMsg, TraceEventType.Error)
            Lobj_Logger.LogException("", str_Method, ex)
            ' Details added before the failure stay in the response alongside the error Message.
            Obj_ItemDetailRsp.Message = Str_ErrMsg
        End Try
        Return Obj_ItemDetailRsp
    End Function


    ''' <summary>
    ''' The batch form returns one response per matching Item row, each built the same way as the
    ''' single-item function. Codes with no Item row produce no entry, so the list can be shorter
    ''' than ItemCodes, and its order follows the query result rather than the input.
    ''' </summary>
    Private Function GetItemsWithDeviceID(ByVal str_DeviceID As String, ByVal ItemCodes As List(Of String)) As List(Of GetItemDetailRsp)
        Dim str_ErrMsg As String = ""
        Dim str_ItemCode As String = ""
        Dim str_Method As String = ""
        Dim Str_Filter As String
        Dim ItemCodeList As List(Of String) = New List(Of String)
        ' Each code goes through SQLString before the join, so the escaping is applied per code
        ' and not to the joined text.
        For Each ItemCode As String In ItemCodes
            ItemCodeList.Add(SQLString(ItemCode))
        Next
        ' Reassigning the ByVal parameter points only the local name at the new list; the caller's
        ' list is left unchanged.
        ItemCodes = ItemCodeList
        ' For example, codes A and B join to A',N'B, which the query below wraps into
        ' in(N'A',N'B'). An empty list yields in(N''), which matches only an item whose code is
        ' empty.
        Str_Filter = String.Join("',N'", ItemCodes.ToArray())
        Dim List_ItemDetailRsp As List(Of GetItemDetailRsp) = New List(Of GetItemDetailRsp)
        Try
            str_Method = "GetItemsWithDeviceID"
            str_ErrMsg = "Download Item"
            Lobj_Logger.LogEntry("", str_Method, str_ErrMsg, TraceEventType.Information)
            AddToList(str_ErrMsg)

            Dim str_Sql As String = "select * from Item where ItemCode in(N'" & Str_Filter & "')"
            Dim dt_Item As DataTable = Lobj_DBSetting.GetDataTable(str_Sql)
            For Each dr_Item As DataRow In dt_Item.Rows
                Dim ItemDetailRsp As GetItemDetailRsp = New GetItemDetailRsp
                ' ItemCode is read without a null check, unlike the other Item columns.
                ItemDetailRsp.ItemCode = dr_Item("ItemCode")
                ItemDetailRsp.Description = IIf(IsDBNull(dr_Item("Description")), "", dr_Item("Description"))
                ItemDetailRsp.Desc2 = IIf(IsDBNull(dr_Item("Desc2")), "", dr_Item("Desc2"))
                ItemDetailRsp.ItemGroup = IIf(IsDBNull(dr_Item("ItemGroup")), "", dr_Item("ItemGroup"))
                ItemDetailRsp.ItemType = IIf(IsDBNull(dr_Item("ItemType")), "", dr_Item("ItemType"))
                ItemDetailRsp.SalesUOM = IIf(IsDBNull(dr_Item("SalesUOM")), "", dr_Item("SalesUOM"))
                ' DataRow column lookup falls back to a case-insensitive match, so Taxtype and
                ' taxType resolve to the same column.
                ItemDetailRsp.TaxType = IIf(IsDBNull(dr_Item("Taxtype")), "", dr_Item("taxType"))
                ItemDetailRsp.Message = ""

                str_ItemCode = dr_Item("ItemCode")
                Dim dt_ItemUOM As DataTable = Lobj_DBSetting.GetDataTable("select * from ItemUOM where ItemCode=N'" & SQLString(str_ItemCode) & "' ")
                For Each dr As DataRow In dt_ItemUOM.Rows
                    Dim Obj_ItemDetailCls As GetItemDetailRsp.ItemDetail_Cls = New GetItemDetailRsp.ItemDetail_Cls
                    Obj_ItemDetailCls.ItemCode = IIf(IsDBNull(dr("ItemCode")), "", dr("ItemCode"))
                    Obj_ItemDetailCls.Barcode = IIf(IsDBNull(dr("BarCode")), "", dr("BarCode"))
                    Obj_ItemDetailCls.Price = IIf(IsDBNull(dr("Price")), 0, dr("Price"))
                    Obj_ItemDetailCls.SalesUOM = IIf(IsDBNull(dr("UOM")), "", dr("UOM"))
                    Obj_ItemDetailCls.Price2 = IIf(IsDBNull(dr("Price2")), 0, dr("Price2"))
                    Obj_ItemDetailCls.MinSalePrice = IIf(IsDBNull(dr("MinSalePrice")), 0, dr("MinSalePrice"))
                    Obj_ItemDetailCls.MaxSalePrice = IIf(IsDBNull(dr("MaxSalePrice")), 0, dr("MaxSalePrice"))

                    ' The same per-unit location lookup and balance rule as the single-item
                    ' function apply here.
                    Dim dt_LocationDevice As DataTable = Lobj_DBSetting.GetDataTable("select Location from Z_License where DeviceID='" & SQLString(str_DeviceID) & "'")
                    If dt_LocationDevice.Rows.Count > 0 AndAlso IsDBNull(dt_LocationDevice.Rows(0)("Location")) = False AndAlso dt_LocationDevice.Rows(0)("Location") <> "" Then
                        Dim str_Location As String = dt_LocationDevice.Rows(0)("Location")
                        Dim str_Sql2 As String = "SELECT BalQty FROM itemBalQty where Itemcode='" & SQLString(str_ItemCode) & "' and uom ='" & SQLString(IIf(IsDBNull(dr("UOM")), "", dr("UOM"))) & "' and Location='" & SQLString(str_Location) & "'"
                        Dim dt_ItemBalQTY As DataTable = Lobj_DBSetting.GetDataTable(str_Sql2)
                        If dt_ItemBalQTY.Rows.Count > 0 Then
                            Obj_ItemDetailCls.BalQty = dt_ItemBalQTY.Rows(0)("BalQty")
                        Else
                            Obj_ItemDetailCls.BalQty = 0
                        End If
                    Else
                        Obj_ItemDetailCls.BalQty = IIf(IsDBNull(dr("BalQty")), 0, dr("BalQty"))
                    End If
                    ItemDetailRsp.Details.Add(Obj_ItemDetailCls)
                Next
                List_ItemDetailRsp.Add(ItemDetailRsp)
            Next
        Catch ex As Exception
            ' On failure, one response carrying only the error Message is appended after any items
            ' already completed, so the last entry can be an error marker rather than an item.
            Dim Obj_ItemDetailRsp As GetItemDetailRsp = New GetItemDetailRsp
            str_ErrMsg = ex.Message
            AddToList(str_ErrMsg)
            Lobj_Logger.LogEntry("", str_Method, str_ErrMsg, TraceEventType.Error)
            Lobj_Logger.LogException("", str_Method, ex)
            Obj_ItemDetailRsp.Message = str_ErrMsg
            List_ItemDetailRsp.Add(Obj_ItemDetailRsp)
        End Try

        Return List_ItemDetailRsp
    End Function

#End Region

#Region "Customer Assign ByAgent"

    ''' <summary>
    ''' Returns the account numbers of debtors the device may download. When CheckDisable reports
    ''' the device's license as disabled, the function returns at once with Message "License
    ''' Disable" and an empty ListDetails.
    ''' </summary>
    Private Function GetCustomerList(ByVal DeviceID As String) As GetCustomerListRsp
        Dim str_ErrMsg As String = ""
        Dim str_Method As String = ""
        Dim List_GetCustomerListRsp As List(Of GetCustomerListRsp) = New List(Of GetCustomerListRsp)
        Dim GetCustomerListRsp As GetCustomerListRsp = New GetCustomerListRsp


        Try
            If CheckDisable(DeviceID) = True Then
                GetCustomerListRsp.Message = "License Disable"
                List_GetCustomerListRsp.Add(GetCustomerListRsp)
                Return GetCustomerListRsp
            End If

            Dim str_Agent As String = ""

            str_Method = "GetCustomerList"
            str_ErrMsg = "Download Customer List"
            Lobj_Logger.LogEntry("", str_Method, str_ErrMsg, TraceEventType.Information)
            AddToList(str_ErrMsg)

            Dim dt As DataTable
            Dim dt_getData As DataRow()
            Dim ssearch As SimpleSearch
            Dim searchCriteria As SearchCriteria

            Dim Debtor As Debtor.DebtorDataAccess = BCE.AutoCount.ARAP.Debtor.DebtorDataAccess.Create(Lobj_DBSetting)

            ssearch = New SimpleSearch("", "Outstanding")

            searchCriteria = New SearchCriteria()
            searchCriteria.AddSearch(ssearch)

            ' Only these five columns are loaded, and they are exactly the ones the Select filters
            ' and the AccNo output below use.
            dt = Debtor.LoadDebtorData(New String() {"AccNo", "IsActive", "Outstanding", "SalesAgent", "DebtorType"}, searchCriteria)

            Dim dt_Agent As DataTable = Lobj_DBSetting.GetDataTable("select Agent from Z_License where DeviceID='" & SQLString(DeviceID) & "'")
            ' A missing license row, a null Agent or an empty Agent all mean no agent filter is
            ' applied.
            If dt_Agent.Rows.Count > 0 AndAlso IsDBNull(dt_Agent.Rows(0)("Agent")) = False AndAlso dt_Agent.Rows(0)("Agent") <> "" Then
                str_Agent = dt_Agent.Rows(0)("Agent")
                Lobj_Logger.LogEntry("", str_Method, "Filter Customer belong Agent:" & SQLString(str_Agent), TraceEventType.Information)
            Else
                str_Agent = ""
                Lobj_Logger.LogEntry("", str_Method, "No Filter Agent", TraceEventType.Information)
            End If

            ' There are three paths: no settings row, a row with HasDownloadSetting false, or a
            ' row with it true. Only the last adds a customer type filter, and the first two
            ' filter identically by agent alone.
            Dim dt_DownloadSetting As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_DownloadSetting where DeviceId='" & SQLString(DeviceID) & "'")
            If dt_DownloadSetting.Rows.Count > 0 Then
                ' The column value is compared directly with True, so a null HasDownloadSetting
                ' cannot convert to Boolean and ends in the Catch block.
                If dt_DownloadSetting.Rows(0)("HasDownloadSetting") = True Then
                    Lobj_Logger.LogEntry("", str_Method, "Has Customer Download Setting", TraceEventType.Information)
                    Dim dt_CustomerDownload As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_DownloadCustomerTypeSetting where DeviceID='" & SQLString(DeviceID) & "'")
                    Dim str_Filterr As String = ""
                    For Each r As DataRow In dt_CustomerDownload.Rows
                        ' "(Emptry)" is the stored marker for a blank customer type, spelled as it
                        ' stands in the setting table. It is swapped for the empty text, whose
                        ' literal '' the list then holds; this edits only the in-memory row and
                        ' nothing is written back.
                        If r("CustomerType") = "(Emptry)" Then
                            r("CustomerType") = ""
                        End If
                        ' This builds a quoted, comma-separated list. For example, types RETAIL
                        ' and (Emptry) give 'RETAIL','', and a device with no type rows leaves the
                        ' list "".
                        If str_Filterr = "" Then
                            str_Filterr = "'" & SQLString(r("CustomerType")) & "'"
                        Else
                            str_Filterr += ",'" & SQLString(r("CustomerType")) & "'"
                        End If
                    Next

                    If str_Agent <> "" Then
                        ' An empty type list means no type rows exist for the device, so no type
                        ' restriction is added beyond the agent.
                        If str_Filterr = "" Then
                            dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and SalesAgent='" & SQLString(str_Agent) & "' ")
                        Else
                            ' In a DataTable.Select expression, IN ('') does not match null
                            ' values. So when the list holds an empty type, nulls are admitted
                            ' explicitly, and 'RETAIL','' then admits RETAIL, empty and null
                            ' DebtorType.
                            If str_Filterr.Contains("''") Then
                                dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and SalesAgent='" & SQLString(str_Agent) & "' and ( DebtorType in (" & str_Filterr & ") or DebtorType is null )")
                            Else
                                dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and SalesAgent='" & SQLString(str_Agent) & "' and DebtorType in (" & str_Filterr & ")")
                            End If
                        End If
                    Else
                        If str_Filterr = "" Then
                            ' Every branch keeps the base rule: the debtor either has an
                            ' outstanding balance above zero or an IsActive flag of 'T'.
                            dt_getData = dt.Select("Outstanding>0 or IsActive='T'")
                        Else
                            If str_Filterr.Contains("''") Then
                                dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and (DebtorType in (" & str_Filterr & ") or DebtorType is null )")
                            Else
                                dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and DebtorType in (" & str_Filterr & ")")
                            End If
                        End If
                    End If
                Else
                    ' A settings row without HasDownloadSetting applies just the agent rule, as no row does.
                    If str_Agent <> "" Then
                        dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and SalesAgent='" & SQLString(str_Agent) & "' ")
                    Else
                        dt_getData = dt.Select("Outstanding>0 or IsActive='T'")
                    End If
                End If
            Else
                Lobj_Logger.LogEntry("", str_Method, "No Download Customer Setting", TraceEventType.Information)
                If str_Agent <> "" Then
                    dt_getData = dt.Select("(Outstanding>0 or IsActive='T') and SalesAgent='" & SQLString(str_Agent) & "' ")
                Else
                    dt_getData = dt.Select("Outstanding>0 or IsActive='T'")
                End If
            End If
            ' Every branch above assigns dt_getData, so it is always set here. Only AccNo is
            ' copied from each selected row, in the order Select returned them.
            For i As Integer = 0 To dt_getData.Length - 1
                Dim GetCustomerListAccRsp As GetCustomerListRsp.GetCustomerListAccRsp = New GetCustomerListRsp.GetCustomerListAccRsp
                GetCustomerListAccRsp.AccNo = dt_getData(i)("AccNo")
                GetCustomerListRsp.ListDetails.Add(GetCustomerListAccRsp)
            Next
            ' The count reported is the number of accounts that passed the filters, not the number
            ' of debtors loaded.
            AddToList("Total Download Customer List:" & GetCustomerListRsp.ListDetails.Count.ToString)
            Lobj_Logger.LogEntry("", str_Method, "Total Download Customer List:" & GetCustomerListRsp.ListDetails.Count.ToString, TraceEventType.Information)

        Catch ex As Exception
            str_ErrMsg = ex.Message
            AddToList(str_ErrMsg)
            Lobj_Logger.LogEntry("", str_Method, str_ErrMsg, TraceEventType.Error)
            Lobj_Logger.LogException("", str_Method, ex)
            ' Any accounts added before the failure stay in ListDetails alongside the error
            ' Message.
            GetCustomerListRsp.Message = str_ErrMsg
        End Try
        Return GetCustomerListRsp
    End Function

#End Region

End Class
