' Builds the item data a device downloads: a list of active item codes filtered by that device's
' download settings, one item's header with its unit-of-measure rows, and the same
' header-plus-units shape for a batch of codes. All three methods read through
' Lobj_DBSetting.GetDataTable and report progress both to AddToList and to Lobj_Logger. They catch
' every exception, so the caller always receives a response, with the error text in Message. A
' caller would take codes from GetItemList and pass them to GetItemDetail one at a time or to
' GetItems together; an empty Message marks success.
Imports drabeLia.CommonFunc

Partial Public Class Main_Frm
    Inherits System.Windows.Forms.Form

#Region "Item"

    ''' <summary>
    ''' Returns only ItemCode values, one entry per matching Item row. A device for which
    ''' CheckDisable is true gets an empty list with Message "License Disable" before any logging or
    ''' query runs.
    ''' </summary>
    Private Function GetItemList(ByVal str_DeviceID As String) As GetItemListRsp
        Dim LstrDTE As String = ""
        Dim LstrLogMsg As String = ""
        Dim LstrRSP_S As New GetItemListRsp
        Try
            Dim Lblr_IsDisable As Boolean
            Lblr_IsDisable = CheckDisable(str_DeviceID)
            If Lblr_IsDisable Then
                LstrRSP_S.Message = "License Disable"
                Return LstrRSP_S
            End If
            LstrDTE = "GetItemList"
            LstrLogMsg = "Download Item List"
            Lobj_Logger.LogEntry("", LstrDTE, LstrLogMsg, Diagnostics.TraceEventType.Information)
            AddToList(LstrLogMsg)
            Dim LstrSQL As String = ""
            ' Only the first Z_DownloadSetting row for the device is examined; with no row at all
            ' the device receives every active item.
            Dim LdtbDownload As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_DownloadSetting where DeviceId='" & SQLString(str_DeviceID) & "'")
            If LdtbDownload.Rows.Count > 0 Then
                If LdtbDownload.Rows(0).Item("HasDownloadSetting") = True Then
                    Lobj_Logger.LogEntry("", LstrDTE, "Have Download Item Setting", Diagnostics.TraceEventType.Information)
                    Dim LdtbItemGRP As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_DownloadItemGroupSetting where DeviceId='" & SQLString(str_DeviceID) & "'")
                    Dim LstrItemGRP As String = ""
                    ' Each group becomes an N-prefixed quoted literal and the literals are
                    ' comma-joined, e.g. groups A and (Emptry) give N'A',N''. An empty settings
                    ' table leaves the text empty, which the branches below treat as no group
                    ' filter.
                    For Each LdrowItemGRP As DataRow In LdtbItemGRP.Rows
                        ' "(Emptry)" marks the empty group. It is rewritten to the empty text, whose
                        ' literal N'' the null check further down finds in the joined list.
                        If LdrowItemGRP("ItemGroup") = "(Emptry)" Then
                            LdrowItemGRP("ItemGroup") = ""
                        End If
                        If LstrItemGRP = "" Then
                            LstrItemGRP = "N'" & SQLString(LdrowItemGRP("ItemGroup")) & "'"
                        Else
                            LstrItemGRP = LstrItemGRP & ",N'" & SQLString(LdrowItemGRP("ItemGroup")) & "'"
                        End If
                    Next
                    ' Item types are turned into a literal list the same way as groups, from their
                    ' own settings table, and an empty table likewise means no type filter.
                    Dim LdtbItemType As DataTable = Lobj_DBSetting.GetDataTable("select * from Z_DownloadItemTypeSetting where DeviceID='" & SQLString(str_DeviceID) & "'")
                    Dim LstrItemType As String = ""
                    For Each LdrowItemType As DataRow In LdtbItemType.Rows
                        If LdrowItemType("ItemType") = "(Emptry)" Then
                            LdrowItemType("ItemType") = ""
                        End If
                        If LstrItemType = "" Then
                            LstrItemType = "N'" & SQLString(LdrowItemType("ItemType")) & "'"
                        Else
                            LstrItemType = LstrItemType & ",N'" & SQLString(LdrowItemType("ItemType")) & "'"
                        End If
                    Next
                    ' When both lists are present an item qualifies by matching either one, not
                    ' both. Example: group N'A' and type N'X' give isactive='T' and (ItemGroup in
                    ' (N'A') or ItemType in (N'X')).
                    If LstrItemGRP = "" And LstrItemType = "" Then
                        LstrSQL = "select * from Item where isactive='T'"
                    ElseIf LstrItemGRP <> "" And LstrItemType = "" Then
                        LstrSQL = "select * from Item where isactive='T' and ItemGroup in (" & LstrItemGRP & ")"
                    ElseIf LstrItemGRP = "" And LstrItemType <> "" Then
                        LstrSQL = "select * from Item where isactive='T' and ItemType in (" & LstrItemType & ")"
                    ElseIf LstrItemGRP <> "" And LstrItemType <> "" Then
                        LstrSQL = "select * from Item where isactive='T' and (ItemGroup in (" & LstrItemGRP & ") or ItemType in (" & LstrItemType & "))"
                    End If

                    ' When the empty group was chosen, items whose ItemGroup is null are also
                    ' wanted, since they do not match ''. The null check joins the IN list inside
                    ' the isactive condition.
                    If LstrItemGRP.Contains("''") Then
                        ' Replace locates the IN clause by rebuilding its exact text from the same
                        ' list, so the clause built above and this search pattern must stay
                        ' identical if either is edited.
                        LstrSQL = LstrSQL.Replace("ItemGroup in (" & LstrItemGRP & ")", "(ItemGroup in (" & LstrItemGRP & ") or ItemGroup is null)")
                    End If
                    If LstrItemType.Contains("''") Then
                        LstrSQL = LstrSQL.Replace("ItemType in (" & LstrItemType & ")", "(ItemType in (" & LstrItemType & ") or ItemType is null)")
                    End If
                Else
                    ' A settings row without HasDownloadSetting filters nothing, as no row does.
                    LstrSQL = "select * from Item where isactive='T'"
                End If

            Else
                Lobj_Logger.LogEntry("", LstrDTE, "No Download Item Setting", Diagnostics.TraceEventType.Information)
                LstrSQL = "select * from Item where isactive='T'"
            End If

            Dim LdtbRSP As DataTable

            LdtbRSP = Lobj_DBSetting.GetDataTable(LstrSQL)

            ' Rows are added in the order the database returns them; an empty result still ends
            ' with Message "" and a logged total of 0.
            For Each LdrowRSP As DataRow In LdtbRSP.Rows
                Dim LclsItemCode = New GetItemListRsp.GetItemListCodeRsp
                LclsItemCode.ItemCodes = LdrowRSP.Item("ItemCode")
                LstrRSP_S.ListDetails.Add(LclsItemCode)
            Next

            LstrRSP_S.Message = ""

            AddToList("Total Download Item List:" & LstrRSP_S.ListDetails.Count.ToString)
            Lobj_Logger.LogEntry("", LstrDTE, "Total Download Item List:" & LstrRSP_S.ListDetails.Count.ToString, Diagnostics.TraceEventType.Information)

        Catch ex As Exception
            ' On failure any codes already added stay in ListDetails, and Message holds the
            ' exception text instead of being empty.
            LstrLogMsg = ex.Message
            AddToList(LstrLogMsg)
            Lobj_Logger.LogEntry("", LstrDTE, LstrLogMsg, Diagnostics.TraceEventType.Error)
            Lobj_Logger.LogException("", LstrDTE, ex)
            LstrRSP_S.Message = LstrLogMsg
        End Try
        Return LstrRSP_S
    End Function

    ''' <summary>
    ''' Fills the header from the first Item row matching the code and adds one Details entry per
    ''' ItemUOM row for that code. If no Item row matches, Rows(0) throws and the catch returns a
    ''' response with only Message set, to the exception text.
    ''' </summary>
    Private Function GetItemDetail(ByVal Str_ItemCode As String) As GetItemDetailRsp
        Dim LstrDTE As String = ""
        Dim LstrLogMsg As String = ""
        Dim LclsRSP As New GetItemDetailRsp

        Try

            LstrDTE = "GetItemDetail"
            LstrLogMsg = "Update Item:" & Str_ItemCode
            Lobj_Logger.LogEntry("", LstrDTE, LstrLogMsg, Diagnostics.TraceEventType.Information)
            AddToList(LstrLogMsg)

            Dim LstrSQL As String = "select * from Item where ItemCode='" & SQLString(Str_ItemCode) & "'"

            Dim LdtbRSP As DataTable
            LdtbRSP = Lobj_DBSetting.GetDataTable(LstrSQL)

            ' Null columns become empty text; IIf evaluates both branches, which only read the
            ' same cell here.
            LclsRSP.ItemCode = IIf(IsDBNull(LdtbRSP.Rows(0).Item("ItemCode")) = True, "", LdtbRSP.Rows(0).Item("ItemCode"))
            LclsRSP.Description = IIf(IsDBNull(LdtbRSP.Rows(0).Item("Description")) = True, "", LdtbRSP.Rows(0).Item("Description"))
            LclsRSP.Desc2 = IIf(IsDBNull(LdtbRSP.Rows(0).Item("Desc2")) = True, "", LdtbRSP.Rows(0).Item("Desc2"))
            LclsRSP.ItemGroup = IIf(IsDBNull(LdtbRSP.Rows(0).Item("ItemGroup")) = True, "", LdtbRSP.Rows(0).Item("ItemGroup"))
            LclsRSP.ItemType = IIf(IsDBNull(LdtbRSP.Rows(0).Item("ItemType")) = True, "", LdtbRSP.Rows(0).Item("ItemType"))
            LclsRSP.SalesUOM = IIf(IsDBNull(LdtbRSP.Rows(0).Item("SalesUOM")) = True, "", LdtbRSP.Rows(0).Item("SalesUOM"))
            LclsRSP.TaxType = IIf(IsDBNull(LdtbRSP.Rows(0).Item("TaxType")) = True, "", LdtbRSP.Rows(0).Item("TaxType"))
            LclsRSP.Message = ""

            ' ItemUOM is queried with the code as passed in, not the one read back from Item.
            Dim LstrKey As String = Str_ItemCode

            Dim LdtbRSP_DTL As DataTable = Lobj_DBSetting.GetDataTable("select * from ItemUOM where ItemCode='" & SQLString(LstrKey) & "' ")

            For Each RowDTL As DataRow In LdtbRSP_DTL.Rows
                Dim LclsItemUOM As New GetItemDetailRsp.ItemDetail_Cls
                ' In this method a null ItemCode or UOM becomes 0, whereas GetItems uses empty
                ' text for them; Price and BalQty become 0 in both.
                LclsItemUOM.ItemCode = IIf(IsDBNull(RowDTL.Item("ItemCode")) = True, 0, RowDTL.Item("ItemCode"))
                LclsItemUOM.Barcode = IIf(IsDBNull(RowDTL.Item("BarCode")) = True, "", RowDTL.Item("BarCode"))
                LclsItemUOM.Price = IIf(IsDBNull(RowDTL.Item("Price")) = True, 0, RowDTL.Item("Price"))
                LclsItemUOM.SalesUOM = IIf(IsDBNull(RowDTL.Item("UOM")) = True, 0, RowDTL.Item("UOM"))
                LclsItemUOM.BalQty = IIf(IsDBNull(RowDTL.Item("BalQty")) = True, 0, RowDTL.Item("BalQty"))

                LclsRSP.Details.Add(LclsItemUOM)
            Next

        Catch ex As Exception
            LstrLogMsg = ex.Message
            AddToList(LstrLogMsg)
            Lobj_Logger.LogEntry("", LstrDTE, LstrLogMsg, Diagnostics.TraceEventType.Error)
            Lobj_Logger.LogException("", LstrDTE, ex)
            LclsRSP.Message = LstrLogMsg
        End Try
        Return LclsRSP
    End Function

    ''' <summary>
    ''' Loads full item records for many codes: one query for all Item headers, then one ItemUOM
    ''' query per header found. Results follow the order of the Item rows returned, and codes with
    ''' no Item row are simply absent from the list.
    ''' </summary>
    Private Function GetItems(ByVal ItemCodes As List(Of String)) As List(Of GetItemDetailRsp)
        Dim LstrDTE As String = ""
        Dim LstrLogMsg As String = ""
        Dim Lstr_Item As String = ""
        Dim LstrList As New List(Of String)
        ' Each code passes through SQLString into a new list; reassigning the ByVal parameter
        ' afterwards leaves the caller's list object untouched.
        For Each _ItemCode As String In ItemCodes
            LstrList.Add(SQLString(_ItemCode))
        Next
        ItemCodes = LstrList
        ' Joining with "','" plus the quotes in the query wraps every code: ["A","B"] gives A','B
        ' and then in('A','B'). An empty list yields in(''), so only an item with an empty code
        ' could match.
        Dim List_Item As String = String.Join("','", ItemCodes.ToArray())
        Dim LlstRSP As New List(Of GetItemDetailRsp)
        Try

            LstrDTE = "GetItems"
            LstrLogMsg = "Download Item"
            Lobj_Logger.LogEntry("", LstrDTE, LstrLogMsg, Diagnostics.TraceEventType.Information)
            AddToList(LstrLogMsg)

            Dim LstrSQL As String = "select * from Item where ItemCode in('" & List_Item & "')"

            Dim LdtbRSP As DataTable
            LdtbRSP = Lobj_DBSetting.GetDataTable(LstrSQL)

            For Each drInfo As DataRow In LdtbRSP.Rows
                Dim LclsRSP As New GetItemDetailRsp()

                ' ItemCode is assigned without the null check used for the other columns.
                LclsRSP.ItemCode = drInfo.Item("ItemCode")
                LclsRSP.Description = IIf(IsDBNull(drInfo.Item("Description")) = True, "", drInfo.Item("Description"))
                LclsRSP.Desc2 = IIf(IsDBNull(drInfo.Item("Desc2")) = True, "", drInfo.Item("Desc2"))
                LclsRSP.ItemGroup = IIf(IsDBNull(drInfo.Item("ItemGroup")) = True, "", drInfo.Item("ItemGroup"))
                LclsRSP.ItemType = IIf(IsDBNull(drInfo.Item("ItemType")) = True, "", drInfo.Item("ItemType"))
                LclsRSP.SalesUOM = IIf(IsDBNull(drInfo.Item("SalesUOM")) = True, "", drInfo.Item("SalesUOM"))
                LclsRSP.TaxType = IIf(IsDBNull(drInfo.Item("Taxtype")) = True, "", drInfo.Item("taxType"))
                LclsRSP.Message = ""

                ' The code read back from this row keys the unit-of-measure query for this item.
                Lstr_Item = drInfo.Item("ItemCode")

                Dim LdtbRSP_DTL As DataTable = Lobj_DBSetting.GetDataTable("select * from ItemUOM where ItemCode='" & SQLString(Lstr_Item) & "' ")

                For Each RowDTL As DataRow In LdtbRSP_DTL.Rows
                    Dim LclsItemUOM As New GetItemDetailRsp.ItemDetail_Cls
                    LclsItemUOM.ItemCode = IIf(IsDBNull(RowDTL.Item("ItemCode")) = True, "", RowDTL.Item("ItemCode"))
                    LclsItemUOM.Barcode = IIf(IsDBNull(RowDTL.Item("BarCode")) = True, "", RowDTL.Item("BarCode"))
                    LclsItemUOM.Price = IIf(IsDBNull(RowDTL.Item("Price")) = True, 0, RowDTL.Item("Price"))
                    LclsItemUOM.SalesUOM = IIf(IsDBNull(RowDTL.Item("UOM")) = True, "", RowDTL.Item("UOM"))
                    LclsItemUOM.BalQty = IIf(IsDBNull(RowDTL.Item("BalQty")) = True, 0, RowDTL.Item("BalQty"))

                    LclsRSP.Details.Add(LclsItemUOM)
                Next
                LlstRSP.Add(LclsRSP)
            Next

        Catch ex As Exception
            ' On failure the list keeps the items completed before the exception, followed by one
            ' entry whose only set field is Message; that non-empty Message distinguishes it from
            ' successful entries, whose Message is empty.
            Dim errRSP As New GetItemDetailRsp()
            LstrLogMsg = ex.Message
            AddToList(LstrLogMsg)
            Lobj_Logger.LogEntry("", LstrDTE, LstrLogMsg, Diagnostics.TraceEventType.Error)
            Lobj_Logger.LogException("", LstrDTE, ex)
            errRSP.Message = LstrLogMsg
            LlstRSP.Add(errRSP)

        End Try
        Return LlstRSP
    End Function

#End Region


End Class
